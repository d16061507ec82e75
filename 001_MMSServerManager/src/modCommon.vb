' Keeps the MMSViewDir setting consistent across the machine. It writes the setting into each
' registered site's shared config service file and file service web.config, and points the
' MMSViewDir entry under the IIS "Default Web Site" at a physical folder. The site list comes from
' the XML file at SPFServerManager.modCommon.ServerManagerXML, and failures go to the shared debug
' log. CreateMMSViewDirVirtualDir creates the folder and IIS entry and commits them before MIME
' types are added, because AddMimeType opens its own ServerManager and reads the saved
' configuration. BackupConfigFile copies a config file aside before it is edited.
Imports SPFServerManager
Imports System.Xml
Imports System.IO
Imports System.DirectoryServices
Imports System.Security.Cryptography
Imports Microsoft.Web.Administration
Imports System.Runtime.InteropServices.Marshal
Module modCommon

#Region " Module Variables "

    ''' <summary>
    ''' Serves as the appSettings key written into config files and as the IIS virtual directory or
    ''' application name that AddMimeType matches, case-insensitively.
    ''' </summary>
    Public Const MMSVIEWDIR_VIRDIR As String = "MMSViewDir"
    Public Const MMSSERVERMANAGER_TEXT As String = "Metrology Management System"

#End Region

