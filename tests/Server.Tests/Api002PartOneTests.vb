Imports System.Collections.Specialized
Imports System.Configuration
Imports System.IO
Imports System.Xml
Imports SPF.Server.Utilities
Imports Xunit

''' <summary>
''' The APIs of 002 (the first part of the list) run through the server stand-in's start as the
''' server runs them: the test writes the data and request files, the start loads the data into a
''' new store and runs the requests in order, and the test reads the printed replies.
''' </summary>
Public Class Api002PartOneTests
    Inherits StartTestBase

#Region "Helpers"

    ''' <summary>A measurement routine (it needs its product revision).</summary>
    Private Shared Function Prg(ByVal pstrUID As String, ByVal pstrConfig As String, Optional ByVal pstrMore As String = "", Optional ByVal pstrIObject As String = "") As String
        Return Obj("MMSProgram", pstrUID, pstrConfig, "<IMMSProgram MMSProgramProdRevUID=""PR_1""/>" & pstrMore, pstrIObject)
    End Function

    ''' <summary>The top configuration, the login user anna and the plant PL_A; the items given follow.</summary>
    Private Function WriteData(ByVal ParamArray parrItems As String()) As String
        ' Every call writes the same data.xml in the test folder, so a later call replaces the
        ' earlier file. The returned path is what follows "-data" in the run arguments.
        Dim strFile As String = Path.Combine(mstrFolder, "data.xml")
        ' The three fixed objects come first and the given items follow, so USR_anna, PL_A and
        ' CF_ConfigurationTop exist in every store a test builds.
        File.WriteAllText(strFile, "<Container>" &
            Obj("SPFConfiguration", "CF_ConfigurationTop", "") &
            Obj("SPFLoginUser", "USR_anna", "", "<ISPFLoginUser SPFLoginName=""anna""/><IMMSOrg MMSOrgID=""ORG1""/><IMMSUser/>") &
            Obj("SPFPlant", "PL_A", "CF_ConfigurationTop") &
            String.Join("", parrItems) & "</Container>")
        Return strFile
    End Function

    ''' <summary>Runs the start on the store of the test folder; asserts that every request succeeded.</summary>
    Private Function RunStart(ByVal ParamArray parrArguments As String()) As String
        ' Expecting zero failures means any request that errors fails the test, and the printed
        ' output is shown in the assertion message.
        Return RunFailing(0, parrArguments)
    End Function

    ''' <summary>Runs the start (in the session of the test) on the store of the test folder; asserts the number of failed requests.</summary>
    Private Function RunFailing(ByVal pintFailures As Integer, ByVal ParamArray parrArguments As String()) As String
        Dim colSettings As NameValueCollection = StartSettings(mstrFolder)
        ' Setting SessionID ties the run to this test's session. Tests that first create a session
        ' under mstrSessionID, such as the thick client and web client cases, rely on this to
        ' change what the server answers.
        colSettings("SessionID") = mstrSessionID
        Using objOut As New StringWriter()
            ' Run's return value is compared against the expected count of failed requests. For
            ' example, RunFailing(1, ...) passes only when exactly one of the requests in the run
            ' ends in an error.
            Dim intExit As Integer = SPFStart.modStart.Run(parrArguments, colSettings, objOut)
            ' The full output is put in the message so that a wrong exit code shows every printed
            ' reply.
            Assert.True(intExit = pintFailures, "Exit code " & intExit & ":" & Environment.NewLine & objOut.ToString())
            Return objOut.ToString()
        End Using
    End Function

    ''' <summary>Runs the one request on the data and returns its reply.</summary>
    Private Function Reply(ByVal pstrData As String, ByVal pstrRequest As String) As XmlElement
        ' Reply runs a single request in a fresh run. Tests that need several requests to share
        ' one store, such as an action followed by an MMSGetRels check, call RunStart with all of
        ' them instead.
        Return ReplyOf(RunStart("-data", pstrData, pstrRequest), pstrRequest)
    End Function

    ''' <summary>Which of the UIDs name a live object of the store (after a run), sorted.</summary>
    Private Shared Function Live(ByVal ParamArray parrUIDs As String()) As String()
        ' This begins a new request context over the store left by the run. IgnoreConfiguration is
        ' set so the lookup is not limited to one configuration, which is why objects of both PL_A
        ' and PL_B can be found.
        SPF.Server.Context.SPFRequestContext.BeginRequest(New SPF.Server.Context.RequestDocument()).IgnoreConfiguration = True
        ' A UID counts as live when RunByUID finds at least one object. Ordinal sorting means the
        ' expected arrays must also be in ordinal order, as in {"MCH_B", "PL_B", "PRG_B"}.
        Return parrUIDs.Where(Function(u) SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.RunByUID(u).Count > 0).OrderBy(Function(u) u, StringComparer.Ordinal).ToArray()
    End Function

    ''' <summary>The UIDs of the objects of the reply's container, sorted.</summary>
    Private Shared Function UIDs(ByVal pobjReply As XmlNode) As String()
        ' Only object elements with an IObject child match this path. Relationships sit under
        ' Rel/IRel, so they are not counted. Sorting makes the comparison independent of reply
        ' order.
        Return pobjReply.SelectNodes(".//Container/*/IObject/@UID").Cast(Of XmlNode)().Select(Function(n) n.Value).OrderBy(Function(u) u, StringComparer.Ordinal).ToArray()
    End Function

    ''' <summary>The relationships of the reply's container as "UID1>UID2", sorted.</summary>
    Private Shared Function Rels(ByVal pobjReply As XmlNode) As String()
        ' Each relationship becomes "UID1>UID2", for example "LOG_1>USR_anna", so a test can
        ' assert both ends in one string.
        Return pobjReply.SelectNodes(".//Container/Rel/IRel").Cast(Of XmlElement)().Select(Function(r) r.GetAttribute("UID1") & ">" & r.GetAttribute("UID2")).OrderBy(Function(r) r, StringComparer.Ordinal).ToArray()
    End Function

    ''' <summary>The tree of the reply's structure as "UID(child,child)" text, children sorted.</summary>
    Private Shared Function Tree(ByVal pobjReply As XmlNode) As String
        Dim colUIDs As New Dictionary(Of String, String)
        ' Structure nodes point at objects by OBID (lower-case "obid" on obj), so every object of
        ' the container is first mapped from OBID to UID.
        For Each objIdentity As XmlElement In pobjReply.SelectNodes(".//Container/*/IObject")
            colUIDs(objIdentity.GetAttribute("OBID")) = objIdentity.GetAttribute("UID")
        Next
        ' Structures are joined with ";" in reply order, not sorted. In the manage page test, the
        ' factory tree therefore comes before the category tree.
        Return String.Join(";", pobjReply.SelectNodes(".//Container/Structure").Cast(Of XmlElement)().Select(Function(s) TreeOf(s, colUIDs)))
    End Function

    Private Shared Function TreeOf(ByVal pobjNode As XmlElement, ByVal pcolUIDs As Dictionary(Of String, String)) As String
        ' Children are rendered recursively and then sorted ordinally, so "MCH_1(PRG_1)" sorts
        ' before "PRG_2".
        Dim colChildren As List(Of String) = pobjNode.SelectNodes("obj").Cast(Of XmlElement)().Select(Function(c) TreeOf(c, pcolUIDs)).OrderBy(Function(c) c, StringComparer.Ordinal).ToList()
        ' The Structure root itself gets an empty UID. That is why every tree starts with a bare
        ' "(", as in "(PL_A(MCH_1))". An obj whose obid has no object in the container throws a
        ' KeyNotFoundException and fails the test.
        Dim strUID As String = If(pobjNode.Name = "obj", pcolUIDs(pobjNode.GetAttribute("obid")), "")
        ' A node without children has no parentheses, so a leaf renders as its UID alone.
        Return strUID & If(colChildren.Count = 0, "", "(" & String.Join(",", colChildren) & ")")
    End Function

