Imports System.Collections.Specialized
Imports System.IO
Imports System.Xml
Imports Xunit

''' <summary>
''' 003's jobs that start outside programs (files for view, 3-D views, CAD conversion, the PLM tasks) and
''' 002's CAD file append, run through the server stand-in's start (SPFStart.modStart.Run) on a new store
''' per test, with the stand-ins of the programs put where the plug-ins start them: 7za.exe and
''' CADConverter.exe in the test's site, PcDmisCADConverter.exe, TC_MMS_Download.exe and TC_MMS_Link.bat in
''' the folders of the tests' App.config (CADConverterPath, TC_MMS_Download_Path, TC_MMS_Link_Path).
''' </summary>
Public Class Api003FileJobTests
    Inherits StartTestBase

    ''' <summary>
    ''' Folder of the site, read from the test's start settings (AppPath); the constructor places
    ''' 7za.exe and CADConverter.exe beneath it, where the site's installation would put them.
    ''' </summary>
    Private ReadOnly mstrSite As String

    ''' <summary>
    ''' xUnit makes a new instance for each test, so this runs before every test. It copies the
    ''' programs from the test's build folder into the site and into the folders named by
    ''' App.config, and every job test below depends on them being there.
    ''' </summary>
    Public Sub New()
        mstrSite = StartSettings(mstrFolder)("AppPath")
        ' The programs of the site (as its installation puts them) and of the settings' folders.
        Dim strBin As String = AppDomain.CurrentDomain.BaseDirectory
        ' Beneath the site: 7-Zip\7za.exe and CADConverter\CADConverter.exe.
        PutProgram(Path.Combine(strBin, "7za.exe"), Path.Combine(mstrSite, "7-Zip", "7za.exe"))
        PutProgram(Path.Combine(strBin, "CADConverter.exe"), Path.Combine(mstrSite, "CADConverter", "CADConverter.exe"))
        ' PcDmisCADConverter.exe is a copy of the same CADConverter.exe, placed in the folder of
        ' CADConverterPath, so both converter paths run one program.
        PutProgram(Path.Combine(strBin, "CADConverter.exe"), Path.Combine(Setting("CADConverterPath"), "PcDmisCADConverter.exe"))
        PutProgram(Path.Combine(strBin, "TC_MMS_Download.exe"), Path.Combine(Setting("TC_MMS_Download_Path"), "TC_MMS_Download.exe"))
        ' The download program's XML file is copied under the same name into the same folder as
        ' TC_MMS_Download.exe.
        PutProgram(Path.Combine(strBin, "TC_MMS_Download.xml"), Path.Combine(Setting("TC_MMS_Download_Path"), "TC_MMS_Download.xml"))
        PutProgram(Path.Combine(strBin, "TC_MMS_Link.bat"), Path.Combine(Setting("TC_MMS_Link_Path"), "TC_MMS_Link.bat"))
    End Sub

