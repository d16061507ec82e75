' Defines an Integer-backed set of license type codes: zero for none and twelve named codes
' numbered consecutively from 229 to 240.
Imports SPF.Server.Module.BusinessObjects
Imports SPF.Common.BaseExceptions.ClientErrors
Imports SPF.Server.Module.ServerModuleException
Imports SPF.Server.Module.ServerModuleConstant
Imports SPF.Server.Module.DA
Imports SPF.Common.OutputMediaData

Namespace APIs
    Public Enum MMSLicenseTypes As Integer
        NONE = 0
        ''' <summary>
        ''' Each value is assigned explicitly, so adding or reordering members never changes the
        ''' integers of the existing ones.
        ''' </summary>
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
    End Enum

End Namespace
