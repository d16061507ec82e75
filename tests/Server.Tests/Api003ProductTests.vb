Imports System.Collections.Specialized
Imports System.IO
Imports System.Threading
Imports System.Xml
Imports Xunit

''' <summary>
''' 003's product, part, assembly and document-tree APIs and the product revision's unique key, run
''' through the server stand-in's start (SPFStart.modStart.Run): the test writes the data and request
''' files, the start loads the data into a new store and runs the requests, the test reads the replies.
''' Product IDs differ between tests: the project keeps each product revision's unique key reserved
''' in the process for 10 seconds (UniqueKeyUtilities), whatever the store.
''' </summary>
Public Class Api003ProductTests
    Inherits StartTestBase

#Region "Helpers"

    ''' <summary>Writes a data file of the items given; with pblnBase the top configuration and the login user anna come first.</summary>
    Private Function WriteData(ByVal pblnBase As Boolean, ByVal ParamArray parrItems As String()) As String
        ' The six hex characters of a new GUID keep several data files in the same folder apart
        ' within one test, as in the unique-key test, which writes three of them.
        Dim strFile As String = Path.Combine(mstrFolder, "data" & Guid.NewGuid().ToString("N").Substring(0, 6) & ".xml")
        ' The items are joined, in the order given, inside one Container element. When pblnBase is
        ' False, only the items go in, with no configuration or login user; the second and third
        ' files of the unique-key test are written this way.
        File.WriteAllText(strFile, "<Container>" & If(pblnBase,
            Obj("SPFConfiguration", "CF_ConfigurationTop", "") &
            Obj("SPFLoginUser", "USR_anna", "", "<ISPFLoginUser SPFLoginName=""anna""/><IMMSOrg MMSOrgID=""ORG1""/>"), "") &
            String.Join("", parrItems) & "</Container>")
        ' The full path is returned because callers pass it straight after a "-data" argument.
        Return strFile
    End Function

    ''' <summary>Runs the start on the test's store with the arguments; returns what it printed.</summary>
    Private Function RunStart(ByVal pintFailures As Integer, ByVal ParamArray parrArguments As String()) As String
        ' Each call builds its settings afresh from the test's folder, so two runs within one test
        ' point at the same folder.
        Dim colSettings As NameValueCollection = StartSettings(mstrFolder)
        Using objOut As New StringWriter()
            ' The start writes everything it prints into objOut, including load counts, messages
            ' and the replies. This is what lets the tests search the output and pick replies out
            ' of it.
            Dim intExit As Integer = SPFStart.modStart.Run(parrArguments, colSettings, objOut)
            ' The exit code must equal the number of failures the caller expects, for example 1 in
            ' the unique-key test. On a mismatch, the message carries the whole printed output.
            Assert.True(intExit = pintFailures, "Exit code " & intExit & ":" & Environment.NewLine & objOut.ToString())
            Return objOut.ToString()
        End Using
    End Function

    ''' <summary>A product revision (optional layers of a design revision) of the product ID and number.</summary>
    Private Shared Function Revision(ByVal pstrUID As String, ByVal pstrProductID As String, ByVal pstrNumber As String, Optional ByVal pstrName As String = "Bracket") As String
        ' Unlike Rev, this revision has no domain, state, creation date or master relationship.
        ' The product ID goes in as given, so the caller adds mstrP itself, as the unique-key test
        ' does.
        Return "<SPFDesignDocRevision><IObject UID=""" & pstrUID & """ Name=""" & pstrName & """ Config=""CF_ConfigurationTop""/>" &
            "<IMMSExternalProductRevision ProductID=""" & pstrProductID & """ ProductRevisionRevision=""" & pstrNumber & """/></SPFDesignDocRevision>"
    End Function

    ''' <summary>The prefix of the test's product IDs (the unique keys of their revisions are reserved per process).</summary>
    Private ReadOnly mstrP As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 6) & "-"

    ''' <summary>
    ''' A product master of the ID (with the prefix) and name; its extra layers follow. Products live in
    ''' the domain SPFAUTHORING, where the project's SQL and lookups find them.
    ''' </summary>
    Private Function Master(ByVal pstrUID As String, ByVal pstrID As String, ByVal pstrName As String, Optional ByVal pstrMore As String = "", Optional ByVal pstrIObject As String = "") As String
        ' pstrIObject is placed raw among the IObject attributes, as with Housing's CreationDate.
        ' pstrMore follows IMMSExternalProduct as sibling layers, such as the top-line and access
        ' layers. The ID gets mstrP in front, so "P1" becomes something like "Tab12cd-P1".
        Return "<SPFDesignDocMaster><IObject UID=""" & pstrUID & """ Name=""" & pstrName & """ DomainUID=""SPFAUTHORING"" Config=""CF_ConfigurationTop"" " & pstrIObject & "/>" &
            "<IMMSExternalProduct MMSProductProductID=""" & mstrP & pstrID & """/>" & pstrMore & "</SPFDesignDocMaster>"
    End Function

    ''' <summary>A revision of the product (ID with the prefix) in a state, created on the date, below its master.</summary>
    Private Function Rev(ByVal pstrMasterUID As String, ByVal pstrUID As String, ByVal pstrID As String, ByVal pstrNumber As String, ByVal pstrState As String, Optional ByVal pstrDate As String = "2024/01/01") As String
        ' The name comes from mcolNames by the short ID, so an ID missing from that dictionary
        ' throws. The date gets "-00:00:00:000" added, so the default becomes
        ' "2024/01/01-00:00:00:000". The SPFDocumentRevisions relationship from the master follows
        ' the object.
        Return "<SPFDesignDocRevision><IObject UID=""" & pstrUID & """ Name=""" & mcolNames(pstrID) & """ DomainUID=""SPFAUTHORING"" Config=""CF_ConfigurationTop"" CreationDate=""" & pstrDate & "-00:00:00:000""/>" &
            "<ISPFDocumentRevision SPFRevState=""" & pstrState & """/><IMMSExternalProductRevision ProductID=""" & mstrP & pstrID & """ ProductRevisionRevision=""" & pstrNumber & """/></SPFDesignDocRevision>" &
            Rel("SPFDocumentRevisions", pstrMasterUID, pstrUID)
    End Function

    ''' <summary>A version of the revision holding a file.</summary>
    Private Shared Function VersionWithFile(ByVal pstrRevisionUID As String, ByVal pstrUID As String, ByVal pstrFileUID As String) As String
        ' This yields four items: the version, the file, the revision-to-version relationship, and
        ' the SPFFileComposition relationship from the file to the version. These files are what
        ' IncludeFiles answers below, such as F_P1 under M_P1.
        Return Obj("SPFDesignDocVersion", pstrUID, "CF_ConfigurationTop") & Obj("MMSFile", pstrFileUID, "CF_ConfigurationTop") &
            Rel("SPFRevisionVersions", pstrRevisionUID, pstrUID) & Rel("SPFFileComposition", pstrFileUID, pstrUID)
    End Function

    ''' <summary>The names of the test's products (their revisions take them too).</summary>
    Private ReadOnly mcolNames As New Dictionary(Of String, String) From {{"P1", "Bracket"}, {"C1", "Screw"}, {"C2", "Thread"}, {"P2", "Housing"}, {"P3", "Cover"}, {"P4", "Lid"}}

    ''' <summary>
    ''' Neither the scope nor public access is restricted. Thread (C2) is given no access layer at
    ''' all, while Cover and Lid (P3, P4) in the filter test use restricted variants.
    ''' </summary>
    Private Const mstrPublic As String = "<IMMSAccessControl MMSScopeRestricted=""False"" MMSPublicAccessRestricted=""False""/>"
    ''' <summary>
    ''' Only Bracket and Housing carry this marker. Screw gets a plain IMMSAssembly, so the tests
    ''' expect it only below Bracket or when looked up by its exact ID.
    ''' </summary>
    Private Const mstrTopLine As String = "<IMMSAssembly MMSAssemblyIsTopLine=""True""/>"

    ''' <summary>
    ''' Bracket (P1, top line, public): revisions A (superseded) and B (current, with a version holding
    ''' F_P1), child Screw (C1, an assembly, with F_C1) and its child Thread (C2); Housing (P2, top line,
    ''' public, created in 2020): revision A (working).
    ''' </summary>
    Private Function Products() As String()
        ' The tests rely on these differences: A superseded against B current, with B dated later;
        ' Housing's master created in 2020 while its revision keeps the default 2024 date; and the
        ' chain M_P1 → M_C1 → M_C2 built from the two MMSAssemblyAssemblyChild relationships.
        Return {Master("M_P1", "P1", "Bracket", mstrTopLine & mstrPublic), Rev("M_P1", "R_P1_A", "P1", "A", "e1SUPERSEDED"),
            Rev("M_P1", "R_P1_B", "P1", "B", "e1CURRENT", "2024/02/01"), VersionWithFile("R_P1_B", "V_P1_B", "F_P1"),
            Master("M_C1", "C1", "Screw", "<IMMSAssembly/><IMMSAssemblyChild/>" & mstrPublic), Rev("M_C1", "R_C1_A", "C1", "A", "e1CURRENT"),
            VersionWithFile("R_C1_A", "V_C1_A", "F_C1"),
            Master("M_C2", "C2", "Thread", "<IMMSAssemblyChild/>"), Rev("M_C2", "R_C2_A", "C2", "A", "e1CURRENT"),
            Rel("MMSAssemblyAssemblyChild", "M_P1", "M_C1"), Rel("MMSAssemblyAssemblyChild", "M_C1", "M_C2"),
            Master("M_P2", "P2", "Housing", mstrTopLine & mstrPublic, "CreationDate=""2020/01/01-00:00:00:000"""), Rev("M_P2", "R_P2_A", "P2", "A", "e1WORKING")}
    End Function

    ''' <summary>The attributes named of each element of the path, "a/b/c" each, joined by ";" (the prefix of the product IDs left out).</summary>
    Private Function Rows(ByVal pobjReply As XmlElement, ByVal pstrPath As String, ByVal ParamArray parrAttributes As String()) As String
        ' The path is evaluated relative to the element given. Each element's attributes are
        ' joined by "/" and the elements by ";". A missing attribute gives an empty field, and no
        ' match gives "". The prefix is stripped from the whole string, names included; two
        ' products give, for example, "P1/Bracket/B;P2/Housing/A".
        Return String.Join(";", pobjReply.SelectNodes(pstrPath).Cast(Of XmlElement)().Select(
            Function(e) String.Join("/", parrAttributes.Select(Function(a) e.GetAttribute(a))))).Replace(mstrP, "")
    End Function

    ''' <summary>The rows of Rows sorted.</summary>
    Private Shared Function Sorted(ByVal pstrRows As String) As String
        ' The ordinal sort makes the assertions independent of reply order. An empty string splits
        ' into one empty row and comes back as "", which the PL_A case expects.
        Return String.Join(";", pstrRows.Split(";"c).OrderBy(Function(r) r, StringComparer.Ordinal))
    End Function

    ''' <summary>The UIDs of the objects of the reply's container, sorted.</summary>
    Private Shared Function UIDs(ByVal pobjReply As XmlElement) As String
        ' Only the IObject of each direct child of Container counts. When given a TreeNode
        ' element, the path starts at that node; no objects gives "".
        Return String.Join(",", pobjReply.SelectNodes("Container/*/IObject").Cast(Of XmlElement)().Select(Function(o) o.GetAttribute("UID")).OrderBy(Function(u) u, StringComparer.Ordinal))
    End Function

#End Region

#Region "Unique keys"

    <Fact>
    Public Sub ProductRevisionWithANumberTakenIsRefusedWithTheCodesMessage()
        ' The second file reuses product UK1 and number A under another UID, so its key clashes
        ' with the first file. The third file has a key of its own.
        Dim strFirst As String = WriteData(True, Revision("R_UK1_A", mstrP & "UK1", "A"))
        Dim strSecond As String = WriteData(False, Revision("R_UK1_A2", mstrP & "UK1", "A"))
        Dim strOther As String = WriteData(False, Revision("R_UK2_A", mstrP & "UK2", "A"))

        ' In one process the key is still reserved by the first create.
        Dim strOutput As String = RunStart(1, "-data", strFirst, "-data", strSecond)
        ' Because both files load in one run, the clash is reported as coming from another
        ' process, and the run counts one failure.
        Assert.Contains("another revision with same number A has been created by another process", strOutput)

        ' Once the reservation has lapsed, the key is found in the store.
        Thread.Sleep(11000)
        ' strOther loads first in a new run without the base items, and the expected failure count
        ' stays 1, from strSecond's clash.
        strOutput = RunStart(1, "-data", strOther, "-data", strSecond)
        ' One object and no relationships, because Revision yields a single element and no Rel.
        Assert.Contains("Loaded 1 objects and 0 relationships from " & strOther, strOutput)
        ' "Bracket" is Revision's default name, used here since no name was passed.
        Assert.Contains("Unique Key is not unique for Product Revision Bracket, another revision with same number A exists in the database", strOutput)
    End Sub

#End Region

#Region "Products, parts and assemblies"

    <Fact>
    Public Sub ProductsAndPartsAnswerEachMastersLatestRevisionByNumber()
        Dim strData As String = WriteData(True, Products())
        Dim strTop As String = WriteRequest("MMSGetProducts", "")
        ' Screw is not a top-line product, so it is absent from the unfiltered reply but found by
        ' its full ID.
        Dim strChild As String = WriteRequest("MMSGetProducts", "<ProductID>" & mstrP & "C1</ProductID>")
        ' "P*" matches both P1 and P2 by ID, so P2's absence from the expected reply comes from
        ' the CreatedInDays filter.
        Dim strRecent As String = WriteRequest("MMSGetProducts", "<ProductID>" & mstrP & "P*</ProductID><CreatedInDays>30</CreatedInDays>")
        Dim strNone As String = WriteRequest("MMSGetProducts", "<ProductName>Nothing</ProductName>")
        Dim strParts As String = WriteRequest("MMSGetParts", "<ProductName>Bracket</ProductName>")
        ' This request has an empty body, and its expected reply is an empty Reply with no
        ' Container.
        Dim strTest As String = WriteRequest("TestTCIntServerAPI", "")

        ' The data file comes first, then each request file. ReplyOf later picks each reply out of
        ' the output by its request file.
        Dim strOutput As String = RunStart(0, "-data", strData, strTop, strChild, strRecent, strNone, strParts, strTest)

        ' A superseded revision is not the latest; a child part is found by its exact ID only.
        Assert.Equal("P1/Bracket/B;P2/Housing/A", Sorted(Rows(ReplyOf(strOutput, strTop), "Products/Product", "ID", "Name", "Revision")))
        Assert.Equal("C1/Screw/A", Rows(ReplyOf(strOutput, strChild), "Products/Product", "ID", "Name", "Revision"))
        Assert.Equal("P1/Bracket/B", Rows(ReplyOf(strOutput, strRecent), "Products/Product", "ID", "Name", "Revision"))
        ' A request that matches nothing still answers an empty Container rather than an error,
        ' and the run keeps exit code 0.
        Assert.Equal("<Reply><Container /></Reply>", ReplyOf(strOutput, strNone).OuterXml)
        ' Parts answer the master's UID along with the latest revision, B, found by name.
        Assert.Equal("P1/B/Bracket/M_P1", Rows(ReplyOf(strOutput, strParts), "Parts/Part", "ID", "Revision", "Name", "MasterUID"))
        Assert.Equal("<Reply />", ReplyOf(strOutput, strTest).OuterXml)
    End Sub

    <Fact>
    Public Sub ProductsFilteredGoByIDNameDateScopeAndAccess()
        ' Cover (P3) is scope-restricted to plant PL_B, and Lid (P4) has public access restricted,
        ' with ben as its owner. The cases below pick each of them out by the matching filter.
        Dim strData As String = WriteData(True, Products().Concat({
            Obj("SPFPlant", "PL_A", "CF_ConfigurationTop"), Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"),
            Obj("SPFLoginUser", "USR_ben", "", "<ISPFLoginUser SPFLoginName=""ben""/><IMMSOrg MMSOrgID=""ORG1""/>"),
            Master("M_P3", "P3", "Cover", mstrTopLine & "<IMMSAccessControl MMSScopeRestricted=""True"" MMSPublicAccessRestricted=""False""/>"),
            Rev("M_P3", "R_P3_A", "P3", "A", "e1CURRENT"), Rel("MMSAccessControlScope", "M_P3", "PL_B"),
            Master("M_P4", "P4", "Lid", mstrTopLine & "<IMMSAccessControl MMSScopeRestricted=""False"" MMSPublicAccessRestricted=""True""/>"),
            Rev("M_P4", "R_P4_A", "P4", "A", "e1CURRENT"), Rel("MMSAccessControlOwner", "M_P4", "USR_ben")}).ToArray())
        ' What each filter answers (product/revision), and the filter.
        Dim arrCases As String(,) = {
            {"P1/B;P2/A;P3/A", ""},
            {"P1/B", "<ProductID>" & mstrP.ToLower() & "p1</ProductID>"},
            {"P2/A", "<ProductName>Hous*</ProductName>"},
            {"P1/B;P3/A", "<CreatedFromDate>2024/01/01-00:00:00:000</CreatedFromDate>"},
            {"P1/B;P2/A", "<MMSDataScopeType>OnlyPublicScope</MMSDataScopeType>"},
            {"P3/A", "<MMSDataScopeType>OnlyPrivateScope</MMSDataScopeType><PlantUID>PL_B</PlantUID>"},
            {"", "<MMSDataScopeType>OnlyPrivateScope</MMSDataScopeType><PlantUID>PL_A</PlantUID>"},
            {"P4/A", "<MMSDataAccessType>OnlyPrivateAccess</MMSDataAccessType><ParticipantUID>USR_ben</ParticipantUID>"}}
        Dim colFiles As New List(Of String)
        For intCase As Integer = 0 To arrCases.GetLength(0) - 1
            ' The request files are added in the same order as the rows of arrCases, so index
            ' intCase pairs each file with its expected answer.
            colFiles.Add(WriteRequest("MMSGetProductsFiltered", arrCases(intCase, 1)))
        Next
        ' With SerializeAs IOBJECT, the reply carries the masters as objects in a Container
        ' instead of Product rows.
        Dim strObjects As String = WriteRequest("MMSGetProductsFiltered", "<ProductID>" & mstrP & "P*</ProductID><SerializeAs>IOBJECT</SerializeAs>")

        ' ParamArray takes one array here, so the data arguments, the case files and the object
        ' request are joined into it in that order.
        Dim strOutput As String = RunStart(0, {"-data", strData}.Concat(colFiles).Concat({strObjects}).ToArray())

        For intCase As Integer = 0 To arrCases.GetLength(0) - 1
            ' The unfiltered case leaves out Lid, and the PL_A case expects "", meaning no Product
            ' element at all. The lower-case ID case expects P1, so ID matching ignores case.
            Assert.Equal(arrCases(intCase, 0), Sorted(Rows(ReplyOf(strOutput, colFiles(intCase)), "Products/Product", "ID", "Revision")))
        Next
        ' As objects: the products themselves, the one with children marked so.
        Dim objReply As XmlElement = ReplyOf(strOutput, strObjects)
        ' Lid (M_P4) is missing here too, although its ID matches "P*".
        Assert.Equal("M_P1,M_P2,M_P3", UIDs(objReply))
        ' Only Bracket has an assembly child (Screw), and its IMMSAssembly layer in the reply
        ' carries DynProductHasChild="True".
        Assert.Equal("True", Rows(objReply, "Container/SPFDesignDocMaster[IObject/@UID='M_P1']/IMMSAssembly", "DynProductHasChild"))
        ' "" covers both a missing IMMSAssembly layer and one without the attribute, since Rows
        ' yields "" in either case.
        Assert.Equal("", Rows(objReply, "Container/SPFDesignDocMaster[IObject/@UID='M_P2']/IMMSAssembly", "DynProductHasChild"))
    End Sub

    <Fact>
    Public Sub PartsWithRevisionAndPartsInfoListTheRevisionsAndWhereEachPartSits()
        Dim strData As String = WriteData(True, Products())
        Dim strParts As String = WriteRequest("MMSGetPartsWithRevision", "")
        ' R_Gone names no revision, yet the run still exits with 0. Only Thread's part is
        ' expected, so the unknown UID is simply left out.
        Dim strInfo As String = WriteRequest("MMSGetPartsInfoWithUIDs", "<RevisionUID>R_C2_A</RevisionUID><RevisionUID>R_Gone</RevisionUID>")

        Dim strOutput As String = RunStart(0, "-data", strData, strParts, strInfo)

        ' The top-line products and the parts below them, each with its revisions.
        Dim objParts As XmlElement = ReplyOf(strOutput, strParts)
        ' Unlike MMSGetProducts, this lists the parts below the top-line products as well, four
        ' masters in all.
        Assert.Equal("M_C1/Screw;M_C2/Thread;M_P1/Bracket;M_P2/Housing", Sorted(Rows(objParts, "Parts/Part", "UID", "Name")))
        ' Both of Bracket's revisions are listed, the superseded A included, in that order.
        Assert.Equal("R_P1_A/A;R_P1_B/B", Rows(objParts, "Parts/Part[@UID='M_P1']/Revision", "UID", "Number"))
        ' A part's place: the chain from its top product down to it.
        Dim objInfo As XmlElement = ReplyOf(strOutput, strInfo)
        Assert.Equal("M_C2/Thread", Rows(objInfo, "Parts/Part", "UID", "Name"))
        Assert.Equal("R_C2_A/A", Rows(objInfo, "Parts/Part/Revision", "UID", "Number"))
        ' The "//Product" rows come in document order, from the top product down to the part
        ' itself: Bracket, Screw, Thread.
        Assert.Equal("M_P1;M_C1;M_C2", Rows(objInfo, "Parts/Part//Product", "UID"))
    End Sub

    <Fact>
    Public Sub PartDetailsInfoExpandsTheRevisionsByEachGraph()
        ' The plan and the program are tied to revision B, and the document to revision A, each by
        ' its own relationship and a UID attribute.
        Dim strData As String = WriteData(True, Products().Concat({
            Obj("MMSInspectionPlan", "PLAN_1", "CF_ConfigurationTop", "<IMMSInspectionPlan MMSPlanProdRevUID=""R_P1_B""/>"), Obj("MMSProgram", "PRG_1", "CF_ConfigurationTop", "<IMMSProgram MMSProgramProdRevUID=""R_P1_B""/>"),
            Obj("MMSProdDocument", "DOC_1", "CF_ConfigurationTop", "<IMMSProdDocument MMSProdDocRevisionUID=""R_P1_A""/>"),
            Rel("MMSProductRevisionInspectionPlan", "R_P1_B", "PLAN_1"), Rel("MMSProductRevisionPartProgram", "R_P1_B", "PRG_1"),
            Rel("MMSProductDocument", "R_P1_A", "DOC_1")}).ToArray())
        Dim strInfo As String = WriteRequest("MMSGetPartDetailsInfo", "<ProductID>" & mstrP & "P1</ProductID>")
        Dim strWithDocs As String = WriteRequest("MMSGetPartDetailsInfo", "<ProductID>" & mstrP & "P1</ProductID><ProductDetails>IncludeDocuments</ProductDetails>")
        Dim strDocsOnly As String = WriteRequest("MMSGetPartDetailsInfo", "<ProductID>" & mstrP & "P1</ProductID><ProductDetails>DocumentsOnly</ProductDetails>")

        Dim strOutput As String = RunStart(0, "-data", strData, strInfo, strWithDocs, strDocsOnly)

        ' By default, plans and programs are expanded under their revision, but documents are not.
        Assert.Equal("(R_P1_A,R_P1_B(PLAN_1,PRG_1))", Tree(ReplyOf(strOutput, strInfo)))
        Assert.Equal("(R_P1_A(DOC_1),R_P1_B(PLAN_1,PRG_1))", Tree(ReplyOf(strOutput, strWithDocs)))
        ' DocumentsOnly keeps DOC_1 under revision A and drops the plan and program, so revision B
        ' is listed bare.
        Assert.Equal("(R_P1_A(DOC_1),R_P1_B)", Tree(ReplyOf(strOutput, strDocsOnly)))
    End Sub

    <Fact>
    Public Sub AssemblyAndAssemblyRevisionAreFoundByIDNameAndNumber()
        Dim strData As String = WriteData(True, Products())
        Dim strByID As String = WriteRequest("MMSGetAssembly", "<ProductID>" & mstrP & "C1</ProductID>")
        Dim strByName As String = WriteRequest("MMSGetAssembly", "<ProductName>Housing</ProductName>")
        ' The ID and the name here belong to different products, and the expected answer is empty,
        ' so both must match the same product.
        Dim strBoth As String = WriteRequest("MMSGetAssembly", "<ProductID>" & mstrP & "C1</ProductID><ProductName>Housing</ProductName>")
        Dim strRevision As String = WriteRequest("MMSGetAssemblyRevision", "<ProductID>" & mstrP & "P1</ProductID><ProductRevision>A</ProductRevision>")
        Dim strRevisionByName As String = WriteRequest("MMSGetAssemblyRevision", "<ProductName>Bracket</ProductName><ProductRevision>B</ProductRevision>")
        ' There is no revision C, so the reply is an empty Container and the run counts no
        ' failure.
        Dim strNoRevision As String = WriteRequest("MMSGetAssemblyRevision", "<ProductID>" & mstrP & "P1</ProductID><ProductRevision>C</ProductRevision>")

        Dim strOutput As String = RunStart(0, "-data", strData, strByID, strByName, strBoth, strRevision, strRevisionByName, strNoRevision)

        Assert.Equal("M_C1", UIDs(ReplyOf(strOutput, strByID)))
        Assert.Equal("M_P2", UIDs(ReplyOf(strOutput, strByName)))
        Assert.Equal("", UIDs(ReplyOf(strOutput, strBoth)))
        ' Revision A is found by its number even though it is superseded.
        Assert.Equal("R_P1_A", UIDs(ReplyOf(strOutput, strRevision)))
        Assert.Equal("R_P1_B", UIDs(ReplyOf(strOutput, strRevisionByName)))
        Assert.Equal("<Reply><Container /></Reply>", ReplyOf(strOutput, strNoRevision).OuterXml)
    End Sub

    <Fact>
    Public Sub AssemblyLinesHangThePartsBelowTheirProductWithFilesAndToTheLevelAsked()
        Dim strData As String = WriteData(True, Products())
        Dim strLine As String = WriteRequest("MMSGetAssemblyLine", "<ProductID>" & mstrP & "P1</ProductID>")
        ' ProductLevel 1 stops one level below Bracket, so Thread is left out.
        Dim strLevel As String = WriteRequest("MMSGetAssemblyLine", "<ProductID>" & mstrP & "P1</ProductID><ProductLevel>1</ProductLevel>")
        ' With IncludeFiles, each product's file comes before its child parts: F_P1 under Bracket,
        ' F_C1 under Screw.
        Dim strFiles As String = WriteRequest("MMSGetAssemblyLine", "<ProductID>" & mstrP & "P1</ProductID><IncludeFiles>True</IncludeFiles>")
        Dim strFilesLevel As String = WriteRequest("MMSGetAssemblyLine", "<ProductID>" & mstrP & "P1</ProductID><IncludeFiles>True</IncludeFiles><ProductLevel>1</ProductLevel>")
        ' The product is given as an object here, so the line starts at Screw's master rather than
        ' a top-line product.
        Dim strObject As String = WriteRequest("MMSGetAssemblyLine", "<Object><SPFDesignDocMaster><IObject UID=""M_C1""/></SPFDesignDocMaster></Object>")
        Dim strLines As String = WriteRequest("MMSGetAssemblyLines", "<ProductID>" & mstrP & "P1</ProductID>")
        Dim strParts As String = WriteRequest("MMSGetPartsForProduct", "<ProductID>" & mstrP & "P1</ProductID><ProductRevision>B</ProductRevision>")

        Dim strOutput As String = RunStart(0, "-data", strData, strLine, strLevel, strFiles, strFilesLevel, strObject, strLines, strParts)

        Assert.Equal("(M_P1(M_C1(M_C2)))", Tree(ReplyOf(strOutput, strLine)))
        Assert.Equal("(M_P1(M_C1))", Tree(ReplyOf(strOutput, strLevel)))
        Assert.Equal("(M_P1(F_P1,M_C1(F_C1,M_C2)))", Tree(ReplyOf(strOutput, strFiles)))
        Assert.Equal("(M_P1(F_P1,M_C1(F_C1)))", Tree(ReplyOf(strOutput, strFilesLevel)))
        Assert.Equal("(M_C1(M_C2))", Tree(ReplyOf(strOutput, strObject)))
        ' The product and its lines, each part with the number of its latest revision.
        Dim objLines As XmlElement = ReplyOf(strOutput, strLines)
        ' WriteAccess is answered for the login user anna, who comes with the base items.
        Assert.Equal("P1/B/Bracket/True", Rows(objLines, "Product", "ID", "Revision", "Name", "WriteAccess"))
        Assert.Equal("C1/A/Screw;C2/A/Thread", Rows(objLines, "Product//Part", "ID", "Revision", "Name"))
        ' The union path yields nodes in document order, so the product comes before its parts.
        Assert.Equal("P1/B;C1/A;C2/A", Rows(ReplyOf(strOutput, strParts), "//Product|//Part", "ID", "Revision"))
    End Sub

    <Fact>
    Public Sub DocTreeDataHasATreeNodeForEachLoadTreeMethodOfTheUser()
        Dim colItems As New List(Of String)(Products())
        ' anna reaches ROLE_MMS through RA_1 and its configuration relationship, and the role
        ' reaches access group AG_1. DC_Drawing is a member of the category class.
        colItems.AddRange({Obj("SPFPlant", "PL_A", "CF_ConfigurationTop"),
            Obj("SPFRole", "ROLE_MMS", "", "<IMMSRole/>"), Obj("SPFRoleAssignment", "RA_1", ""), Rel("SPFRoleAssignmentUser", "RA_1", "USR_anna", ""),
            Rel("SPFRoleAssignmentRole", "RA_1", "ROLE_MMS", ""), Rel("SPFRoleAssignmentConfigItem", "RA_1", "CF_ConfigurationTop", "", "DomainUID=""ADMIN"""),
            Obj("SPFAccessGroup", "AG_1", ""), Obj("SPFClientAPI", "C_MMSClientAPI", ""), Rel("SPFRoleAccessGroup", "ROLE_MMS", "AG_1", ""),
            Obj("SQDocumentClass", "DC_SmartQuality_Document_Category_1", ""), Obj("SQDocumentClass", "DC_Drawing", ""),
            Rel("SPFClassMember", "DC_SmartQuality_Document_Category_1", "DC_Drawing", "")})
        ' A method of each tree kind, and one that loads no tree.
        For Each arrMethod As String() In {({"M_Doc", "DocumentTypes", "LoadTree"}), ({"M_Factory", "Factory", "LoadTree"}), ({"M_Product", "Product", "LoadTree"}), ({"M_View", "Product", "View"})}
            ' Each method is linked to AG_1 and to the client API, and its SPFArgument1 and
            ' SPFArgument3 carry the tree kind and "LoadTree" or "View".
            colItems.Add(Obj("SPFMethod", arrMethod(0), "", "<ISPFMethod SPFArgument1=""" & arrMethod(1) & """ SPFArgument3=""" & arrMethod(2) & """/>") &
                Rel("SPFAccessGroupMethod", "AG_1", arrMethod(0), "") & Rel("SPFClientAPIMethods", "C_MMSClientAPI", arrMethod(0), ""))
        Next
        Dim strRequest As String = WriteRequest("MMSGetDocTreeData", "")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, "-data", WriteData(True, colItems.ToArray()), strRequest), strRequest)

        ' Sorting by Type fixes the nodes' indexes as 0 DocumentTypes, 1 Factory, 2 Product.
        Dim colNodes As List(Of XmlElement) = objReply.SelectNodes("TreeNodes/TreeNode").Cast(Of XmlElement)().OrderBy(Function(n) n.GetAttribute("Type"), StringComparer.Ordinal).ToList()
        ' Exactly three nodes are expected: M_View shares the Product kind but is not a LoadTree
        ' method, and no fourth node appears.
        Assert.Equal({"DocumentTypes", "Factory", "Product"}, colNodes.Select(Function(n) n.GetAttribute("Type")).ToArray())
        ' Only the member class DC_Drawing is listed, not the category class above it.
        Assert.Equal("DC_Drawing", UIDs(colNodes(0)))
        Assert.Equal("PL_A", UIDs(colNodes(1)))
        ' The Product node holds the top-line masters only, with neither Screw nor Thread.
        Assert.Equal("M_P1,M_P2", UIDs(colNodes(2)))
        Assert.Equal("True", Rows(colNodes(2), "Container/SPFDesignDocMaster[IObject/@UID='M_P1']/IMMSAssembly", "DynProductHasChild"))
    End Sub

#End Region

End Class