#Region " Methods to update/retrieve values from MMS web.config file "

    ''' <summary>
    ''' Returns True only if the key is written. It returns False when the file is missing (logged
    ''' quietly) or when anything else fails (logged, and the user sees resource message 16210 with
    ''' the path). The connection string is read from the same file that is being updated, so that
    ''' file must contain it.
    ''' </summary>
    Public Function UpdateWebConfigForMMSViewDir(ByVal pstrNewValue As String, ByVal pstrWebPath As String) As Boolean

        Dim blnSuccess As Boolean = True
        Dim xmlDoc As XmlDocument
        Dim xmlNsManager As XmlNamespaceManager
        Dim xmlApplicationSettingsNode As XmlNode
        Dim xmlAppSettingList As XmlNodeList

        Try
            ' Throwing here sends a missing file to the first Catch, which logs without a popup. A
            ' site whose file service folder lacks web.config therefore does not interrupt the
            ' user.
            If File.Exists(pstrWebPath) = False Then
                Throw New FileNotFoundException()
            End If

            ' clsConnectionString parses the target config file itself. That database connection
            ' is what clsUpdateSiteProperties needs before OnUpdateAppSetting can write the key.
            Dim clsConnectionString As New clsConnectionString(pstrWebPath)
            Dim cSitePropUpdate As New clsUpdateSiteProperties(clsConnectionString.SPFConnectionString)

            cSitePropUpdate.OnUpdateAppSetting(pstrWebPath, MMSVIEWDIR_VIRDIR, pstrNewValue)

        Catch FNotfoundEx As FileNotFoundException
            'Log a warning message instead of displaying a popup to user
            SPFServerManager.modCommon.gobjDebugLog.LogError("UpdateWebConfigForMMSViewDir_modCommon_SPFServerManager", FNotfoundEx.Message)
            blnSuccess = False
        Catch ex As Exception
            SPFServerManager.modCommon.gobjDebugLog.LogError("UpdateWebConfigForMMSViewDir_modCommon_SPFServerManager", ex.Message)
            modHelp.SPFMsgBox(SvrMgrResources.GetStringWithParameters(16210, pstrWebPath))
            blnSuccess = False
        Finally
            xmlDoc = Nothing
            xmlAppSettingList = Nothing
            xmlApplicationSettingsNode = Nothing
            xmlNsManager = Nothing
        End Try

        Return blnSuccess
    End Function

    ''' <summary>
    ''' Pushes one MMSViewDir value to every site in the server manager XML. For each child of the
    ''' sites node it updates the config service's SPFAppServer.config and the file service
    ''' web.config, then does the same for SPF42FileService. Any exception ends the whole pass:
    ''' sites after the failing one are skipped and the error is only logged.
    ''' </summary>
    Public Sub UpdateMMSViewDirAllSites(ByVal pstrMMSViewDirPath As String)

        Try
            Dim xmlServerManagerDoc As New XmlDocument
            Dim xmlSitesNode As XmlNode
            Dim xmlNodeSiteName As XmlNode
            Dim xmlNodeFS As XmlNode
            Dim strConfigServicePath As String

            xmlServerManagerDoc.Load(SPFServerManager.modCommon.ServerManagerXML)

            ' If this node is absent, xmlSitesNode is Nothing and the For Each raises an
            ' exception. The outer Catch logs it and nothing is updated.
            xmlSitesNode = xmlServerManagerDoc.SelectSingleNode("/configuration/" & "application/" & "sites")

            For Each xmlSiteNode As XmlNode In xmlSitesNode.ChildNodes

                Dim strSiteName As String
                xmlNodeSiteName = xmlSiteNode.SelectSingleNode("Name")

                If Not xmlNodeSiteName Is Nothing Then
                    strSiteName = xmlNodeSiteName.InnerText

                    'update Config service
                    Dim xmlNodeConfigService As XmlNode = xmlSiteNode.SelectSingleNode("ConfigServiceSettings")
                    If Not xmlNodeConfigService Is Nothing Then
                        If xmlNodeConfigService.SelectSingleNode("ConfigServiceName") IsNot Nothing Then
                            strConfigServicePath = GetVirDirPath(xmlNodeConfigService.SelectSingleNode("ConfigServiceName").InnerText)
                            ' The path is only extended when GetVirDirPath found something. If it
                            ' returns "", File.Exists("") is False and this site's config service
                            ' is skipped silently. Otherwise a path P becomes
                            ' P\SPFSharedSettings\SPFAppServer.config.
                            If strConfigServicePath <> "" Then
                                strConfigServicePath = System.IO.Path.Combine(strConfigServicePath, "SPFSharedSettings", "SPFAppServer.config")
                            End If
                            If File.Exists(strConfigServicePath) Then
                                Dim clsConnectionString As New clsConnectionString(strConfigServicePath)
                                Dim cSitePropUpdate As New clsUpdateSiteProperties(clsConnectionString.SPFConnectionString)

                                cSitePropUpdate.OnUpdateAppSetting(strConfigServicePath, MMSVIEWDIR_VIRDIR, pstrMMSViewDirPath)

                            End If
                        End If
                    End If
                End If

                'update the web.config file of the file service for this web site
                xmlNodeFS = xmlSiteNode.SelectSingleNode("FSSettings/FSName")

                If Not xmlNodeFS Is Nothing Then
                    Dim strFSName As String = xmlNodeFS.InnerText
                    ' There is no existence check here. UpdateWebConfigForMMSViewDir itself logs a
                    ' missing web.config and returns False, and that result is not used.
                    UpdateWebConfigForMMSViewDir(pstrMMSViewDirPath, GetVirDirPath(strFSName) & "\web.config")
                End If
            Next

            ' This fixed file service name is handled once, after the loop, regardless of whether
            ' any listed site refers to it.
            If DoesVirWebDirExists("SPF42FileService") = True Then
                UpdateWebConfigForMMSViewDir(pstrMMSViewDirPath, GetVirDirPath("SPF42FileService") & "\web.config")
            End If

        Catch ex As Exception
            SPFServerManager.modCommon.gobjDebugLog.LogError("UpdateMMSViewDirAllSites_SPFSites", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes an arbitrary key/value pair into the SPFAppServer.config of every listed site that
    ''' has a Name and a config service whose shared settings file exists. File service web.config
    ''' files are not touched. As above, an exception stops the remaining sites and is only logged.
    ''' </summary>
    Public Sub UpdateMMSKeyValueForActiveSite(ByVal pstrMMSKey As String, ByVal pstrMMSKeyValue As String)


        Try
            Dim xmlServerManagerDoc As New XmlDocument()
            Dim xmlSitesNode As XmlNode
            Dim xmlNodeSiteName As XmlNode
            Dim strConfigServicePath As String

            xmlServerManagerDoc.Load(SPFServerManager.modCommon.ServerManagerXML)

            xmlSitesNode = xmlServerManagerDoc.SelectSingleNode("/configuration/" & "application/" & "sites")

            For Each xmlSiteNode As XmlNode In xmlSitesNode.ChildNodes

                Dim strSiteName As String
                xmlNodeSiteName = xmlSiteNode.SelectSingleNode("Name")

                If Not xmlNodeSiteName Is Nothing Then
                    strSiteName = xmlNodeSiteName.InnerText

                    'update Config service
                    Dim xmlNodeConfigService As XmlNode = xmlSiteNode.SelectSingleNode("ConfigServiceSettings")
                    If Not xmlNodeConfigService Is Nothing Then
                        If xmlNodeConfigService.SelectSingleNode("ConfigServiceName") IsNot Nothing Then

                            strConfigServicePath = GetVirDirPath(xmlNodeConfigService.SelectSingleNode("ConfigServiceName").InnerText)
                            If strConfigServicePath <> "" Then
                                strConfigServicePath = System.IO.Path.Combine(strConfigServicePath, "SPFSharedSettings", "SPFAppServer.config")
                            End If
                            If File.Exists(strConfigServicePath) Then
                                Dim clsConnectionString As New clsConnectionString(strConfigServicePath)
                                Dim cSitePropUpdate As New clsUpdateSiteProperties(clsConnectionString.SPFConnectionString)

                                cSitePropUpdate.OnUpdateAppSetting(strConfigServicePath, pstrMMSKey, pstrMMSKeyValue)
                            End If
                        End If
                    End If

                End If
            Next


        Catch ex As Exception
            SPFServerManager.modCommon.gobjDebugLog.LogError("UpdateMMSKeyValueForActiveSite", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Argument checks run before the Try, so empty arguments raise to the caller instead of
    ''' returning False. The IIS entry is always placed under "Default Web Site". It returns True
    ''' even when IIS7 is not detected, in which case only the folder is created.
    ''' </summary>
    Public Function CreateMMSViewDirVirtualDir(ByVal pstrWebSite As String, ByVal pstrAppName As String, ByVal pstrFullPath As String, Optional ByVal pblnEnable32BitAppOnWin64 As Boolean = True) As Boolean

        If String.IsNullOrEmpty(pstrWebSite) Then
            Throw New ArgumentNullException("pstrWebSite can't be empty")
        End If

        If String.IsNullOrEmpty(pstrAppName) Then
            Throw New ArgumentNullException("pstrAppName can't be empty")
        End If

        If String.IsNullOrEmpty(pstrFullPath) Then
            Throw New ArgumentNullException("pstrFullPath can't be empty")
        End If

        Dim blnFSCreated As Boolean = False
        Dim blnSuccess As Boolean = True

        Try
            ' blnFSCreated records that this call made the folder. The rollback in the Catch then
            ' removes only a folder it created, never one that already existed.
            If System.IO.Directory.Exists(pstrFullPath) = False Then
                System.IO.Directory.CreateDirectory(pstrFullPath)
                blnFSCreated = True 'set filebase folder is created flag to true
            End If

            ' When IIS7 is not detected, only a message box is shown. The folder stays and the
            ' function still reports success.
            If IsInstalled(InternetInformationServicesVersion.IIS7) = False Then
                'if IIS7 is not installed, display a warning message to the user
                MsgBox("IIS7 is not installed, MMSViewDir Virtual Directory will not be created")
            Else
                ' Looks up the virtual directory under the root application "/". For example,
                ' pstrAppName "MMSViewDir" is looked up as "/MMSViewDir". An existing entry is
                ' repointed to the new folder instead of being added twice, so repeating the call
                ' is harmless.
                Using iisManager As ServerManager = New ServerManager()

                    'get a reference to the application
                    Dim application As Application = iisManager.Sites("Default Web Site").Applications("/")

                    'get a reference to the virtual directory
                    Dim virDir As VirtualDirectory = application.VirtualDirectories("/" & pstrAppName)

                    'if virDir is nothing add a new virtual directory.
                    If virDir Is Nothing Then
                        'add a new virtual directory
                        virDir = application.VirtualDirectories.Add("/" & pstrAppName, pstrFullPath)
                    Else
                        'if the virtual directory already exists, just update the physicalPath to the newly supplied value
                        virDir.PhysicalPath = pstrFullPath
                    End If

                    ' Committing first saves the new virtual directory. AddDefaultMimeTypes runs
                    ' after the commit, and AddMimeType opens a separate ServerManager that reads
                    ' the saved configuration.
                    iisManager.CommitChanges()

                    AddDefaultMimeTypes(pstrAppName)
                End Using
            End If

        Catch ex As Exception
            Tracing.Error(TracingTypes.Compatibility, ex)


            SPFServerManager.modCommon.gobjDebugLog.LogError("CreateVirtualDir_modIISMethods_SPFServerManager", ex.Message)

            blnSuccess = False

            'clean up the newly created virtual directory if an error occured
            If blnFSCreated = True Then
                ' Directory.Delete without the recursive flag throws if the folder is not empty.
                ' Such an exception would leave this Catch and reach the caller.
                System.IO.Directory.Delete(pstrFullPath)
            End If
        Finally
        End Try

        Return blnSuccess

    End Function


    ''' <summary>
    ''' Sets the physical path either on a virtual directory of that name under the root application
    ''' or, failing that, on the root virtual directory of an application with that name. It returns
    ''' False when neither exists or when IIS throws, and CommitChanges still runs in the not-found
    ''' case.
    ''' </summary>
    Public Function SetMMSViewDirVirDirPath(ByVal pstrVirName As String, ByVal pstrPath As String) As Boolean

        Dim blnSuccess As Boolean = True
        Dim objDirectory As DirectoryEntry

        If String.IsNullOrEmpty(pstrVirName) Then
            Throw New ArgumentNullException("pstrVirName can't be empty")
        End If

        If String.IsNullOrEmpty(pstrPath) Then
            Throw New ArgumentNullException("pstrPath can't be empty")
        End If

        Try

            Using iisManager As ServerManager = New ServerManager()

                'get a reference to the virtual directory
                Dim virDir As VirtualDirectory = iisManager.Sites("Default Web Site").Applications("/").VirtualDirectories("/" & pstrVirName)

                If Not virDir Is Nothing Then
                    virDir.PhysicalPath = pstrPath
                Else
                    'MMS is an application not a virtual dir
                    Dim app As Application = iisManager.Sites("Default Web Site").Applications("/" & pstrVirName)
                    If Not app Is Nothing Then
                        app.VirtualDirectories("/").PhysicalPath = pstrPath
                    Else
                        Tracing.Warning(TracingTypes.Compatibility, "The MMSViewDir is not found as either an application or virtual directory, cannot set physical path")
                        blnSuccess = False
                    End If

                End If

                iisManager.CommitChanges()
            End Using

        Catch ex As Exception
            Tracing.Error(TracingTypes.Compatibility, ex)
            Tracing.Info(TracingTypes.Compatibility, "Deleting virtual directory '" & pstrVirName & "' because it is corrupted and recreating it")
            SPFServerManager.modCommon.gobjDebugLog.LogError("SetMMSViewDirVirDirPath", ex.Message)
            blnSuccess = False
        Finally
            objDirectory = Nothing
        End Try

        Return blnSuccess

    End Function

    ''' <summary>
    ''' Returns True if the name exists as either a root-level virtual directory or an application.
    ''' There is no Try here, so IIS errors reach the caller, unlike in the neighbouring methods.
    ''' </summary>
    Public Function DoesMMSViewVirDirExists(ByVal pstrMMSViewDirVirName As String) As Boolean

        If String.IsNullOrEmpty(pstrMMSViewDirVirName) Then
            Throw New ArgumentNullException("pstrVirName can't be empty")
        End If

        Dim blnFound As Boolean = False

        Using iisManager As ServerManager = New ServerManager()

            'get a reference to the application
            Dim virDir As VirtualDirectory = iisManager.Sites("Default Web Site").Applications("/").VirtualDirectories("/" & pstrMMSViewDirVirName)

            If Not virDir Is Nothing Then
                blnFound = True
                Tracing.Info(TracingTypes.Compatibility, "The MMSViewDir is set as a virtual directory")
                'VIRTUAL DIR CASE
            Else
                'MAKE SURE ITS NOT APPLICATION 
                Dim app As Application = iisManager.Sites("Default Web Site").Applications("/" & pstrMMSViewDirVirName)
                If Not app Is Nothing Then
                    blnFound = True
                    Tracing.Info(TracingTypes.Compatibility, "The ViewDir is set as an application")
                End If
            End If

        End Using

        Return blnFound

    End Function

    ''' <summary>
    ''' Returns the physical path of the virtual directory or application, or "" when neither is
    ''' found or an error occurs. Callers must treat "" as "not found".
    ''' </summary>
    Public Function GetMMSViewDirVirDirPath(ByVal pstrMMSViewVirName As String) As String

        Dim objDirectory As DirectoryEntry

        If String.IsNullOrEmpty(pstrMMSViewVirName) Then
            Throw New ArgumentNullException("pstrVirName can't be empty")
        End If

        Dim strVirDirPath As String = ""

        Try

            Using iisManager As ServerManager = New ServerManager()

                Dim virDir As VirtualDirectory = Nothing
                ' A failing virtual directory lookup is swallowed on purpose, so that the
                ' application lookup below is still tried.
                Try
                    virDir = iisManager.Sites("Default Web Site").Applications("/").VirtualDirectories("/" & pstrMMSViewVirName)
                Catch exDir As Exception
                End Try

                If Not virDir Is Nothing Then
                    strVirDirPath = virDir.PhysicalPath()
                Else
                    'try application
                    Dim app As Application = iisManager.Sites("Default Web Site").Applications("/" & pstrMMSViewVirName)
                    If Not app Is Nothing Then
                        strVirDirPath = app.VirtualDirectories("/").PhysicalPath()
                    Else
                        Tracing.Warning(TracingTypes.Compatibility, "The MMSViewDir is not found as either an application or virtual directory, cannot retrieve physical path")
                    End If
                End If

            End Using

        Catch ex As Exception
            Tracing.Error(TracingTypes.Compatibility, ex)

            SPFServerManager.modCommon.gobjDebugLog.LogError("GetMMSViewDirVirDirPath", ex.Message)
        Finally
            objDirectory = Nothing
        End Try

        Return strVirDirPath

    End Function

    ''' <summary>
    ''' Each child of pxmlNodemimeMap must carry fileExtension and mimeType attributes. A missing
    ''' attribute makes GetNamedItem return Nothing, and the resulting exception yields False.
    ''' Processing stops at the first failure, but types added before it stay, because AddMimeType
    ''' commits each one separately.
    ''' </summary>
    Public Function AddMMSMimeTypes(ByVal pxmlNodemimeMap As XmlElement, ByVal pstrVirDirName As String) As Boolean

        If String.IsNullOrEmpty(pstrVirDirName) Then
            Throw New ArgumentNullException("pstrVirDirName can't be empty")
        End If

        Dim blnSuccess As Boolean = True

        Try

            For Each xmlChildNode As XmlNode In pxmlNodemimeMap.ChildNodes
                Dim strFileExtension As String = xmlChildNode.Attributes.GetNamedItem("fileExtension").Value
                Dim strMimeTpe As String = xmlChildNode.Attributes.GetNamedItem("mimeType").Value
                If modCommon.AddMimeType(strFileExtension, strMimeTpe, pstrVirDirName) = False Then
                    blnSuccess = False
                    Exit For
                End If
            Next

        Catch ex As Exception
            blnSuccess = False
            SPFServerManager.modCommon.gobjDebugLog.LogError("AddMMSMimeTypes", ex.Message)
            Tracing.Error(TracingTypes.Compatibility, ex)
        End Try

        Return blnSuccess

    End Function


#End Region

#Region "Backup the web.config file"

    ''' <summary>
    ''' Chooses the staticContent collection to edit. "SPFViewDir" and MMSViewDir (compared
    ''' case-insensitively, so "mmsviewdir" matches) are addressed by configuration path, and any
    ''' other name by the application of that name. The extension is added only if it is not already
    ''' listed, and an existing entry keeps its old MIME type.
    ''' </summary>
    Private Function AddMimeType(ByVal pstrExtension As String, ByVal pstrMimeType As String, ByVal pstrVirDirName As String) As Boolean

        If String.IsNullOrEmpty(pstrExtension) Then
            Throw New ArgumentNullException("pstrExtension can't be empty")
        End If

        If String.IsNullOrEmpty(pstrMimeType) Then
            Throw New ArgumentNullException("pstrMimeType can't be empty")
        End If

        If String.IsNullOrEmpty(pstrVirDirName) Then
            Throw New ArgumentNullException("pstrVirDirName can't be empty")
        End If

        Dim blnSuccess As Boolean = True

        Try

            Dim newMimeType As Boolean = True

            Using iisManager As ServerManager = New ServerManager()

                Dim config As Configuration
                Dim collection As ConfigurationElementCollection = Nothing

                If String.Equals(pstrVirDirName, "SPFViewDir", StringComparison.InvariantCultureIgnoreCase) Then
                    'get the staticContent section for the SPFViewDir web site
                    config = iisManager.GetWebConfiguration("Default Web Site/SPFViewDir")
                    collection = config.GetSection("system.webServer/staticContent").GetCollection()
                ElseIf String.Equals(pstrVirDirName, MMSVIEWDIR_VIRDIR, StringComparison.InvariantCultureIgnoreCase) Then
                    'get the staticContent section for the MMSViewDir web site
                    config = iisManager.GetWebConfiguration("Default Web Site/MMSViewDir")
                    collection = config.GetSection("system.webServer/staticContent").GetCollection()
                Else
                    ' If no such application exists, collection stays Nothing. The For Each below
                    ' then throws, and the Catch turns that into False.
                    Dim app As Application = iisManager.Sites("Default Web Site").Applications("/" & pstrVirDirName)
                    If Not app Is Nothing Then
                        config = app.GetWebConfiguration()
                        collection = config.GetSection("system.webServer/staticContent").GetCollection()
                    End If
                End If

                For Each mimeElement As ConfigurationElement In collection
                    ' The match ignores case, so an existing ".PDF" entry blocks adding ".pdf".
                    ' The loop keeps scanning after a match, which does not change the outcome.
                    If String.Equals(mimeElement("fileExtension").ToString(), pstrExtension, StringComparison.InvariantCultureIgnoreCase) Then
                        newMimeType = False
                    End If
                Next

                If newMimeType = True Then
                    Dim mimeType As ConfigurationElement = collection.CreateElement()
                    mimeType("fileExtension") = pstrExtension
                    mimeType("mimeType") = pstrMimeType
                    collection.Add(mimeType)
                    ' The commit happens only when something was added, so calling again with
                    ' known extensions writes nothing.
                    iisManager.CommitChanges()
                End If

            End Using

        Catch ex As Exception
            blnSuccess = False
            SPFServerManager.modCommon.gobjDebugLog.LogError("AddMimeType_modIISMethods_SPFServerManager", ex.Message)
            Tracing.Error(TracingTypes.Compatibility, ex)
        End Try

        Return blnSuccess


    End Function

    ''' <summary>
    ''' Uses the default suffix ".backup". For example, C:\site\web.config is copied to
    ''' C:\site\web.config.backup.
    ''' </summary>
    Public Sub BackupConfigFile(ByVal pstrFileFullPath As String)
        BackupConfigFile(pstrFileFullPath, ".backup")
    End Sub

    Public Sub BackupConfigFile(ByVal pstrFileFullPath As String, ByVal pstrExtension As String)
        ' A missing source file is ignored silently. The copy overwrites any earlier backup with
        ' the same name, and exceptions from File.Copy reach the caller.
        If File.Exists(pstrFileFullPath) = False Then Exit Sub
        Dim ofile As New FileInfo(pstrFileFullPath)
        Dim backupFilePath As String = System.IO.Path.Combine(ofile.DirectoryName, ofile.Name & pstrExtension)
        File.Copy(pstrFileFullPath, backupFilePath, True)
    End Sub



#End Region

End Module
