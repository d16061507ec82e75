Imports System.IO
Imports System.Xml
Imports Xunit

''' <summary>
''' 003's deletes, inspection plans and change notification through the start, on the products of
''' Api003ProductTests (the helpers are there).
''' </summary>
Partial Public Class Api003ProductTests

    ''' <summary>The UIDs given that the store still holds as live objects (asked of GetObjByUIDAndDomain after the run), joined by ",".</summary>
    Private Function Alive(ByVal ParamArray parrUIDs As String()) As String
        Dim colFiles As List(Of String) = parrUIDs.Select(Function(u) WriteRequest("GetObjByUIDAndDomain", "<UID>" & u & "</UID>")).ToList()
        ' Each UID gets its own lookup request file, in argument order, so colFiles(i) always
        ' belongs to parrUIDs(i) in the filter below.
        Dim strOutput As String = RunStart(0, colFiles.ToArray())
        ' A UID counts as alive when its reply's Container holds any element, and the result keeps
        ' argument order: asking for "A","B","C" when only B and C are found gives "B,C", and
        ' finding none gives "".
        Return String.Join(",", Enumerable.Range(0, parrUIDs.Length).Where(Function(i) ReplyOf(strOutput, colFiles(i)).SelectNodes("Container/*").Count > 0).Select(Function(i) parrUIDs(i)))
    End Function

    ''' <summary>A plan of R_P1_B, a routine of R_C1_A and a product document of R_P1_A, related to them.</summary>
    Private Shared Function PlanRoutineAndDocument() As String()
        ' Each of the three objects hangs off a different revision in two ways, by a UID property
        ' naming it and by a relation from it. The delete tests can then tell which kind goes
        ' along with which product: the plan goes with R_P1_B, the routine with R_C1_A and the
        ' document with R_P1_A.
        Return {Obj("MMSInspectionPlan", "PLAN_1", "CF_ConfigurationTop", "<IMMSInspectionPlan MMSPlanProdRevUID=""R_P1_B""/>"), Rel("MMSProductRevisionInspectionPlan", "R_P1_B", "PLAN_1"),
            Obj("MMSProgram", "PRG_1", "CF_ConfigurationTop", "<IMMSProgram MMSProgramProdRevUID=""R_C1_A""/>"), Rel("MMSProductRevisionPartProgram", "R_C1_A", "PRG_1"),
            Obj("MMSProdDocument", "DOC_1", "CF_ConfigurationTop", "<IMMSProdDocument MMSProdDocRevisionUID=""R_P1_A""/>"), Rel("MMSProductDocument", "R_P1_A", "DOC_1")}
    End Function

