Namespace Utilities
''' <summary>
''' These enums represent the licensing features for MMS
''' </summary>
Public Enum MMSLicenseTypes
    ''' <summary>
    ''' Each value is a fixed feature code; NONE (0) means no licensed feature, and renumbering
    ''' changes which feature a stored code names.
    ''' </summary>
    NONE = 0
    K_CORE_C = 229
    K_WEBPLANTVIEW_C = 230
    K_WEBPRODVIEW_C = 231
    K_PROCLIENT_C = 232
    K_INSPECT_C = 233
    K_WDM_C = 234
    K_RFID_C = 235
    K_VIDEO_CONN_C = 236
    K_ENV_VIEW_C = 237
    K_VIDEO_VIEW_C = 238
    K_TASKSCHEDULE_C = 239
    K_TASKEXEC_C = 240
    K_FACTORY_COUNT_C = 241
End Enum

End Namespace
