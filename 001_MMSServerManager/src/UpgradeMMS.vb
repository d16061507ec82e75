' Upgrades an existing server installation so that every configured site, and several shared
' virtual directories, support MMS. ExecuteAPI loads MMSServerManagerSettings.xml from the Server
' Manager install folder and the server manager XML. It passes each site node to
' UpgradeSPFSiteForMMS, which calls the app server, cache service, config service and file service
' upgrades in turn, each reading its own section of the settings document. Every file edit follows
' the same pattern: load the XML, add only what is missing, and call BackupConfigFile and save
' only if something changed. Because of this, running the upgrade again adds nothing twice.
Imports SPFServerManager
Imports SPFServerManager.modCommon
Imports SPFServerManager.modSvrMgrIISMethods

''' <summary>
''' ExecuteAPI is the override that carries out the upgrade; the constructor only hands the main
''' form to the base class.
''' </summary>
Public Class UpgradeMMS : Inherits SPFServerManager.SvrMgrAPI
    Public Sub New(ByRef robjMain As MainFormBase)
        MyBase.New(robjMain)
    End Sub
    ''' <summary>
    ''' The inner Try turns any failure into a debug-log entry and a message box, so no exception
    ''' leaves this method. The outer Finally closes the status form and resets the cursor on both
    ''' paths. Files saved before a failure stay changed, and sites after the failing one are not
    ''' processed.
    ''' </summary>
    Protected Overrides Sub ExecuteAPI()
        Dim blnReturn As Boolean = True
        Dim objFormStatus As SPFServerManager.frmStatus = Nothing
        Dim domXML As System.Xml.XmlDocument

        Try

            Dim strConfigFileName As String
            Dim strMMSViewDirPath As String
            Dim domMMSServerManagerSettings As System.Xml.XmlDocument

            Try
                ' This precondition is checked before the status form exists, so a missing active
                ' site goes straight to the Catch with objFormStatus still Nothing.
                If DoesActiveSiteExist = False Then
                    Throw New Exception("No active SPF site has found. Please make sure SPF site has been created and is active for this update.")
                End If

                Tracing.Info(TracingTypes.TRACE_INFO, "Updating server for MMS. Please wait...")
                ' Show followed by Refresh makes the form paint before the long blocking work
                ' starts on the UI thread; without Refresh it could appear blank until the upgrade
                ' ends.
                objFormStatus = New SPFServerManager.frmStatus("Updating server for MMS. Please wait...")
                objFormStatus.Show()
                objFormStatus.Refresh()

                MainForm.Cursor = Cursors.WaitCursor

                'STEP 1: LOAD UP THE MMSServerManagerSettings.xml created by MMS installer
                strConfigFileName = IO.Path.Combine(SPFSrvMgrInstallDir, "MMSServerManagerSettings.xml")
                ' Every module, specialization value and mime type added later comes from this
                ' file, so the whole upgrade stops here if it is absent.
                If (Not IO.File.Exists(strConfigFileName)) Then
                    Throw New Exception("Can't find MMSServerManagerSettings.xml file in folder " & SPFSrvMgrInstallDir & ".")
                End If
                Tracing.Info(TracingTypes.TRACE_INFO, "Loading file " & strConfigFileName)
                domMMSServerManagerSettings = New System.Xml.XmlDocument
                domMMSServerManagerSettings.Load(strConfigFileName)

                'STEP 2: UPGRADE EACH SPF SITE
                domXML = New System.Xml.XmlDocument()
                ' The MMSViewDir path is resolved once and handed to each site's file service
                ' upgrade, where it is the parent of the per-site picture folders.
                strMMSViewDirPath = GetMMSViewDirVirDirPath("MMSViewDir")
                Tracing.Info(TracingTypes.TRACE_INFO, "MMSViewDir " & strMMSViewDirPath)
                ' The same in-memory document serves two purposes: it supplies the site list, and
                ' it receives new mime types in step 3a before being saved.
                domXML.Load(SPFServerManager.modCommon.ServerManagerXML)

                ' If the sites element is missing, nodeSPFSites is Nothing and the loop throws;
                ' the Catch then shows the error. Child nodes without a Name element are skipped
                ' inside UpgradeSPFSiteForMMS.
                Dim nodeSPFSites As System.Xml.XmlNode = domXML.SelectSingleNode("/configuration/application/sites")
                Dim nodeXMLSite As System.Xml.XmlNode
                For Each nodeXMLSite In nodeSPFSites.ChildNodes
                    UpgradeSPFSiteForMMS(nodeXMLSite, domMMSServerManagerSettings, strMMSViewDirPath)
                Next

                'STEP 3: UPGRADING STATICCONTENT
                Dim elementStaticContent As System.Xml.XmlElement = domMMSServerManagerSettings.SelectSingleNode("MMSServerManagerSettings/staticContent")
                'STEP 3a: FIRST UPDATING SERVERMANAGER.XML
                If UpgradeServerManagerWithMimeTypes(elementStaticContent, domXML) = True Then
                    BackupConfigFile(ServerManagerXML)
                    domXML.Save(ServerManagerXML)
                    Tracing.Info(TracingTypes.TRACE_INFO, "updated new mime types for " & ServerManagerXML)
                End If

                'STEP 3b: update MMSViewDir
                AddMMSMimeTypes(elementStaticContent, "MMSViewDir") ' "MMSViewDir" is not a site. it is to store mms files
                Tracing.Info(TracingTypes.TRACE_INFO, "update mime types for MMSViewDir")

                'STEP 3c: update SPFViewDir
                AddMMSMimeTypes(elementStaticContent, "SPFViewDir") ' All sites use SPFViewDir virtual directory
                Tracing.Info(TracingTypes.TRACE_INFO, "update mime types for SPFViewDir")

                'STEP 3d: update SPF42FileService
                AddMMSMimeTypes(elementStaticContent, "SPF42FileService")
                Tracing.Info(TracingTypes.TRACE_INFO, "update mime types for SPF42FileService")
            Catch ex As Exception
                ' The log entry is tagged with a fixed name. The user sees resource string 16013
                ' with the exception text filled in.
                gobjDebugLog.LogError("UpgradeMMS_ExecuteAPI_SPFSites", ex.Message)
                SPFMsgBox(SvrMgrResources.GetStringWithParameters(16013, ex.Message), MsgBoxStyle.Information)
                blnReturn = False
            End Try

        Finally
            ' The status form is Nothing when the failure happened before it was created, for
            ' example when there is no active site, hence the check.
            If objFormStatus IsNot Nothing Then objFormStatus.Close()

            MainForm.Cursor = Cursors.Default

        End Try
    End Sub
    ''' <summary>
    ''' Upgrades one site node in a fixed order: app server, cache service mime types, config
    ''' service, then file service. A node without a Name child is skipped silently. The three
    ''' settings sections are re-read from the settings document on each call.
    ''' </summary>
    Private Sub UpgradeSPFSiteForMMS(ByVal pnodeXMLSite As System.Xml.XmlNode, ByVal pdomMMSServerManagerSettings As System.Xml.XmlDocument, ByVal pstrMMSViewDirPath As String)
        ' STEP 1: Get the current XML node
        Dim nodeMMSModules As System.Xml.XmlElement
        Dim elementSpecializationValues As System.Xml.XmlElement
        Dim elementStaticContent As System.Xml.XmlElement
        Dim nodeName As System.Xml.XmlNode = pnodeXMLSite.SelectSingleNode("Name")

        'STEP 2: IF THERE IS SPF SITE, UPDATE APP SERVER, CACHE SERVICE, CONFIGURATION SERVICE AND FILE SERVICE FOR MMS
        If nodeName Is Nothing Then
            'We no longer have an SPF site....do nothing and keep going
        Else
            Tracing.Info(TracingTypes.TRACE_INFO, "Updating SPF Site " & nodeName.InnerText)

            ' Get the MMS settings used in several component upgrades
            nodeMMSModules = pdomMMSServerManagerSettings.SelectSingleNode("MMSServerManagerSettings/modules")
            elementSpecializationValues = pdomMMSServerManagerSettings.SelectSingleNode("MMSServerManagerSettings/SpecializationValues")
            elementStaticContent = pdomMMSServerManagerSettings.SelectSingleNode("MMSServerManagerSettings/staticContent")

            ' This receives the site node itself, because it needs both Name and VirDirName from
            ' it.
            UpgradeSPFAppServerForMMS(pnodeXMLSite, nodeMMSModules, elementStaticContent)

            ' The cache service only gets mime types; no files are copied and no settings are
            ' edited for it. It is skipped when CacheServiceName is absent.
            Dim nodeCacheService As System.Xml.XmlNode = pnodeXMLSite.SelectSingleNode("CacheServiceSettings/CacheServiceName")
            If Not nodeCacheService Is Nothing Then
                AddMMSMimeTypes(elementStaticContent, nodeCacheService.InnerText)
            End If

            ' 3.3 update SPFConfigService
            UpgradeConfigSvcForMMS(pnodeXMLSite, elementStaticContent, elementSpecializationValues)

            ' 3.4 update SPFFileService
            UpgradeFileServiceForMMS(pnodeXMLSite, elementStaticContent, pstrMMSViewDirPath)

        End If
    End Sub
    ''' <summary>
    ''' strSiteName starts as the Name text but is replaced by VirDirName when that element exists,
    ''' and the final value is what step 5 applies mime types to. For example, Name "Plant" with
    ''' VirDirName "PlantWeb" sends "PlantWeb" to AddMMSMimeTypes. Without VirDirName, the physical
    ''' path stays "", the binary copy is skipped, and the later file paths reduce to bare file
    ''' names.
    ''' </summary>
    Private Sub UpgradeSPFAppServerForMMS(ByVal pnodeXMLSite As System.Xml.XmlNode, ByVal pxmlNodeMMSModules As System.Xml.XmlElement, ByVal pxmlNodeMMSmimeMap As System.Xml.XmlElement)
        ' read input "Site Name" from XMLSite
        ' 1. Get VirDirName from XMLSite, Get physical path appServer based on VirDirName
        ' 2. Copy all modules to path\bin
        ' 3. Add missing server modules to Settings.xml
        ' 4. Get all mime types from static content and add them
        ' 5. Turn on custom tracing
        ' output: N/A

        ' STEP 0: Get site name from pXMLSite
        Dim nodeSiteName As System.Xml.XmlNode = pnodeXMLSite.SelectSingleNode("Name")
        ' UpgradeSPFSiteForMMS calls this method only after confirming a Name element exists, so
        ' InnerText here has a node to read.
        Dim strSiteName As String = nodeSiteName.InnerText
        Tracing.Info(TracingTypes.TRACE_INFO, "Upgrading site " & strSiteName)

        ' STEP 1: Get virdirName of IIS site in XMLSite
        ' STEP 2: Get physical path of IIS site
        Dim strPhysicalPathSite As String = ""
        If Not pnodeXMLSite.SelectSingleNode("VirDirName") Is Nothing Then
            strSiteName = pnodeXMLSite.SelectSingleNode("VirDirName").InnerText
            strPhysicalPathSite = GetVirDirPath(strSiteName)
        End If

        ' STEP 3: Copy dll to bin
        If strPhysicalPathSite <> "" Then
            ' Each of the three DLLs is copied only if it exists under the install Server\Bin
            ' folder. The True argument overwrites any copy already in the site's Bin; a missing
            ' source file is skipped without notice.
            If IO.File.Exists(IO.Path.Combine(SPFInstallDir, "Server", "Bin", "MMSServerModule.dll")) Then IO.File.Copy(IO.Path.Combine(SPFInstallDir, "Server", "Bin", "MMSServerModule.dll"), IO.Path.Combine(strPhysicalPathSite, "Bin", "MMSServerModule.dll"), True)
            If IO.File.Exists(IO.Path.Combine(SPFInstallDir, "Server", "Bin", "TCIntServerModule.dll")) Then IO.File.Copy(IO.Path.Combine(SPFInstallDir, "Server", "Bin", "TCIntServerModule.dll"), IO.Path.Combine(strPhysicalPathSite, "Bin", "TCIntServerModule.dll"), True)
            If IO.File.Exists(IO.Path.Combine(SPFInstallDir, "Server", "Bin", "ClmSPFServer.dll")) Then IO.File.Copy(IO.Path.Combine(SPFInstallDir, "Server", "Bin", "ClmSPFServer.dll"), IO.Path.Combine(strPhysicalPathSite, "Bin", "ClmSPFServer.dll"), True)

            Tracing.Info(TracingTypes.TRACE_INFO, "Copied server binaries to site path\bin " & strPhysicalPathSite)
        End If

        ' STEP 4: BACKUP AND UPDATE SETTINGS.XML OF THE SPF SITE
        Dim strSettingsXMLFilePath As String = IO.Path.Combine(strPhysicalPathSite, "Settings.xml")
        ' Add server modules to Settings.xml
        If IO.File.Exists(strSettingsXMLFilePath) Then
            ' When VirDirName was absent, strSettingsXMLFilePath is just "Settings.xml", which
            ' resolves against the process's current directory.
            Dim domXMLSettings As New System.Xml.XmlDocument
            domXMLSettings.Load(strSettingsXMLFilePath)
            Dim nodeModule As System.Xml.XmlNode
            Dim blnSettingsUpgraded As Boolean
            Dim nodeModuleName As System.Xml.XmlNode
            Dim strModuleName As String
            Dim nodeModuleImported As System.Xml.XmlNode

            blnSettingsUpgraded = False
            If Not pxmlNodeMMSModules Is Nothing Then
                ' Modules are matched by their name attribute. A module is added only when
                ' Settings.xml has no module with that name, so an existing entry is never
                ' replaced even if its contents differ. The module is appended into domXMLSettings
                ' right away, so a second module with the same name in the settings file is found
                ' by the next lookup and skipped.
                For Each nodeModule In pxmlNodeMMSModules.ChildNodes
                    nodeModuleName = nodeModule.Attributes.GetNamedItem("name")
                    strModuleName = nodeModuleName.InnerText
                    If domXMLSettings.SelectSingleNode("configuration/server/modules/module" & "[@name = '" & strModuleName & "']") Is Nothing Then
                        ' ImportNode with deep=True is required because the module node belongs to
                        ' the settings document. Appending a node owned by another XmlDocument
                        ' raises an exception.
                        nodeModuleImported = domXMLSettings.ImportNode(nodeModule, True)
                        domXMLSettings.SelectSingleNode("configuration/server/modules").AppendChild(nodeModuleImported)
                        blnSettingsUpgraded = True
                    End If
                Next
                ' The backup and save happen only if at least one module was appended, so an
                ' already upgraded site's Settings.xml is left untouched.
                If blnSettingsUpgraded = True Then
                    BackupConfigFile(strSettingsXMLFilePath)
                    domXMLSettings.Save(strSettingsXMLFilePath)
                    Tracing.Info(TracingTypes.TRACE_INFO, "updated Settings.xml in " & strPhysicalPathSite)
                End If
            End If
        End If

        ' STEP 5: UPDATE EACH SITE MIME TYPE
        '5.1 ADD ALL peStaticContentMIMETypes NEED FOR MMS
        AddMMSMimeTypes(pxmlNodeMMSmimeMap, strSiteName)
        Tracing.Info(TracingTypes.TRACE_INFO, "updated mime type for site " & strSiteName)

        ' STEP 6: UPDATE EACH SITE TRACING SETTINGS
        ' TURN ON CUSTOM SWITCH FOR CUSTOM TRACECODE
        Dim strTraceSetting As String = IO.Path.Combine(strPhysicalPathSite, "tracesettings.config")
        If IO.File.Exists(strTraceSetting) Then
            Dim domTraceSetting As New System.Xml.XmlDocument
            Dim blnTraceTurnedOn As Boolean
            Dim nodeCustomTraceCodes As System.Xml.XmlNode

            domTraceSetting.Load(strTraceSetting)
            nodeCustomTraceCodes = domTraceSetting.SelectSingleNode("loggingConfiguration/categorySources/add[@name = 'Custom']")
            If Not nodeCustomTraceCodes Is Nothing Then
                ' Only a switchValue of exactly "Error" (case-sensitive) is changed, to
                ' "Warning,Error". Values such as "Off" or an existing "Warning,Error" are left as
                ' they are, which is what keeps a second run from changing anything.
                If Not nodeCustomTraceCodes.Attributes.GetNamedItem("switchValue") Is Nothing _
                    AndAlso nodeCustomTraceCodes.Attributes.GetNamedItem("switchValue").InnerText = "Error" Then blnTraceTurnedOn = True Else blnTraceTurnedOn = False
                If blnTraceTurnedOn = True Then
                    nodeCustomTraceCodes.Attributes.GetNamedItem("switchValue").InnerText = "Warning,Error"
                    BackupConfigFile(strTraceSetting)
                    domTraceSetting.Save(strTraceSetting)
                    Tracing.Info(TracingTypes.TRACE_INFO, "turned on custom tracing in " & strTraceSetting)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Skipped when the site has no ConfigServiceName or its virtual directory path resolves to "".
    ''' Otherwise it edits two files under SPFSharedSettings and applies mime types to the config
    ''' service's virtual directory in between.
    ''' </summary>
    Private Sub UpgradeConfigSvcForMMS(ByVal pnodeXMLSite As System.Xml.XmlNode, ByVal pxmlNodeMMSmimeMap As System.Xml.XmlElement, ByVal pxmlNodeSpecializationValues As System.Xml.XmlElement)
        ' STEP 0: ADD SPECIALIZATION VALUES
        ' STEP 1: ADD CONFIGSERVICE MIME TYPES,
        ' update CaseInsensitiveOracle
        Tracing.Info(TracingTypes.TRACE_INFO, "Upgrading configuration service file for MMS.")
        Dim nodeName As System.Xml.XmlNode = pnodeXMLSite.SelectSingleNode("ConfigServiceSettings/ConfigServiceName")
        If Not nodeName Is Nothing Then
            ' STEP 1: GET PHYSICAL PATH OF CONFIG SERVICE
            Dim strVirDirName As String = nodeName.InnerText
            ' An empty path from GetVirDirPath skips every step below, including the mime types.
            Dim strPhysicalPathConfig As String = GetVirDirPath(strVirDirName)
            If strPhysicalPathConfig <> "" Then

                'STEP 2: ADD SPECIALIZATION VALUES
                Dim strSpecializaitonValuesFilePath As String = IO.Path.Combine(strPhysicalPathConfig, "SPFSharedSettings", "SpecializationValues.xml")
                If IO.File.Exists(strSpecializaitonValuesFilePath) Then
                    Dim domXMLSpecializationSettings As New System.Xml.XmlDocument()
                    Dim blnSettingsUpgraded As Boolean
                    Dim nodeSpecializationModule As System.Xml.XmlElement
                    Dim nodeSpecializationModuleAttributeName As System.Xml.XmlNode
                    Dim strSpecializationModuleAttributeName As String
                    Dim nodeSpecializationModuleImported As System.Xml.XmlNode

                    domXMLSpecializationSettings.Load(strSpecializaitonValuesFilePath)
                    blnSettingsUpgraded = False
                    ' 1. check node with specialization values
                    If Not pxmlNodeSpecializationValues Is Nothing Then
                        ' 2. add each specialization value that is missing in SpecializationValues.xml
                        For Each nodeSpecializationModule In pxmlNodeSpecializationValues.ChildNodes
                            ' SpecializationValue entries are keyed by their interface attribute,
                            ' in the same way modules are keyed by name in the app server upgrade.
                            nodeSpecializationModuleAttributeName = CType(nodeSpecializationModule, System.Xml.XmlElement).Attributes.GetNamedItem("interface")
                            strSpecializationModuleAttributeName = nodeSpecializationModuleAttributeName.Value
                            ' A missing interface is imported and appended to the
                            ' SpecializationValues root. Existing entries with the same interface
                            ' are kept unchanged, and duplicates within the settings file collapse
                            ' to the first one.
                            If domXMLSpecializationSettings.SelectSingleNode("SpecializationValues/SpecializationValue" & "[@interface = '" & strSpecializationModuleAttributeName & "']") Is Nothing Then
                                nodeSpecializationModuleImported = domXMLSpecializationSettings.ImportNode(nodeSpecializationModule, True)
                                domXMLSpecializationSettings.SelectSingleNode("SpecializationValues").AppendChild(nodeSpecializationModuleImported)
                                blnSettingsUpgraded = True
                            End If
                        Next
                        If blnSettingsUpgraded = True Then
                            BackupConfigFile(strSpecializaitonValuesFilePath)
                            domXMLSpecializationSettings.Save(strSpecializaitonValuesFilePath)
                        End If
                        ' This trace line is written whenever the settings file has a
                        ' SpecializationValues section, even if nothing was added.
                        Tracing.Info(TracingTypes.TRACE_INFO, "Added specialization values in file " & strSpecializaitonValuesFilePath)
                    End If
                End If

                ' STEP 3: ADD ALL peStaticContentMIMETypes NEED FOR MMS
                AddMMSMimeTypes(pxmlNodeMMSmimeMap, nodeName.InnerText)
                Tracing.Info(TracingTypes.TRACE_INFO, "Updated mime types for " & nodeName.InnerText)

                ' STEP 4: UPDATE APP SERVER SETTINGS FOR THE SITE
                Dim strTraceSettingsFilePath As String = IO.Path.Combine(strPhysicalPathConfig, "SPFSharedSettings", "SPFAppServer.config")
                If IO.File.Exists(strTraceSettingsFilePath) Then
                    Dim domTraceSettings As New System.Xml.XmlDocument
                    Dim nodeConfigSvcSetting As System.Xml.XmlNode
                    Dim nodeOracleSpecialDMO As System.Xml.XmlNode
                    Dim nodeMMSViewDirHostIP As System.Xml.XmlNode
                    Dim blnTurnOnCaseSensitiveDMOForORL As Boolean

                    ' 4.1: LOAD AND TURN ON CASE INSENSITIVE ORACLE FOR MMS
                    domTraceSettings.Load(strTraceSettingsFilePath)
                    nodeConfigSvcSetting = domTraceSettings.SelectSingleNode("/configuration/appSettings/add[@key = 'CaseInsensitiveOracle']")
                    If Not nodeConfigSvcSetting Is Nothing Then
                        If Not nodeConfigSvcSetting.Attributes.GetNamedItem("value") Is Nothing Then
                            ' ToUpper makes "false", "False" and "FALSE" all match. Only that
                            ' value is flipped to "True"; an empty value or "True" is left alone.
                            ' The file is saved immediately after the flip, separately from the
                            ' MMSViewDir step below.
                            blnTurnOnCaseSensitiveDMOForORL = nodeConfigSvcSetting.Attributes.GetNamedItem("value").Value.ToUpper() = "FALSE"
                            If blnTurnOnCaseSensitiveDMOForORL = True Then
                                nodeConfigSvcSetting.Attributes.GetNamedItem("value").Value = "True"
                                BackupConfigFile(strTraceSettingsFilePath)
                                domTraceSettings.Save(strTraceSettingsFilePath)
                                Tracing.Info(TracingTypes.TRACE_INFO, "Updated CaseInsensitiveOracle to True in " & strTraceSettingsFilePath)
                            End If
                        End If
                    End If

                    ' STEP 4.2: check if MMSViewDir key has been set
                    'Lets first check if the MMSViewDir key exists and is updated...add if that is not the case
                    nodeOracleSpecialDMO = domTraceSettings.SelectSingleNode("/configuration/appSettings/add[@key = 'MMSViewDir']")
                    ' The MMSViewDir key is written when the entry is missing, has no value
                    ' attribute, or has an empty value. A non-empty value is kept even if it
                    ' differs from the current MMSViewDir path.
                    If nodeOracleSpecialDMO Is Nothing OrElse nodeOracleSpecialDMO.Attributes.GetNamedItem("value") Is Nothing OrElse _
                        nodeOracleSpecialDMO.Attributes.GetNamedItem("value").Value = "" Then

                        Dim strMMSViewDirPath As String = GetMMSViewDirVirDirPath("MMSViewDir")
                        If Not String.IsNullOrWhiteSpace(strMMSViewDirPath) Then
                            ' The write goes through clsUpdateSiteProperties using the connection
                            ' string read from the same config file, not through domTraceSettings.
                            ' domTraceSettings is not saved again after this point.
                            Dim objConnectionString As New SPFServerManager.clsConnectionString(strTraceSettingsFilePath)
                            Dim objUpdateSiteProperties As New SPFServerManager.clsUpdateSiteProperties(objConnectionString.SPFConnectionString)
                            objUpdateSiteProperties.OnUpdateAppSetting(strTraceSettingsFilePath, "MMSViewDir", strMMSViewDirPath)
                        Else
                            Tracing.Error(TracingTypes.TRACE_INFO, "MMSViewDir key has not been set in " & strTraceSettingsFilePath, Nothing)
                            gobjDebugLog.LogError("UpgradeConfigSvcForMMS", "MMSViewDir key has not been set in " & strTraceSettingsFilePath)
                        End If


                    End If

                    ' MMSViewDirHostIP is only checked here. When it is missing, the problem is
                    ' traced and logged as an error, but no key is added.
                    nodeMMSViewDirHostIP = domTraceSettings.SelectSingleNode("/configuration/appSettings/add[@key = 'MMSViewDirHostIP']")
                    If nodeMMSViewDirHostIP Is Nothing OrElse nodeMMSViewDirHostIP.Attributes.GetNamedItem("value") Is Nothing Then
                        Tracing.Error(TracingTypes.TRACE_INFO, "MMSViewDirHostIP key has not been set in " & strTraceSettingsFilePath, Nothing)
                        gobjDebugLog.LogError("UpgradeConfigSvcForMMS", "MMSViewDirHostIP key has not been set in " & strTraceSettingsFilePath)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' For the site's file service, this copies the MMS pages and web service, enables the custom
    ''' trace switch and adds mime types. It then creates the site's picture folder under
    ''' MMSViewDir. The folder step depends only on FSName and MMSViewDir existing, not on the file
    ''' service path being found.
    ''' </summary>
    Private Sub UpgradeFileServiceForMMS(ByVal pnodeXMLSite As System.Xml.XmlNode, ByVal pxmlNodeMMSmimeMap As System.Xml.XmlElement, ByVal pstrMMSViewDirPath As String)
        'STEP 1: ADD FILESERVICE MIME TYPES
        ' update TraceSettings
        Dim nodeName As System.Xml.XmlNode = pnodeXMLSite.SelectSingleNode("FSSettings/FSName")
        If Not nodeName Is Nothing Then
            'STEP 1: Get Physical location of the FileService
            Dim strVirDirName As String = nodeName.InnerText
            Dim strPhysicalPathFS As String = GetVirDirPath(strVirDirName)
            If strPhysicalPathFS <> "" Then

                ' STEP 2: ADD NEW FILE SERVICE CODE FOR MMS
                If IO.File.Exists(IO.Path.Combine(SPFInstallDir, "SPFFileService", "MMSUpload.aspx")) Then IO.File.Copy(IO.Path.Combine(SPFInstallDir, "SPFFileService", "MMSUpload.aspx"), IO.Path.Combine(strPhysicalPathFS, "MMSUpload.aspx"), True)
                If IO.File.Exists(IO.Path.Combine(SPFInstallDir, "SPFFileService", "MMSUpload.aspx.vb")) Then IO.File.Copy(IO.Path.Combine(SPFInstallDir, "SPFFileService", "MMSUpload.aspx.vb"), IO.Path.Combine(strPhysicalPathFS, "MMSUpload.aspx.vb"), True)
                If IO.File.Exists(IO.Path.Combine(SPFInstallDir, "SPFFileService", "MMSWebService.asmx")) Then IO.File.Copy(IO.Path.Combine(SPFInstallDir, "SPFFileService", "MMSWebService.asmx"), IO.Path.Combine(strPhysicalPathFS, "MMSWebService.asmx"), True)
                If IO.File.Exists(IO.Path.Combine(SPFInstallDir, "SPFFileService", "App_Code", "MMSWebService.vb")) Then IO.File.Copy(IO.Path.Combine(SPFInstallDir, "SPFFileService", "App_Code", "MMSWebService.vb"), IO.Path.Combine(strPhysicalPathFS, "App_Code", "MMSWebService.vb"), True)

                Tracing.Info(TracingTypes.TRACE_INFO, "Copied file service files for MMS to " & strPhysicalPathFS)

                'STEP 3: TURN ON TRACING FOR FILE SERVICE
                Dim blnTraceTurnedOn As Boolean = False
                Dim strTraceSettingsFilePath As String = IO.Path.Combine(strPhysicalPathFS, "tracesettings.config")
                If IO.File.Exists(strTraceSettingsFilePath) Then
                    Dim domTraceSettings As New System.Xml.XmlDocument
                    Dim nodeCpnfigMMSServiceSetting As System.Xml.XmlNode
                    Dim elementTraceSettingSwitch As System.Xml.XmlElement
                    Dim nodeKeyAttribute As System.Xml.XmlAttribute
                    domTraceSettings.Load(strTraceSettingsFilePath)

                    nodeCpnfigMMSServiceSetting = domTraceSettings.SelectSingleNode("tracesettings/add[@key = 'CustomTraceSource_Switch']")
                    ' If the key is missing, an add element with key CustomTraceSource_Switch and
                    ' value 1 is appended under the tracesettings root. If it exists with "0", the
                    ' value becomes "1". Any other value, such as "2", is left unchanged and
                    ' nothing is saved.
                    If nodeCpnfigMMSServiceSetting Is Nothing Then
                        'create a new node for add trace setting
                        elementTraceSettingSwitch = domTraceSettings.CreateElement("add")
                        ' add a key
                        nodeKeyAttribute = domTraceSettings.CreateAttribute("key")
                        nodeKeyAttribute.InnerText = "CustomTraceSource_Switch"
                        elementTraceSettingSwitch.Attributes.SetNamedItem(nodeKeyAttribute)
                        'create value
                        nodeKeyAttribute = domTraceSettings.CreateAttribute("value")
                        nodeKeyAttribute.InnerText = "1"
                        elementTraceSettingSwitch.Attributes.SetNamedItem(nodeKeyAttribute)
                        ' add root node
                        domTraceSettings.SelectSingleNode("/tracesettings").AppendChild(elementTraceSettingSwitch)
                        blnTraceTurnedOn = True
                    Else
                        'check Attribute name "value", if the value = 0, change it to 1
                        If nodeCpnfigMMSServiceSetting.Attributes.GetNamedItem("value").InnerText = "0" Then
                            nodeCpnfigMMSServiceSetting.Attributes.GetNamedItem("value").InnerText = "1"
                            blnTraceTurnedOn = True
                        End If
                    End If
                    ' A backup is taken and the file saved only when the switch was added or
                    ' changed.
                    If blnTraceTurnedOn = True Then
                        BackupConfigFile(strTraceSettingsFilePath)
                        domTraceSettings.Save(strTraceSettingsFilePath)
                        Tracing.Info(TracingTypes.TRACE_INFO, "turned on tracing CustomTraceSource_Switch for " & strTraceSettingsFilePath)
                    End If
                End If

                ' STEP 4: ADD ALL peStaticContentMIMETypes NEED FOR MMS
                AddMMSMimeTypes(pxmlNodeMMSmimeMap, nodeName.InnerText)
                Tracing.Info(TracingTypes.TRACE_INFO, "added mime types for site " & nodeName.InnerText)
            End If

            'Create a new folder under MMSViewDir
            If IO.Directory.Exists(pstrMMSViewDirPath) Then
                'but first create the subfolder
                Dim strNewfolderName As String = IO.Path.Combine(pstrMMSViewDirPath, nodeName.InnerText)
                If IO.Directory.Exists(strNewfolderName) = False Then IO.Directory.CreateDirectory(strNewfolderName)
                strNewfolderName = IO.Path.Combine(strNewfolderName, "Pictures")
                If IO.Directory.Exists(strNewfolderName) = False Then IO.Directory.CreateDirectory(strNewfolderName)

                ' The install's Models\MMS\Pictures folder, if present, is copied into the site's
                ' Pictures folder, so each file service gets its own copy.
                Dim sPath As String = IO.Path.Combine(SPFInstallDir, "Models", "MMS", "Pictures")
                If IO.Directory.Exists(sPath) Then CopyDirectory(sPath, strNewfolderName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Merges each staticContent child into /configuration/MimeTypes, using fileExtension as the
    ''' key and mimeType as the value. It returns True if at least one entry was added, and
    ''' ExecuteAPI relies on that to decide whether to back up and save. If an extension already
    ''' exists as a key, it is skipped even when its value differs. A staticContent element that is
    ''' Nothing makes the loop throw, and the caller's Catch reports the error.
    ''' </summary>
    Private Function UpgradeServerManagerWithMimeTypes(ByVal pxmlNodeMMSmimeMap As System.Xml.XmlElement, ByVal pdomServerManagerXML As System.Xml.XmlDocument) As Boolean
        Dim blnReturn As Boolean = False

        Dim nodeMMSMimeType As System.Xml.XmlNode

        For Each nodeMMSMimeType In pxmlNodeMMSmimeMap.ChildNodes
            Dim strMimeTypeName As String = nodeMMSMimeType.Attributes.GetNamedItem("fileExtension").Value
            Dim strMimeTypeValue As String = nodeMMSMimeType.Attributes.GetNamedItem("mimeType").Value
            ' New entries are appended to the document immediately. If the settings file lists the
            ' same extension twice, the second lookup finds the first entry and skips it.
            If pdomServerManagerXML.SelectSingleNode("/configuration/MimeTypes/add" & "[@key = '" & strMimeTypeName & "']") Is Nothing Then
                'this mime type has not been added yet
                Dim nodeMimeTypeElement As System.Xml.XmlElement
                Dim nodeKeyAttribute As System.Xml.XmlAttribute
                ' first create a new MimeTypes element
                nodeMimeTypeElement = pdomServerManagerXML.CreateElement("add")
                'create key
                nodeKeyAttribute = pdomServerManagerXML.CreateAttribute("key")
                nodeKeyAttribute.InnerText = strMimeTypeName
                nodeMimeTypeElement.Attributes.SetNamedItem(nodeKeyAttribute)
                'create value
                nodeKeyAttribute = pdomServerManagerXML.CreateAttribute("value")
                nodeKeyAttribute.InnerText = strMimeTypeValue
                nodeMimeTypeElement.Attributes.SetNamedItem(nodeKeyAttribute)
                ' add root node
                pdomServerManagerXML.SelectSingleNode("/configuration/MimeTypes").AppendChild(nodeMimeTypeElement)
                blnReturn = True
            End If
        Next

        ' False means nothing new was added, so ServerManagerXML is neither backed up nor
        ' rewritten.
        Return blnReturn
    End Function
End Class