#Region "Deletes"

    <Fact>
    Public Sub DeleteObjectDeletesAPlantAMasterWithItsPartsARevisionAndOtherMMSObjects()
        ' A fresh random name keeps this picture file apart from any other, so its disappearance
        ' can only come from this delete.
        Dim strPicture As String = Guid.NewGuid().ToString("N") & ".png"
        ' The file sits where the two app settings plus "Products" point, and the master delete is
        ' expected to clear it from there.
        Dim strPictureFile As String = Path.Combine(Configuration.ConfigurationManager.AppSettings("MMSViewDir"), Configuration.ConfigurationManager.AppSettings("FileServiceDirectory"), "Products", strPicture)
        Directory.CreateDirectory(Path.GetDirectoryName(strPictureFile))
        File.WriteAllText(strPictureFile, "png")
        Dim colItems As New List(Of String)(Products())
        ' The first product item gets the picture attribute inserted right after the element name,
        ' so the attributes it already has stay as they are.
        colItems(0) = colItems(0).Replace("<IMMSExternalProduct ", "<IMMSExternalProduct MMSProductPictureFile=""" & strPicture & """ ")
        colItems.AddRange(PlanRoutineAndDocument())
        ' PL_A carries machine MCH_A, configured under it, while PL_B stays untouched. The login
        ' user is of a server class, and its delete is expected to be refused.
        colItems.AddRange({Obj("SPFPlant", "PL_A", "CF_ConfigurationTop"), Obj("MMSMachine", "MCH_A", "PL_A"), Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"),
            Obj("MMSFolder", "FLD_1", "CF_ConfigurationTop"), Obj("SPFLoginUser", "USR_ben", "", "<ISPFLoginUser SPFLoginName=""ben""/><IMMSOrg MMSOrgID=""ORG1""/>")})
        ' Asking for plans and routines with the master brings PLAN_1 and PRG_1 along, but not the
        ' product document DOC_1.
        Dim strMaster As String = WriteRequest("MMSDeleteObject", "<Object><SPFDesignDocMaster><IObject UID=""M_P1""/></SPFDesignDocMaster></Object><IncludePlans>True</IncludePlans><IncludeRoutines>True</IncludeRoutines>")
        ' Deleting this revision alone leaves its master M_P2 standing.
        Dim strRevision As String = WriteRequest("MMSDeleteObject", "<Object><SPFDesignDocRevision><IObject UID=""R_P2_A""/></SPFDesignDocRevision></Object>")
        ' The plant goes with the given transition, and the machine configured under it goes too.
        Dim strPlant As String = WriteRequest("MMSDeleteObject", "<Object><SPFPlant><IObject UID=""PL_A""/></SPFPlant></Object><DeleteTransition>Delete</DeleteTransition>")
        Dim strFolder As String = WriteRequest("MMSDeleteObject", "<Object><MMSFolder><IObject UID=""FLD_1""/></MMSFolder></Object>")
        Dim strUser As String = WriteRequest("MMSDeleteObject", "<Object><SPFLoginUser><IObject UID=""USR_ben""/></SPFLoginUser></Object>")

        ' The five deletes run in this order, all in one run after the data load.
        Dim strOutput As String = RunStart(1, "-data", WriteData(True, colItems.ToArray()), strMaster, strRevision, strPlant, strFolder, strUser)

        ' The master goes with its child parts, their revisions and versions, the plans and routines
        ' asked for (not the product document) and its picture; a class of the server is refused.
        Assert.Contains("Not supported object for this method to delete object with class = SPFLoginUser", ReplyOf(strOutput, strUser).InnerText)
        Assert.False(File.Exists(strPictureFile))
        ' Of the eighteen UIDs, only four survive: DOC_1, because documents are not in the master
        ' delete; M_P2, because only its revision was named; PL_B, untouched; and the user, whose
        ' delete was refused. MCH_A went with PL_A.
        Assert.Equal("DOC_1,M_P2,PL_B,USR_ben", Alive("M_P1", "R_P1_A", "R_P1_B", "V_P1_B", "M_C1", "R_C1_A", "M_C2", "R_C2_A", "PLAN_1", "PRG_1", "DOC_1",
            "M_P2", "R_P2_A", "PL_A", "MCH_A", "PL_B", "FLD_1", "USR_ben"))
    End Sub

    <Fact>
    Public Sub DeleteProductDeletesTheWholeProductOrOnlyTheRevisionsListed()
        Dim colItems As New List(Of String)(Products())
        colItems.AddRange(PlanRoutineAndDocument())
        ' A RevisionUID narrows the delete to that revision and its version V_P1_B, with PLAN_1
        ' added because IncludePlans is True. M_P1 and R_P1_A stay.
        Dim strRevisions As String = WriteRequest("MMSDeleteProduct", "<ProductID>" & mstrP & "P1</ProductID><RevisionUID>R_P1_B</RevisionUID><IncludePlans>True</IncludePlans>")
        ' Without a RevisionUID the whole C1 product is deleted, and IncludeRoutines brings PRG_1
        ' along.
        Dim strProduct As String = WriteRequest("MMSDeleteProduct", "<ProductID>" & mstrP & "C1</ProductID><IncludeRoutines>True</IncludeRoutines>")

        ' Only the revision delete runs now, so the first Alive sees the state between the two
        ' deletes.
        RunStart(0, "-data", WriteData(True, colItems.ToArray()), strRevisions)
        ' After this run R_P1_B, V_P1_B and PLAN_1 are gone, and everything of C1, the routine and
        ' the document remain.
        Assert.Equal("M_P1,R_P1_A,M_C1,R_C1_A,PRG_1,DOC_1", Alive("M_P1", "R_P1_A", "R_P1_B", "V_P1_B", "PLAN_1", "M_C1", "R_C1_A", "PRG_1", "DOC_1"))

        ' The second run works on the store the first one left, with no data reloaded.
        RunStart(0, strProduct)
        ' The C1 delete takes M_C1, R_C1_A, V_C1_A, M_C2, R_C2_A and PRG_1. DOC_1 belongs to
        ' R_P1_A and stays.
        Assert.Equal("M_P1,R_P1_A,DOC_1,M_P2", Alive("M_P1", "R_P1_A", "M_C1", "R_C1_A", "V_C1_A", "M_C2", "R_C2_A", "PRG_1", "DOC_1", "M_P2"))
    End Sub

    <Fact>
    Public Sub DeleteFolderDeletesItsSubFoldersAndTheProductsAndDocumentsInThem()
        Dim colItems As New List(Of String)(Products())
        colItems.AddRange(PlanRoutineAndDocument())
        ' The tree: FLD_1 holds FLD_2 and DOC_2 and is linked from revision R_P2_A, FLD_2 holds
        ' the product M_P1, and FLD_Other, holding M_P2, lies outside the tree.
        colItems.AddRange({Obj("MMSFolder", "FLD_1", "CF_ConfigurationTop"), Obj("MMSFolder", "FLD_2", "CF_ConfigurationTop"), Obj("MMSFolder", "FLD_Other", "CF_ConfigurationTop"),
            Obj("MMSProdDocument", "DOC_2", "CF_ConfigurationTop", "<IMMSProdDocument MMSProdDocRevisionUID=""R_P2_A""/>"),
            Rel("MMSProductRevisionFolder", "R_P2_A", "FLD_1"), Rel("MMSFolderSubFolder", "FLD_1", "FLD_2"), Rel("MMSFolderProduct", "FLD_2", "M_P1"),
            Rel("MMSFolderProdDocument", "FLD_1", "DOC_2"), Rel("MMSFolderProduct", "FLD_Other", "M_P2")})
        Dim strRequest As String = WriteRequest("MMSDeleteFolder", "<Object><MMSFolder><IObject UID=""FLD_1""/></MMSFolder></Object>")

        ' Deleting FLD_1 goes down through FLD_2 to M_P1 and everything under that product. R_P2_A
        ' is tied to FLD_1 only by the revision-to-folder relation and survives, as does M_P2 in
        ' the other folder.
        RunStart(0, "-data", WriteData(True, colItems.ToArray()), strRequest)

        ' A product in a folder goes with its parts, plans, routines and documents.
        Assert.Equal("FLD_Other,M_P2,R_P2_A", Alive("FLD_1", "FLD_2", "DOC_2", "M_P1", "R_P1_B", "M_C1", "M_C2", "PLAN_1", "PRG_1", "DOC_1", "FLD_Other", "M_P2", "R_P2_A"))
    End Sub

#End Region

#Region "Inspection plans"

    ''' <summary>An XML plan: a circle and a point, datum A on the circle, a position of the point to A.</summary>
    Private Const mstrXMLPlan As String = "<inspectionPlan><planHeader><cadInfo id=""CAD-7"" name=""bracket.prt"" rev=""B""/>" &
        "<inspectionPlanInfo name=""Bracket plan"" revision=""2"" units=""mm""/><planInfo application=""Planner"" vendor=""Acme"" version=""5.1""/></planHeader><planList>" &
        "<feature type=""circle"" id=""CIR1""><guid value=""F-1""/><point x=""1"" y=""2"" z=""3""/><vector i=""0"" j=""0"" k=""1""/><diameter value=""12.5""/></feature>" &
        "<feature type=""surfacePoint"" id=""PT1""><guid value=""F-2""/><point x=""4"" y=""5"" z=""6""/><vector i=""0"" j=""0"" k=""1""/></feature>" &
        "<datum name=""A"" featureId=""CIR1""><guid value=""D-1""/></datum>" &
        "<dimension type=""position"" id=""POS1""><guid value=""T-1""/><featureId value=""PT1""/><PTol value=""0.05""/><MTol value=""0""/>" &
        "<datumReference name=""A""/></dimension></planList></inspectionPlan>"

    ''' <summary>The vault VLT_A (its folder under the test's vaults folder) holding the plan file (r_ and its name), and the file object of it.</summary>
    Private Function PlanFileInVault(Optional ByVal pstrName As String = "plan.xml", Optional ByVal pstrContent As String = mstrXMLPlan) As String
        ' The vault's folder lies under the test folder, and the file is written under the remote
        ' name, "r_" plus the name, which is the name SPFRemoteFileName gives.
        Directory.CreateDirectory(Path.Combine(mstrFolder, "vaults", "VLT_A"))
        File.WriteAllText(Path.Combine(mstrFolder, "vaults", "VLT_A", "r_" & pstrName), pstrContent)
        ' One string carries three data items: the vault, the file object pairing the local name
        ' with the r_ remote name, and the relation placing the file in that vault.
        Return Obj("SPFVault", "VLT_A", "") & "<MMSFile><IObject UID=""FIL_PLAN"" Name=""" & pstrName & """ Config=""CF_ConfigurationTop""/><ISPFFile SPFLocalFileName=""" & pstrName & """ SPFRemoteFileName=""r_" & pstrName & """/></MMSFile>" &
            Rel("SPFFileVault", "FIL_PLAN", "VLT_A")
    End Function

    ''' <summary>The names of the objects the plan's graph reaches (MMSExpandGraphDef), sorted.</summary>
    Private Function PlanObjects(ByVal pstrOutput As String, ByVal pstrRequest As String) As String
        ' PLAN_1 itself is left out, so only objects reached through the plan are named. An empty
        ' graph gives "", and the four objects of the sample plan compare as "A;CIR1;POS1;PT1".
        Return Sorted(Rows(ReplyOf(pstrOutput, pstrRequest), "Container/*[IObject/@UID!='PLAN_1']/IObject", "Name"))
    End Function

    <Fact>
    Public Sub PlanFileAttachedBecomesTheObjectsOfThePlanAndTheyGoWhenItIsRemoved()
        Dim colItems As New List(Of String)(Products())
        ' SPFFileComposition ties the file to PLAN_1 in the loaded data itself, and the first
        ' expand already finds the plan's objects from it.
        colItems.AddRange({PlanFileInVault(), Obj("MMSInspectionPlan", "PLAN_1", "CF_ConfigurationTop", "<IMMSInspectionPlan MMSPlanProdRevUID=""R_P1_B""/>"),
            Rel("MMSProductRevisionInspectionPlan", "R_P1_B", "PLAN_1"), Rel("SPFFileComposition", "FIL_PLAN", "PLAN_1")})
        ' The same expand body is sent three times to look at the plan at three points: after the
        ' data load, after the explicit load and after the file's removal.
        Dim strExpand As String = "<Object><MMSInspectionPlan><IObject UID=""PLAN_1""/></MMSInspectionPlan></Object><GraphDefUID>MMSPlanPlanGraph</GraphDefUID>"
        Dim strLoaded As String = WriteRequest("MMSExpandGraphDef", strExpand)
        Dim strPlan As String = WriteRequest("GetObjByUIDAndDomain", "<UID>PLAN_1</UID>")
        Dim strFile As String = WriteRequest("GetObjByUIDAndDomain", "<UID>FIL_PLAN</UID>")
        ' One MMSGetRels request is made for each relation kind the plan's datum, feature and
        ' tolerance should produce.
        Dim colRels As String() = {"MMSDatumFeature", "MMSFeatureTolerance", "MMSDatumTolerance"}.Select(Function(r) WriteRequest("MMSGetRels", "<DefUID>" & r & "</DefUID>")).ToArray()
        ' ProductRevision takes the revision letter, and B names R_P1_B, the revision holding the
        ' plan.
        Dim strLoad As String = WriteRequest("MMSLoadPlannerFile", "<ProductID>" & mstrP & "P1</ProductID><ProductRevision>B</ProductRevision>")
        ' P1 has no revision X, so this load is expected to be refused.
        Dim strNoRevision As String = WriteRequest("MMSLoadPlannerFile", "<ProductID>" & mstrP & "P1</ProductID><ProductRevision>X</ProductRevision>")
        Dim strAfterLoad As String = WriteRequest("MMSExpandGraphDef", strExpand)
        Dim strRemove As String = WriteRequest("MMSDeleteObject", "<Object><MMSFile><IObject UID=""FIL_PLAN""/></MMSFile></Object>")
        Dim strRemoved As String = WriteRequest("MMSExpandGraphDef", strExpand)

        ' Request order in the run sets what each reply sees, so each expand falls between the
        ' steps it checks.
        Dim strOutput As String = RunStart(1, {"-data", WriteData(True, colItems.ToArray()), strLoaded, strPlan, strFile}.Concat(colRels).Concat(
            {strLoad, strNoRevision, strAfterLoad, strRemove, strRemoved}).ToArray())

        ' Attached, the file is loaded: the plan takes its header, its objects hang below it, related
        ' as the file says (the datum to its feature and to the position, the point to the position).
        Assert.Equal("A;CIR1;POS1;PT1", PlanObjects(strOutput, strLoaded))
        ' The units come from the unit attribute in the plan header, and the vendor below comes
        ' from planInfo.
        Assert.Equal("mm", Rows(ReplyOf(strOutput, strPlan), "Container/MMSInspectionPlan/IMMSInspectionPlan", "MMSPlannerUnits"))
        Assert.Equal("Acme", Rows(ReplyOf(strOutput, strPlan), "Container/MMSInspectionPlan/IMMSPlannerPlanInfo", "MMSPlannerPlanInfoVendor"))
        Assert.Equal("Successful", Rows(ReplyOf(strOutput, strFile), "Container/MMSFile/IMMSFile", "MMSFileLoadStatus"))
        ' Exactly one link of each kind is made: datum A to CIR1, datum A to POS1, and PT1 to
        ' POS1.
        Assert.Equal({1, 1, 1}, colRels.Select(Function(r) ReplyOf(strOutput, r).SelectNodes("Container/Rel").Count).ToArray())
        ' The revision's plan file is loaded already: nothing is made twice. An unknown revision is refused.
        Assert.Equal("Successful", ReplyOf(strOutput, strLoad).InnerText)
        ' The names match the first expand, so the second load added no duplicates.
        Assert.Equal("A;CIR1;POS1;PT1", PlanObjects(strOutput, strAfterLoad))
        ' The refusal is checked by the Number attribute of its reply, not by its text.
        Assert.Equal("1329", ReplyOf(strOutput, strNoRevision).GetAttribute("Number"))
        ' The file removed, its objects go.
        Assert.Equal("", PlanObjects(strOutput, strRemoved))
    End Sub

    <Fact>
    Public Sub IPPlanFileAttachedBecomesTheObjectsOfThePlan()
        ' The plan from the XML test, written as IP commands joined by bare line feeds, each
        ' ending in ";". Its UID(...) values match the XML guids.
        Dim strIPPlan As String = String.Join(ControlChars.Lf, {"PCDIP/Bracket,2,UID(PLAN-9);", "UNITS/MM;", "FEAT/POINT,PT1,4,5,6,0,0,1,UID(F-2);",
            "FEAT/CIRCLE,CIR1,1,2,3,0,0,1,12.5,INNER,C(cad1),UID(F-1);", "DATUM/CIR1,DAT(A),UID(D-1);", "FCF/POS1,POSITION(TOL(DIA,0.05),DAT(A)),FEAT(PT1),UID(T-1);", "ENDIP;"})
        Dim colItems As New List(Of String)(Products())
        colItems.AddRange({PlanFileInVault("plan.ip", strIPPlan), Obj("MMSInspectionPlan", "PLAN_1", "CF_ConfigurationTop", "<IMMSInspectionPlan MMSPlanProdRevUID=""R_P1_B""/>"),
            Rel("MMSProductRevisionInspectionPlan", "R_P1_B", "PLAN_1"), Rel("SPFFileComposition", "FIL_PLAN", "PLAN_1")})
        Dim strLoaded As String = WriteRequest("MMSExpandGraphDef", "<Object><MMSInspectionPlan><IObject UID=""PLAN_1""/></MMSInspectionPlan></Object><GraphDefUID>MMSPlanPlanGraph</GraphDefUID>")
        Dim strFile As String = WriteRequest("GetObjByUIDAndDomain", "<UID>FIL_PLAN</UID>")

        Dim strOutput As String = RunStart(0, "-data", WriteData(True, colItems.ToArray()), strLoaded, strFile)

        ' This command form yields the same four objects as the XML form.
        Assert.Equal("A;CIR1;POS1;PT1", PlanObjects(strOutput, strLoaded))
        Assert.Equal("Successful", Rows(ReplyOf(strOutput, strFile), "Container/MMSFile/IMMSFile", "MMSFileLoadStatus"))
    End Sub

    <Fact>
    Public Sub PlansOfANameCountTheirRevisionAndTheirVersionsGoWithTheLastPlan()
        Dim colItems As New List(Of String)(Products())
        ' VER_1 starts with its last version at 1.
        colItems.AddRange({Obj("MMSInspectionPlanVersions", "VER_1", "CF_ConfigurationTop", "<IMMSInspectionPlanVersions MMSIPVersionsLastVersion=""1""/>")})
        For Each strPlan As String In {"PLAN_1", "PLAN_2"}
            ' Both plans share a name and the revision R_P1_B, and both join VER_1.
            colItems.AddRange({"<MMSInspectionPlan><IObject UID=""" & strPlan & """ Name=""Bracket plan"" Config=""CF_ConfigurationTop""/><IMMSInspectionPlan MMSPlanProdRevUID=""R_P1_B""/></MMSInspectionPlan>",
                Rel("MMSProductRevisionInspectionPlan", "R_P1_B", strPlan), Rel("MMSInspectionPlanVersionsPlan", "VER_1", strPlan)})
        Next
        ' PLAN_Other has the same name but sits on R_P1_A, so it starts a count of its own.
        colItems.Add("<MMSInspectionPlan><IObject UID=""PLAN_Other"" Name=""Bracket plan"" Config=""CF_ConfigurationTop""/><IMMSInspectionPlan MMSPlanProdRevUID=""R_P1_A""/></MMSInspectionPlan>")
        ' The lookups follow this order, so colPlans(3) is VER_1.
        Dim colPlans As String() = {"PLAN_1", "PLAN_2", "PLAN_Other", "VER_1"}.Select(Function(u) WriteRequest("GetObjByUIDAndDomain", "<UID>" & u & "</UID>")).ToArray()
        Dim strDeleteFirst As String = WriteRequest("MMSDeleteObject", "<Object><MMSInspectionPlan><IObject UID=""PLAN_1""/></MMSInspectionPlan></Object>")
        Dim strDeleteLast As String = WriteRequest("MMSDeleteObject", "<Object><MMSInspectionPlan><IObject UID=""PLAN_2""/></MMSInspectionPlan></Object>")

        ' Only the first delete runs with the load, and the last one waits for a later run.
        Dim strOutput As String = RunStart(0, {"-data", WriteData(True, colItems.ToArray())}.Concat(colPlans).Concat({strDeleteFirst}).ToArray())

        ' A plan's revision counts up among the plans of its name on its product revision.
        Assert.Equal({"01", "02", "01"}, colPlans.Take(3).Select(Function(r) Rows(ReplyOf(strOutput, r), "Container/*/IMMSInspectionPlan", "MMSPlannerRevision")).ToArray())
        ' Each plan joining the versions counts their last version up.
        Assert.Equal("3", Rows(ReplyOf(strOutput, colPlans(3)), "Container/*/IMMSInspectionPlanVersions", "MMSIPVersionsLastVersion"))
        ' With PLAN_2 still in VER_1, the versions object survives the first delete.
        Assert.Equal("PLAN_2,VER_1", Alive("PLAN_1", "PLAN_2", "VER_1"))
        RunStart(0, strDeleteLast)
        ' Deleting the last plan of the versions takes VER_1 with it.
        Assert.Equal("", Alive("PLAN_2", "VER_1"))
    End Sub

    <Fact>
    Public Sub IPParserReadsAPlanOfCommandsAndRefusesOneWithoutItsEnd()
        Dim strFile As String = Path.Combine(mstrFolder, "plan.ip")
        ' The commands cover a header, units, a point, a circle with diameter, side and CAD
        ' pointer, a datum, a freeform scan of two six-value points, a 3D scan with bound points,
        ' a location, and the closing ENDIP.
        Dim strLines As String() = {"PCDIP/Bracket,2,UID(PLAN-9);", "UNITS/MM;", "FEAT/POINT,P1,1,2,3,0,0,1,UID(F-1);",
            "FEAT/CIRCLE,C1,4,5,6,0,0,1,10,INNER,C(cad1),UID(F-2);", "DATUM/C1,DAT(A),UID(D-1);",
            "SCAN/FREEFORM,S1,SCANPOINTS(PNT(1,2,3,0,0,1),PNT(4,5,6,0,1,0)),UID(F-3);",
            "SCAN/3D,S2,0.5,0,0,1,BOUND(PNT(7,8,9),PNT(10,11,12)),UID(F-4);", "LOCATION/DS5_10,UID(B);", "ENDIP;"}
        File.WriteAllLines(strFile, strLines)

        ' The parser reads the file directly, with no run or store involved.
        Dim objPlan As RENVATEC.InspectionPlan.MMSPlannerContainer = New RENVATEC.InspectionPlan.MMSPlannerIPParser(strFile).MMSPlannerReadFile()

        Assert.Equal("Bracket/2/MM/PLAN-9", objPlan.PlannerHeader.InspectionPlanInfo_name & "/" & objPlan.PlannerHeader.InspectionPlanInfo_revision & "/" &
            objPlan.PlannerHeader.InspectionPlanInfo_units & "/" & objPlan.UID)
        ' Features keep file order, and the DATUM and LOCATION lines do not become features.
        Assert.Equal({"P1/F-1", "C1/F-2", "S1/F-3", "S2/F-4"}, objPlan.Features.Select(Function(f) f.Label & "/" & f.UID).ToArray())
        ' Features(1) is the circle C1: its diameter is 10, its side is INNER, and C(cad1) gives
        ' the pointer cad1.
        Assert.Equal("10/INNER/cad1", objPlan.Features(1).CIRCLE.Diameter & "/" & objPlan.Features(1).CIRCLE.IN_OUT & "/" & objPlan.Features(1).CADPointer)
        Assert.Equal("A/C1/D-1", objPlan.Datums(0).Name & "/" & objPlan.Datums(0).FeatureLabel & "/" & objPlan.Datums(0).UID)
        ' Each scan point and bound point keeps all its values.
        Assert.Equal("1,2,3,0,0,1;4,5,6,0,1,0", objPlan.Features(2).SCAN.ScanPointsString())
        ' Features(3) is the 3D scan S2, whose two BOUND points become Point1 and Point2.
        Assert.Equal("7,8,9/10,11,12", String.Join(",", objPlan.Features(3).Point1.X, objPlan.Features(3).Point1.Y, objPlan.Features(3).Point1.Z) & "/" &
            String.Join(",", objPlan.Features(3).Point2.X, objPlan.Features(3).Point2.Y, objPlan.Features(3).Point2.Z))
        ' A location written with its label and UID alone is read.
        Assert.Equal("DS5_10", Assert.Single(objPlan.Dimensions).Label)

        ' Only the first three lines are kept, so ENDIP is gone.
        File.WriteAllLines(strFile, strLines.Take(3))
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() New RENVATEC.InspectionPlan.MMSPlannerIPParser(strFile).MMSPlannerReadFile())
        ' The error message ends with the full path of the file read.
        Assert.Equal("IP file is not ended properly, file: " & strFile, ex.Message)
    End Sub

#End Region

#Region "Change notification"

    <Fact>
    Public Sub NewProductRevisionMailsTheChangeManagersTheImpactedItemsAndNotifies()
        Dim colItems As New List(Of String)(Products())
        ' The plan on R_P1_B and its feature CIR1 are the impacted items the mail should list.
        ' Both roles carry the change management interface, but only the role MMSChangeManager is
        ' expected to be mailed.
        colItems.AddRange({Obj("MMSInspectionPlan", "PLAN_1", "CF_ConfigurationTop", "<IMMSInspectionPlan MMSPlanProdRevUID=""R_P1_B""/>"), Rel("MMSProductRevisionInspectionPlan", "R_P1_B", "PLAN_1"),
            Obj("MMSFeature", "CIR1", "CF_ConfigurationTop"), Rel("MMSInspectionPlanFeature", "PLAN_1", "CIR1"),
            Obj("MMSRole", "MMSChangeManager", "", "<IMMSChangeManagementRole/>"), Obj("MMSRole", "MMSOther", "", "<IMMSChangeManagementRole/>"),
            Obj("SPFLoginUser", "USR_ben", "", "<ISPFLoginUser SPFLoginName=""ben"" SPFEmailAddress=""ben@localhost""/><IMMSOrg MMSOrgID=""ORG1""/>"),
            Obj("SPFLoginUser", "USR_cleo", "", "<ISPFLoginUser SPFLoginName=""cleo"" SPFEmailAddress=""cleo@localhost""/><IMMSOrg MMSOrgID=""ORG1""/>"),
            Rel("MMSRoleUsers", "MMSChangeManager", "USR_ben", ""), Rel("MMSRoleUsers", "MMSOther", "USR_cleo", ""),
            Obj("SPFEmailDef", "EM_MMSChangeManagerNotification", "", "<ISPFEmailDef SPFSubjectText=""CAD changed"" SPFBodyText=""A new revision came.""/>")})
        Dim strOld As String = WriteData(True, colItems.ToArray())
        ' A revision of a product without impacted items changes nothing; one after B does.
        Dim strUntouched As String = WriteData(False, Rev("M_P2", "R_P2_B", "P2", "B", "e1WORKING", "2024/03/01"))
        ' A new revision C of P1 should set off the notice, because P1's revision B has the plan.
        Dim strNew As String = WriteData(False, Rev("M_P1", "R_P1_C", "P1", "C", "e1WORKING", "2024/03/01"))

        ' P2 has no impacted items, so loading its new revision writes no mail.
        RunStart(0, "-data", strOld, "-data", strUntouched)
        Dim strMail As String = Path.Combine(mstrFolder, "Mail")
        ' This check holds whether the Mail folder is missing or empty.
        Assert.False(Directory.Exists(strMail) AndAlso Directory.GetFiles(strMail).Length > 0)
        RunStart(0, "-data", strNew)

        ' Single() also proves that exactly one mail was written, so the user of the other role
        ' got none.
        Dim strText As String = File.ReadAllText(Directory.GetFiles(strMail, "*.eml").Single())
        Assert.Contains("To: ben@localhost", strText)
        Assert.Contains("Subject: CAD changed", strText)
        ' The body is the email definition's text, then the part's details with revision B, which
        ' holds the impacted items, and then the plan with its features.
        Assert.Contains("A new revision came." & vbCrLf & vbCrLf & "Part Information:" & vbCrLf & "   Name: Bracket" & vbCrLf & "   Product ID: " & mstrP & "P1" & vbCrLf &
            "   Product Revision: B" & vbCrLf & vbCrLf & "This part has the following impacted items:" & vbCrLf & "   Inspection plan: PLAN_1" & vbCrLf & "       Features: CIR1", strText)
        ' The MMS notification of the change.
        Dim strBin As String = Path.GetDirectoryName(New Uri(GetType(Api003ProductTests).Assembly.CodeBase).LocalPath)
        ' The store the runs wrote is opened in this process, with both server modules and schemas
        ' taken from the test's bin folder.
        SPF.Server.Context.SPFApplicationContext.Instance.Open(Path.Combine(mstrFolder, "store.db"),
            {Path.Combine(strBin, "MMSServerModule.dll"), Path.Combine(strBin, "TCIntServerModule.dll")},
            {Path.Combine(strBin, "MMSSchema.xml"), Path.Combine(strBin, "TCIntSchema.xml")})
        ' A request with a user name is begun first, because the query below runs through that
        ' request's context.
        SPF.Server.Context.SPFRequestContext.BeginRequest(New SPF.Server.Context.RequestDocument()).UserName = "tester"
        SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSInfoNotify")
        ' Exactly one MMSInfoNotify object exists, and its name carries the product's name.
        Assert.Equal({"CAD model changed for Bracket"}, SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery().Cast(Of SPF.Server.Schema.Interface.Generated.IObject)().Select(Function(o) o.Name).ToArray())
    End Sub

#End Region

#Region "Product rules"

    <Fact>
    Public Sub ProductsNewNameReachesItsRevisionsAndVersions()
        ' Only the products are loaded, so the store holds the masters, revisions and versions to
        ' rename.
        RunStart(0, "-data", WriteData(True, Products()))
        ' No API of the project renames a product: the server's own update does, here on the store the start made.
        Dim strBin As String = Path.GetDirectoryName(New Uri(GetType(Api003ProductTests).Assembly.CodeBase).LocalPath)
        SPF.Server.Context.SPFApplicationContext.Instance.Open(Path.Combine(mstrFolder, "store.db"),
            {Path.Combine(strBin, "MMSServerModule.dll"), Path.Combine(strBin, "TCIntServerModule.dll")},
            {Path.Combine(strBin, "MMSSchema.xml"), Path.Combine(strBin, "TCIntSchema.xml")})
        SPF.Server.Context.SPFRequestContext.BeginRequest(New SPF.Server.Context.RequestDocument()).UserName = "tester"
        ' The master is fetched in the SPFAUTHORING domain so it can be changed through the
        ' server's update.
        Dim objMaster As SPF.Server.Schema.Interface.Generated.IObject = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain("M_P1", "SPFAUTHORING")
        ' The new name is set between BeginUpdate and FinishUpdate.
        objMaster.BeginUpdate()
        objMaster.Name = "Bracket 2"
        objMaster.FinishUpdate()

        ' R_C1_A belongs to another product and serves as the control that keeps its old name.
        Dim strRequests As String() = {"R_P1_A", "R_P1_B", "V_P1_B", "R_C1_A"}.Select(Function(u) WriteRequest("GetObjByUIDAndDomain", "<UID>" & u & "</UID>")).ToArray()
        Dim strOutput As String = RunStart(0, strRequests)
        ' P1's two revisions and its version take the new name, while C1's revision stays "Screw".
        Assert.Equal({"Bracket 2", "Bracket 2", "Bracket 2", "Screw"}, strRequests.Select(Function(r) Rows(ReplyOf(strOutput, r), "Container/*/IObject", "Name")).ToArray())
    End Sub

#End Region

End Class