#End Region

    <Fact>
    Public Sub DisconnectUserDropsTheSessionAndItsUploadFolder()
        Dim strData As String = WriteData()
        ' The session is registered under the test's own session id, which RunFailing passes to
        ' the run, so DisconnectUser acts on this session.
        MMSSessionManager.CreateAndAddUserLoginSession("anna", "CMM-PC1", "MMSThickClient", mstrSessionID)
        ' The upload folder path is TEMP, or the system temp path when TEMP is unset, combined
        ' with the session id. It is created so the test can check that the request removes it.
        Dim strUploads As String = Path.Combine(If(Environment.GetEnvironmentVariable("TEMP"), Path.GetTempPath()), mstrSessionID)
        Directory.CreateDirectory(strUploads)
        Dim strRequest As String = WriteRequest("DisconnectUser", "<SessionInfo><HostName>CMM-PC1</HostName><CalledFrom>x</CalledFrom></SessionInfo>")

        ' A reply element named Reply, rather than Error, shows that the request succeeded before
        ' the side effects are checked.
        Assert.Equal("Reply", Reply(strData, strRequest).Name)

        Assert.Null(MMSSessionManager.FindSessionBySessionID(mstrSessionID))
        Assert.False(Directory.Exists(strUploads))
    End Sub

    <Fact>
    Public Sub GetObjByUIDAndDomainAnswersAnEmptyContainerForAnUnknownUID()
        Dim strData As String = WriteData(Obj("MMSMachine", "MCH_1", "CF_ConfigurationTop"))
        Dim strKnown As String = WriteRequest("GetObjByUIDAndDomain", "<UID>MCH_1</UID><DomainUID>MMSCore</DomainUID>")
        ' Both requests go into one run, so the known and unknown UIDs are answered from the same
        ' store.
        Dim strUnknown As String = WriteRequest("GetObjByUIDAndDomain", "<UID>MCH_9</UID><DomainUID>MMSCore</DomainUID>")

        Dim strOutput As String = RunStart("-data", strData, strKnown, strUnknown)

        Assert.Equal({"MCH_1"}, UIDs(ReplyOf(strOutput, strKnown)))
        ' This is an exact OuterXml comparison. Any attribute or child added to the empty reply
        ' would break it.
        Assert.Equal("<Reply><Container /></Reply>", ReplyOf(strOutput, strUnknown).OuterXml)
    End Sub

    <Fact>
    Public Sub AssetDataLoaderRecordsAUserLoginOfTheFactory()
        Dim strData As String = WriteData()
        ' The status record is a UserLogin with GUID LOG_1. The machine MCH_1 it names does not
        ' exist in this store, and only the link to the user is checked.
        Dim strRequest As String = WriteRequest("MMSAssetDataLoader", "<FactoryName>PL_A</FactoryName><MachineName>MCH_1</MachineName>" &
            "<MachineStatusRecord StatusType=""UserLogin""><GUID Value=""LOG_1""/><StartRecord Time=""2024/03/05-08:00:00:000""/><User Name=""anna""/></MachineStatusRecord>")
        Dim strCheck As String = WriteRequest("MMSGetRels", "<DefUID>MMSLoginRecordUser</DefUID>")

        Dim strOutput As String = RunStart("-data", strData, strRequest, strCheck)

        ' The MMSGetRels check runs after the loader in the same run and sees the new LOG_1 to
        ' USR_anna relationship.
        Assert.Equal({"LOG_1>USR_anna"}, Rels(ReplyOf(strOutput, strCheck)))
    End Sub

    <Fact>
    Public Sub FactoryGetRoutinesAnswersTheFactorysProgramsTheUserMaySee()
        ' PL_A holds PRG_Open and PRG_Hidden, and PL_B holds PRG_Other. PRG_Hidden has public
        ' access restricted and CreationUser ben, so the run's user, anna, may not see it.
        Dim strData As String = WriteData(Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"),
            Prg("PRG_Open", "PL_A"), Prg("PRG_Other", "PL_B"),
            Prg("PRG_Hidden", "PL_A", "<IMMSAccessControl MMSPublicAccessRestricted=""True""/>", "CreationUser=""ben"""),
            Rel("MMSFactoryPrograms", "PL_A", "PRG_Open"), Rel("MMSFactoryPrograms", "PL_A", "PRG_Hidden"), Rel("MMSFactoryPrograms", "PL_B", "PRG_Other"))
        Dim strRequest As String = WriteRequest("MMSFactoryGetRoutines", "<FactoryUID>PL_A</FactoryUID>")

        ' PRG_Other is left out because it belongs to the other factory, and PRG_Hidden is left
        ' out because of the access restriction.
        Assert.Equal({"PRG_Open"}, UIDs(Reply(strData, strRequest)))
    End Sub

    <Fact>
    Public Sub FeatureLicenseCheckoutIsRefusedByTheLicenceServer()
        Dim strData As String = WriteData()
        Dim strRequest As String = WriteRequest("MMSFeatureLicenseCheck", "<LicenseFunction>checkout</LicenseFunction><LicenseFeature>232</LicenseFeature>")

        ' Exactly one failed request is expected: the checkout itself. Its reply is taken from the
        ' output even though the run's exit code is 1.
        Dim objError As XmlElement = ReplyOf(RunFailing(1, "-data", strData, strRequest), strRequest)

        Assert.Equal("Error", objError.Name)
        ' The error number is compared as the text of the Number attribute.
        Assert.Equal("1568", objError.GetAttribute("Number"))
    End Sub

    <Fact>
    Public Sub AssetManagementStartLoginLogsTheUserInOnTheMachine()
        ' MCH_1 is both configured in PL_A and linked to PL_A by MMSFactoryMachines. Compare the
        ' later test in which another session already holds the machine.
        Dim strData As String = WriteData(Obj("MMSMachine", "MCH_1", "PL_A"), Rel("MMSFactoryMachines", "PL_A", "MCH_1", "PL_A"))
        Dim strRequest As String = WriteRequest("MMSAssetManagement", "<FactoryUID>PL_A</FactoryUID><StatusType>StartLogin</StatusType>" &
            "<MachineUID>MCH_1</MachineUID><UID>LOG_1</UID><UserUID>USR_anna</UserUID>")
        Dim strCheck As String = WriteRequest("MMSGetRels", "<DefUID>MMSLoginRecordMachine</DefUID>")

        Dim strOutput As String = RunStart("-data", strData, strRequest, strCheck)

        ' LoginStatus holds the text Successful here. In the refused case, its first text node is
        ' Failed and detail elements follow it.
        Assert.Equal("Successful", ReplyOf(strOutput, strRequest).SelectSingleNode("LoginStatus").InnerText)
        Assert.Equal({"LOG_1>MCH_1"}, Rels(ReplyOf(strOutput, strCheck)))
    End Sub

    <Fact>
    Public Sub DatabaseUpdateGivesEachRoutineWithoutVersionsItsVersions()
        ' PRG_1 already has the versions object PV_1 and PRG_2 has none, so only PRG_2 needs new
        ' versions.
        Dim strData As String = WriteData(Prg("PRG_1", "PL_A"), Prg("PRG_2", "PL_A"),
            Obj("MMSProgramVersions", "PV_1", "PL_A"), Rel("MMSProgramVersionsProgram", "PV_1", "PRG_1", "PL_A"))
        Dim strRequest As String = WriteRequest("MMSDatabaseUpdate", "<ExecuteFunction>MMSDatabaseUpdateUtils</ExecuteFunction>", "PL_A")
        Dim strCheck As String = WriteRequest("MMSGetRels", "<DefUID>MMSProgramVersionsProgram</DefUID>")

        Dim colRels As String() = Rels(ReplyOf(RunStart("-data", strData, strRequest, strCheck), strCheck))

        ' Exactly two relationships mean PRG_1 kept its one version object and was not given a
        ' second.
        Assert.Equal(2, colRels.Length)
        Assert.Equal("PV_1>PRG_1", colRels.Single(Function(r) r.EndsWith(">PRG_1")))
        ' The versions object created for PRG_2 has a UID the test cannot know, so only the
        ' routine end of the relationship is checked.
        Assert.Single(colRels.Where(Function(r) r.EndsWith(">PRG_2")))
    End Sub

    <Fact>
    Public Sub DeleteFactoryWithDataDeletesTheFactoryItsMachinesAndRoutines()
        ' Each factory gets one machine and one routine. Checking all six UIDs afterwards shows
        ' that the delete stays inside PL_A.
        Dim strData As String = WriteData(Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"),
            Obj("MMSMachine", "MCH_A", "PL_A"), Obj("MMSMachine", "MCH_B", "PL_B"), Prg("PRG_A", "PL_A"), Prg("PRG_B", "PL_B"),
            Rel("MMSFactoryMachines", "PL_A", "MCH_A", "PL_A"), Rel("MMSFactoryPrograms", "PL_A", "PRG_A", "PL_A"),
            Rel("MMSFactoryMachines", "PL_B", "MCH_B", "PL_B"), Rel("MMSFactoryPrograms", "PL_B", "PRG_B", "PL_B"))
        Dim strRequest As String = WriteRequest("MMSDeleteFactoryWithData", "<FactoryUID>PL_A</FactoryUID><DeleteTransition>Delete</DeleteTransition>", "PL_A")

        Assert.Equal("Reply", Reply(strData, strRequest).Name)

        ' The three PL_A objects are gone and the three PL_B objects remain, in ordinal order.
        Assert.Equal({"MCH_B", "PL_B", "PRG_B"}, Live("PL_A", "MCH_A", "PRG_A", "PL_B", "MCH_B", "PRG_B"))
    End Sub

    <Fact>
    Public Sub ActivitiesAreWhatTheUserDidBetweenTheDates()
        ' MCH_1 was created by anna in March, MCH_2 by ben in March, and MCH_3 by anna in April.
        ' Only the first matches both the user and the window.
        Dim strData As String = WriteData(Obj("SPFLoginUser", "USR_ben", "", "<ISPFLoginUser SPFLoginName=""ben""/><IMMSOrg MMSOrgID=""ORG1""/>"),
            Obj("MMSMachine", "MCH_1", "PL_A", "", "CreationDate=""2024/03/05-10:00:00:000"" CreationUser=""anna"""),
            Obj("MMSMachine", "MCH_2", "PL_A", "", "CreationDate=""2024/03/05-10:00:00:000"" CreationUser=""ben"""),
            Obj("MMSMachine", "MCH_3", "PL_A", "", "CreationDate=""2024/04/05-10:00:00:000"" CreationUser=""anna"""))
        ' The window runs from 1 March 00:00 to 31 March 00:00, so MCH_3, created on 5 April,
        ' falls outside it.
        Dim strRequest As String = WriteRequest("MMSGetActivities", "<UserName>anna</UserName><StartDate>2024/03/01-00:00:00:000</StartDate><EndDate>2024/03/31-00:00:00:000</EndDate>", "PL_A")

        Dim objActivities As XmlNode = Reply(strData, strRequest).SelectSingleNode("MMSActivities[@User='anna']")

        ' The OPERATION attribute is read in reply order, and exactly one activity is expected.
        Assert.Equal({"Create Machine: 'MCH_1'"}, objActivities.SelectNodes("MMSActivity/@OPERATION").Cast(Of XmlNode)().Select(Function(n) n.Value).ToArray())
    End Sub

    ''' <summary>PL_A holds MCH_1, its sub-factory SUB_1 holds MCH_2 and the sub-factory SUB_2 with MCH_3; PL_B holds MCH_4.</summary>
    Private Function WriteFactoryTrees(ByVal ParamArray parrItems As String()) As String
        ' The fixture items come first and any extra items follow, joined into one array, because
        ' WriteData takes a ParamArray.
        Return WriteData({Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"), Obj("MMSSubFactory", "SUB_1", "PL_A"), Obj("MMSSubFactory", "SUB_2", "PL_A"),
            Obj("MMSMachine", "MCH_1", "PL_A"), Obj("MMSMachine", "MCH_2", "PL_A"), Obj("MMSMachine", "MCH_3", "PL_A"), Obj("MMSMachine", "MCH_4", "PL_B"),
            Rel("MMSFactoryMachines", "PL_A", "MCH_1", "PL_A"), Rel("MMSFactorySubFactories", "PL_A", "SUB_1", "PL_A"),
            Rel("MMSSubFactoryMachines", "SUB_1", "MCH_2", "PL_A"), Rel("MMSSubFactorySubFactories", "SUB_1", "SUB_2", "PL_A"),
            Rel("MMSSubFactoryMachines", "SUB_2", "MCH_3", "PL_A"), Rel("MMSFactoryMachines", "PL_B", "MCH_4", "PL_B")}.Concat(parrItems).ToArray())
    End Function

    <Fact>
    Public Sub AllMachinesInFactoryTreesFlatFollowsEverySubFactory()
        ' ResultFormat Flat asks for a plain list of machines rather than a structure, so UIDs is
        ' used to read the reply instead of Tree.
        Dim strRequest As String = WriteRequest("MMSGetAllMachinesInFactoryTrees", "<FactoryUID>PL_A</FactoryUID><ResultFormat>Flat</ResultFormat>")

        ' MCH_1 hangs directly on PL_A, MCH_2 is reached through SUB_1, and MCH_3 through SUB_1
        ' and then SUB_2. MCH_4 in PL_B is left out.
        Assert.Equal({"MCH_1", "MCH_2", "MCH_3"}, UIDs(Reply(WriteFactoryTrees(), strRequest)))
    End Sub

    <Fact>
    Public Sub CalibrationResultIsTheFilesOfTheMachinesCalibrationsBetweenTheDates()
        ' REC_1 belongs to MCH_1 and REC_2 to MCH_2. The dates sit on the SPFFileComposition
        ' relationships, not on the files themselves.
        Dim strData As String = WriteData(Obj("MMSMachine", "MCH_1", "PL_A"), Obj("MMSMachine", "MCH_2", "PL_A"),
            Obj("MMSCalibrationRecord", "REC_1", "PL_A", "<ISPFFileComposition/>"), Obj("MMSCalibrationRecord", "REC_2", "PL_A", "<ISPFFileComposition/>"),
            Obj("MMSFile", "FIL_In", "PL_A"), Obj("MMSFile", "FIL_Late", "PL_A"), Obj("MMSFile", "FIL_Other", "PL_A"),
            Rel("MMSMachineCalibrationRecords", "MCH_1", "REC_1", "PL_A"), Rel("MMSMachineCalibrationRecords", "MCH_2", "REC_2", "PL_A"),
            Rel("SPFFileComposition", "FIL_In", "REC_1", "PL_A", "CreationDate=""2024/03/05-10:00:00:000"""),
            Rel("SPFFileComposition", "FIL_Late", "REC_1", "PL_A", "CreationDate=""2024/04/05-10:00:00:000"""),
            Rel("SPFFileComposition", "FIL_Other", "REC_2", "PL_A", "CreationDate=""2024/03/05-10:00:00:000"""))
        Dim strRequest As String = WriteRequest("MMSGetCalibrationResult", "<MachineUID>MCH_1</MachineUID><StartDate>2024/03/01-00:00:00:000</StartDate><EndDate>2024/03/31-00:00:00:000</EndDate>")

        ' FIL_Late is on the right machine but dated April, and FIL_Other is dated March but on
        ' MCH_2, so only FIL_In remains.
        Assert.Equal({"FIL_In"}, UIDs(Reply(strData, strRequest)))
    End Sub

    <Fact>
    Public Sub FactoryDataListsEachFactoryWithWhatItHolds()
        Dim strData As String = WriteData(Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"), Obj("MMSMachine", "MCH_1", "PL_A"), Obj("MMSMachine", "MCH_4", "PL_B"),
            Rel("MMSFactoryMachines", "PL_A", "MCH_1", "PL_A"), Rel("MMSFactoryMachines", "PL_B", "MCH_4", "PL_B"))
        ' An empty body asks for every factory.
        Dim strRequest As String = WriteRequest("MMSGetFactoryData", "")

        ' Each factory is rendered as "UID(machine,...)" from its Machine children, and the
        ' factories are then sorted, because their reply order is not asserted.
        Dim colFactories As IEnumerable(Of String) = Reply(strData, strRequest).SelectNodes("Factories/Factory").Cast(Of XmlElement)().Select(
            Function(f) f.GetAttribute("UID") & "(" & String.Join(",", f.SelectNodes("Machine/@UID").Cast(Of XmlNode)().Select(Function(m) m.Value)) & ")")
        Assert.Equal({"PL_A(MCH_1)", "PL_B(MCH_4)"}, colFactories.OrderBy(Function(f) f, StringComparer.Ordinal).ToArray())
    End Sub

    <Fact>
    Public Sub MachineStatusDataHangsEveryMachineOfTheFactoryTreeUnderIt()
        Dim strRequest As String = WriteRequest("MMSGetMachineStatusData", "<FactoryUID>PL_A</FactoryUID><Purpose>MANAGE</Purpose>")

        ' The sub-factories do not appear as nodes. All three machines, from every depth, hang
        ' directly under PL_A inside the one structure.
        Assert.Equal("(PL_A(MCH_1,MCH_2,MCH_3))", Tree(Reply(WriteFactoryTrees(), strRequest)))
    End Sub

    <Fact>
    Public Sub MachineStatusDataForFactoriesHangsEachFactorysMachinesUnderIt()
        Dim strRequest As String = WriteRequest("MMSGetMachineStatusDataForFactories", "")

        ' With no factory named, both factories share one structure root: PL_A with its whole tree
        ' and PL_B with MCH_4.
        Assert.Equal("(PL_A(MCH_1,MCH_2,MCH_3),PL_B(MCH_4))", Tree(Reply(WriteFactoryTrees(), strRequest)))
    End Sub

    <Fact>
    Public Sub MachineActivitiesAreTheRunsOnTheMachineBetweenTheDates()
        Dim strTimes As String = "<IMMSExecuteRecord MMSExecuteRecordStartTime=""{0}-10:00:00:000"" MMSExecuteRecordEndTime=""{0}-11:00:00:000""/>"
        ' EXE_In (5 March) and EXE_Late (5 April) ran on MCH_1, and EXE_Other (5 March) ran on
        ' MCH_2. All three ran PRG_1.
        Dim strData As String = WriteData(Obj("MMSMachine", "MCH_1", "PL_A"), Obj("MMSMachine", "MCH_2", "PL_A"), Prg("PRG_1", "PL_A"),
            Obj("MMSExecuteRecord", "EXE_In", "PL_A", String.Format(strTimes, "2024/03/05")), Obj("MMSExecuteRecord", "EXE_Late", "PL_A", String.Format(strTimes, "2024/04/05")),
            Obj("MMSExecuteRecord", "EXE_Other", "PL_A", String.Format(strTimes, "2024/03/05")),
            Rel("MMSExecuteMachine", "EXE_In", "MCH_1", "PL_A"), Rel("MMSExecuteMachine", "EXE_Late", "MCH_1", "PL_A"), Rel("MMSExecuteMachine", "EXE_Other", "MCH_2", "PL_A"),
            Rel("MMSExecuteProgram", "EXE_In", "PRG_1", "PL_A"), Rel("MMSExecuteProgram", "EXE_Late", "PRG_1", "PL_A"), Rel("MMSExecuteProgram", "EXE_Other", "PRG_1", "PL_A"))
        ' UserName "*" leaves the user unfiltered, so only the machine and the dates select the
        ' runs.
        Dim strRequest As String = WriteRequest("MMSGetMachineActivities", "<UserName>*</UserName><MachineUID>MCH_1</MachineUID>" &
            "<StartDate>2024/03/01-00:00:00:000</StartDate><EndDate>2024/03/31-00:00:00:000</EndDate>", "PL_A")

        Dim objActivities As XmlNode = Reply(strData, strRequest).SelectSingleNode("MMSActivities[@Machine='MCH_1']")

        ' Both dates come from EXE_In, its 10:00 start and 11:00 end. They are compared in reply
        ' order, without sorting.
        Assert.Equal({"2024/03/05-10:00:00:000", "2024/03/05-11:00:00:000"}, objActivities.SelectNodes("MMSActivity/@DATE").Cast(Of XmlNode)().Select(Function(n) n.Value).ToArray())
    End Sub

    ''' <summary>PL_A holds MCH_U1 (used on the 5th, 6th and 10th of March 2024) and MCH_U2 (on the 5th); PL_B holds MCH_U3.</summary>
    Private Function WriteUtilizations() As String
        ' The days are stored as yyyymmdd date ids. MCH_U3 has no utilization at all, which lets
        ' the factory-wide test show a machine without days.
        Return WriteData(Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"),
            Obj("MMSMachine", "MCH_U1", "PL_A"), Obj("MMSMachine", "MCH_U2", "PL_A"), Obj("MMSMachine", "MCH_U3", "PL_B"),
            Rel("MMSFactoryMachines", "PL_A", "MCH_U1", "PL_A"), Rel("MMSFactoryMachines", "PL_A", "MCH_U2", "PL_A"), Rel("MMSFactoryMachines", "PL_B", "MCH_U3", "PL_B"),
            Obj("MMSUtilization", "UT_1", "PL_A", "<IMMSUtilization MMSUtilizationDateID=""20240305""/>"),
            Obj("MMSUtilization", "UT_2", "PL_A", "<IMMSUtilization MMSUtilizationDateID=""20240306""/>"),
            Obj("MMSUtilization", "UT_3", "PL_A", "<IMMSUtilization MMSUtilizationDateID=""20240310""/>"),
            Obj("MMSUtilization", "UT_4", "PL_A", "<IMMSUtilization MMSUtilizationDateID=""20240305""/>"),
            Rel("MMSMachineUtilization", "MCH_U1", "UT_1", "PL_A"), Rel("MMSMachineUtilization", "MCH_U1", "UT_2", "PL_A"),
            Rel("MMSMachineUtilization", "MCH_U1", "UT_3", "PL_A"), Rel("MMSMachineUtilization", "MCH_U2", "UT_4", "PL_A"))
    End Function

    <Fact>
    Public Sub MachinesUtilizationHangsTheMachinesDaysOfTheReportUnderIt()
        ' Starting on 20240305 with 3 report days covers the 5th, 6th and 7th.
        Dim strRequest As String = WriteRequest("MMSGetMachinesUtilization", "<MachineUID>MCH_U1</MachineUID><StartDate>20240305</StartDate><ReportDays>3</ReportDays>")

        ' UT_1 (5th) and UT_2 (6th) fall in the range, while UT_3 (10th) is three days past its
        ' end.
        Assert.Equal("(MCH_U1(UT_1,UT_2))", Tree(Reply(WriteUtilizations(), strRequest)))
    End Sub

    <Fact>
    Public Sub MachinesUtilizationForFactoriesHangsEachMachinesDaysUnderItsFactory()
        Dim strRequest As String = WriteRequest("MMSGetMachinesUtilizationForFactories", "<StartDate>20240305</StartDate><ReportDays>3</ReportDays>")

        ' MCH_U2 brings its UT_4, and MCH_U3 still appears under PL_B as a leaf, because it is
        ' listed even without days.
        Assert.Equal("(PL_A(MCH_U1(UT_1,UT_2),MCH_U2(UT_4)),PL_B(MCH_U3))", Tree(Reply(WriteUtilizations(), strRequest)))
    End Sub

    <Fact>
    Public Sub MachinesUtilizationOldTakesOnlyTheStartDayForOneReportDay()
        Dim strRequest As String = WriteRequest("MMSGetMachinesUtilizationOld", "<MachineUID>MCH_U1</MachineUID><StartDate>20240305</StartDate><ReportDays>1</ReportDays>")

        ' With ReportDays 1, only the start day 20240305 is taken, so UT_1 is kept and UT_2 on the
        ' 6th is not.
        Assert.Equal("(MCH_U1(UT_1))", Tree(Reply(WriteUtilizations(), strRequest)))
    End Sub

    <Fact>
    Public Sub MachinesUsingReportDataNestsEachMachinesLoginsOfTheDatesUnderIt()
        Dim strTimes As String = "<IMMSLoginKindRecord MMSLoginKindRecordStartTime=""{0}-10:00:00:000"" MMSLoginKindRecordEndTime=""{0}-11:00:00:000""/>"
        ' LOG_3 belongs to MCH_3, which the request does not name. LOG_Late, on 6 May, falls
        ' outside the window.
        Dim strData As String = WriteData(Obj("MMSMachine", "MCH_1", "PL_A"), Obj("MMSMachine", "MCH_2", "PL_A"), Obj("MMSMachine", "MCH_3", "PL_A"),
            Obj("MMSLoginKindRecord", "LOG_1", "PL_A", String.Format(strTimes, "2024/03/05")), Obj("MMSLoginKindRecord", "LOG_2", "PL_A", String.Format(strTimes, "2024/03/06")),
            Obj("MMSLoginKindRecord", "LOG_3", "PL_A", String.Format(strTimes, "2024/03/06")), Obj("MMSLoginKindRecord", "LOG_Late", "PL_A", String.Format(strTimes, "2024/05/06")),
            Obj("MMSLoginKindRecord", "LOG_Over", "PL_A", "<IMMSLoginKindRecord MMSLoginKindRecordStartTime=""2024/03/30-22:00:00:000"" MMSLoginKindRecordEndTime=""2024/04/01-06:00:00:000""/>"),
            Rel("MMSLoginRecordMachine", "LOG_Over", "MCH_2", "PL_A"), Rel("MMSLoginRecordMachine", "LOG_1", "MCH_1", "PL_A"), Rel("MMSLoginRecordMachine", "LOG_2", "MCH_2", "PL_A"),
            Rel("MMSLoginRecordMachine", "LOG_3", "MCH_3", "PL_A"), Rel("MMSLoginRecordMachine", "LOG_Late", "MCH_1", "PL_A"))
        ' Repeating MachineUID asks for several machines at once, and MMSModel names the record
        ' class to report on.
        Dim strRequest As String = WriteRequest("MMSGetMachinesUsingReportData", "<MachineUID>MCH_1</MachineUID><MachineUID>MCH_2</MachineUID><MMSModel>MMSLoginKindRecord</MMSModel>" &
            "<StartDate>2024/03/01-00:00:00:000</StartDate><EndDate>2024/03/31-00:00:00:000</EndDate>", "PL_A")

        ' A login that starts in the window and ends after it is one of them (as for one machine).
        Assert.Equal("(MCH_1(LOG_1),MCH_2(LOG_2,LOG_Over))", Tree(Reply(strData, strRequest)))
    End Sub

    <Fact>
    Public Sub ManagePageDataExpandsTheFactoryAndTheCategories()
        ' PRG_1 reaches PL_A only through MCH_1, while PRG_2 hangs on PL_A directly and is also in
        ' category CAT_1.
        Dim strData As String = WriteData(Obj("MMSMachine", "MCH_1", "PL_A"), Prg("PRG_1", "PL_A"), Prg("PRG_2", "PL_A"), Obj("MMSCategory", "CAT_1", "PL_A"),
            Rel("MMSFactoryMachines", "PL_A", "MCH_1", "PL_A"), Rel("MMSMachinePrograms", "MCH_1", "PRG_1", "PL_A"),
            Rel("MMSFactoryPrograms", "PL_A", "PRG_2", "PL_A"), Rel("MMSCategoryPrograms", "CAT_1", "PRG_2", "PL_A"))
        Dim strRequest As String = WriteRequest("MMSGetManagePageData", "<FactoryUID>PL_A</FactoryUID><IncludeCategoryData>true</IncludeCategoryData>", "PL_A")

        ' IncludeCategoryData adds a second structure, so the result has two trees joined by ";"
        ' and PRG_2 appears in both.
        Assert.Equal("(PL_A(MCH_1(PRG_1),PRG_2));(CAT_1(PRG_2))", Tree(Reply(strData, strRequest)))
    End Sub

    <Fact>
    Public Sub ObjectsByKeywordsAreTheObjectsOfTheClassNamedWithEveryKeyword()
        ' LAB_33 is an MMSSubFactory, so only the three MMSMachine objects are candidates.
        Dim strData As String = WriteData(Obj("MMSMachine", "LAB_3", "PL_A"), Obj("MMSMachine", "LAB_4", "PL_A"), Obj("MMSMachine", "SHOP_3", "PL_A"),
            Obj("MMSSubFactory", "LAB_33", "PL_A"))
        ' Both Keyword elements must match. LAB_4 lacks the 3 and SHOP_3 lacks LAB, which leaves
        ' LAB_3.
        Dim strRequest As String = WriteRequest("MMSGetObjectsByKeywords", "<ClassDefUID>MMSMachine</ClassDefUID><Keyword>LAB</Keyword><Keyword>3</Keyword>", "PL_A")

        Assert.Equal({"LAB_3"}, UIDs(Reply(strData, strRequest)))
    End Sub

    <Fact>
    Public Sub ProgramDataHangsEachRoutinesFilesUnderIt()
        ' PRG_2 in PL_B has no files. The empty request still returns it, as a leaf.
        Dim strData As String = WriteData(Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"), Prg("PRG_1", "PL_A", "<ISPFFileComposition/>"), Prg("PRG_2", "PL_B"),
            Obj("MMSFile", "FIL_1", "PL_A"), Rel("SPFFileComposition", "FIL_1", "PRG_1", "PL_A"))
        Dim strRequest As String = WriteRequest("MMSGetProgramData", "")

        ' Only PRG_1 gets the child FIL_1, through SPFFileComposition.
        Assert.Equal("(PRG_1(FIL_1),PRG_2)", Tree(Reply(strData, strRequest)))
    End Sub

    <Fact>
    Public Sub ReportDataBySerialNumberAreTheReportsOfExactlyThatSerialSorted()
        ' The serial number is the seventh "--" field of the report file name, filled in for each
        ' report by String.Format.
        Dim strReport As String = "<IMMSReport MMSReportReportFile=""anna--MCH_1--PRG_1--0--5--1--{0}--D--1--40.csv""/>"
        ' REP_Later is S9 on 6 March, REP_First is lower-case s9 on 5 March, REP_Longer is S99,
        ' and REP_April is S9 dated outside the window.
        Dim strData As String = WriteData(
            Obj("MMSReport", "REP_Later", "PL_A", String.Format(strReport, "S9"), "CreationDate=""2024/03/06-10:00:00:000"""),
            Obj("MMSReport", "REP_First", "PL_A", String.Format(strReport, "s9"), "CreationDate=""2024/03/05-10:00:00:000"""),
            Obj("MMSReport", "REP_Longer", "PL_A", String.Format(strReport, "S99"), "CreationDate=""2024/03/05-10:00:00:000"""),
            Obj("MMSReport", "REP_April", "PL_A", String.Format(strReport, "S9"), "CreationDate=""2024/04/05-10:00:00:000"""))
        Dim strRequest As String = WriteRequest("MMSGetReportDataBySerialNumber", "<StartDate>2024/03/01-00:00:00:000</StartDate><EndDate>2024/03/31-00:00:00:000</EndDate>" &
            "<SerialNumber>S9</SerialNumber><SortOrder>ASC</SortOrder>")

        ' The result is not sorted here, so ASC order by creation date is asserted. REP_First
        ' being kept shows that s9 matches S9, while S99 does not.
        Assert.Equal({"REP_First", "REP_Later"}, Reply(strData, strRequest).SelectNodes("Container/*/IObject/@UID").Cast(Of XmlNode)().Select(Function(n) n.Value).ToArray())
    End Sub

    ''' <summary>The role assignment of the user to the role in the configuration item (all in the schema tables, as the server keeps them).</summary>
    Private Shared Function Assignment(ByVal pstrUID As String, ByVal pstrUserUID As String, ByVal pstrRoleUID As String, ByVal pstrConfigUID As String) As String
        ' Each assignment is an object plus three relationships: to the user, the role, and the
        ' configuration item. Only the configuration item relationship carries DomainUID ADMIN.
        Return Obj("SPFRoleAssignment", pstrUID, "") & Rel("SPFRoleAssignmentUser", pstrUID, pstrUserUID, "") &
            Rel("SPFRoleAssignmentRole", pstrUID, pstrRoleUID, "") & Rel("SPFRoleAssignmentConfigItem", pstrUID, pstrConfigUID, "", "DomainUID=""ADMIN""")
    End Function

    ''' <summary>anna holds ROLE_MMS and ROLE_Plain (no MMS role) in PL_A; ben holds ROLE_MMS and ROLE_Other in PL_B and ROLE_Plain in PL_A.</summary>
    Private Function WriteRoles() As String
        ' ROLE_Plain lacks the IMMSRole interface, which is what separates it from the two MMS
        ' roles in the tests below.
        Return WriteData(Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"), Obj("SPFLoginUser", "USR_ben", "", "<ISPFLoginUser SPFLoginName=""ben""/><IMMSOrg MMSOrgID=""ORG1""/>"),
            Obj("SPFRole", "ROLE_MMS", "", "<IMMSRole/>"), Obj("SPFRole", "ROLE_Other", "", "<IMMSRole/>"), Obj("SPFRole", "ROLE_Plain", ""),
            Assignment("RA_1", "USR_anna", "ROLE_MMS", "PL_A"), Assignment("RA_2", "USR_anna", "ROLE_Plain", "PL_A"),
            Assignment("RA_3", "USR_ben", "ROLE_MMS", "PL_B"), Assignment("RA_4", "USR_ben", "ROLE_Other", "PL_B"), Assignment("RA_5", "USR_ben", "ROLE_Plain", "PL_A"))
    End Function

    <Fact>
    Public Sub RolesForUserInFactoriesAreTheUsersRolesInAnyOfThem()
        Dim strRequest As String = WriteRequest("MMSGetRolesForUserInFactories", "<UserUID>USR_ben</UserUID><Objects><SPFPlant><IObject UID=""PL_A""/></SPFPlant><SPFPlant><IObject UID=""PL_B""/></SPFPlant></Objects>")
        ' The trace file's length is recorded before the run, or 0 when there is no file yet, so
        ' that only text traced by this run is searched.
        Dim lngTraced As Long = If(File.Exists(SPF.Diagnostics.Tracing.TraceFile), New FileInfo(SPF.Diagnostics.Tracing.TraceFile).Length, 0)

        ' Across PL_A and PL_B together, ben has ROLE_MMS and ROLE_Other in PL_B and ROLE_Plain in
        ' PL_A. This also shows that the non-MMS role is returned here.
        Assert.Equal({"ROLE_MMS", "ROLE_Other", "ROLE_Plain"}, UIDs(Reply(WriteRoles(), strRequest)))

        ' FileShare.ReadWrite lets the file be read while it may still be open for writing. If no
        ' trace file exists after the run, FileMode.Open throws and the test fails.
        Using objTrace As New FileStream(SPF.Diagnostics.Tracing.TraceFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            ' Seeking past the earlier length skips older entries, so the timing line found must
            ' come from this request.
            objTrace.Seek(lngTraced, SeekOrigin.Begin)
            Assert.Contains("Time to run MMSGetRolesForUserInFactories: ", New StreamReader(objTrace).ReadToEnd())
        End Using
    End Sub

    <Fact>
    Public Sub RolesForUserInFactoryAreTheUsersRolesInThatFactory()
        Dim strRequest As String = WriteRequest("MMSGetRolesForUserInFactory", "<UserUID>USR_ben</UserUID><ConfigUID>PL_B</ConfigUID>")

        ' Only the PL_B assignments count, so ROLE_Plain, which ben holds in PL_A, is left out.
        Assert.Equal({"ROLE_MMS", "ROLE_Other"}, UIDs(Reply(WriteRoles(), strRequest)))
    End Sub

    <Fact>
    Public Sub UserRolesAreTheUsersMMSRoles()
        Dim strRequest As String = WriteRequest("MMSGetUserRoles", "<UserUID>USR_anna</UserUID>")

        ' USR_anna holds ROLE_MMS and ROLE_Plain. Only the role with IMMSRole is returned.
        Assert.Equal({"ROLE_MMS"}, UIDs(Reply(WriteRoles(), strRequest)))
    End Sub

    <Fact>
    Public Sub UsersForRoleInConfigAreTheUsersHoldingTheRoleInTheFactory()
        Dim strRequest As String = WriteRequest("MMSGetUsersForRoleInConfig", "<FactoryUID>PL_B</FactoryUID><Object><SPFRole><IObject UID=""ROLE_MMS""/></SPFRole></Object>")

        ' USR_anna also holds ROLE_MMS, but in PL_A, so only ben's PL_B assignment matches.
        Assert.Equal({"USR_ben"}, UIDs(Reply(WriteRoles(), strRequest)))
    End Sub

    <Fact>
    Public Sub UsersReportDataNestsEachUsersLoginsOfTheDatesUnderIt()
        Dim strTimes As String = "<IMMSLoginKindRecord MMSLoginKindRecordStartTime=""{0}-10:00:00:000"" MMSLoginKindRecordEndTime=""{0}-11:00:00:000""/>"
        ' LOG_1 is anna's on 5 March, LOG_2 is ben's on 6 March, and LOG_Late, in May, falls
        ' outside the window.
        Dim strData As String = WriteData(Obj("SPFLoginUser", "USR_ben", "", "<ISPFLoginUser SPFLoginName=""ben""/><IMMSOrg MMSOrgID=""ORG1""/>"),
            Obj("MMSLoginKindRecord", "LOG_1", "PL_A", String.Format(strTimes, "2024/03/05")), Obj("MMSLoginKindRecord", "LOG_2", "PL_A", String.Format(strTimes, "2024/03/06")),
            Obj("MMSLoginKindRecord", "LOG_Late", "PL_A", String.Format(strTimes, "2024/05/06")),
            Rel("MMSLoginRecordUser", "LOG_1", "USR_anna", "PL_A"), Rel("MMSLoginRecordUser", "LOG_2", "USR_ben", "PL_A"), Rel("MMSLoginRecordUser", "LOG_Late", "USR_anna", "PL_A"))
        Dim strRequest As String = WriteRequest("MMSGetUsersReportData", "<UserUID>USR_anna</UserUID><UserUID>USR_ben</UserUID>" &
            "<StartDate>2024/03/01-00:00:00:000</StartDate><EndDate>2024/03/31-00:00:00:000</EndDate>", "PL_A")

        Assert.Equal("(USR_anna(LOG_1),USR_ben(LOG_2))", Tree(Reply(strData, strRequest)))
    End Sub

    ''' <summary>anna holds ROLE_MMS at the top, whose access group reaches M_Client and M_Other; the MMS client lists M_Client and M_Unreached.</summary>
    Private Function WriteClientMethods(ByVal ParamArray parrItems As String()) As String
        Dim strMethod As String = "<ISPFMethod SPFArgument1=""Machine"" SPFArgument3=""View""/>"
        ' Here the extra items come before the fixture, unlike WriteFactoryTrees. The role is
        ' assigned at CF_ConfigurationTop rather than at a plant.
        Return WriteData(parrItems.Concat({Obj("SPFRole", "ROLE_MMS", "", "<IMMSRole/>"), Assignment("RA_1", "USR_anna", "ROLE_MMS", "CF_ConfigurationTop"),
            Obj("SPFAccessGroup", "AG_1", ""), Obj("SPFClientAPI", "C_MMSClientAPI", ""),
            Obj("SPFMethod", "M_Client", "", strMethod), Obj("SPFMethod", "M_Other", "", strMethod), Obj("SPFMethod", "M_Unreached", "", strMethod),
            Rel("SPFRoleAccessGroup", "ROLE_MMS", "AG_1", ""), Rel("SPFAccessGroupMethod", "AG_1", "M_Client", ""), Rel("SPFAccessGroupMethod", "AG_1", "M_Other", ""),
            Rel("SPFClientAPIMethods", "C_MMSClientAPI", "M_Client", ""), Rel("SPFClientAPIMethods", "C_MMSClientAPI", "M_Unreached", "")}).ToArray())
    End Function

    <Fact>
    Public Sub ClientMethodsAreTheClientsMethodsTheUsersRolesReach()
        Dim strRequest As String = WriteRequest("MMSGetClientMethods", "")

        ' M_Other is reached through AG_1 but not listed by the client, and M_Unreached is listed
        ' but not reached. Only M_Client is both.
        Assert.Equal({"M_Client"}, UIDs(Reply(WriteClientMethods(), strRequest)))
    End Sub

    <Fact>
    Public Sub ClientMethodsOfAThickClientNeedItsLicence()
        ' The same data as the test above is used, but with a thick client session for this test's
        ' id, and that alone changes the answer to empty.
        MMSSessionManager.CreateAndAddUserLoginSession("anna", "CMM-PC1", "MMSThickClient", mstrSessionID)
        Dim strRequest As String = WriteRequest("MMSGetClientMethods", "")

        Assert.Empty(UIDs(Reply(WriteClientMethods(), strRequest)))
    End Sub

    <Fact>
    Public Sub MachineStatusDataForFactoriesIsEmptyForAUserRestrictedToNoFactory()
        ' ben is restricted to factories but has no MMSUserFactory relationship, so no factory is
        ' open to him.
        Dim strData As String = WriteFactoryTrees(Obj("SPFLoginUser", "USR_ben", "", "<ISPFLoginUser SPFLoginName=""ben""/><IMMSOrg MMSOrgID=""ORG1""/><IMMSUser MMSUserFactoryRestriction=""True""/>"))
        Dim strRequest As String = WriteRequest("MMSGetMachineStatusDataForFactories", "")

        ' "-user ben" makes ben the run's user instead of the default login.
        Dim objReply As XmlElement = ReplyOf(RunStart("-user", "ben", "-data", strData, strRequest), strRequest)

        ' Only object elements, those with an IObject child, are checked. Any structure element in
        ' the container is not counted.
        Assert.Empty(objReply.SelectNodes("Container/*[IObject]").Cast(Of XmlNode)())
    End Sub

    <Fact>
    Public Sub RegeneratingMachineUtilizationRebuildsTheDayFromItsLogins()
        ' The single login runs from 10:00 to 12:00 on 5 March. The existing day UT_Old claims
        ' only 60.
        Dim strData As String = WriteData(Obj("MMSMachine", "MCH_R", "PL_A"), Rel("MMSFactoryMachines", "PL_A", "MCH_R", "PL_A"),
            Obj("MMSLoginKindRecord", "LOG_1", "PL_A", "<IMMSLoginKindRecord MMSLoginKindRecordStartTime=""2024/03/05-10:00:00:000"" MMSLoginKindRecordEndTime=""2024/03/05-12:00:00:000""/>"),
            Rel("MMSLoginRecordMachine", "LOG_1", "MCH_R", "PL_A"),
            Obj("MMSUtilization", "UT_Old", "PL_A", "<IMMSUtilization MMSUtilizationDateID=""20240305"" TotalLoginTime=""60""/>"), Rel("MMSMachineUtilization", "MCH_R", "UT_Old", "PL_A"))
        Dim strRequest As String = WriteRequest("MMSDatabaseUpdate", "<ExecuteFunction>RegenerateMachineUtilization</ExecuteFunction><FactoryUID>PL_A</FactoryUID>", "PL_A")
        ' The check runs after the regeneration in the same run and reads day 20240305 of MCH_R.
        Dim strCheck As String = WriteRequest("MMSGetMachinesUtilization", "<MachineUID>MCH_R</MachineUID><StartDate>20240305</StartDate><ReportDays>1</ReportDays>")

        Dim objDays As XmlNodeList = ReplyOf(RunStart("-data", strData, strRequest, strCheck), strCheck).SelectNodes("Container/MMSUtilization")

        Assert.Equal(1, objDays.Count)
        ' The day is rebuilt as a new object rather than updated in place, so UT_Old is no longer
        ' the one returned.
        Assert.NotEqual("UT_Old", objDays(0).SelectSingleNode("IObject/@UID").Value)
        ' The two hours from 10:00 to 12:00 give 2 × 3600 = 7200 seconds, which replaces the
        ' stored 60.
        Assert.Equal("7200", objDays(0).SelectSingleNode("IMMSUtilization/@TotalLoginTime").Value)
    End Sub

    ''' <summary>The session's state may be marked expired (and not yet cleaned up): it still holds the machine.</summary>
    <Theory>
    <InlineData("")>
    <InlineData("EXPIRED")>
    Public Sub AssetManagementStartLoginIsRefusedWhileAnotherSessionHoldsTheMachine(ByVal pstrMark As String)
        ' A fresh GUID in N format keeps the other session from clashing with sessions of other
        ' tests.
        Dim strOtherSession As String = Guid.NewGuid().ToString("N")
        ' The mark, either empty or EXPIRED, is put in front of the session XML. The session names
        ' ben, host CMM-PC7 and client MMSThickClient, which the refusal reports back.
        SPF.Server.Context.SPFApplicationContext.Instance.SessionStateService.AddSessionState(strOtherSession, pstrMark &
            "<Session><SPFLoginUser><ISPFLoginUser SPFLoginName=""ben""/></SPFLoginUser><ClientHostName>CMM-PC7</ClientHostName><CalledFrom>MMSThickClient</CalledFrom></Session>")
        ' LI_1 links MCH_L to the other session through its session id, and this is what makes the
        ' machine held.
        Dim strData As String = WriteData(Obj("MMSMachine", "MCH_L", "PL_A"), Rel("MMSFactoryMachines", "PL_A", "MCH_L", "PL_A"),
            Obj("MMSLinkedIn", "LI_1", "PL_A", "<IMMSLinkedIn MMSLinkedInSessionID=""" & strOtherSession & """/>"), Rel("MMSLinkedInMachine", "LI_1", "MCH_L", "PL_A"))
        Dim strRequest As String = WriteRequest("MMSAssetManagement", "<FactoryUID>PL_A</FactoryUID><StatusType>StartLogin</StatusType>" &
            "<MachineUID>MCH_L</MachineUID><UID>LOG_2</UID><UserUID>USR_anna</UserUID>")
        Dim strCheck As String = WriteRequest("MMSGetRels", "<DefUID>MMSLoginRecordMachine</DefUID>")

        Dim strOutput As String = RunStart("-data", strData, strRequest, strCheck)

        Dim objStatus As XmlNode = ReplyOf(strOutput, strRequest).SelectSingleNode("LoginStatus")
        ' LoginStatus starts with the text Failed, followed by elements for the message, client,
        ' user and host.
        Assert.Equal("Failed", objStatus.FirstChild.Value)
        Assert.Equal({"There is an existing active login session", "MMSThickClient", "ben", "CMM-PC7"}, objStatus.SelectNodes("*").Cast(Of XmlNode)().Select(Function(n) n.InnerText).ToArray())
        ' The reply's container returns the LinkedIn object that holds the machine.
        Assert.Equal({"LI_1"}, UIDs(ReplyOf(strOutput, strRequest)))
        ' The check shows that a refused login leaves no login record linked to a machine.
        Assert.Empty(Rels(ReplyOf(strOutput, strCheck)))
    End Sub

    <Fact>
    Public Sub ClientMethodsOfTheWebCreateNoFactoryPastTheLicensedCount()
        ' This session is a web client (MMSWeb) on WEB-PC1, under the test's session id.
        MMSSessionManager.CreateAndAddUserLoginSession("anna", "WEB-PC1", "MMSWeb", mstrSessionID)
        Dim strRequest As String = WriteRequest("MMSGetClientMethods", "")
        ' M_CreateFactory is reached through AG_1 and listed by the client, just like M_Client, so
        ' only the web licence rule can exclude it.
        Dim strData As String = WriteClientMethods(Obj("SPFMethod", "M_CreateFactory", "", "<ISPFMethod SPFArgument1=""Factory"" SPFArgument3=""Create""/>"),
            Rel("SPFAccessGroupMethod", "AG_1", "M_CreateFactory", ""), Rel("SPFClientAPIMethods", "C_MMSClientAPI", "M_CreateFactory", ""))

        Assert.Equal({"M_Client"}, UIDs(Reply(strData, strRequest)))
    End Sub

    <Fact>
    Public Sub DeleteFactoryWithDataKeepsWhatAnotherFactoryShares()
        ' PRG_Own and its file FIL_Own belong only to PL_A. PRG_Shared is also a program of PL_B.
        ' USR_ben is tied only to PL_A, while USR_cleo is tied to both factories.
        Dim strData As String = WriteData(Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"),
            Prg("PRG_Own", "PL_A", "<ISPFFileComposition/>"), Obj("MMSFile", "FIL_Own", "PL_A"), Rel("SPFFileComposition", "FIL_Own", "PRG_Own", "PL_A"),
            Prg("PRG_Shared", "PL_A"), Rel("MMSFactoryPrograms", "PL_A", "PRG_Own", "PL_A"), Rel("MMSFactoryPrograms", "PL_A", "PRG_Shared", "PL_A"),
            Rel("MMSFactoryPrograms", "PL_B", "PRG_Shared", "PL_B"),
            Obj("SPFLoginUser", "USR_ben", "", "<ISPFLoginUser SPFLoginName=""ben""/><IMMSOrg MMSOrgID=""ORG1""/>"),
            Obj("SPFLoginUser", "USR_cleo", "", "<ISPFLoginUser SPFLoginName=""cleo""/><IMMSOrg MMSOrgID=""ORG1""/>"),
            Rel("MMSUserFactory", "USR_ben", "PL_A", ""), Rel("MMSUserFactory", "USR_cleo", "PL_A", ""), Rel("MMSUserFactory", "USR_cleo", "PL_B", ""))
        Dim strRequest As String = WriteRequest("MMSDeleteFactoryWithData", "<FactoryUID>PL_A</FactoryUID><DeleteTransition>Delete</DeleteTransition>", "PL_A")

        ' The output is not needed, but RunStart still asserts that the delete did not fail.
        RunStart("-data", strData, strRequest)

        ' Whatever PL_B still uses survives: PRG_Shared and USR_cleo. PL_A, PRG_Own, FIL_Own and
        ' USR_ben are removed.
        Assert.Equal({"PRG_Shared", "USR_cleo"}, Live("PL_A", "PRG_Own", "FIL_Own", "PRG_Shared", "USR_ben", "USR_cleo"))
    End Sub

    <Fact>
    Public Sub NotificationsAreWhatHappenedInTheRequestsFactory()
        ' Both machines were created in March, one in each factory, so only the factory can
        ' separate them.
        Dim strData As String = WriteData(Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"),
            Obj("MMSMachine", "MCH_1", "PL_A", "", "CreationDate=""2024/03/05-10:00:00:000"""),
            Obj("MMSMachine", "MCH_4", "PL_B", "", "CreationDate=""2024/03/05-10:00:00:000"""))
        Dim strRequest As String = WriteRequest("MMSGetActivities", "<UserName>*</UserName><StartDate>2024/03/01-00:00:00:000</StartDate><EndDate>2024/03/31-00:00:00:000</EndDate>" &
            "<ActivityKeyWords>Notification</ActivityKeyWords>", "PL_A")

        Dim objActivities As XmlNode = Reply(strData, strRequest).SelectSingleNode("MMSActivities")

        ' Only MCH_1 is reported, because the request was made in PL_A, even though UserName is
        ' "*".
        Assert.Equal({"Create Machine: 'MCH_1'"}, objActivities.SelectNodes("MMSActivity/@OPERATION").Cast(Of XmlNode)().Select(Function(n) n.Value).ToArray())
    End Sub

    <Fact>
    Public Sub AssetDataLoaderFindsTheMachineByNameInTheNamedFactory()
        ' These objects are written as raw XML to give two machines the same Name, CMM1, in
        ' different factories.
        Dim strData As String = WriteData(Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"),
            "<MMSMachine><IObject UID=""MCH_A"" Name=""CMM1"" Config=""PL_A""/></MMSMachine>", "<MMSMachine><IObject UID=""MCH_B"" Name=""CMM1"" Config=""PL_B""/></MMSMachine>",
            Rel("MMSFactoryMachines", "PL_A", "MCH_A", "PL_A"), Rel("MMSFactoryMachines", "PL_B", "MCH_B", "PL_B"))
        Dim strRequest As String = WriteRequest("MMSAssetDataLoader", "<FactoryName>PL_B</FactoryName><MachineName>CMM1</MachineName>" &
            "<MachineStatusRecord StatusType=""LOGIN""><GUID Value=""LOG_9""/><StartRecord Time=""2024/03/05-08:00:00:000""/><User Name=""anna""/></MachineStatusRecord>")
        Dim strCheck As String = WriteRequest("MMSGetRels", "<DefUID>MMSLoginRecordMachine</DefUID>")

        ' The loader is given factory PL_B and picks MCH_B, not the same-named MCH_A of PL_A.
        Assert.Equal({"LOG_9>MCH_B"}, Rels(ReplyOf(RunStart("-data", strData, strRequest, strCheck), strCheck)))
    End Sub

    <Fact>
    Public Sub AssetDataLoaderRefusesAnUnknownFactory()
        Dim strData As String = WriteData()
        Dim strRequest As String = WriteRequest("MMSAssetDataLoader", "<FactoryName>PL_X</FactoryName><MachineName>CMM1</MachineName>" &
            "<MachineStatusRecord StatusType=""UserLogin""><GUID Value=""LOG_1""/><StartRecord Time=""2024/03/05-08:00:00:000""/><User Name=""anna""/></MachineStatusRecord>")
        Dim strCheck As String = WriteRequest("MMSGetRels", "<DefUID>MMSLoginRecordUser</DefUID>")

        ' The failing loader counts as one failure. The MMSGetRels check after it still runs and
        ' answers.
        Dim strOutput As String = RunFailing(1, "-data", strData, strRequest, strCheck)

        ' The reply's whole inner text is the refusal message, including the factory name that was
        ' given.
        Assert.Equal("Either factory name is not provided, or factory not found in database. Factory Name: PL_X", ReplyOf(strOutput, strRequest).InnerText)
        ' The refused request created no login relationship to the user.
        Assert.Empty(Rels(ReplyOf(strOutput, strCheck)))
    End Sub

    <Fact>
    Public Sub MachinesUtilizationForFactoriesKeepsSameNamedMachinesApart()
        ' The two same-named machines each get a day on 20240305 in their own factory.
        Dim strData As String = WriteData(Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"),
            "<MMSMachine><IObject UID=""MCH_A"" Name=""CMM1"" Config=""PL_A""/></MMSMachine>", "<MMSMachine><IObject UID=""MCH_B"" Name=""CMM1"" Config=""PL_B""/></MMSMachine>",
            Rel("MMSFactoryMachines", "PL_A", "MCH_A", "PL_A"), Rel("MMSFactoryMachines", "PL_B", "MCH_B", "PL_B"),
            Obj("MMSUtilization", "UT_A", "PL_A", "<IMMSUtilization MMSUtilizationDateID=""20240305""/>"), Rel("MMSMachineUtilization", "MCH_A", "UT_A", "PL_A"),
            Obj("MMSUtilization", "UT_B", "PL_B", "<IMMSUtilization MMSUtilizationDateID=""20240305""/>"), Rel("MMSMachineUtilization", "MCH_B", "UT_B", "PL_B"))
        Dim strRequest As String = WriteRequest("MMSGetMachinesUtilizationForFactories", "<StartDate>20240305</StartDate><ReportDays>1</ReportDays>")

        ' Each day stays under its own machine and factory, rather than being merged by the shared
        ' name CMM1.
        Assert.Equal("(PL_A(MCH_A(UT_A)),PL_B(MCH_B(UT_B)))", Tree(Reply(strData, strRequest)))
    End Sub

    <Fact>
    Public Sub AUserRestrictedToFactoriesSeesOnlyTheirMachines()
        ' ben is restricted to factories and tied only to PL_B.
        Dim strData As String = WriteFactoryTrees(Obj("SPFLoginUser", "USR_ben", "", "<ISPFLoginUser SPFLoginName=""ben""/><IMMSOrg MMSOrgID=""ORG1""/><IMMSUser MMSUserFactoryRestriction=""True""/>"),
            Rel("MMSUserFactory", "USR_ben", "PL_B", ""))
        ' With no factory and no ResultFormat, the answer is read as a structure tree.
        Dim strRequest As String = WriteRequest("MMSGetAllMachinesInFactoryTrees", "")

        ' PL_A and its whole tree are left out, so ben sees only PL_B and MCH_4.
        Assert.Equal("(PL_B(MCH_4))", Tree(ReplyOf(RunStart("-user", "ben", "-data", strData, strRequest), strRequest)))
    End Sub

    <Fact>
    Public Sub UsersReportDataOfAllFactoriesTakesLoginsOutsideTheRequestsFactory()
        Dim strTimes As String = "<IMMSLoginKindRecord MMSLoginKindRecordStartTime=""{0}-10:00:00:000"" MMSLoginKindRecordEndTime=""{0}-11:00:00:000""/>"
        Dim strData As String = WriteData(Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"),
            Obj("MMSLoginKindRecord", "LOG_A", "PL_A", String.Format(strTimes, "2024/03/05")), Obj("MMSLoginKindRecord", "LOG_B", "PL_B", String.Format(strTimes, "2024/03/06")),
            Rel("MMSLoginRecordUser", "LOG_A", "USR_anna", "PL_A"), Rel("MMSLoginRecordUser", "LOG_B", "USR_anna", "PL_B"))
        ' CurrentFactoryOnly false lifts the limit to the request's factory, PL_A.
        Dim strRequest As String = WriteRequest("MMSGetUsersReportData", "<UserUID>USR_anna</UserUID><StartDate>2024/03/01-00:00:00:000</StartDate>" &
            "<EndDate>2024/03/31-00:00:00:000</EndDate><CurrentFactoryOnly>false</CurrentFactoryOnly>", "PL_A")

        ' LOG_B from PL_B is included alongside LOG_A.
        Assert.Equal("(USR_anna(LOG_A,LOG_B))", Tree(Reply(strData, strRequest)))
    End Sub

    <Fact>
    Public Sub MachinesUtilizationShowsTheMachinesOpenLogin()
        ' The store has no MMSUtilization objects for MCH_Open.
        Dim strData As String = WriteData(Obj("MMSMachine", "MCH_Open", "PL_A"), Rel("MMSFactoryMachines", "PL_A", "MCH_Open", "PL_A"))
        Dim strLogin As String = WriteRequest("MMSAssetManagement", "<FactoryUID>PL_A</FactoryUID><StatusType>StartLogin</StatusType>" &
            "<MachineUID>MCH_Open</MachineUID><UID>LOG_Open</UID><UserUID>USR_anna</UserUID>")
        Dim strRequest As String = WriteRequest("MMSGetMachinesUtilization", "<MachineUID>MCH_Open</MachineUID><StartDate>20240305</StartDate><ReportDays>1</ReportDays>")

        ' The login started by the first request is still open, and the utilization query in the
        ' same run hangs it under the machine in place of a day.
        Assert.Equal("(MCH_Open(LOG_Open))", Tree(ReplyOf(RunStart("-data", strData, strLogin, strRequest), strRequest)))
    End Sub

End Class