#Region "Helpers"

    ''' <summary>
    ''' Reads an App.config appSetting. A key that is missing gives Nothing, and the Path.Combine
    ''' calls that use the result would then throw.
    ''' </summary>
    Private Shared Function Setting(ByVal pstrKey As String) As String
        Return Configuration.ConfigurationManager.AppSettings(pstrKey)
    End Function

    ''' <summary>
    ''' Creates the target folder, then copies only when the target is missing or older than the
    ''' source, overwriting it. The App.config folders are the same for every test, so a program is
    ''' rewritten only after the build brings a newer one. For example, a target written at 10:00
    ''' from a source built at 09:00 is kept; if the source is rebuilt at 11:00, it is copied again.
    ''' </summary>
    Private Shared Sub PutProgram(ByVal pstrFrom As String, ByVal pstrTo As String)
        Directory.CreateDirectory(Path.GetDirectoryName(pstrTo))
        If Not File.Exists(pstrTo) OrElse File.GetLastWriteTimeUtc(pstrTo) < File.GetLastWriteTimeUtc(pstrFrom) Then File.Copy(pstrFrom, pstrTo, True)
    End Sub

    ''' <summary>The top configuration, the login user anna and the vault VLT_A; the items given follow.</summary>
    Private Function WriteData(ByVal ParamArray parrItems As String()) As String
        ' Six hex characters of a new GUID give each data file its own name in the test's folder,
        ' so one data file does not replace another.
        Dim strFile As String = Path.Combine(mstrFolder, "data" & Guid.NewGuid().ToString("N").Substring(0, 6) & ".xml")
        ' Each data file starts with the top configuration, the login user with its organization
        ' and the vault, then the given items in order. Obj and Rel build the XML of one object or
        ' relationship; an empty item adds nothing.
        File.WriteAllText(strFile, "<Container>" &
            Obj("SPFConfiguration", "CF_ConfigurationTop", "") &
            Obj("SPFLoginUser", "USR_anna", "", "<ISPFLoginUser SPFLoginName=""anna""/><IMMSOrg MMSOrgID=""ORG1""/>") &
            Obj("SPFVault", "VLT_A", "") & String.Join("", parrItems) & "</Container>")
        ' The path is passed to the start after "-data".
        Return strFile
    End Function

    ''' <summary>Runs the start on the test's store with the arguments; returns what it printed.</summary>
    Private Function RunStart(ByVal pintFailures As Integer, ByVal ParamArray parrArguments As String()) As String
        ' The settings are read afresh on each call and given the test's session ID. Every run of
        ' one test therefore sees the same view folders, upload folder and store.
        Dim colSettings As NameValueCollection = StartSettings(mstrFolder)
        colSettings("SessionID") = mstrSessionID
        Using objOut As New StringWriter()
            ' Run prints each request's reply to objOut and returns an exit code. The tests pass
            ' the number of requests they expect to fail: 0 normally, 3 where three of the
            ' requests are refused.
            Dim intExit As Integer = SPFStart.modStart.Run(parrArguments, colSettings, objOut)
            ' On a mismatch, the message carries everything the start printed, so the failing
            ' reply is visible in the test result.
            Assert.True(intExit = pintFailures, "Exit code " & intExit & ":" & Environment.NewLine & objOut.ToString())
            Return objOut.ToString()
        End Using
    End Function

    ''' <summary>The stored object of the UID and domain as the serializer writes it (Nothing when there is none).</summary>
    Private Function ObjectInStore(ByVal pstrUID As String, ByVal pstrDomainUID As String) As XmlElement
        ' The request runs in a start of its own without "-data", so it reads the store as the
        ' earlier runs of the test left it.
        Dim strRequest As String = WriteRequest("GetObjByUIDAndDomain", "<UID>" & pstrUID & "</UID><DomainUID>" & pstrDomainUID & "</DomainUID>")
        ' When the reply's Container has no child element, SelectSingleNode gives Nothing and
        ' DirectCast passes Nothing through.
        Return DirectCast(ReplyOf(RunStart(0, strRequest), strRequest).SelectSingleNode("Container/*"), XmlElement)
    End Function

    ''' <summary>A folder of the view folder (MMSViewDir, its FileServiceDirectory).</summary>
    Private Function ViewFolder(ByVal pstrSubFolder As String) As String
        ' CreateDirectory also returns the folder when it already exists, so this both makes sure
        ' the folder exists and gives its full path:
        ' MMSViewDir\FileServiceDirectory\pstrSubFolder.
        Return Directory.CreateDirectory(Path.Combine(Setting("MMSViewDir"), Setting("FileServiceDirectory"), pstrSubFolder)).FullName
    End Function

    ''' <summary>A product's master (M_ and its ID).</summary>
    Private Shared Function Master(ByVal pstrID As String) As String
        ' For example, ID "P1234abcd" gives the master UID "M_P1234abcd", carrying that product
        ' ID.
        Return Obj("SPFDesignDocMaster", "M_" & pstrID, "CF_ConfigurationTop", "<IMMSExternalProduct MMSProductProductID=""" & pstrID & """/>")
    End Function

    ''' <summary>A current revision of the product (R_, its ID and number), created at the time given, with its version (V_...).</summary>
    Private Shared Function Revision(ByVal pstrID As String, ByVal pstrNumber As String, Optional ByVal pstrCreated As String = "2024/03/01-08:00:00:000") As String
        ' The UID suffix joins the ID and the revision number: ("P1", "A") gives revision R_P1_A
        ' and version V_P1_A. These are related master to revision and revision to version. Tests
        ' give a second revision a later creation time than the default so that it is the latest.
        Dim strUID As String = pstrID & "_" & pstrNumber
        Return Obj("SPFDesignDocRevision", "R_" & strUID, "CF_ConfigurationTop", "<IMMSExternalProductRevision ProductID=""" & pstrID & """ ProductRevisionRevision=""" & pstrNumber & """/><ISPFDocumentRevision SPFRevState=""e1CURRENT""/>", "CreationDate=""" & pstrCreated & """") &
            Obj("SPFDesignDocVersion", "V_" & strUID, "CF_ConfigurationTop", "<ISPFFileComposition/>") &
            Rel("SPFDocumentRevisions", "M_" & pstrID, "R_" & strUID) & Rel("SPFRevisionVersions", "R_" & strUID, "V_" & strUID)
    End Function

    ''' <summary>A file of the owner (a version, routine, plan, document) that the vault VLT_A holds compressed under r_ and its UID; a CAD file with pblnCAD.</summary>
    Private Function VaultFile(ByVal pstrUID As String, ByVal pstrName As String, ByVal pstrContent As String, ByVal pstrOwnerUID As String, Optional ByVal pblnCAD As Boolean = False) As String
        ' The vault file is written to disk as soon as this is called, while the data is still
        ' being built. Its path is SPFVaultFolder\VLT_A\r_ followed by the UID.
        Dim strVaultFile As String = Path.Combine(Directory.CreateDirectory(Path.Combine(StartSettings(mstrFolder)("SPFVaultFolder"), "VLT_A")).FullName, "r_" & pstrUID)
        ' ZipFile.Open in Create mode refuses a file that already exists, and UIDs such as F_CAD
        ' recur across tests. The old file is therefore removed first; File.Delete does nothing
        ' when there is none.
        File.Delete(strVaultFile)
        ' The archive holds one entry named like the local file, containing the given text.
        ' Content reads back exactly this shape.
        Using objZip As Compression.ZipArchive = Compression.ZipFile.Open(strVaultFile, Compression.ZipArchiveMode.Create)
            Using objWriter As New StreamWriter(objZip.CreateEntry(pstrName).Open())
                objWriter.Write(pstrContent)
            End Using
        End Using
        ' The MMSFile names the local file and its remote name r_UID; the IMMSCADFile marker is
        ' added only for CAD files. The file is related to the vault and, through
        ' SPFFileComposition, to its owner, with the file as UID1 and the owner as UID2.
        Return Obj("MMSFile", pstrUID, "CF_ConfigurationTop", "<ISPFFile SPFLocalFileName=""" & pstrName & """ SPFRemoteFileName=""r_" & pstrUID & """/>" & If(pblnCAD, "<IMMSCADFile/>", "")) &
            Rel("SPFFileVault", pstrUID, "VLT_A") & Rel("SPFFileComposition", pstrUID, pstrOwnerUID)
    End Function

    ''' <summary>The text of the one file of the zip file.</summary>
    Private Shared Function Content(ByVal pstrZipFile As String) As String
        ' Entries.Single throws when the archive has no entries or more than one, so a view or
        ' vault zip with extra entries fails the test.
        Using objZip As Compression.ZipArchive = Compression.ZipFile.OpenRead(pstrZipFile)
            Using objReader As New StreamReader(objZip.Entries.Single().Open())
                Return objReader.ReadToEnd()
            End Using
        End Using
    End Function

    ''' <summary>The values of the nodes of the path (attributes), sorted.</summary>
    Private Shared Function Values(ByVal pobjReply As XmlElement, ByVal pstrPath As String) As String()
        ' Sorting ordinally makes the comparison independent of the order of the reply. Uppercase
        ' comes first: "Part.stp" sorts before "part.prg", because 'P' comes before 'p'.
        Return pobjReply.SelectNodes(pstrPath).Cast(Of XmlNode)().Select(Function(n) n.Value).OrderBy(Function(v) v, StringComparer.Ordinal).ToArray()
    End Function

    ''' <summary>A product ID of the test's own (the project keeps a revision's key reserved in the process for 10 s).</summary>
    Private Shared Function NewID() As String
        ' "P" followed by 8 hex characters of a new GUID, nine characters in all, so no two tests
        ' share a product or its revision keys.
        Return "P" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

#End Region

#Region "Files for view"

    ''' <summary>
    ''' One run asks for the view files of a routine, a plan, a document and the revision itself.
    ''' Each reply must list the revision's CAD file plus the object's own file, in that object's
    ''' view folder.
    ''' </summary>
    <Fact>
    Public Sub FilesForViewOfARoutinePlanDocumentAndRevisionAreTheirVaultFilesBesideThePartsCAD()
        Dim strID As String = NewID()
        ' Matches the revision UID that Revision builds for number A.
        Dim strRev As String = "R_" & strID & "_A"
        ' The CAD file belongs to the revision's version. The program, plan and document each
        ' point at the revision twice, by attribute and by relationship, and each holds one vault
        ' file of its own.
        Dim strData As String = WriteData(Master(strID), Revision(strID, "A"), VaultFile("F_CAD", "Part.stp", "solid A", "V_" & strID & "_A", True),
            Obj("MMSProgram", "PRG_1", "CF_ConfigurationTop", "<IMMSProgram MMSProgramProdRevUID=""" & strRev & """/><ISPFFileComposition/>"), Rel("MMSProductRevisionPartProgram", strRev, "PRG_1"),
            VaultFile("F_PRG", "part.prg", "routine", "PRG_1"),
            Obj("MMSInspectionPlan", "PLN_1", "CF_ConfigurationTop", "<IMMSInspectionPlan MMSPlanProdRevUID=""" & strRev & """/><ISPFFileComposition/>"), Rel("MMSProductRevisionInspectionPlan", strRev, "PLN_1"),
            VaultFile("F_PLN", "plan.txt", "plan", "PLN_1"),
            Obj("MMSProdDocument", "DOC_1", "CF_ConfigurationTop", "<IMMSProdDocument MMSProdDocRevisionUID=""" & strRev & """/><ISPFFileComposition/>"), Rel("MMSProductDocument", strRev, "DOC_1"),
            VaultFile("F_DOC", "drawing.pdf", "document", "DOC_1"))
        ' The requests are keyed by the UID of their object, so each case below can find its own
        ' reply.
        Dim colRequests As New Dictionary(Of String, String)
        For Each strItem As String In {"MMSProgram PRG_1", "MMSInspectionPlan PLN_1", "MMSProdDocument DOC_1", "SPFDesignDocRevision " & strRev}
            Dim arrItem As String() = strItem.Split(" "c)
            ' Each entry is "class UID"; the class names contain no spaces, so Split gives exactly
            ' the two parts.
            colRequests(arrItem(1)) = WriteRequest("MMSPrepareFilesForView", "<Object><" & arrItem(0) & "><IObject UID=""" & arrItem(1) & """/></" & arrItem(0) & "></Object>")
        Next

        ' All four requests follow the data in one run. ReplyOf finds each reply by its request,
        ' so their order in the output does not matter.
        Dim strOutput As String = RunStart(0, {"-data", strData}.Concat(colRequests.Values).ToArray())

        ' Each case holds the UID, the object's own file name and its text. The revision case has
        ' no own file, so Nothing stands there and only Part.stp is expected.
        For Each objCase In {({"PRG_1", "part.prg", "routine"}), ({"PLN_1", "plan.txt", "plan"}), ({"DOC_1", "drawing.pdf", "document"}), ({strRev, Nothing, Nothing})}
            Dim objReply As XmlElement = ReplyOf(strOutput, colRequests(objCase(0)))
            ' The view URL ends with the session and the object's UID, one folder per object.
            Assert.Equal("http://localhost/SPFViewDir/" & mstrSessionID & "/" & objCase(0) & "/", objReply.SelectSingleNode("ViewURL").InnerText)
            ' The expected names are filtered and sorted the same way as Values: for the routine
            ' case, {"Part.stp", "part.prg"}.
            Assert.Equal({"Part.stp", objCase(1)}.Where(Function(n) n IsNot Nothing).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray(), Values(objReply, "File/@Name"))
            ' Only the revision's CAD file is marked as the assembly CAD, never the object's own
            ' file.
            Assert.Equal({"Part.stp"}, Values(objReply, "File[@IsAssemblyCAD='True']/@Name"))
            ' The vault's files, as the vault holds them (compressed), in the object's view folder.
            Dim strViewFolder As String = Path.Combine(Setting("SPFViewDir"), mstrSessionID, objCase(0))
            ' Content opens the file as a zip: these view files stay compressed, as the vault
            ' holds them.
            Assert.Equal("solid A", Content(Path.Combine(strViewFolder, "Part.stp")))
            If objCase(1) IsNot Nothing Then Assert.Equal(objCase(2), Content(Path.Combine(strViewFolder, objCase(1))))
        Next
    End Sub

    ''' <summary>
    ''' Revision B is later than A. The reply lists B's CAD, plan and routine files under Part and
    ''' A's CAD file under PreviousPart, each downloaded into the folder that matches its URL.
    ''' </summary>
    <Fact>
    Public Sub PartFilesForViewAreTheRevisionsFilesOfEachLevelAndThoseOfThePreviousRevision()
        Dim strID As String = NewID()
        Dim strRev As String = "R_" & strID & "_B"
        ' Version B holds a CAD file and a non-CAD note; only the CAD file is expected in the CAD
        ' list.
        Dim strData As String = WriteData(Master(strID), Revision(strID, "A"), Revision(strID, "B", "2024/03/02-08:00:00:000"),
            VaultFile("F_CAD_A", "part_a.stp", "solid A", "V_" & strID & "_A", True), VaultFile("F_CAD_B", "part_b.stp", "solid B", "V_" & strID & "_B", True),
            VaultFile("F_NOTE", "note.txt", "not CAD", "V_" & strID & "_B"),
            Obj("MMSInspectionPlan", "PLN_1", "CF_ConfigurationTop", "<IMMSInspectionPlan MMSPlanProdRevUID=""" & strRev & """/><ISPFFileComposition/>"), Rel("MMSProductRevisionInspectionPlan", strRev, "PLN_1"),
            VaultFile("F_PLN", "plan.txt", "plan", "PLN_1"),
            Obj("MMSProgram", "PRG_1", "CF_ConfigurationTop", "<IMMSProgram MMSProgramProdRevUID=""" & strRev & """/><ISPFFileComposition/>"), Rel("MMSProductRevisionPartProgram", strRev, "PRG_1"),
            VaultFile("F_PRG", "part.prg", "routine", "PRG_1"))
        ' The request asks for revision B with the previous revision included; the FileType value
        ' is passed as the tests' other callers give it.
        Dim strAll As String = WriteRequest("MMSPreparePartFilesForView", "<ProductID>" & strID & "</ProductID><ProductRevision>B</ProductRevision><FileType>3</FileType><IncludePreviousRevision>True</IncludePreviousRevision>")
        Dim strURL As String = "http://localhost/SPFViewDir/" & mstrSessionID & "/"
        Dim strViewFolder As String = Path.Combine(Setting("SPFViewDir"), mstrSessionID)

        Dim strOutput As String = RunStart(0, "-data", strData, strAll)

        Dim objReply As XmlElement = ReplyOf(strOutput, strAll)
        ' The reply names the product and the revision that was asked for.
        Assert.Equal({strID, "B"}, {objReply.SelectSingleNode("Part/@ID").Value, objReply.SelectSingleNode("Part/@Revision").Value})
        ' note.txt sits on the same version but is not a CAD file, so part_b.stp is the only CAD
        ' file listed.
        Assert.Equal({strURL & "Part/CAD/part_b.stp"}, Values(objReply, "Part/CAD/File/@URL"))
        Assert.Equal({strURL & "Part/Inspections/plan.txt"}, Values(objReply, "Part/Inspections/File/@URL"))
        Assert.Equal({strURL & "Part/Routines/part.prg"}, Values(objReply, "Part/Routines/File/@URL"))
        ' The previous revision contributes only its CAD file.
        Assert.Equal({strURL & "PreviousPart/CAD/part_a.stp"}, Values(objReply, "PreviousPart/CAD/File/@URL"))
        ' Downloaded from the vault, decompressed.
        Assert.Equal("solid B", File.ReadAllText(Path.Combine(strViewFolder, "Part", "CAD", "part_b.stp")))
        ' Unlike the files for view above, these are read as plain text, not through Content.
        Assert.Equal("routine", File.ReadAllText(Path.Combine(strViewFolder, "Part", "Routines", "part.prg")))
        Assert.Equal("solid A", File.ReadAllText(Path.Combine(strViewFolder, "PreviousPart", "CAD", "part_a.stp")))
    End Sub

    ''' <summary>
    ''' The assembly's view lists its own CAD file and the files of the latest revision of its child
    ''' part. The older revision's file is left out.
    ''' </summary>
    <Fact>
    Public Sub AssemblyFilesForViewAreTheFilesOfTheRevisionAndOfTheLatestRevisionOfEachPart()
        Dim strID As String = NewID()
        Dim strPartID As String = NewID()
        ' The master marked IMMSAssembly is related by MMSAssemblyAssemblyChild to the child
        ' master. The child has revisions A and B, with B created later.
        Dim strData As String = WriteData(
            Obj("SPFDesignDocMaster", "M_" & strID, "CF_ConfigurationTop", "<IMMSExternalProduct MMSProductProductID=""" & strID & """/><IMMSAssembly/>"), Revision(strID, "A"),
            VaultFile("F_ASM", "assembly.stp", "assembly", "V_" & strID & "_A", True),
            Obj("SPFDesignDocMaster", "M_" & strPartID, "CF_ConfigurationTop", "<IMMSExternalProduct MMSProductProductID=""" & strPartID & """/><IMMSAssemblyChild/>"),
            Revision(strPartID, "A"), Revision(strPartID, "B", "2024/03/02-08:00:00:000"), Rel("MMSAssemblyAssemblyChild", "M_" & strID, "M_" & strPartID),
            VaultFile("F_OLD", "part_a.stp", "part A", "V_" & strPartID & "_A", True), VaultFile("F_PART", "part_b.stp", "part B", "V_" & strPartID & "_B", True))
        Dim strRequest As String = WriteRequest("MMSPrepareAssemblyFilesForView", "<ProductID>" & strID & "</ProductID><ProductRevision>A</ProductRevision>")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, "-data", strData, strRequest), strRequest)

        ' The view folder is named after the assembly revision that was asked for.
        Assert.Equal("http://localhost/SPFViewDir/" & mstrSessionID & "/R_" & strID & "_A/", objReply.SelectSingleNode("ViewURL").InnerText)
        ' part_a.stp belongs to the part's older revision A, so only part_b.stp joins the assembly
        ' file.
        Assert.Equal({"assembly.stp", "part_b.stp"}, Values(objReply, "File/@Name"))
        Assert.Equal({"assembly.stp"}, Values(objReply, "File[@IsAssemblyCAD='True']/@Name"))
        ' The part's file lies in the assembly revision's view folder, still compressed.
        Assert.Equal("part B", Content(Path.Combine(Setting("SPFViewDir"), mstrSessionID, "R_" & strID & "_A", "part_b.stp")))
    End Sub

#End Region

#Region "3-D views"

    ''' <summary>
    ''' When the product has no view yet, the request makes one from its CAD file. The converter's
    ''' OBJ output is zipped into the myVR view folder, and a relationship links the CAD file to the
    ''' new view.
    ''' </summary>
    <Fact>
    Public Sub ViewDataMakesTheViewFromThePartsCADFileWhenThereIsNone()
        Dim strID As String = NewID()
        ' The CAD text has two lines. The note is not a CAD file and gets no view.
        Dim strData As String = WriteData(Master(strID), Revision(strID, "A"),
            VaultFile("F_CAD", "Part.STP", "face one" & ControlChars.Lf & "face two", "V_" & strID & "_A", True), VaultFile("F_NOTE", "note.txt", "not CAD", "V_" & strID & "_A"))
        Dim strRequest As String = WriteRequest("MMSGetmyVRViewData", "<ProductID>" & strID & "</ProductID><ProductRevision>A</ProductRevision><ViewFileOnly>True</ViewFileOnly>")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, "-data", strData, strRequest), strRequest)

        ' One view, of the CAD file: its OBJ file from the converter, zipped into the view folder.
        Dim objView As XmlElement = DirectCast(objReply.SelectSingleNode("Container/MMSmyVRView"), XmlElement)
        ' Exactly one view is made, for the single CAD file.
        Assert.Equal(1, objReply.SelectNodes("Container/MMSmyVRView").Count)
        Dim strZipName As String = DirectCast(objView.SelectSingleNode("IMMSmyVRView"), XmlElement).GetAttribute("MMSmyVRViewRemoteFileName")
        Assert.Equal("part.obj", DirectCast(objView.SelectSingleNode("IObject"), XmlElement).GetAttribute("Name"))
        Assert.EndsWith(".zip", strZipName)
        Assert.EndsWith("/MMSViewDir/FileService/myVR/", objReply.SelectSingleNode("ServerURL").InnerText)
        Dim strObj As String = Content(Path.Combine(ViewFolder("myVR"), strZipName))
        Assert.Contains("o Part", strObj)
        ' The converter writes one vertex line per line of the CAD text: two here.
        Assert.Equal(2, strObj.Split(ControlChars.Lf).Count(Function(l) l.StartsWith("v ")))
        Dim strViewUID As String = DirectCast(objView.SelectSingleNode("IObject"), XmlElement).GetAttribute("UID")
        ' The store is new for each test, so the only MMSFilemyVRView relationship must be the one
        ' this request made, from F_CAD to the new view.
        Dim strRels As String = WriteRequest("MMSGetRels", "<DefUID>MMSFilemyVRView</DefUID>")
        Assert.Equal({"F_CAD>" & strViewUID}, ReplyOf(RunStart(0, strRels), strRels).SelectNodes("Container/Rel/IRel").Cast(Of XmlElement)().Select(Function(r) r.GetAttribute("UID1") & ">" & r.GetAttribute("UID2")).ToArray())
    End Sub

    ''' <summary>
    ''' For ViewFileOnly False, each view of the product and revision is returned with the features
    ''' related to it nested beneath it. The unrelated feature FEA_Other is left out.
    ''' </summary>
    <Fact>
    Public Sub ViewDataHangsTheFeaturesOfEachViewUnderIt()
        Dim strID As String = NewID()
        Dim strData As String = WriteData(Obj("MMSmyVRView", "VW_1", "CF_ConfigurationTop", "<IMMSmyVRView MMSmyVRViewProductID=""" & strID & """ MMSmyVRViewProductRevision=""A"" MMSmyVRViewRemoteFileName=""part.zip""/>"),
            Obj("MMSFeature", "FEA_1", "CF_ConfigurationTop"), Obj("MMSFeature", "FEA_2", "CF_ConfigurationTop"), Obj("MMSFeature", "FEA_Other", "CF_ConfigurationTop"),
            Rel("MMSmyVRViewFeature", "VW_1", "FEA_1"), Rel("MMSmyVRViewFeature", "VW_1", "FEA_2"))
        Dim strRequest As String = WriteRequest("MMSGetmyVRViewData", "<ProductID>" & strID & "</ProductID><ProductRevision>A</ProductRevision><ViewFileOnly>False</ViewFileOnly>")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, "-data", strData, strRequest), strRequest)

        ' The stored remote name part.zip comes back as a full location in the myVR view folder.
        Assert.EndsWith("/MMSViewDir/FileService/myVR/part.zip", DirectCast(objReply.SelectSingleNode("MMSmyVRView/IMMSmyVRView"), XmlElement).GetAttribute("MMSmyVRViewRemoteFileName"))
        Assert.Equal({"FEA_1", "FEA_2"}, Values(objReply, "MMSmyVRView/MMSFeature/IObject/@UID"))
    End Sub

    ''' <summary>
    ''' Loading a view whose remote file is an .obj zips that file in place and renames the view's
    ''' remote file to .zip. Deleting the view removes both the zip and the OBJ.
    ''' </summary>
    <Fact>
    Public Sub AViewFileIsZippedWhenItsViewIsCreatedAndGoesWithTheView()
        ' A GUID name keeps this file apart from those of other tests in the shared view folder.
        Dim strName As String = Guid.NewGuid().ToString("N")
        Dim strObj As String = Path.Combine(ViewFolder("myVR"), strName & ".obj")
        ' The view folder must already hold the OBJ file when the view is loaded.
        File.WriteAllText(strObj, "o part" & ControlChars.Lf & "v 1 2 3" & ControlChars.Lf)
        Dim strData As String = WriteData(Obj("MMSmyVRView", "VW_1", "CF_ConfigurationTop", "<IMMSmyVRView MMSmyVRViewRemoteFileName=""" & strName & ".obj""/>"))

        RunStart(0, "-data", strData)

        ' Same folder and name, with the .zip extension that the load gives the file.
        Dim strZip As String = Path.ChangeExtension(strObj, ".zip")
        Assert.Equal(strName & ".zip", DirectCast(ObjectInStore("VW_1", "MMSCore").SelectSingleNode("IMMSmyVRView"), XmlElement).GetAttribute("MMSmyVRViewRemoteFileName"))
        ' The zip holds exactly the OBJ file, under its original name.
        Using objZip As Compression.ZipArchive = Compression.ZipFile.OpenRead(strZip)
            Assert.Equal({strName & ".obj"}, objZip.Entries.Select(Function(e) e.FullName).ToArray())
        End Using

        Dim strDelete As String = WriteRequest("MMSDeleteObject", "<Object><MMSmyVRView><IObject UID=""VW_1""/></MMSmyVRView></Object>")
        ' The delete is a run of its own, against the store the load left.
        RunStart(0, strDelete)

        ' Both files are gone.
        Assert.False(File.Exists(strZip) OrElse File.Exists(strObj))
    End Sub

#End Region

#Region "CAD conversion"

    ''' <summary>The product's files for a conversion: a STEP file on its latest version, the CAD file type.</summary>
    Private Function ProductToConvert(ByVal pstrID As String, Optional ByVal pstrMore As String = "") As String
        ' The STEP file is not marked as CAD; conversion must make the CAD file. pstrMore adds
        ' further items, such as a scheduler, after the file.
        Return WriteData(Master(pstrID), Revision(pstrID, "A"), Obj("SPFFileType", "FT_CAD", ""),
            VaultFile("F_STEP", "part.step", "solid" & ControlChars.Lf, "V_" & pstrID & "_A"), pstrMore)
    End Function

    ''' <summary>The live relationships of the rel def in the store as "UID1>UID2", sorted.</summary>
    Private Function RelsInStore(ByVal pstrRelDefUID As String) As String()
        ' The request runs in its own start. The result is sorted ordinally so tests can compare
        ' whole arrays.
        Dim strRequest As String = WriteRequest("MMSGetRels", "<DefUID>" & pstrRelDefUID & "</DefUID>")
        Return ReplyOf(RunStart(0, strRequest), strRequest).SelectNodes("Container/Rel/IRel").Cast(Of XmlElement)().Select(Function(r) r.GetAttribute("UID1") & ">" & r.GetAttribute("UID2")).OrderBy(Function(r) r, StringComparer.Ordinal).ToArray()
    End Function

    ''' <summary>The CAD file converted from the file of the UID (its MMSFileCADFile), with the text its vault holds.</summary>
    Private Sub AssertConvertedOnce(ByVal pstrFromUID As String, ByVal pstrVersionUID As String, ByVal pstrContent As String)
        ' Exactly one conversion relationship may exist, which also proves a repeated request made
        ' no second CAD file.
        Dim arrConverted As String() = RelsInStore("MMSFileCADFile")
        Assert.Single(arrConverted)
        ' The text after '>' is the new CAD file's UID: "F_STEP>X" gives X.
        Dim strCADUID As String = arrConverted(0).Substring(arrConverted(0).IndexOf(">"c) + 1)
        Assert.StartsWith(pstrFromUID & ">", arrConverted(0))
        ' The new CAD file must belong to the same version as its source and carry the CAD file
        ' type.
        Assert.Contains(strCADUID & ">" & pstrVersionUID, RelsInStore("SPFFileComposition"))
        Assert.Contains(strCADUID & ">FT_CAD", RelsInStore("SPFFileFileType"))
        Dim objCAD As XmlElement = ObjectInStore(strCADUID, "MMSCore")
        Assert.Equal("part.CAD", DirectCast(objCAD.SelectSingleNode("IObject"), XmlElement).GetAttribute("Name"))
        Assert.NotNull(objCAD.SelectSingleNode("IMMSCADFile"))
        Dim objFile As XmlElement = DirectCast(objCAD.SelectSingleNode("ISPFFile"), XmlElement)
        ' The vault folder and remote name of the new file locate its zip; its text must be the
        ' converter's output.
        Assert.Equal(pstrContent, Content(Path.Combine(objFile.GetAttribute("SPFFileVaultLocalPath"), objFile.GetAttribute("SPFRemoteFileName"))))
    End Sub

    <Fact>
    Public Sub CADConversionConvertsTheLatestVersionsFileIntoAVaultedCADFileOnce()
        Dim strID As String = NewID()
        Dim strConvert As String = WriteRequest("MMSPcDmisCADConversion", "<ProductID>" & strID & "</ProductID><ProductRevision>A</ProductRevision>")

        ' The same conversion request is sent twice in one run; AssertConvertedOnce then requires
        ' a single CAD file.
        Dim strOutput As String = RunStart(0, "-data", ProductToConvert(strID), strConvert, strConvert)

        Assert.Equal("Successful", ReplyOf(strOutput, strConvert).InnerText)
        ' The converter writes a header line ending in the platform's newline, followed by the
        ' source text with its own LF.
        AssertConvertedOnce("F_STEP", "V_" & strID & "_A", "CAD converted from part.step" & Environment.NewLine & "solid" & ControlChars.Lf)
    End Sub

    <Fact>
    Public Sub CADConversionAsASchedulerTaskIsDoneByThePollAndItsTaskReadiedAgain()
        Dim strID As String = NewID()
        ' With RunAsSchedulerTask, the request only creates a task, related to the revision; the
        ' conversion waits for a poll of the scheduler.
        Dim strConvert As String = WriteRequest("MMSPcDmisCADConversion", "<ProductID>" & strID & "</ProductID><ProductRevision>A</ProductRevision><RunAsSchedulerTask>True</RunAsSchedulerTask>")
        Dim strRevision As String = "R_" & strID & "_A"

        ' The extra items add the TCScheduler and relate the downloading task's interface to it,
        ' so the poll of that scheduler picks up the task.
        Dim strOutput As String = RunStart(0, "-data", ProductToConvert(strID, Obj("SPFScheduler", "TCScheduler", "") & Rel("SPFInterfaceDefScheduler", "IMMSTCFileDownloadingTask", "TCScheduler", "")), strConvert)

        Assert.Equal("Successful", ReplyOf(strOutput, strConvert).InnerText)
        ' Nothing has been converted yet.
        Assert.Empty(RelsInStore("MMSFileCADFile"))
        ' Exactly one task is related to the revision. Skipping the revision UID and '>' leaves
        ' the task UID: for "R_P1_A>T9", the revision UID has length 6, so 7 characters are
        ' skipped and "T9" remains.
        Dim strTask As String = RelsInStore("MMSProductRevisionFileTask").Single().Substring(strRevision.Length + 1)
        ' The poll's reply is found under the name "poll".
        Dim objPoll As XmlElement = ReplyOf(RunStart(0, "-poll", "TCScheduler"), "poll")
        Assert.Equal({strTask}, Values(objPoll, "Task/@UID"))
        AssertConvertedOnce("F_STEP", "V_" & strID & "_A", "CAD converted from part.step" & Environment.NewLine & "solid" & ControlChars.Lf)
        ' After the poll, the task is marked processed in the ADMIN domain.
        Assert.Equal("e1SchdProcessed", DirectCast(ObjectInStore(strTask, "ADMIN").SelectSingleNode("ISPFSchedulerTask"), XmlElement).GetAttribute("SPFSchTskStatus"))

        ' Asked again, the processed task is readied again, not made anew.
        RunStart(0, strConvert)
        ' Still one task relationship, to the same task.
        Assert.Equal({strRevision & ">" & strTask}, RelsInStore("MMSProductRevisionFileTask"))
        Assert.Equal("e1SchdReady", DirectCast(ObjectInStore(strTask, "ADMIN").SelectSingleNode("ISPFSchedulerTask"), XmlElement).GetAttribute("SPFSchTskStatus"))
    End Sub

    ''' <summary>
    ''' A latest version without files is fetched from the PLM system: the task writes the input file and
    ''' TC_MMS_Download.bat calling the export tool, which Mono can't run (a .bat through the Windows shell),
    ''' so the job is followed up to that call, whose failure fails the request.
    ''' </summary>
    <Fact>
    Public Sub CADConversionOfAVersionWithoutFilesWritesTheDownloadBatchAndStopsAtItsCall()
        ' The version has no files, so the job goes to the PLM download, which cannot complete
        ' here.
        Dim strID As String = NewID()
        Dim strConvert As String = WriteRequest("MMSPcDmisCADConversion", "<ProductID>" & strID & "</ProductID><ProductRevision>A</ProductRevision>")

        ' One failure is expected: the conversion request. Its reply is an error element.
        Dim objError As XmlElement = ReplyOf(RunStart(1, "-data", WriteData(Master(strID), Revision(strID, "A")), strConvert), strConvert)

        ' The error number that the tests also expect for refused requests.
        Assert.Equal("1329", objError.GetAttribute("Number"))
        Dim strTrace As String = File.ReadAllText(SPF.Diagnostics.Tracing.TraceFile)
        Assert.Contains("TC MMS Link Input data: " & strID & "|A|", strTrace)
        ' Only the trace that follows this job's input line is searched, so traces of other runs
        ' in the same file cannot satisfy the checks below.
        Dim strCall As String = strTrace.Substring(strTrace.IndexOf("TC MMS Link Input data: " & strID & "|A|", StringComparison.Ordinal))
        ' The traced command names the source folder, the output folder and the TC_Input.txt input
        ' file.
        Assert.Matches("TC MMS Link command argument: -source_dir=\S+ -out_file_dir=""[^""]+"" -inp_file=""[^""]+TC_Input.txt""", strCall)
        Assert.Contains("TC MMS Link Batch file: ", strCall)
        ' The failed download attaches no file to the version.
        Assert.Empty(RelsInStore("SPFFileComposition"))
    End Sub

#End Region

#Region "CAD file append"

    ''' <summary>
    ''' A loader instruction (002's IMMSLoaderInstructionDefault, run by the server's loader) appends the CAD
    ''' file uploaded in the session to the CAD file it names, through MMSCADUtilities.AppendCADFile and the
    ''' CAD converter, and the vault holds the result; a CAD file insert instruction leaves it as it was.
    ''' </summary>
    <Fact>
    Public Sub ALoaderInstructionAppendsTheUploadedChildCADFileToItsParentInTheVault()
        ' The session's upload folder is under the temp folder, outside the test's own folder. The
        ' finally block removes it.
        Dim strUploads As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "SPFFileService", mstrSessionID)).FullName
        File.WriteAllText(Path.Combine(strUploads, "child.CAD"), "child part" & ControlChars.Lf)
        ' {0} is the instruction's UID and name, {1} its type. The instruction refers to the
        ' parent file F_PARENT, and RefName gives the uploaded file's name, child.CAD.
        Dim strInstruction As String = "<MMSLoaderInstruction><IObject UID=""{0}"" Name=""{0}""/><IMMSLoaderInstruction MMSLoaderInstructionType=""{1}""/>" &
            "<IRefObject RefUID=""F_PARENT"" RefClass=""MMSFile"" RefName=""child.CAD""/></MMSLoaderInstruction>"
        Try
            ' The folder owns the parent CAD file; the append instruction comes in the same data.
            RunStart(0, "-data", WriteData(Obj("MMSFolder", "FLD_1", "CF_ConfigurationTop", "<ISPFFileComposition/>"),
                VaultFile("F_PARENT", "parent.CAD", "parent part" & ControlChars.Lf, "FLD_1", True), String.Format(strInstruction, "LI_1", "CADFileAppend")))
            Dim strVaultFile As String = Path.Combine(StartSettings(mstrFolder)("SPFVaultFolder"), "VLT_A", "r_F_PARENT")
            ' The vault now holds the parent's text followed by the child's.
            Assert.Equal("parent part" & ControlChars.Lf & "child part" & ControlChars.Lf, Content(strVaultFile))

            Dim strInsert As String = Path.Combine(mstrFolder, "insert.xml")
            ' This data file holds only the insert instruction and relies on the store left by the
            ' first run.
            File.WriteAllText(strInsert, "<Container>" & String.Format(strInstruction, "LI_2", "CADFileInsert") & "</Container>")
            RunStart(0, "-data", strInsert)
            ' The insert leaves the vault file exactly as the append made it.
            Assert.Equal("parent part" & ControlChars.Lf & "child part" & ControlChars.Lf, Content(strVaultFile))
        Finally
            Directory.Delete(strUploads, True)
        End Try
    End Sub

#End Region

#Region "Uploaded part files"

    ''' <summary>
    ''' MMSAttachPartFiles makes, of each of the session's uploads, a plan (its XML plan file loaded into
    ''' its features) or a routine of the revision, the file attached and vaulted; a request without a
    ''' revision, an unknown revision and a file outside the session's uploads are refused.
    ''' </summary>
    <Fact>
    Public Sub AttachPartFilesMakesThePlanAndRoutineOfTheSessionsUploadsUnderTheRevision()
        ' Several requests run in one start. Their results are read from the replies of the expand
        ' and relationship requests that run after them.
        Dim strID As String = NewID()
        Dim strRev As String = "R_" & strID & "_A"
        Dim strUploads As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "SPFFileService", mstrSessionID)).FullName
        ' The plan file holds one surface-point feature, PT1.
        File.WriteAllText(Path.Combine(strUploads, "plan.xml"), "<inspectionPlan><planList><feature type=""surfacePoint"" id=""PT1""><guid value=""F-1""/><point x=""4"" y=""5"" z=""6""/>" &
            "<vector i=""0"" j=""0"" k=""1""/></feature></planList></inspectionPlan>")
        File.WriteAllText(Path.Combine(strUploads, "part.prg"), "routine")
        Dim strAttach As String = WriteRequest("MMSAttachPartFiles", "<ProductID>" & strID & "</ProductID><ProductRevision>A</ProductRevision><InspectionPlanFile>plan.xml</InspectionPlanFile><RoutineFile>part.prg</RoutineFile>")
        Dim strNoRevision As String = WriteRequest("MMSAttachPartFiles", "<ProductID>" & strID & "</ProductID>")
        ' The routine path leads out of the session's upload folder.
        Dim strOutside As String = WriteRequest("MMSAttachPartFiles", "<ProductID>" & strID & "</ProductID><ProductRevision>A</ProductRevision><RoutineFile>../other/part.prg</RoutineFile>")
        ' The product has no revision B.
        Dim strUnknown As String = WriteRequest("MMSAttachPartFiles", "<ProductID>" & strID & "</ProductID><ProductRevision>B</ProductRevision>")
        Dim strParts As String = WriteRequest("MMSExpandGraphDef", "<Object><SPFDesignDocRevision><IObject UID=""" & strRev & """/></SPFDesignDocRevision></Object><GraphDefUID>DGD_MMSPartDetailInfoGraph</GraphDefUID>")
        Dim strFeatures As String = WriteRequest("MMSGetRels", "<DefUID>MMSInspectionPlanFeature</DefUID>")
        Dim strFiles As String = WriteRequest("MMSGetRels", "<DefUID>SPFFileComposition</DefUID>")
        Try
            ' Three requests are expected to fail: the one without a revision, the outside path
            ' and the unknown revision. The data adds the two file types and relates the top
            ' configuration to the vault.
            Dim strOutput As String = RunStart(3, "-data", WriteData(Master(strID), Revision(strID, "A"), Obj("SPFFileType", "FT_Default", ""), Obj("SPFFileType", "FT_PRG", ""),
                Rel("SPFConfigurationItemVault", "CF_ConfigurationTop", "VLT_A", "")), strAttach, strNoRevision, strOutside, strUnknown, strParts, strFeatures, strFiles)

            ' A request that succeeds without a reply is printed as its header followed by "(no
            ' reply)".
            Assert.Contains("== " & strAttach & ": MMSAttachPartFiles" & Environment.NewLine & "(no reply)", strOutput)
            Assert.Equal("Product Revision is not provided in the server request for MMSAttachPartFiles", ReplyOf(strOutput, strNoRevision).InnerText)
            Assert.Equal("1329", ReplyOf(strOutput, strOutside).GetAttribute("Number"))
            Assert.Equal("1329", ReplyOf(strOutput, strUnknown).GetAttribute("Number"))
            ' Under the revision: the plan, its feature loaded from its file, and the routine, each holding its file, in the vault.
            Dim objParts As XmlElement = ReplyOf(strOutput, strParts)
            Dim strPlan As String = DirectCast(objParts.SelectSingleNode("Container/MMSInspectionPlan/IObject"), XmlElement).GetAttribute("UID")
            Dim strRoutine As String = DirectCast(objParts.SelectSingleNode("Container/MMSProgram/IObject"), XmlElement).GetAttribute("UID")
            ' The expected tree is the revision holding the plan and the routine, their UIDs
            ' sorted ordinally.
            Assert.Equal("(" & strRev & "(" & String.Join(",", {strPlan, strRoutine}.OrderBy(Function(u) u, StringComparer.Ordinal)) & "))", Tree(objParts))
            Assert.Equal(strRev, DirectCast(objParts.SelectSingleNode("Container/MMSProgram/IMMSProgram"), XmlElement).GetAttribute("MMSProgramProdRevUID"))
            ' The one feature of plan.xml becomes the plan's only feature.
            Assert.Equal(1, ReplyOf(strOutput, strFeatures).SelectNodes("Container/Rel/IRel[@UID1='" & strPlan & "']").Count)
            ' Each case holds the new object, the file it must hold and a text its vault file must
            ' contain.
            For Each objCase In {({strPlan, "plan.xml", "PT1"}), ({strRoutine, "part.prg", "routine"})}
                ' The file is found through its SPFFileComposition relationship to the object.
                Dim strFile As String = DirectCast(ReplyOf(strOutput, strFiles).SelectSingleNode("Container/Rel/IRel[@UID2='" & objCase(0) & "']"), XmlElement).GetAttribute("UID1")
                Dim objFile As XmlElement = DirectCast(ObjectInStore(strFile, "MMSCore").SelectSingleNode("ISPFFile"), XmlElement)
                Assert.Equal(objCase(1), objFile.GetAttribute("SPFLocalFileName"))
                Assert.Contains(objCase(2), Content(Path.Combine(objFile.GetAttribute("SPFFileVaultLocalPath"), objFile.GetAttribute("SPFRemoteFileName"))))
            Next
        Finally
            ' Removes the session's uploads whether or not the asserts passed.
            Directory.Delete(strUploads, True)
        End Try
    End Sub

#End Region

#Region "PLM tasks"

    ''' <summary>
    ''' The link tool is a batch file that Mono can't run (Process.Start of a .bat through the Windows
    ''' shell): the task is followed up to that call, whose failure it only traces, and is processed.
    ''' </summary>
    <Fact>
    Public Sub APLMXMLPullIsProcessedThoughTheLinkToolFails()
        ' A ready pulling task, whose interface is related to the TCScheduler, so the poll below
        ' picks it up.
        Dim strData As String = WriteData(
            Obj("SPFScheduler", "TCScheduler", ""),
            Obj("SPFSchedulerTask", "TSK_Pull", "", "<ISPFSchedulerTask SPFSchTskStatus=""e1SchdReady"" SPFSchTskStartDate=""2024/03/05-08:00:00:000""/><IMMSPLMXMLPullingTask/>"),
            Rel("SPFInterfaceDefScheduler", "IMMSPLMXMLPullingTask", "TCScheduler", ""))

        ' Data and poll run in one start.
        Dim objPoll As XmlElement = ReplyOf(RunStart(0, "-data", strData, "-poll", "TCScheduler"), "poll")

        ' The poll handles exactly this task.
        Assert.Equal({"TSK_Pull"}, objPoll.SelectNodes("Task/@UID").Cast(Of XmlNode)().Select(Function(n) n.Value).ToArray())
        ' The task ends processed even though the link tool cannot run.
        Assert.Equal("e1SchdProcessed", DirectCast(ObjectInStore("TSK_Pull", "ADMIN").SelectSingleNode("ISPFSchedulerTask"), XmlElement).GetAttribute("SPFSchTskStatus"))
    End Sub

#End Region

End Class
