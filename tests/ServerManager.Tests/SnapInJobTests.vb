Imports SPFServerManager

''' <summary>
''' Each job of the snap-in, run as the console stand-in's start runs it (modStart.Start loads the
''' snap-in; clicking its node and a tool strip item are SelectNode and RunCommand), on two sites laid
''' out in a temp folder. Dialogs are answered through modHelp.DialogAnswer.
''' </summary>
Public Class SnapInJobTests
    Implements IDisposable

    Private ReadOnly mobjLayout As New SiteLayout
    Private ReadOnly mcolMessages As New List(Of String)
    ''' <summary>
    ''' Set by StartConsole, so it stays Nothing in a test that fails before the start; the
    ''' null-conditional call in Dispose covers that case.
    ''' </summary>
    Private mobjConsole As frmConsole

    Public Sub New()
        ' Default answer for the whole test: a dialog passed as a plain String is a message box
        ' and is recorded, and every dialog gets OK so none waits for input. Tests that need
        ' another answer replace this after StartConsole, so dialogs raised during the start still
        ' come here.
        DialogAnswer = Function(pobjDialog)
                           If TypeOf pobjDialog Is String Then mcolMessages.Add(CStr(pobjDialog))
                           Return DialogResult.OK
                       End Function
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' DialogAnswer is shared through modHelp, so it is cleared here; otherwise a later test
        ' could run this instance's lambda. The console is disposed before the layout it was
        ' started on.
        DialogAnswer = Nothing
        mobjConsole?.Dispose()
        mobjLayout.Dispose()
    End Sub

    ''' <summary>
    ''' The start with the layout's settings, then a click on the snap-in's node.
    ''' </summary>
    Private Sub StartConsole(Optional ByVal pstrActiveSite As String = "PlantA")
        Dim lcolSettings = mobjLayout.Settings()
        ' Overrides whatever the layout's settings hold; the default PlantA is one of the laid-out
        ' sites, while a name outside mobjLayout.Sites (PlantC below) exercises the missing-site
        ' path.
        lcolSettings("ActiveSite") = pstrActiveSite
        mobjConsole = modStart.Start(lcolSettings)
        mobjConsole.Show()
        ' Clicking the node is what shows the list, and the first test shows that showing it is
        ' also what writes the missing keys and creates the view directory.
        mobjConsole.SelectNode(mobjConsole.SnapInNode)
    End Sub

    Private Function ListRows() As Dictionary(Of String, String)
        ' Keyed on the first column with the second column as value; ToDictionary throws if two
        ' rows share a key, so a duplicated key in the list fails the test here.
        Return mobjConsole.ListView.Items.Cast(Of ListViewItem).ToDictionary(Function(i) i.Text, Function(i) i.SubItems(1).Text)
    End Function

    Private Function VirtualDirectoryPath(ByVal pstrPath As String) As String
        ' Reloads the IIS config from disk on each call so it sees what the console saved; the ?.
        ' yields Nothing when no such virtual directory exists.
        Return SiteLayout.Load(mobjLayout.IISConfig).SelectSingleNode($"//site[@name='Default Web Site']/application[@path='/']/virtualDirectory[@path='{pstrPath}']/@physicalPath")?.Value
    End Function

    <Fact>
    Public Sub ListDisplay_ShowsTheKeys_WritesTheMissingOnesAndMakesTheViewDirectory()
        StartConsole()

        Dim lcolRows = ListRows()
        ' Both the key set and the order of the rows are checked.
        Assert.Equal({"MMSViewDirHostIP", "CLMLicenseURL", "MMSViewDir"}, lcolRows.Keys.ToArray())
        Assert.Equal(mobjLayout.ViewDir, lcolRows("MMSViewDir"))
        Assert.True(Directory.Exists(mobjLayout.ViewDir))
        Assert.Equal(mobjLayout.ViewDir, VirtualDirectoryPath("/MMSViewDir"))
        For Each strSite As String In mobjLayout.Sites
            ' Keys missing from a site's config are written with an empty value, while MMSViewDir
            ' gets the view directory in both the app server and file service configs.
            Assert.Equal("", SiteLayout.AppSetting(mobjLayout.AppServerConfig(strSite), "MMSViewDirHostIP"))
            Assert.Equal("", SiteLayout.AppSetting(mobjLayout.AppServerConfig(strSite), "CLMLicenseURL"))
            Assert.Equal(mobjLayout.ViewDir, SiteLayout.AppSetting(mobjLayout.AppServerConfig(strSite), "MMSViewDir"))
            Assert.Equal(mobjLayout.ViewDir, SiteLayout.AppSetting(mobjLayout.FileServiceWebConfig(strSite), "MMSViewDir"))
        Next
        ' The upgrade item is found through its Tag and must already be enabled after the display.
        Assert.True(mobjConsole.ToolStripItems.Single(Function(i) CStr(i.Tag) = "UpgradeMMS").Enabled)
        Assert.Empty(mcolMessages)
    End Sub

    <Fact>
    Public Sub ListDisplay_AnExistingViewDirectoryWinsForEverySite()
        ' Registers a /MMSViewDir virtual directory under the root application before the start,
        ' pointing somewhere other than mobjLayout.ViewDir, so the display must adopt it instead
        ' of creating its own.
        Dim strExisting As String = Path.Combine(mobjLayout.Root, "ExistingViewDir")
        Dim lobjIIS As XmlDocument = SiteLayout.Load(mobjLayout.IISConfig)
        Dim lobjDirectory As XmlElement = lobjIIS.CreateElement("virtualDirectory")
        lobjDirectory.SetAttribute("path", "/MMSViewDir")
        lobjDirectory.SetAttribute("physicalPath", strExisting)
        lobjIIS.SelectSingleNode("//application[@path='/']").AppendChild(lobjDirectory)
        lobjIIS.Save(mobjLayout.IISConfig)

        StartConsole()

        ' The layout's default view directory is never created when an existing one is found.
        Assert.False(Directory.Exists(mobjLayout.ViewDir))
        For Each strSite As String In mobjLayout.Sites
            Assert.Equal(strExisting, SiteLayout.AppSetting(mobjLayout.AppServerConfig(strSite), "MMSViewDir"))
            Assert.Equal(strExisting, SiteLayout.AppSetting(mobjLayout.FileServiceWebConfig(strSite), "MMSViewDir"))
        Next
    End Sub

    <Fact>
    Public Sub EditProperties_SavingMMSViewDir_MovesTheViewDirectoryForEverySite()
        Dim strNewViewDir As String = Path.Combine(mobjLayout.Root, "NewViewDir")
        Dim strCategory As String = Nothing
        StartConsole()
        ' The row is selected before EditProperties runs; the dialog lambda below reads the
        ' MMSViewDir property from the grid.
        mobjConsole.ListView.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "MMSViewDir").Selected = True
        DialogAnswer = Function(pobjDialog)
                           ' Casts without checks, so any dialog other than a frmPropGrid holding
                           ' MMSViewDir throws inside the command. Catergory is the member's own
                           ' spelling.
                           Dim lobjProperty As SvrMgrProperty = CType(CType(pobjDialog, frmPropGrid).PropertiesCollection("MMSViewDir"), SvrMgrProperty)
                           strCategory = lobjProperty.Catergory
                           lobjProperty.Value = strNewViewDir
                           Return DialogResult.OK
                       End Function

        mobjConsole.RunCommand("EditProperties")

        ' The property must be shown under the virtual-directory settings category.
        Assert.Equal(GetString(SvrMgrStringEnums.VirDirSetting), strCategory)
        Assert.Equal(strNewViewDir, VirtualDirectoryPath("/MMSViewDir"))
        For Each strSite As String In mobjLayout.Sites
            Assert.Equal(strNewViewDir, SiteLayout.AppSetting(mobjLayout.AppServerConfig(strSite), "MMSViewDir"))
            Assert.Equal(strNewViewDir, SiteLayout.AppSetting(mobjLayout.FileServiceWebConfig(strSite), "MMSViewDir"))
        Next
        ' The list is refreshed after the save, not left showing the old path.
        Assert.Equal(strNewViewDir, ListRows()("MMSViewDir"))
    End Sub

    <Fact>
    Public Sub NodeHelp_ShowsTheMMSTopicOfTheHelpFile()
        Dim strTopic As String = Nothing
        StartConsole()
        ' Swapped in after the start so that only the help command's dialog reaches it.
        DialogAnswer = Function(pobjDialog)
                           strTopic = CType(pobjDialog, frmHelp).TopicText
                           Return DialogResult.OK
                       End Function

        mobjConsole.RunCommand("NodeHelp")

        ' The expected text is the MMS topic of the help file laid out for the test.
        Assert.Equal("How to set up MMS.", strTopic)
    End Sub

    <Fact>
    Public Sub Upgrade_AddsMMSToEverySite()
        StartConsole()

        mobjConsole.RunCommand("UpgradeMMS")

        Assert.Empty(mcolMessages)
        For Each strSite As String In mobjLayout.Sites
            Dim strFS As String = strSite & "FileService"
            For Each strDll As String In {"MMSServerModule.dll", "TCIntServerModule.dll", "ClmSPFServer.dll"}
                ' Each module file is a copy of the layout's source file, whose content is the
                ' word module followed by the file name.
                Assert.Equal("module " & strDll, File.ReadAllText(mobjLayout.SitePath(strSite, "Bin", strDll)))
            Next
            Dim lobjSettings As XmlDocument = SiteLayout.Load(mobjLayout.SitePath(strSite, "Settings.xml"))
            ' MMSServerModule is added after the existing CoreModule entry, not in its place.
            Assert.Equal({"CoreModule", "MMSServerModule"}, lobjSettings.SelectNodes("configuration/server/modules/module/@name").Cast(Of XmlNode).Select(Function(n) n.Value).ToArray())
            Assert.Equal("Warning,Error", SiteLayout.Load(mobjLayout.SitePath(strSite, "tracesettings.config")).SelectSingleNode("//add[@name='Custom']/@switchValue").Value)
            ' Exactly two values remain for ICore or IMMSFactory, so the MMS specialization is
            ' added once beside the core one.
            Assert.Equal(2, SiteLayout.Load(mobjLayout.SitePath(strSite & "ConfigSvc", "SPFSharedSettings", "SpecializationValues.xml")).SelectNodes("SpecializationValues/SpecializationValue[@interface='ICore' or @interface='IMMSFactory']").Count)
            Assert.Equal("True", SiteLayout.AppSetting(mobjLayout.AppServerConfig(strSite), "CaseInsensitiveOracle"))
            Assert.Equal("1", SiteLayout.Load(mobjLayout.SitePath(strFS, "tracesettings.config")).SelectSingleNode("tracesettings/add[@key='CustomTraceSource_Switch']/@value").Value)
            For Each strPage As String In {"MMSUpload.aspx", "MMSUpload.aspx.vb", "MMSWebService.asmx", Path.Combine("App_Code", "MMSWebService.vb")}
                Assert.True(File.Exists(mobjLayout.SitePath(strFS, strPage)), strPage)
            Next
            For Each strApp As String In {strSite, strSite & "ConfigSvc", strFS}
                ' The .mms MIME map is added to the IIS location of each of the site's three
                ' applications.
                Assert.NotNull(SiteLayout.Load(mobjLayout.IISConfig).SelectSingleNode($"/configuration/location[@path='Default Web Site/{strApp}']/system.webServer/staticContent/mimeMap[@fileExtension='.mms' and @mimeType='application/octet-stream']"))
            Next
            ' Pictures are copied into the view directory under a folder named after the file
            ' service application.
            Assert.Equal("picture", File.ReadAllText(Path.Combine(mobjLayout.ViewDir, strFS, "Pictures", "part.png")))
        Next
        Assert.NotNull(SiteLayout.Load(mobjLayout.ServerManagerXML).SelectSingleNode("/configuration/MimeTypes/add[@key='.mms' and @value='application/octet-stream']"))
        ' The view directory's own IIS location also gets the .mms MIME map.
        Assert.NotNull(SiteLayout.Load(mobjLayout.IISConfig).SelectSingleNode("/configuration/location[@path='Default Web Site/MMSViewDir']/system.webServer/staticContent/mimeMap[@fileExtension='.mms']"))
    End Sub

    <Fact>
    Public Sub Upgrade_RunTwice_AddsNothingTwice()
        StartConsole()

        mobjConsole.RunCommand("UpgradeMMS")
        ' A second run must be idempotent: module and specialization counts stay at two, and each
        ' MIME entry appears once.
        mobjConsole.RunCommand("UpgradeMMS")

        Assert.Empty(mcolMessages)
        Assert.Equal(2, SiteLayout.Load(mobjLayout.SitePath("PlantA", "Settings.xml")).SelectNodes("configuration/server/modules/module").Count)
        Assert.Equal(2, SiteLayout.Load(mobjLayout.SitePath("PlantAConfigSvc", "SPFSharedSettings", "SpecializationValues.xml")).SelectNodes("SpecializationValues/SpecializationValue").Count)
        Assert.Equal(1, SiteLayout.Load(mobjLayout.ServerManagerXML).SelectNodes("/configuration/MimeTypes/add[@key='.mms']").Count)
        Assert.Equal(1, SiteLayout.Load(mobjLayout.IISConfig).SelectNodes("/configuration/location[@path='Default Web Site/PlantA']//mimeMap[@fileExtension='.mms']").Count)
    End Sub

    <Fact>
    Public Sub Upgrade_WithoutMMSServerManagerSettings_SaysSoAndChangesNoSite()
        ' With the settings file gone, the upgrade reports one message naming its folder and
        ' copies no module into any site.
        File.Delete(mobjLayout.MMSServerManagerSettings)
        StartConsole()

        mobjConsole.RunCommand("UpgradeMMS")

        Dim strMessage As String = Assert.Single(mcolMessages)
        Assert.Contains("Can't find MMSServerManagerSettings.xml file in folder " & Path.GetDirectoryName(mobjLayout.MMSServerManagerSettings) & ".", strMessage)
        Assert.False(File.Exists(mobjLayout.SitePath("PlantA", "Bin", "MMSServerModule.dll")))
    End Sub

    <Fact>
    Public Sub Upgrade_WithoutTheActiveSite_SaysSoAndChangesNothing()
        ' PlantC is not among the laid-out sites.
        StartConsole("PlantC")

        mobjConsole.RunCommand("UpgradeMMS")

        ' No active site means the list shows no rows.
        Assert.Empty(mobjConsole.ListView.Items)
        Assert.Contains("No active SPF site has found.", Assert.Single(mcolMessages))
        ' Null rather than empty: nothing at all is written to PlantA's config when the active
        ' site is missing.
        Assert.Null(SiteLayout.AppSetting(mobjLayout.AppServerConfig("PlantA"), "MMSViewDir"))
        Assert.False(File.Exists(mobjLayout.SitePath("PlantA", "Bin", "MMSServerModule.dll")))
    End Sub

End Class
