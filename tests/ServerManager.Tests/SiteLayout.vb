Imports System.Collections.Specialized

''' <summary>
''' Two sites, PlantA (the active one) and PlantB, laid out in a temp folder as the console finds them:
''' the server manager XML, the IIS configuration, each site's app server, config service and file
''' service folders, the install folders and the console's settings pointing at all of them.
''' </summary>
Friend NotInheritable Class SiteLayout
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets its own folder under the temp path, named with a dashless GUID, so two
    ''' layouts never share files; Dispose removes this whole tree.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "mms-snapin-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The constructor builds one set of folders per entry here, and Settings names PlantA as the
    ''' active site.
    ''' </summary>
    Public ReadOnly Sites As String() = {"PlantA", "PlantB"}

    ''' <summary>
    ''' The loop appends to strSites and strApplications while it writes each site's files, so the
    ''' server manager XML and IIS config can only be written after it ends, once both strings are
    ''' complete.
    ''' </summary>
    Public Sub New()
        Dim strSites As String = ""
        Dim strApplications As String = ""
        For Each strSite As String In Sites
            ' Each site names its config service and file service as the site name plus
            ' "ConfigSvc" and "FileService", the same suffixes SitePath, AppServerConfig and
            ' FileServiceWebConfig use, so paths from the XML and from this class agree.
            strSites &= $"<site><Name>{strSite}</Name><VirDirName>{strSite}</VirDirName><ConfigServiceSettings><ConfigServiceName>{strSite}ConfigSvc</ConfigServiceName></ConfigServiceSettings><FSSettings><FSName>{strSite}FileService</FSName></FSSettings></site>"
            ' There are three IIS applications per site, each mapped to its own folder; for PlantA
            ' they are /PlantA, /PlantAConfigSvc and /PlantAFileService under Root\Sites.
            For Each strApp As String In {strSite, strSite & "ConfigSvc", strSite & "FileService"}
                strApplications &= $"<application path=""/{strApp}""><virtualDirectory path=""/"" physicalPath=""{SitePath(strApp)}"" /></application>"
            Next
            ' Write takes paths relative to Root\Sites, while WriteFile takes full paths.
            Write(Path.Combine(strSite, "Settings.xml"), "<configuration><server><modules><module name=""CoreModule"" /></modules></server></configuration>")
            Write(Path.Combine(strSite, "tracesettings.config"), "<loggingConfiguration><categorySources><add name=""Custom"" switchValue=""Error"" /></categorySources></loggingConfiguration>")
            ' Bin and App_Code are created empty, so they exist as folders only.
            Directory.CreateDirectory(SitePath(strSite, "Bin"))
            ' The connection string's Data Source is the site name, so a test can tell which
            ' site's file it read.
            Write(AppServerConfig(strSite), $"<configuration><connectionStrings><add name=""SPF"" connectionString=""Data Source={strSite}"" /></connectionStrings><appSettings><add key=""CaseInsensitiveOracle"" value=""false"" /></appSettings></configuration>")
            Write(Path.Combine(strSite & "ConfigSvc", "SPFSharedSettings", "SpecializationValues.xml"), "<SpecializationValues><SpecializationValue interface=""ICore"" /></SpecializationValues>")
            Write(FileServiceWebConfig(strSite), $"<configuration><connectionStrings><add name=""SPF"" connectionString=""Data Source={strSite}"" /></connectionStrings><appSettings /></configuration>")
            Write(Path.Combine(strSite & "FileService", "tracesettings.config"), "<tracesettings><add key=""CustomTraceSource_Switch"" value=""0"" /></tracesettings>")
            Directory.CreateDirectory(SitePath(strSite & "FileService", "App_Code"))
        Next
        ' This file and the IIS config live outside Sites, so they go through WriteFile with full
        ' paths.
        WriteFile(ServerManagerXML, $"<configuration><application><sites>{strSites}</sites></application><MimeTypes><add key="".json"" value=""application/json"" /></MimeTypes></configuration>")
        ' The default site also maps the root to wwwroot and /SPFViewDir to
        ' Root\FileService\SPFViewDir, the folder that ViewDir sits beside.
        WriteFile(IISConfig, "<configuration><system.applicationHost><sites><site name=""Default Web Site"" id=""1""><application path=""/"">" &
                  $"<virtualDirectory path=""/"" physicalPath=""{Path.Combine(Root, "wwwroot")}"" /><virtualDirectory path=""/SPFViewDir"" physicalPath=""{Path.Combine(Root, "FileService", "SPFViewDir")}"" />" &
                  $"</application>{strApplications}</site></sites></system.applicationHost></configuration>")

        ' These install files hold only a short text naming themselves, for example "module
        ' ClmSPFServer.dll".
        For Each strDll As String In {"MMSServerModule.dll", "TCIntServerModule.dll", "ClmSPFServer.dll"}
            WriteFile(Path.Combine(Root, "Install", "Server", "Bin", strDll), "module " & strDll)
        Next
        For Each strFile As String In {"MMSUpload.aspx", "MMSUpload.aspx.vb", "MMSWebService.asmx", Path.Combine("App_Code", "MMSWebService.vb")}
            WriteFile(Path.Combine(Root, "Install", "SPFFileService", strFile), "page " & strFile)
        Next
        WriteFile(Path.Combine(Root, "Install", "Models", "MMS", "Pictures", "part.png"), "picture")
        ' The install settings add a module, a specialization interface and a mime map that differ
        ' from what each site already has (CoreModule, ICore and .json).
        WriteFile(MMSServerManagerSettings, "<MMSServerManagerSettings><modules><module name=""MMSServerModule"" /></modules>" &
                  "<SpecializationValues><SpecializationValue interface=""IMMSFactory"" /></SpecializationValues>" &
                  "<staticContent><mimeMap fileExtension="".mms"" mimeType=""application/octet-stream"" /></staticContent></MMSServerManagerSettings>")
        WriteFile(HelpFile, "<help><topic id=""9100"" title=""MMS"">How to set up MMS.</topic></help>")
    End Sub

    Public ReadOnly Property ServerManagerXML As String
        Get
            Return Path.Combine(Root, "ServerManager.xml")
        End Get
    End Property

    Public ReadOnly Property IISConfig As String
        Get
            Return Path.Combine(Root, "IIS", "applicationHost.config")
        End Get
    End Property

    Public ReadOnly Property MMSServerManagerSettings As String
        Get
            Return Path.Combine(Root, "Install", "ServerManager", "MMSServerManagerSettings.xml")
        End Get
    End Property

    Public ReadOnly Property HelpFile As String
        Get
            Return Path.Combine(Root, "Install", "ServerManager", "SvrMgrHelp.xml")
        End Get
    End Property

    ''' <summary>Where the list display proposes the view directory: beside SPFViewDir.</summary>
    Public ReadOnly Property ViewDir As String
        Get
            ' This is a path only, and the constructor never creates it.
            Return Path.Combine(Root, "FileService", "MMSViewDir")
        End Get
    End Property

    ''' <summary>
    ''' Parts are joined under Root\Sites; SitePath("PlantAFileService", "web.config") gives
    ''' Root\Sites\PlantAFileService\web.config.
    ''' </summary>
    Public Function SitePath(ByVal ParamArray pstrParts() As String) As String
        Return Path.Combine(Root, "Sites", Path.Combine(pstrParts))
    End Function

    Public Function AppServerConfig(ByVal pstrSite As String) As String
        ' The app server config sits in the site's config service folder, not in the site folder
        ' itself.
        Return SitePath(pstrSite & "ConfigSvc", "SPFSharedSettings", "SPFAppServer.config")
    End Function

    Public Function FileServiceWebConfig(ByVal pstrSite As String) As String
        Return SitePath(pstrSite & "FileService", "web.config")
    End Function

    ''' <summary>The console's settings, as its .config file gives them.</summary>
    Public Function Settings() As NameValueCollection
        ' Every folder setting points inside Root, except SnapInAssembly, which is taken from the
        ' test's base directory. SnapInCommands is a list of name=label pairs separated by
        ' semicolons.
        Return New NameValueCollection From {
            {"ServerManagerXML", ServerManagerXML}, {"ActiveSite", "PlantA"}, {"DefaultFolderPath", Root},
            {"SPFInstallDir", Path.Combine(Root, "Install")}, {"SPFSrvMgrInstallDir", Path.Combine(Root, "Install", "ServerManager")},
            {"HelpFilePath", HelpFile}, {"IISConfigFolder", Path.Combine(Root, "IIS")}, {"LogFolder", Path.Combine(Root, "Logs")},
            {"SnapInAssembly", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MMSServerManager.dll")},
            {"SnapInCommands", "EditProperties=Properties;UpgradeMMS=Update server for MMS;NodeHelp=Help"}}
    End Function

    ''' <summary>The value of an appSettings key of a .config file (Nothing when absent).</summary>
    Public Shared Function AppSetting(ByVal pstrFile As String, ByVal pstrKey As String) As String
        Dim lobjDocument As New XmlDocument
        lobjDocument.Load(pstrFile)
        ' The null-conditional returns Nothing when no add element has the key; a missing file
        ' makes Load throw instead.
        Return lobjDocument.SelectSingleNode($"/configuration/appSettings/add[@key='{pstrKey}']/@value")?.Value
    End Function

    Public Shared Function Load(ByVal pstrFile As String) As XmlDocument
        Dim lobjDocument As New XmlDocument
        lobjDocument.Load(pstrFile)
        Return lobjDocument
    End Function

    Private Sub Write(ByVal pstrSiteFile As String, ByVal pstrText As String)
        WriteFile(SitePath(pstrSiteFile), pstrText)
    End Sub

    Private Shared Sub WriteFile(ByVal pstrFile As String, ByVal pstrText As String)
        ' File.WriteAllText does not create folders, so the parent folder is made first;
        ' CreateDirectory does nothing if the folder already exists.
        Directory.CreateDirectory(Path.GetDirectoryName(pstrFile))
        File.WriteAllText(pstrFile, pstrText)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete removes every written file, and the Exists check lets Dispose run
        ' twice without throwing.
        If Directory.Exists(Root) Then Directory.Delete(Root, True)
    End Sub

End Class
