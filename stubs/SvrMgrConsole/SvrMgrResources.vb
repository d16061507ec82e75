' Stand-in for the server's administration console (a Windows Forms host that can't be had here): its
' string resources and the enums the snap-in names. The texts are the stand-in's own.

''' <summary>
''' The console's strings by resource id; "{0}" marks where a parameter goes.
''' </summary>
Public NotInheritable Class SvrMgrResources

    Private Shared ReadOnly mcolStrings As New Dictionary(Of Integer, String) From {
        {16013, "The operation could not be completed: {0}"},
        {16210, "The file {0} could not be updated."},
        {SvrMgrStringEnums.ErrorSaveProperty, "The property {0} could not be saved."},
        {SvrMgrStringEnums.AppSetting, "Application Settings"},
        {SvrMgrStringEnums.VirDirSetting, "Virtual Directory Settings"},
        {SvrMgrStringEnums.PropertiesTitle, "Properties"},
        {SvrMgrStringEnums.StatusTitle, "Server Manager"},
        {SvrMgrStringEnums.HelpFileMissing, "The help file {0} could not be found."},
        {SvrMgrStringEnums.HelpTopicMissing, "The help file {0} has no topic {1}."},
        {SvrMgrErrorEnums.NoRecentHistory, "There is no recent history to display."}
    }

    Private Sub New()
    End Sub

    Public Shared Function GetString(ByVal pintID As Integer) As String
        Return mcolStrings(pintID)
    End Function

    Public Shared Function GetStringWithParameters(ByVal pintID As Integer, ByVal ParamArray pobjParameters() As Object) As String
        Return String.Format(mcolStrings(pintID), pobjParameters)
    End Function

End Class

Public Enum SvrMgrStringEnums
    ErrorSaveProperty = 16220
    AppSetting = 16230
    VirDirSetting = 16231
    PropertiesTitle = 16232
    StatusTitle = 16233
    HelpFileMissing = 16234
    HelpTopicMissing = 16235
End Enum

Public Enum SvrMgrErrorEnums
    NoRecentHistory = 16300
End Enum

''' <summary>
''' Topic ids of the console's help file.
''' </summary>
Public Enum HelpIdEnums
    STR_MMSHELP = 9100
End Enum

Public Enum InternetInformationServicesVersion
    IIS6 = 6
    IIS7 = 7
End Enum

Public Enum TracingTypes
    TRACE_INFO
    Compatibility
End Enum
