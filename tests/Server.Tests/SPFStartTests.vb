Imports System.Collections.Specialized
Imports System.IO
Imports System.Xml
Imports Xunit

''' <summary>
''' Jobs of 002 run through the server stand-in's start (SPFStart.modStart.Run) as the server runs
''' them: the test writes the data and request files, the start loads the data into a new store and
''' runs the requests in order, and the test reads the printed replies.
''' </summary>
Public Class SPFStartTests
    Inherits StartTestBase

#Region "Helpers"

    ''' <summary>The top configuration, the login user anna and two plants; the items given follow.</summary>
    Private Function WriteData(ByVal ParamArray parrItems As String()) As String
        ' A fixed name is enough because each test writes one data file. A second call in the same
        ' test would overwrite the first.
        Dim strFile As String = Path.Combine(mstrFolder, "data.xml")
        ' The top configuration and anna come first so that later items can name them as a
        ' configuration or as a relationship end. Both plants sit under the top configuration,
        ' which lets tests place objects in either plant.
        File.WriteAllText(strFile, "<Container>" &
            Obj("SPFConfiguration", "CF_ConfigurationTop", "") &
            Obj("SPFLoginUser", "USR_anna", "", "<ISPFLoginUser SPFLoginName=""anna""/><IMMSOrg MMSOrgID=""ORG1""/>") &
            Obj("SPFPlant", "PL_A", "CF_ConfigurationTop") & Obj("SPFPlant", "PL_B", "CF_ConfigurationTop") &
            String.Join("", parrItems) & "</Container>")
        Return strFile
    End Function

    ''' <summary>
    ''' Shadows the base helper with one that takes the file name. The path it returns is also the
    ''' key ReplyOf uses, since the printed output heads each reply with its request's path.
    ''' </summary>
    Private Shadows Function WriteRequest(ByVal pstrName As String, ByVal pstrRequest As String) As String
        Dim strFile As String = Path.Combine(mstrFolder, pstrName)
        File.WriteAllText(strFile, pstrRequest)
        Return strFile
    End Function

    ''' <summary>Runs the start on a new store in the test folder; returns its exit code.</summary>
    Private Function RunStart(ByRef pstrOutput As String, ByVal ParamArray parrArguments As String()) As Integer
        ' Every run gets the settings of the same test folder, so runs within one test share that
        ' folder's store. The poll test depends on this: it loads data in one run and polls in the
        ' next.
        Dim colSettings As NameValueCollection = StartSettings(mstrFolder)
        Using objOut As New StringWriter()
            ' The exit code is returned, not asserted, so each test can check the number of
            ' failures it expects.
            Dim intExit As Integer = SPFStart.modStart.Run(parrArguments, colSettings, objOut)
            ' The output is handed back through the ByRef argument before returning, so a failing
            ' test can show it in its assert message.
            pstrOutput = objOut.ToString()
            Return intExit
        End Using
    End Function

    ''' <summary>The UID of each object of the reply's container, by OBID.</summary>
    Private Shared Function UIDsByOBID(ByVal pobjReply As XmlElement) As Dictionary(Of String, String)
        ' Dictionary.Add throws on a repeated OBID, so a reply that lists the same object twice
        ' fails the test here.
        Dim colUIDs As New Dictionary(Of String, String)
        ' Only the IObject layer of each top-level item in the container is read, for its OBID and
        ' UID.
        For Each objIdentity As XmlElement In pobjReply.SelectNodes("Container/*/IObject")
            colUIDs.Add(objIdentity.GetAttribute("OBID"), objIdentity.GetAttribute("UID"))
        Next
        Return colUIDs
    End Function

    ''' <summary>The tree of the reply's structure as "UID(child,child)" text, children sorted.</summary>
    Private Shared Function Tree(ByVal pobjNode As XmlElement, ByVal pcolUIDs As Dictionary(Of String, String)) As String
        ' Child subtrees are built first, recursively, so each child's text is complete before the
        ' children are sorted.
        Dim colChildren As New List(Of String)
        For Each objChild As XmlElement In pobjNode.SelectNodes("obj")
            colChildren.Add(Tree(objChild, pcolUIDs))
        Next
        ' The Structure root has no obid and gives an empty name, which is why every expected tree
        ' starts with "(". For example, a Structure holding PL_A with MCH_1 under it gives "" &
        ' "(PL_A(MCH_1))".
        Dim strUID As String = If(pobjNode.Name = "obj", pcolUIDs(pobjNode.GetAttribute("obid")), "")
        ' The ordinal sort makes the text independent of the order in which the server returns
        ' children. MCH_2 arriving before MCH_1 still gives "MCH_1,MCH_2".
        Return strUID & If(colChildren.Count = 0, "", "(" & String.Join(",", colChildren.OrderBy(Function(c) c, StringComparer.Ordinal)) & ")")
    End Function

#End Region

    ''' <summary>
    ''' Three MMSFactoryMachines relationships spread over two plants, plus one of another
    ''' definition. All three of the asked definition must come back, whatever their plant, and none
    ''' of the other.
    ''' </summary>
    <Fact>
    Public Sub GetRelsAnswersTheRelationshipsOfTheRelDefInTheStore()
        Dim strData As String = WriteData(
            Obj("MMSMachine", "MCH_1", "PL_A"), Obj("MMSMachine", "MCH_2", "PL_A"), Obj("MMSMachine", "MCH_3", "PL_B"),
            Rel("MMSFactoryMachines", "PL_A", "MCH_1", "PL_A"), Rel("MMSFactoryMachines", "PL_A", "MCH_2", "PL_A"),
            Rel("MMSFactoryMachines", "PL_B", "MCH_3", "PL_B"), Rel("MMSUserFactory", "USR_anna", "PL_A", "PL_A"))
        ' The request has no Config attribute, so relationships in both plants are expected.
        Dim strRequest As String = WriteRequest("rels.xml", "<Query API=""MMSGetRels""><DefUID>MMSFactoryMachines</DefUID></Query>")
        Dim strOutput As String = Nothing

        Dim intExit As Integer = RunStart(strOutput, "-data", strData, strRequest)
        ' The message carries the printed output, so a failed run shows its error replies.
        Assert.True(intExit = 0, "Exit code " & intExit & ":" & Environment.NewLine & strOutput)

        Dim objReply As XmlElement = ReplyOf(strOutput, strRequest)
        Dim colRels As New List(Of String)
        For Each objRel As XmlElement In objReply.SelectNodes("Container/Rel/IRel")
            Assert.Equal("MMSFactoryMachines", objRel.GetAttribute("DefUID"))
            colRels.Add(objRel.GetAttribute("UID1") & ">" & objRel.GetAttribute("UID2"))
        Next
        ' Sorted before comparing because the order of the reply's relationships is not checked.
        Assert.Equal({"PL_A>MCH_1", "PL_A>MCH_2", "PL_B>MCH_3"}, colRels.OrderBy(Function(r) r).ToArray())
        ' Each of the three relationship items must carry a non-empty OBID.
        Assert.Equal(3, objReply.SelectNodes("Container/Rel/IObject[@OBID!='']").Count)
    End Sub

    <Fact>
    Public Sub ExpandGraphDefHangsWhatEachPathReachesUnderTheStart()
        ' The graph definition reaches machines directly and through a sub-factory. MCH_3 belongs
        ' to PL_B through its own relationship and must not appear under PL_A.
        Dim strData As String = WriteData(
            Obj("MMSMachine", "MCH_1", "PL_A"), Obj("MMSMachine", "MCH_2", "PL_A"), Obj("MMSSubFactory", "SUB_1", "PL_A"),
            Obj("MMSMachine", "MCH_4", "PL_A"), Obj("MMSMachine", "MCH_3", "PL_B"),
            Rel("MMSFactoryMachines", "PL_A", "MCH_1", "PL_A"), Rel("MMSFactoryMachines", "PL_A", "MCH_2", "PL_A"),
            Rel("MMSFactorySubFactories", "PL_A", "SUB_1", "PL_A"), Rel("MMSSubFactoryMachines", "SUB_1", "MCH_4", "PL_A"),
            Rel("MMSFactoryMachines", "PL_B", "MCH_3", "PL_B"))
        ' IncludeRel asks for the relationships as well as the structure. Config sets the
        ' configuration the expansion runs in.
        Dim strRequest As String = WriteRequest("expand.xml", "<Query API=""MMSExpandGraphDef"" Config=""PL_A""><Object><SPFPlant><IObject UID=""PL_A""/></SPFPlant></Object>" &
            "<GraphDefUID>DGD_MMSFactoryDataGraph</GraphDefUID><IncludeRel>true</IncludeRel></Query>")
        Dim strOutput As String = Nothing

        Dim intExit As Integer = RunStart(strOutput, "-data", strData, strRequest)
        Assert.True(intExit = 0, "Exit code " & intExit & ":" & Environment.NewLine & strOutput)

        Dim objReply As XmlElement = ReplyOf(strOutput, strRequest)
        ' The sub-factory path nests MCH_4 under SUB_1 instead of hanging it directly under the
        ' start.
        Assert.Equal("(PL_A(MCH_1,MCH_2,SUB_1(MCH_4)))", Tree(DirectCast(objReply.SelectSingleNode("Container/Structure"), XmlElement), UIDsByOBID(objReply)))
        Dim colRels As New List(Of String)
        For Each objRel As XmlElement In objReply.SelectNodes("Container/Rel/IRel")
            colRels.Add(objRel.GetAttribute("UID1") & ">" & objRel.GetAttribute("UID2"))
        Next
        ' There are four relationships, one for each edge of the tree above, and the PL_B
        ' relationship is not among them.
        Assert.Equal({"PL_A>MCH_1", "PL_A>MCH_2", "PL_A>SUB_1", "SUB_1>MCH_4"}, colRels.OrderBy(Function(r) r).ToArray())
    End Sub

    <Fact>
    Public Sub ExpansionSeesOnlyTheRequestsConfigurationUnlessItIgnoresIt()
        ' MCH_3 is created in PL_B but linked to PL_A by a relationship of configuration PL_A.
        ' Expanding in PL_A must hide it unless the request sets IgnoreConfig.
        Dim strData As String = WriteData(
            Obj("MMSMachine", "MCH_1", "PL_A"), Obj("MMSMachine", "MCH_3", "PL_B"),
            Rel("MMSFactoryMachines", "PL_A", "MCH_1", "PL_A"), Rel("MMSFactoryMachines", "PL_A", "MCH_3", "PL_A"))
        ' Both requests share this body, so they differ only in IgnoreConfig.
        Dim strQuery As String = "<Object><SPFPlant><IObject UID=""PL_A""/></SPFPlant></Object><GraphDefUID>DGD_MMSFactoryDataGraph</GraphDefUID>"
        Dim strInConfig As String = WriteRequest("inconfig.xml", "<Query API=""MMSExpandGraphDef"" Config=""PL_A"">" & strQuery & "</Query>")
        Dim strIgnoring As String = WriteRequest("ignoring.xml", "<Query API=""MMSExpandGraphDef"" Config=""PL_A"">" & strQuery & "<IgnoreConfig>true</IgnoreConfig></Query>")
        Dim strOutput As String = Nothing

        ' Both requests run in one start, in order, against the same loaded store.
        Dim intExit As Integer = RunStart(strOutput, "-data", strData, strInConfig, strIgnoring)
        Assert.True(intExit = 0, "Exit code " & intExit & ":" & Environment.NewLine & strOutput)

        Dim objReply As XmlElement = ReplyOf(strOutput, strInConfig)
        Assert.Equal("(PL_A(MCH_1))", Tree(DirectCast(objReply.SelectSingleNode("Container/Structure"), XmlElement), UIDsByOBID(objReply)))
        objReply = ReplyOf(strOutput, strIgnoring)
        ' With IgnoreConfig set, the PL_B machine reached through the PL_A relationship shows up.
        Assert.Equal("(PL_A(MCH_1,MCH_3))", Tree(DirectCast(objReply.SelectSingleNode("Container/Structure"), XmlElement), UIDsByOBID(objReply)))
    End Sub

    <Fact>
    Public Sub TemperatureDataAreTheMachinesReadingsCreatedBetweenTheDates()
        ' Three readings: TMP_In of MCH_1 inside the range, TMP_Late of MCH_1 after the end date,
        ' and TMP_Other inside the range but belonging to MCH_2. Only the first matches both the
        ' machine and the dates.
        Dim strData As String = WriteData(
            Obj("MMSMachine", "MCH_1", "CF_ConfigurationTop"), Obj("MMSMachine", "MCH_2", "CF_ConfigurationTop"),
            Obj("MMSMachineTemperature", "TMP_In", "CF_ConfigurationTop", "", "CreationDate=""2024/03/05-10:00:00:000"""),
            Obj("MMSMachineTemperature", "TMP_Late", "CF_ConfigurationTop", "", "CreationDate=""2024/03/09-10:00:00:000"""),
            Obj("MMSMachineTemperature", "TMP_Other", "CF_ConfigurationTop", "", "CreationDate=""2024/03/05-11:00:00:000"""),
            Rel("MMSMachineMachineTemperature", "MCH_1", "TMP_In", "CF_ConfigurationTop"),
            Rel("MMSMachineMachineTemperature", "MCH_1", "TMP_Late", "CF_ConfigurationTop"),
            Rel("MMSMachineMachineTemperature", "MCH_2", "TMP_Other", "CF_ConfigurationTop"))
        Dim strRequest As String = WriteRequest("temperatures.xml", "<Query API=""MMSGetMachineTemperatureData""><MachineUID>MCH_1</MachineUID>" &
            "<StartDate>2024/03/01-00:00:00:000</StartDate><EndDate>2024/03/08-00:00:00:000</EndDate></Query>")
        Dim strOutput As String = Nothing

        Dim intExit As Integer = RunStart(strOutput, "-data", strData, strRequest)
        Assert.True(intExit = 0, "Exit code " & intExit & ":" & Environment.NewLine & strOutput)

        ' The map's values are the UIDs of every object in the reply's container. The machine
        ' itself is not among them, only its reading.
        Dim colUIDs As List(Of String) = UIDsByOBID(ReplyOf(strOutput, strRequest)).Values.ToList()
        Assert.Equal({"TMP_In"}, colUIDs)
    End Sub

    <Fact>
    Public Sub MachineUsingReportDataNestsTheMachinesRecordsOfTheDatesUnderIt()
        ' The template makes a one-hour record from ten to eleven on the day placed at {0}, using
        ' the same date format as the data's CreationDate values.
        Dim strTimes As String = "<IMMSExecuteRecord MMSExecuteRecordStartTime=""{0}-10:00:00:000"" MMSExecuteRecordEndTime=""{0}-11:00:00:000""/>"
        ' EXE_Later of MCH_1 falls after the end date, and EXE_Other is in range but belongs to
        ' MCH_2. Both must stay out of the structure.
        Dim strData As String = WriteData(
            Obj("MMSMachine", "MCH_1", "CF_ConfigurationTop"), Obj("MMSMachine", "MCH_2", "CF_ConfigurationTop"),
            Obj("MMSExecuteRecord", "EXE_In", "CF_ConfigurationTop", String.Format(strTimes, "2024/03/05")),
            Obj("MMSExecuteRecord", "EXE_Later", "CF_ConfigurationTop", String.Format(strTimes, "2024/04/05")),
            Obj("MMSExecuteRecord", "EXE_Other", "CF_ConfigurationTop", String.Format(strTimes, "2024/03/05")),
            Rel("MMSExecuteMachine", "EXE_In", "MCH_1", "CF_ConfigurationTop"), Rel("MMSExecuteMachine", "EXE_Later", "MCH_1", "CF_ConfigurationTop"),
            Rel("MMSExecuteMachine", "EXE_Other", "MCH_2", "CF_ConfigurationTop"))
        ' MMSModel names the record class whose records are gathered for the machine.
        Dim strRequest As String = WriteRequest("using.xml", "<Query API=""MMSGetMachineUsingReportData""><MachineUID>MCH_1</MachineUID><MMSModel>MMSExecuteRecord</MMSModel>" &
            "<StartDate>2024/03/01-00:00:00:000</StartDate><EndDate>2024/03/31-00:00:00:000</EndDate></Query>")
        Dim strOutput As String = Nothing

        Dim intExit As Integer = RunStart(strOutput, "-data", strData, strRequest)
        Assert.True(intExit = 0, "Exit code " & intExit & ":" & Environment.NewLine & strOutput)

        Dim objReply As XmlElement = ReplyOf(strOutput, strRequest)
        ' The machine is the root, with its one in-range record nested under it.
        Assert.Equal("(MCH_1(EXE_In))", Tree(DirectCast(objReply.SelectSingleNode("Container/Structure"), XmlElement), UIDsByOBID(objReply)))
    End Sub

    <Fact>
    Public Sub FileCompositionDataLeavesOutTheFilesTypesAndVaults()
        ' The calibration record carries ISPFFileComposition and one file. That file is also
        ' related to a file type and a vault, and the reply must leave both out.
        Dim strData As String = WriteData(
            Obj("MMSCalibrationRecord", "REC_1", "CF_ConfigurationTop", "<ISPFFileComposition/>"), Obj("MMSFile", "FIL_1", "CF_ConfigurationTop"),
            Obj("SPFFileType", "FT_txt", ""), Obj("SPFVault", "VLT_1", ""),
            Rel("SPFFileComposition", "FIL_1", "REC_1", "CF_ConfigurationTop"), Rel("SPFFileFileType", "FIL_1", "FT_txt", "CF_ConfigurationTop"),
            Rel("SPFFileVault", "FIL_1", "VLT_1", "CF_ConfigurationTop"))
        Dim strRequest As String = WriteRequest("files.xml", "<Query API=""MMSGetFileCompositionData""><ClassDefUID>MMSCalibrationRecord</ClassDefUID></Query>")
        Dim strOutput As String = Nothing

        Dim intExit As Integer = RunStart(strOutput, "-data", strData, strRequest)
        Assert.True(intExit = 0, "Exit code " & intExit & ":" & Environment.NewLine & strOutput)

        Dim objReply As XmlElement = ReplyOf(strOutput, strRequest)
        Assert.Equal("(REC_1(FIL_1))", Tree(DirectCast(objReply.SelectSingleNode("Container/Structure"), XmlElement), UIDsByOBID(objReply)))
        ' Only the composition relationship comes back, pointing from the file to the record.
        Assert.Equal({"FIL_1>REC_1"}, objReply.SelectNodes("Container/Rel/IRel").Cast(Of XmlElement)().Select(Function(r) r.GetAttribute("UID1") & ">" & r.GetAttribute("UID2")).ToArray())
        ' No file type or vault object appears anywhere in the container.
        Assert.Empty(objReply.SelectNodes("Container/SPFFileType|Container/SPFVault").Cast(Of XmlNode)())
    End Sub

    <Fact>
    Public Sub ACalibrationPollProcessesTheDueTaskAndMovesItOnByItsInterval()
        ' {0} is the start day, {1} the status and {2} the frequency. A day interval of 2 with
        ' unit W moves the task on by 2 × 7 = 14 days at the same 08:00.
        Dim strTask As String = "<ISPFSchedulerTask SPFSchTskStatus=""{1}"" SPFSchTskStartDate=""{0}-08:00:00:000"" SPFSchTskInterval=""0"" SPFSchTskFrequency=""{2}""/>" &
            "<IMMSMachineCalibrationTask MMSCalibrationDayInterval=""2"" MMSCalibrationIntervalUnit=""W""/>"
        ' The due task repeats without end (-1) and failed its last run (the calibration scheduler takes it again).
        Dim strData As String = WriteData(
            Obj("SPFScheduler", "CalibrationScheduler", ""),
            Obj("MMSMachineCalibrationTask", "TSK_Due", "", String.Format(strTask, "2024/03/05", "e1SchdProcessFailed", "-1")),
            Obj("MMSMachineCalibrationTask", "TSK_Later", "", String.Format(strTask, "2999/03/05", "e1SchdReady", "2")),
            Rel("SPFInterfaceDefScheduler", "IMMSMachineCalibrationTask", "CalibrationScheduler", ""))
        ' The task is read back by UID in the ADMIN domain after the poll.
        Dim strRequest As String = WriteRequest("task.xml", "<Query API=""GetObjByUIDAndDomain""><UID>TSK_Due</UID><DomainUID>ADMIN</DomainUID></Query>")
        Dim strOutput As String = Nothing

        ' The poll comes in a later run than the data, as the scheduler polls a store loaded before.
        Dim intExit As Integer = RunStart(strOutput, "-data", strData)
        Assert.True(intExit = 0, "Exit code " & intExit & ":" & Environment.NewLine & strOutput)
        ' -poll names the scheduler to run. TSK_Later starts far in the future, so only TSK_Due is
        ' due.
        intExit = RunStart(strOutput, "-poll", "CalibrationScheduler")
        Assert.True(intExit = 0, "Exit code " & intExit & ":" & Environment.NewLine & strOutput)
        ' The poll's reply is found under the key "poll" instead of a request path.
        Dim objPoll As XmlElement = ReplyOf(strOutput, "poll")
        Assert.Equal({"TSK_Due"}, objPoll.SelectNodes("Task/@UID").Cast(Of XmlNode)().Select(Function(n) n.Value).ToArray())

        ' A third run without -data reads the same store, so it sees what the poll saved.
        intExit = RunStart(strOutput, strRequest)
        Assert.True(intExit = 0, "Exit code " & intExit & ":" & Environment.NewLine & strOutput)
        Dim objTask As XmlElement = DirectCast(ReplyOf(strOutput, strRequest).SelectSingleNode("Container/*/ISPFSchedulerTask"), XmlElement)
        ' After the poll, the start date is 14 days later at the same hour, and the failed status
        ' is back to ready. The frequency stays -1 because the task repeats without end.
        Assert.Equal({"2024/03/19-08:00:00:000", "e1SchdReady", "-1"}, {"SPFSchTskStartDate", "SPFSchTskStatus", "SPFSchTskFrequency"}.Select(Function(a) objTask.GetAttribute(a)).ToArray())
    End Sub

    <Fact>
    Public Sub AFailedRequestPrintsItsErrorAndTheNextOneStillRuns()
        ' Four requests follow the data: an unknown API, a file that is not well-formed, a request
        ' missing the factory UID, and a good one.
        Dim strData As String = WriteData()
        Dim strUnknown As String = WriteRequest("unknown.xml", "<Query API=""MMSNoSuchApi""/>")
        ' The DefUID element is never closed, so loading this file raises an XmlException.
        Dim strBroken As String = WriteRequest("broken.xml", "<Query API=""MMSGetRels""><DefUID>MMSFactoryMachines</Query>")
        Dim strIncomplete As String = WriteRequest("incomplete.xml", "<Query API=""MMSFactoryGetRoutines""/>")
        Dim strGood As String = WriteRequest("good.xml", "<Query API=""MMSGetRels""><DefUID>MMSFactoryMachines</DefUID></Query>")
        Dim strOutput As String = Nothing

        Dim intExit As Integer = RunStart(strOutput, "-data", strData, strUnknown, strBroken, strIncomplete, strGood)
        ' The exit code is 3, one for each of the three failing requests. The good request runs
        ' after them anyway.
        Assert.True(intExit = 3, "Exit code " & intExit & ":" & Environment.NewLine & strOutput)

        Dim objError As XmlElement = ReplyOf(strOutput, strUnknown)
        Assert.Equal("Error", objError.Name)
        Assert.Equal("No API class MMSNoSuchApi in the plug-ins.", objError.InnerText)
        ' The raw output is searched for this request's path header, followed directly by an Error
        ' element of type XmlException.
        Assert.Contains("== " & strBroken & Environment.NewLine & "<Error Type=""XmlException"">", strOutput)
        objError = ReplyOf(strOutput, strIncomplete)
        ' The message text is compared exactly as the server prints it.
        Assert.Equal("Factory UID is not provided in the request for MMSGetManagePageData", objError.InnerText)
        ' A Reply element, not Error, shows that the last request succeeded after the three
        ' failures.
        Assert.Equal("Reply", ReplyOf(strOutput, strGood).Name)
    End Sub

End Class
