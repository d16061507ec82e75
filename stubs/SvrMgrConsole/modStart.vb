' Stand-in for the server's administration console (a Windows Forms host that can't be had here): the
' start. It sets the console's globals from its settings (SvrMgrConsole.exe.config, appSettings), opens the
' main window and loads the snap-in into it.

Imports System.Collections.Specialized
Imports System.Configuration

''' <summary>
''' Starts the console.
''' </summary>
Public Module modStart

    <STAThread>
    Public Sub Main()
        Application.EnableVisualStyles()
        Application.Run(Start(ConfigurationManager.AppSettings))
    End Sub

    ''' <summary>
    ''' Sets the globals from the settings, opens the main window and loads the snap-in. Paths may be
    ''' relative to the console's folder.
    ''' </summary>
    Public Function Start(ByVal pcolSettings As NameValueCollection) As frmConsole
        ServerManagerXML = SettingPath(pcolSettings, "ServerManagerXML")
        ActiveSite = pcolSettings("ActiveSite")
        DefaultFolderPath = SettingPath(pcolSettings, "DefaultFolderPath")
        SPFInstallDir = SettingPath(pcolSettings, "SPFInstallDir")
        SPFSrvMgrInstallDir = SettingPath(pcolSettings, "SPFSrvMgrInstallDir")
        HelpFilePath = SettingPath(pcolSettings, "HelpFilePath")
        Microsoft.Web.Administration.ServerManager.ConfigurationFolder = SettingPath(pcolSettings, "IISConfigFolder")
        Dim strLogFolder As String = SettingPath(pcolSettings, "LogFolder")
        Directory.CreateDirectory(strLogFolder)
        gobjDebugLog.LogFile = Path.Combine(strLogFolder, "SvrMgrConsole.log")

        Dim lobjConsole As New frmConsole
        lobjConsole.LoadSnapIn(SettingPath(pcolSettings, "SnapInAssembly"), pcolSettings("SnapInCommands"))
        Return lobjConsole
    End Function

    Private Function SettingPath(ByVal pcolSettings As NameValueCollection, ByVal pstrKey As String) As String
        Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, pcolSettings(pstrKey)))
    End Function

End Module
