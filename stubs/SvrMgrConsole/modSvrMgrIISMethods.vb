' Stand-in for the server's administration console (a Windows Forms host that can't be had here): its IIS
' helpers, over the Microsoft.Web.Administration stand-in. Sites, services and view folders are
' applications or virtual directories of "Default Web Site".

Imports Microsoft.Web.Administration

''' <summary>
''' Looks up and changes the console's IIS virtual directories.
''' </summary>
Public Module modSvrMgrIISMethods

    Private Const DEFAULT_WEB_SITE As String = "Default Web Site"

    ''' <summary>
    ''' Physical path of the application "/name" or of the root application's virtual directory
    ''' "/name"; "" when neither exists.
    ''' </summary>
    Public Function GetVirDirPath(ByVal pstrVirDirName As String) As String
        Try
            Using lobjIIS As New ServerManager()
                Dim lobjSite As Site = lobjIIS.Sites(DEFAULT_WEB_SITE)
                If lobjSite Is Nothing Then Return ""
                Dim lobjApplication As Microsoft.Web.Administration.Application = lobjSite.Applications("/" & pstrVirDirName)
                If lobjApplication IsNot Nothing AndAlso lobjApplication.VirtualDirectories("/") IsNot Nothing Then
                    Return lobjApplication.VirtualDirectories("/").PhysicalPath
                End If
                lobjApplication = lobjSite.Applications("/")
                If lobjApplication IsNot Nothing AndAlso lobjApplication.VirtualDirectories("/" & pstrVirDirName) IsNot Nothing Then
                    Return lobjApplication.VirtualDirectories("/" & pstrVirDirName).PhysicalPath
                End If
            End Using
        Catch ex As Exception
            gobjDebugLog.LogError("GetVirDirPath_modSvrMgrIISMethods", ex.Message)
        End Try
        Return ""
    End Function

    Public Function DoesVirWebDirExists(ByVal pstrVirDirName As String) As Boolean
        Return GetVirDirPath(pstrVirDirName) <> ""
    End Function

    ''' <summary>
    ''' IIS 7 counts as installed when its configuration file is there.
    ''' </summary>
    Public Function IsInstalled(ByVal penumVersion As InternetInformationServicesVersion) As Boolean
        Return penumVersion = InternetInformationServicesVersion.IIS7 AndAlso File.Exists(ServerManager.ConfigurationFile)
    End Function

    ''' <summary>
    ''' Adds the console's mime types (configuration/MimeTypes/add[@key,@value] of the server manager
    ''' XML) that the virtual directory lacks.
    ''' </summary>
    Public Sub AddDefaultMimeTypes(ByVal pstrVirDirName As String)
        Try
            Dim lobjDocument As New XmlDocument With {.XmlResolver = Nothing}
            lobjDocument.Load(ServerManagerXML)
            Using lobjIIS As New ServerManager()
                Dim lcolMimeMaps As ConfigurationElementCollection = lobjIIS.GetWebConfiguration(DEFAULT_WEB_SITE & "/" & pstrVirDirName).GetSection("system.webServer/staticContent").GetCollection()
                Dim lcolKnown As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                For Each lobjMimeMap As ConfigurationElement In lcolMimeMaps
                    lcolKnown.Add(CStr(lobjMimeMap("fileExtension")))
                Next
                For Each lobjAdd As XmlElement In lobjDocument.SelectNodes("/configuration/MimeTypes/add")
                    If lcolKnown.Add(lobjAdd.GetAttribute("key")) Then
                        Dim lobjMimeMap As ConfigurationElement = lcolMimeMaps.CreateElement()
                        lobjMimeMap("fileExtension") = lobjAdd.GetAttribute("key")
                        lobjMimeMap("mimeType") = lobjAdd.GetAttribute("value")
                        lcolMimeMaps.Add(lobjMimeMap)
                    End If
                Next
                lobjIIS.CommitChanges()
            End Using
        Catch ex As Exception
            gobjDebugLog.LogError("AddDefaultMimeTypes_modSvrMgrIISMethods", ex.Message)
        End Try
    End Sub

End Module
