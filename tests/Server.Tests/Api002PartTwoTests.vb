Imports System.Collections.Specialized
Imports System.IO
Imports System.Xml
Imports Xunit

''' <summary>
''' The second part of 002's APIs (MMSGetUsersUtilization on, the root APIs and the workflow APIs)
''' run through the server stand-in's start (SPFStart.modStart.Run) as the server runs them: the test
''' writes the data and request files, the start loads the data into a new store and runs the
''' requests in order, and the test reads the printed replies.
''' </summary>
Public Class Api002PartTwoTests
    Inherits StartTestBase

#Region "Helpers"

    ''' <summary>The top configuration, the login user anna and a plant; the items given follow.</summary>
    Private Function WriteData(ByVal ParamArray parrItems As String()) As String
        ' Each call rewrites the same data.xml in the test's folder, so a test's data is whatever
        ' it wrote last before running. Obj takes the class, UID, configuration and the object's
        ' interface elements; an empty configuration is used for objects that sit outside any
        ' plant, such as users, roles and workflows.
        Dim strFile As String = Path.Combine(mstrFolder, "data.xml")
        ' The three fixed objects come first and the items follow in the order given, so
        ' relationships in the items may point at USR_anna, PL_A or CF_ConfigurationTop without
        ' declaring them. A call with no items, as in several tests, loads only these three.
        File.WriteAllText(strFile, "<Container>" &
            Obj("SPFConfiguration", "CF_ConfigurationTop", "") &
            Obj("SPFLoginUser", "USR_anna", "", "<ISPFLoginUser SPFLoginName=""anna""/><IMMSOrg MMSOrgID=""ORG1""/><IMMSUser/>") &
            Obj("SPFPlant", "PL_A", "CF_ConfigurationTop") &
            String.Join("", parrItems) & "</Container>")
        ' The path is handed to RunStart, which passes it to the start after a -data switch.
        Return strFile
    End Function

    ''' <summary>Runs the start on the test's store with the data file and the requests; returns what it printed.</summary>
    Private Function RunStart(ByVal pintFailures As Integer, ByVal pstrData As String, ByVal ParamArray parrRequests As String()) As String
        ' Every run of one test gets the same SessionID. The upload tests rely on this: they put
        ' files under a temp folder named with mstrSessionID, and the start's requests read them
        ' from there.
        Dim colSettings As NameValueCollection = StartSettings(mstrFolder)
        colSettings("SessionID") = mstrSessionID
        Dim colArguments As New List(Of String)
        ' Passing Nothing leaves out the -data switch. RelsInStore and ObjectInStore do this to
        ' read back the store the earlier run of the same test left behind.
        If pstrData IsNot Nothing Then colArguments.AddRange({"-data", pstrData})
        ' Requests follow the data switch and run in the order given within one start, so a later
        ' request sees what an earlier one changed. RoutineRestoreFiles relies on this when it
        ' lists the files after restoring them.
        colArguments.AddRange(parrRequests)
        Using objOut As New StringWriter()
            ' The exit code counts the requests that were answered with an error. For example, the
            ' ValidateUser test sends three logins that are all refused and expects 3, and the
            ' tests with one refused request expect 1.
            Dim intExit As Integer = SPFStart.modStart.Run(colArguments.ToArray(), colSettings, objOut)
            ' The printed replies are put into the failure message, so a wrong exit code shows
            ' what each request answered.
            Assert.True(intExit = pintFailures, "Exit code " & intExit & ":" & Environment.NewLine & objOut.ToString())
            Return objOut.ToString()
        End Using
    End Function

    ''' <summary>The server's view folder as the project makes it: the MMSViewDir setting and the file service's folder in it.</summary>
    Private Shared Function ViewDir() As String
        ' Both settings must be in the test's configuration file. Tests that write into this
        ' folder remove what they made in Finally blocks, because the folder lies outside the
        ' test's own folder.
        Return Path.Combine(Configuration.ConfigurationManager.AppSettings("MMSViewDir"), Configuration.ConfigurationManager.AppSettings("FileServiceDirectory"))
    End Function

    ''' <summary>The UIDs of the objects of the reply's container, sorted.</summary>
    Private Shared Function UIDs(ByVal pobjReply As XmlElement, Optional ByVal pstrPath As String = "Container/*/IObject") As String()
        ' By default this takes the IObject of each element directly under the reply's Container.
        ' The ordinal sort lets tests compare sets without caring about reply order; uppercase and
        ' digits sort by code point, so "TPL_A", "TPL_Free", "TPL_Open" come out in that order and
        ' "REP_1" comes before "REP_10".
        Return pobjReply.SelectNodes(pstrPath).Cast(Of XmlElement)().Select(Function(o) o.GetAttribute("UID")).OrderBy(Function(u) u, StringComparer.Ordinal).ToArray()
    End Function

    ''' <summary>
    ''' Builds a user utilization record in the top configuration. Its date ID is a plain
    ''' eight-digit year-month-day string, compared against the StartDate and ReportDays of the
    ''' utilization requests.
    ''' </summary>
    Private Shared Function UserUtilization(ByVal pstrUID As String, ByVal pstrDateID As String) As String
        Return Obj("MMSUserUtilization", pstrUID, "CF_ConfigurationTop", "<IMMSUserUtilization MMSUserUtilizationDateID=""" & pstrDateID & """/>")
    End Function

    ''' <summary>The live relationships of the rel def in the store as "UID1>UID2", sorted (asked of MMSGetRels after the run).</summary>
    Private Function RelsInStore(ByVal pstrRelDefUID As String) As String()
        ' The lookup runs as its own start with no data file and must succeed with exit code 0, so
        ' it sees the store as the tested run left it.
        Dim strRequest As String = WriteRequest("MMSGetRels", "<DefUID>" & pstrRelDefUID & "</DefUID>")
        Dim objReply As XmlElement = ReplyOf(RunStart(0, Nothing, strRequest), strRequest)
        ' Only Rel elements of the reply are read, and each becomes "UID1>UID2", for example
        ' "MCH_1>SEN_Kept". The restore test shows that relationships with a TerminationDate are
        ' not listed: two terminated links stay in the store there, yet only the restored link is
        ' returned.
        Return objReply.SelectNodes("Container/Rel/IRel").Cast(Of XmlElement)().Select(Function(r) r.GetAttribute("UID1") & ">" & r.GetAttribute("UID2")).OrderBy(Function(r) r, StringComparer.Ordinal).ToArray()
    End Function

    ''' <summary>The stored object of the UID and domain as the serializer writes it (asked of GetObjByUIDAndDomain after the run).</summary>
    Private Function ObjectInStore(ByVal pstrUID As String, ByVal pstrDomainUID As String) As XmlElement
        ' The domain must match the class of object: tests pass ADMIN for login users, MMSCore for
        ' machines, files and records, DATA for design documents and raised events, and SCHEMA for
        ' component schemas. When the reply's Container is empty, SelectSingleNode yields Nothing
        ' and so does this function, which the delete tests assert with Assert.Null.
        Dim strRequest As String = WriteRequest("GetObjByUIDAndDomain", "<UID>" & pstrUID & "</UID><DomainUID>" & pstrDomainUID & "</DomainUID>")
        Return DirectCast(ReplyOf(RunStart(0, Nothing, strRequest), strRequest).SelectSingleNode("Container/*"), XmlElement)
    End Function

#End Region

#Region "APIs"

    <Fact>
    Public Sub UsersUtilizationHangsTheListedUsersRecordsOfTheDaysUnderThem()
        ' USR_anna has records on the start day, two days later and three days later; USR_ben has
        ' one on the start day. With ReportDays 3 the window is the start day and the next two
        ' days, so UU_Late falls outside, and UU_Ben is left out because only USR_anna is listed.
        Dim strData As String = WriteData(
            Obj("SPFLoginUser", "USR_ben", "", "<ISPFLoginUser SPFLoginName=""ben""/><IMMSOrg MMSOrgID=""ORG1""/>"),
            UserUtilization("UU_In", "20240305"), UserUtilization("UU_Last", "20240307"), UserUtilization("UU_Late", "20240308"),
            UserUtilization("UU_Ben", "20240305"),
            Rel("MMSUserUserUtilization", "USR_anna", "UU_In"), Rel("MMSUserUserUtilization", "USR_anna", "UU_Last"),
            Rel("MMSUserUserUtilization", "USR_anna", "UU_Late"), Rel("MMSUserUserUtilization", "USR_ben", "UU_Ben"))
        Dim strRequest As String = WriteRequest("MMSGetUsersUtilization", "<UserUID>USR_anna</UserUID><StartDate>20240305</StartDate><ReportDays>3</ReportDays>")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, strData, strRequest), strRequest)

        ' The expected tree puts the listed user at the top with only the records of the window
        ' under it.
        Assert.Equal("(USR_anna(UU_In,UU_Last))", Tree(objReply))
    End Sub

    <Fact>
    Public Sub UsersUtilizationForFactoriesTakesEveryUserWithTheRecordsOfTheDay()
        ' Here USR_ben also carries IMMSUser, and the expected reply includes him next to
        ' USR_anna. With ReportDays 1 only the start day counts, so UU_Next, dated one day later,
        ' is dropped.
        Dim strData As String = WriteData(
            Obj("SPFLoginUser", "USR_ben", "", "<ISPFLoginUser SPFLoginName=""ben""/><IMMSOrg MMSOrgID=""ORG1""/><IMMSUser/>"),
            UserUtilization("UU_In", "20240305"), UserUtilization("UU_Next", "20240306"), UserUtilization("UU_Ben", "20240305"),
            Rel("MMSUserUserUtilization", "USR_anna", "UU_In"), Rel("MMSUserUserUtilization", "USR_anna", "UU_Next"),
            Rel("MMSUserUserUtilization", "USR_ben", "UU_Ben"))
        ' No user is named in the request; the users come from the store itself.
        Dim strRequest As String = WriteRequest("MMSGetUsersUtilizationForFactories", "<StartDate>20240305</StartDate><ReportDays>1</ReportDays>")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, strData, strRequest), strRequest)

        Assert.Equal("(USR_anna(UU_In),USR_ben(UU_Ben))", Tree(objReply))
    End Sub

    <Fact>
    Public Sub HoneyCombCheckoutFallsBackToInspectAndReportsItsRefusal()
        ' Only the three fixed objects are loaded, and the run must end with exactly one failed
        ' request.
        Dim strRequest As String = WriteRequest("MMSHoneyCombLicenseCheck", "<LicenseFunction>Checkout</LicenseFunction>")

        Dim objError As XmlElement = ReplyOf(RunStart(1, WriteData(), strRequest), strRequest)

        ' The refusal comes back as an error element: its Number attribute and the text it carries
        ' are both checked.
        Assert.Equal("1568", objError.GetAttribute("Number"))
        Assert.Contains("FEATURE=233", objError.InnerText)
    End Sub

    <Fact>
    Public Sub ImportSchemasIsOnlyForTheSuperuser()
        Dim strRequest As String = WriteRequest("MMSImportSchemas", "")

        ' The only login user is the ordinary one from WriteData, and the request ends as the
        ' run's single failure.
        Dim objError As XmlElement = ReplyOf(RunStart(1, WriteData(), strRequest), strRequest)

        Assert.Equal("Schema update is only available to superuser.", objError.InnerText)
    End Sub

    <Fact>
    Public Sub IsAuthenticatedAnswersTheRequestsIdentity()
        Dim strRequest As String = WriteRequest("MMSIsAuthenticated", "")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, WriteData(), strRequest), strRequest)

        ' The reply is compared as exact OuterXml, so element order, the "False" casing and empty
        ' elements written as open and close tags all matter.
        Assert.Equal("<Reply><IsAuthenticated>False</IsAuthenticated><AuthenticationType></AuthenticationType><IdentityName></IdentityName></Reply>", objReply.OuterXml)
    End Sub

    <Fact>
    Public Sub LockMMSUserLocksTheUserOfTheLoginName()
        ' USR_ben is found by the login name given in the request, not by UID.
        Dim strData As String = WriteData(Obj("SPFLoginUser", "USR_ben", "", "<ISPFLoginUser SPFLoginName=""ben""/><IMMSOrg MMSOrgID=""ORG1""/><IMMSUser/>"))
        Dim strRequest As String = WriteRequest("MMSLockMMSUser", "<UserName>ben</UserName>")

        RunStart(0, strData, strRequest)

        ' The locked flag is read from the serialized IMMSUser interface of the stored login user,
        ' which lives in the ADMIN domain.
        Assert.Equal("True", DirectCast(ObjectInStore("USR_ben", "ADMIN").SelectSingleNode("IMMSUser"), XmlElement).GetAttribute("MMSUserIsLocked"))
        ' The null-conditional returns Nothing when USR_anna's object has no IMMSUser element, and
        ' Nothing also differs from "True". The check therefore passes whether the interface is
        ' missing or present and unlocked; it fails only if the other user was locked too.
        Assert.NotEqual("True", DirectCast(ObjectInStore("USR_anna", "ADMIN").SelectSingleNode("IMMSUser"), XmlElement)?.GetAttribute("MMSUserIsLocked"))
    End Sub

    <Fact>
    Public Sub ManageHubDataGivesTheMachineTheSensorsOfTheRequestOnly()
        ' The machine starts with SEN_Old and SEN_Kept. The request lists SEN_Kept and a new
        ' SEN_New, so the end state shows one link kept, one dropped and one created for an object
        ' that did not exist before.
        Dim strData As String = WriteData(
            Obj("MMSMachine", "MCH_1", "PL_A"), Obj("MMSPulseSensor", "SEN_Old", "PL_A"), Obj("MMSPulseSensor", "SEN_Kept", "PL_A"),
            Rel("MMSFactoryMachines", "PL_A", "MCH_1", "PL_A"),
            Rel("MMSMachinePulseSensor", "MCH_1", "SEN_Old", "PL_A"), Rel("MMSMachinePulseSensor", "MCH_1", "SEN_Kept", "PL_A"))
        ' {0} fills UID, Name and sensor name alike, while hub, sensor ID and type are the same
        ' for both sensors. The sensors are told apart only by their UIDs.
        Dim strSensor As String = "<MMSPulseSensor><IObject UID=""{0}"" Name=""{0}""/><IMMSPulseSensor MMSPulseSensorName=""{0}"" MMSPulseHubId=""H1"" MMSPulseSensorId=""S1"" MMSPulseSensorType=""T0""/></MMSPulseSensor>"
        Dim strRequest As String = WriteRequest("MMSManageHubData", "<MachineUID>MCH_1</MachineUID>" & String.Format(strSensor, "SEN_Kept") & String.Format(strSensor, "SEN_New"), "PL_A")

        RunStart(0, strData, strRequest)

        ' RelsInStore sorts, so the expected array is in ordinal order and not the order of the
        ' request.
        Assert.Equal({"MCH_1>SEN_Kept", "MCH_1>SEN_New"}, RelsInStore("MMSMachinePulseSensor"))
    End Sub

    <Fact>
    Public Sub PulseSendDataKeepsEachReadingOnTheMachinesPulseData()
        ' The machine has no pulse data at the start. The two requests run in one start, so the
        ' second must find the pulse data object the first created and reuse it.
        Dim strData As String = WriteData(Obj("MMSMachine", "MCH_1", "PL_A"), Rel("MMSFactoryMachines", "PL_A", "MCH_1", "PL_A"))
        Dim strTemperature As String = WriteRequest("MMSPulseSendData", "<MachineUID>MCH_1</MachineUID><DataType>Temperature</DataType><SensorValue>21.5</SensorValue>", "PL_A")
        ' DataType is written in lowercase here and capitalized in the first request. The humidity
        ' value still has to land in its own property.
        Dim strHumidity As String = WriteRequest("MMSPulseSendData", "<MachineUID>MCH_1</MachineUID><DataType>humidity</DataType><SensorValue>40</SensorValue>", "PL_A")

        RunStart(0, strData, strTemperature, strHumidity)

        ' Exactly one pulse data link must exist after both readings. Splitting on ">" and taking
        ' index 1 gives UID2, the pulse data object.
        Dim strPulseData As String = Assert.Single(RelsInStore("MMSMachinePulseData")).Split(">"c)(1)
        Dim objPulseData As XmlElement = ObjectInStore(strPulseData, "MMSCore")
        ' Each property is read from the interface named "I" plus the property, for example
        ' IMMSPulseT0 and its attribute MMSPulseT0. The temperature ends in the T0 property and
        ' the humidity in the H0 property.
        Assert.Equal({"21.5", "40"}, {"MMSPulseT0", "MMSPulseH0"}.Select(Function(p) DirectCast(objPulseData.SelectSingleNode("I" & p), XmlElement).GetAttribute(p)).ToArray())
    End Sub

    <Fact>
    Public Sub MoveMachineTakesTheMachineAndItsRecordsToTheNewFactory()
        ' The machine moves from PL_A to PL_B. It also has an execute record in PL_A and a
        ' calibration task link with an empty configuration, so the test can check the records
        ' that move and the links that are removed.
        Dim strData As String = WriteData(
            Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"), Obj("MMSMachine", "MCH_1", "PL_A"), Obj("MMSExecuteRecord", "EXE_1", "PL_A"),
            Obj("MMSMachineCalibrationTask", "TSK_1", ""),
            Rel("MMSFactoryMachines", "PL_A", "MCH_1", "PL_A"), Rel("MMSExecuteMachine", "EXE_1", "MCH_1", "PL_A"),
            Rel("MachineCalibrationSchedulerTask", "MCH_1", "TSK_1", ""))
        Dim strRequest As String = WriteRequest("MMSMoveMachine", "<NewFactoryUID>PL_B</NewFactoryUID><MachineUID>MCH_1</MachineUID><NewMachineName>CMM 1</NewMachineName>")

        RunStart(0, strData, strRequest)

        ' Only the new plant's link remains, and the calibration scheduler link is gone entirely.
        Assert.Equal({"PL_B>MCH_1"}, RelsInStore("MMSFactoryMachines"))
        Assert.Empty(RelsInStore("MachineCalibrationSchedulerTask"))
        Dim objMachine As XmlElement = DirectCast(ObjectInStore("MCH_1", "MMSCore").SelectSingleNode("IObject"), XmlElement)
        ' Config and Name are attributes of the serialized IObject. The machine takes the new
        ' plant as its configuration and the requested new name.
        Assert.Equal({"PL_B", "CMM 1"}, {objMachine.GetAttribute("Config"), objMachine.GetAttribute("Name")})
        ' The execute record linked to the machine is moved into the new plant's configuration as
        ' well.
        Assert.Equal("PL_B", DirectCast(ObjectInStore("EXE_1", "MMSCore").SelectSingleNode("IObject"), XmlElement).GetAttribute("Config"))
    End Sub

    <Fact>
    Public Sub ProcessExpiredDataEndsTheOpenLoginRecordOfAnUnknownSessionNow()
        ' The login record is still open: its end time is the far-future value, and no linked-in
        ' or session object refers to it.
        Dim strData As String = WriteData(Obj("MMSLoginKindRecord", "LR_1", "CF_ConfigurationTop",
            "<IMMSLoginKindRecord MMSLoginKindRecordStartTime=""2024/03/05-08:00:00:000"" MMSLoginKindRecordEndTime=""9999/12/31-23:59:59:999""/>"))
        Dim strRequest As String = WriteRequest("MMSProcessExpiredData", "<SessionID>S_gone</SessionID><UserLoginUID>LR_1</UserLoginUID>")
        ' The bound is read before the run and six seconds early, and the upper bound is read
        ' after it. The timestamp format is fixed width with the year first, so comparing the
        ' strings orders them like the times; both bounds are UTC, so the stored end must be
        ' written in UTC too.
        Dim strBefore As String = Date.UtcNow.AddSeconds(-6).ToString("yyyy/MM/dd-HH:mm:ss:fff")

        RunStart(0, strData, strRequest)

        Dim strEnd As String = DirectCast(ObjectInStore("LR_1", "MMSCore").SelectSingleNode("IMMSLoginKindRecord"), XmlElement).GetAttribute("MMSLoginKindRecordEndTime")
        Assert.InRange(strEnd, strBefore, Date.UtcNow.ToString("yyyy/MM/dd-HH:mm:ss:fff"))
    End Sub

    <Fact>
    Public Sub RoutineGetAllFilesAnswersTheCurrentFilesAndThenTheTerminatedOnes()
        ' The Replace inserts a TerminationDate attribute just before the IObject closes, ahead of
        ' the IRel element, which turns FIL_Old's link into a terminated one while FIL_Now's stays
        ' live.
        Dim strData As String = WriteData(
            Obj("MMSProgram", "PRG_1", "CF_ConfigurationTop", "<IMMSProgram MMSProgramProdRevUID=""REV-1""/><ISPFFileComposition/>"),
            Obj("MMSFile", "FIL_Now", "CF_ConfigurationTop"), Obj("MMSFile", "FIL_Old", "CF_ConfigurationTop"),
            Rel("SPFFileComposition", "FIL_Now", "PRG_1"), Rel("SPFFileComposition", "FIL_Old", "PRG_1").Replace("/><IRel", " TerminationDate=""2024/03/05-10:00:00:000""/><IRel"))
        Dim strRequest As String = WriteRequest("MMSRoutineGetAllFiles", "<RoutineUID>PRG_1</RoutineUID>")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, strData, strRequest), strRequest)

        ' The reply holds two Container elements, and position matters: the first holds the files
        ' whose links are live, the second the terminated ones.
        Assert.Equal(2, objReply.SelectNodes("Container").Count)
        Assert.Equal({"FIL_Now"}, UIDs(objReply, "Container[1]/*/IObject"))
        Assert.Equal({"FIL_Old"}, UIDs(objReply, "Container[2]/*/IObject"))
    End Sub

    <Fact>
    Public Sub RoutineRestoreFilesComposesTheListedFilesIntoTheRoutineAgain()
        ' PRG_1 has two terminated files, and FIL_Old also has a terminated link to PRG_2. Only
        ' FIL_Old is asked for, which shows that the restore touches the listed file of the named
        ' routine and nothing else.
        Dim strData As String = WriteData(
            Obj("MMSProgram", "PRG_1", "CF_ConfigurationTop", "<IMMSProgram MMSProgramProdRevUID=""REV-1""/><ISPFFileComposition/>"),
            Obj("MMSFile", "FIL_Old", "CF_ConfigurationTop"), Obj("MMSFile", "FIL_Other", "CF_ConfigurationTop"),
            Rel("SPFFileComposition", "FIL_Old", "PRG_1").Replace("/><IRel", " TerminationDate=""2024/03/05-10:00:00:000""/><IRel"),
            Rel("SPFFileComposition", "FIL_Other", "PRG_1").Replace("/><IRel", " TerminationDate=""2024/03/05-10:00:00:000""/><IRel"),
            Obj("MMSProgram", "PRG_2", "CF_ConfigurationTop", "<IMMSProgram MMSProgramProdRevUID=""REV-1""/><ISPFFileComposition/>"),
            Rel("SPFFileComposition", "FIL_Old", "PRG_2").Replace("/><IRel", " TerminationDate=""2024/03/05-10:00:00:000""/><IRel"))
        Dim strRequest As String = WriteRequest("MMSRoutineRestoreFiles", "<RoutineUID>PRG_1</RoutineUID><FileUID>FIL_Old</FileUID>")
        Dim strFiles As String = WriteRequest("MMSRoutineGetAllFiles", "<RoutineUID>PRG_1</RoutineUID>")
        Dim strOtherFiles As String = WriteRequest("MMSRoutineGetAllFiles", "<RoutineUID>PRG_2</RoutineUID>")

        ' The restore and both listings run in one start, in this order, so each listing sees the
        ' restored state. ReplyOf then picks each request's reply out of the shared output.
        Dim strOutput As String = RunStart(0, strData, strRequest, strFiles, strOtherFiles)

        ' After the restore FIL_Old is among the current files of PRG_1. FIL_Other is not, and it
        ' stays terminated.
        Assert.Equal({"FIL_Old"}, UIDs(ReplyOf(strOutput, strFiles), "Container[1]/*/IObject"))
        ' One live composition link remains in the store: the new one from FIL_Old to PRG_1.
        Assert.Equal({"FIL_Old>PRG_1"}, RelsInStore("SPFFileComposition"))
        ' The file's terminated link to another routine stays.
        Assert.Equal({"FIL_Old"}, UIDs(ReplyOf(strOutput, strOtherFiles), "Container[2]/*/IObject"))
    End Sub

    ''' <summary>Machine MCH_1 of plant PL_A (IP 192.0.2.7) with the open linked-in LI_1 (client IP 192.0.2.7) and its open login record LR_1.</summary>
    Private Function WriteLinkedInData() As String
        ' The machine's IP and the linked-in's client IP are the same value. This lets both the
        ' by-name and the by-IP logout find the linked-in, and it lets ProcessExpiredData find it
        ' through its session ID S_1.
        Return WriteData(
            Obj("MMSMachine", "MCH_1", "PL_A", "<IMMSMachine MMSMachineMachineIP=""192.0.2.7""/>"),
            Obj("MMSLinkedIn", "LI_1", "PL_A", "<IMMSLinkedIn MMSLinkedInClientIP=""192.0.2.7"" MMSLinkedInSessionID=""S_1""/>"),
            Obj("MMSLoginKindRecord", "LR_1", "PL_A", "<IMMSLoginKindRecord MMSLoginKindRecordStartTime=""2024/03/05-08:00:00:000"" MMSLoginKindRecordEndTime=""9999/12/31-23:59:59:999""/>"),
            Rel("MMSFactoryMachines", "PL_A", "MCH_1", "PL_A"), Rel("MMSLinkedInMachine", "LI_1", "MCH_1", "PL_A"), Rel("MMSLinkedInLoginRecord", "LI_1", "LR_1", "PL_A"))
    End Function

    <Fact>
    Public Sub SOIDeleteLinkedInLogsTheMachineOfTheNameOut()
        ' The machine is named by MCH_1, which the data uses as both its UID and its name.
        Dim strRequest As String = WriteRequest("MMSSOIDeleteLinkedIn", "<MachineName>MCH_1</MachineName>", "PL_A")

        RunStart(0, WriteLinkedInData(), strRequest)

        ' The linked-in's link to the machine is removed. The next assertion checks that its login
        ' record was closed.
        Assert.Empty(RelsInStore("MMSLinkedInMachine"))
        Assert.NotEqual(SPF.SPFDate.TerminationDateServerString, DirectCast(ObjectInStore("LR_1", "MMSCore").SelectSingleNode("IMMSLoginKindRecord"), XmlElement).GetAttribute("MMSLoginKindRecordEndTime"))
    End Sub

    <Fact>
    Public Sub SOIDeleteLinkedInByIPLogsTheMachineOfTheIPOut()
        ' This time the machine is found through the linked-in's client IP and not through its
        ' name.
        Dim strRequest As String = WriteRequest("MMSSOIDeleteLinkedInByIP", "<MMSLinkedInClientIP>192.0.2.7</MMSLinkedInClientIP>", "PL_A")

        RunStart(0, WriteLinkedInData(), strRequest)

        Assert.Empty(RelsInStore("MMSLinkedInMachine"))
        ' Here the linked-in object itself must be gone: ObjectInStore returns Nothing when the
        ' store answers with an empty container.
        Assert.Null(ObjectInStore("LI_1", "MMSCore"))
    End Sub

    <Fact>
    Public Sub SOIGetMachineByIPExpandsTheMachineOfTheIPInTheFactory()
        ' Two machines in different plants share one IP, so the request's FactoryName decides
        ' which one is returned. MCH_1 carries a linked-in and a sensor, so the reply also shows
        ' how it is expanded.
        Dim strData As String = WriteData(
            Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"), Obj("MMSMachine", "MCH_1", "PL_A", "<IMMSMachine MMSMachineMachineIP=""192.0.2.7""/>"),
            Obj("MMSMachine", "MCH_B", "PL_B", "<IMMSMachine MMSMachineMachineIP=""192.0.2.7""/>"),
            Obj("MMSLinkedIn", "LI_1", "PL_A"), Obj("MMSPulseSensor", "SEN_1", "PL_A"),
            Rel("MMSFactoryMachines", "PL_A", "MCH_1", "PL_A"), Rel("MMSFactoryMachines", "PL_B", "MCH_B", "PL_B"),
            Rel("MMSLinkedInMachine", "LI_1", "MCH_1", "PL_A"), Rel("MMSMachinePulseSensor", "MCH_1", "SEN_1", "PL_A"))
        Dim strRequest As String = WriteRequest("MMSSOIGetMachineByIP", "<ClientIP>192.0.2.7</ClientIP><FactoryName>PL_A</FactoryName>")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, strData, strRequest), strRequest)

        ' MCH_B is absent, and the linked-in and sensor hang under MCH_1 in the expanded reply.
        Assert.Equal("(MCH_1(LI_1,SEN_1))", Tree(objReply))
    End Sub

    <Fact>
    Public Sub SOIGetMachineByNameExpandsTheMachineOfTheNameInTheFactory()
        Dim strData As String = WriteData(
            Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"), Obj("MMSMachine", "MCH_1", "PL_A"),
            "<MMSMachine><IObject UID=""MCH_B"" Name=""MCH_1"" Config=""PL_B""/></MMSMachine>", Obj("MMSLinkedIn", "LI_1", "PL_A"),
            Rel("MMSFactoryMachines", "PL_A", "MCH_1", "PL_A"), Rel("MMSFactoryMachines", "PL_B", "MCH_B", "PL_B"),
            Rel("MMSLinkedInMachine", "LI_1", "MCH_1", "PL_A"))
        Dim strRequest As String = WriteRequest("MMSSOIGetMachineByName", "<MachineName>MCH_1</MachineName><FactoryName>PL_B</FactoryName>")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, strData, strRequest), strRequest)

        ' Only MCH_B is returned: the PL_A machine with the same name is left out.
        Assert.Equal({"MCH_B"}, UIDs(objReply))
    End Sub

    <Fact>
    Public Sub SOIGetReportDataExpandsTheRunsOfTheProgramOnTheMachineBetweenTheDates()
        ' Each execute record runs from ten to eleven on the day filled into {0}, so the day alone
        ' decides whether it falls inside the request's range.
        Dim strTimes As String = "<IMMSExecuteRecord MMSExecuteRecordStartTime=""{0}-10:00:00:000"" MMSExecuteRecordEndTime=""{0}-11:00:00:000""/>"
        ' Three runs on MCH_1: EXE_In has the asked program and falls inside the range, EXE_Late
        ' has the same program but falls outside, and EXE_Other falls inside but ran PRG_2. Only
        ' EXE_In also has a report link.
        Dim strData As String = WriteData(
            Obj("MMSMachine", "MCH_1", "PL_A"), Obj("MMSProgram", "PRG_1", "PL_A", "<IMMSProgram MMSProgramProdRevUID=""REV-1""/>"),
            Obj("MMSProgram", "PRG_2", "PL_A", "<IMMSProgram MMSProgramProdRevUID=""REV-1""/>"), Obj("MMSReport", "REP_1", "PL_A"),
            Obj("MMSExecuteRecord", "EXE_In", "PL_A", String.Format(strTimes, "2024/03/05")),
            Obj("MMSExecuteRecord", "EXE_Late", "PL_A", String.Format(strTimes, "2024/04/05")),
            Obj("MMSExecuteRecord", "EXE_Other", "PL_A", String.Format(strTimes, "2024/03/05")),
            Rel("MMSExecuteMachine", "EXE_In", "MCH_1", "PL_A"), Rel("MMSExecuteProgram", "EXE_In", "PRG_1", "PL_A"), Rel("MMSExecuteReport", "EXE_In", "REP_1", "PL_A"),
            Rel("MMSExecuteMachine", "EXE_Late", "MCH_1", "PL_A"), Rel("MMSExecuteProgram", "EXE_Late", "PRG_1", "PL_A"),
            Rel("MMSExecuteMachine", "EXE_Other", "MCH_1", "PL_A"), Rel("MMSExecuteProgram", "EXE_Other", "PRG_2", "PL_A"))
        Dim strRequest As String = WriteRequest("MMSSOIGetReportData", "<ProgramUID>PRG_1</ProgramUID><MachineUID>MCH_1</MachineUID>" &
            "<StartDate>2024/03/01-00:00:00:000</StartDate><EndDate>2024/03/31-00:00:00:000</EndDate>")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, strData, strRequest), strRequest)

        ' The single run that matches is expanded with its machine, program and report.
        Assert.Equal("(EXE_In(MCH_1,PRG_1,REP_1))", Tree(objReply))
    End Sub

    <Fact>
    Public Sub SetUserRolesReplacesTheUsersMMSRolesAndSetsTheDefaultFactory()
        ' USR_ben starts with an assignment to RL_Old and RL_Old as his default role, so the test
        ' can see the old role replaced and not just a new one added.
        Dim strData As String = WriteData(
            Obj("SPFLoginUser", "USR_ben", "", "<ISPFLoginUser SPFLoginName=""ben""/><IMMSOrg MMSOrgID=""ORG1""/>"),
            Obj("SPFRole", "RL_Quality", "", "<IMMSRole/>"), Obj("SPFRole", "RL_Old", "", "<IMMSRole/>"), Obj("SPFRoleAssignment", "RA_Old", ""),
            Rel("SPFRoleAssignmentRole", "RA_Old", "RL_Old", ""), Rel("SPFRoleAssignmentUser", "RA_Old", "USR_ben", ""),
            Rel("SPFLoginUserDefaultRole", "USR_ben", "RL_Old", ""))
        Dim strRequest As String = WriteRequest("MMSSetUserRoles", "<UserUID>USR_ben</UserUID><RoleUID>RL_Quality</RoleUID><DefaultFactoryUID>PL_A</DefaultFactoryUID>")

        RunStart(0, strData, strRequest)

        ' The assignment's UID is created by the request and cannot be known in advance, so only
        ' the role end of each "UID1>UID2" is compared. The single result also shows RA_Old's role
        ' link is gone.
        Assert.Equal({"RL_Quality"}, RelsInStore("SPFRoleAssignmentRole").Select(Function(r) r.Substring(r.IndexOf(">") + 1)).ToArray())
        Assert.Equal({"USR_ben>RL_Quality"}, RelsInStore("SPFLoginUserDefaultRole"))
        ' The default factory from the request becomes both the default create configuration and
        ' the default query configuration.
        Assert.Equal({"USR_ben>PL_A"}, RelsInStore("SPFLoginUserDefaultCreateConfig"))
        Assert.Equal({"USR_ben>PL_A"}, RelsInStore("SPFLoginUserDefaultQueryConfig"))
    End Sub

    ''' <summary>A measurement report of the report file, created at the date given.</summary>
    Private Shared Function Report(ByVal pstrUID As String, ByVal pstrConfig As String, ByVal pstrCreationDate As String, Optional ByVal pstrFile As String = Nothing) As String
        ' The fifth argument of Obj adds the CreationDate attribute at ten o'clock on the given
        ' day. The report file defaults to the UID plus ".pdf": for example, Report("REP_A1",
        ' "PL_A", day) stores the file name REP_A1.pdf.
        Return Obj("MMSReport", pstrUID, pstrConfig, "<IMMSReport MMSReportReportFile=""" & If(pstrFile, pstrUID & ".pdf") & """/>", "CreationDate=""" & pstrCreationDate & "-10:00:00:000""")
    End Function

    <Fact>
    Public Sub FactoriesReportDataPerDayGroupsEveryFactorysReportsOfTheDatesByDay()
        ' Two PL_A reports share a day, PL_B has one on that same day, PL_A has one on the next
        ' day, and one PL_A report falls after the range. The expected reply groups reports across
        ' both plants.
        Dim strData As String = WriteData(Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"),
            Report("REP_A1", "PL_A", "2024/03/05"), Report("REP_A2", "PL_A", "2024/03/05"), Report("REP_B", "PL_B", "2024/03/05"),
            Report("REP_A3", "PL_A", "2024/03/06"), Report("REP_Late", "PL_A", "2024/04/10"))
        Dim strRequest As String = WriteRequest("MMSWebGetFactoriesReportDataPerDay", "<StartDate>2024/03/01-00:00:00:000</StartDate><EndDate>2024/03/31-00:00:00:000</EndDate><DateTimeUnit>Day</DateTimeUnit>")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, strData, strRequest), strRequest)

        ' A Report's parent is its Factory, which carries the plant UID, and the Factory's parent
        ' is the ReportUnit, which carries the DateTimeUnit key. With the Day unit that key is the
        ' eight-digit day, so each report becomes "day/plant/file".
        Dim colReports As IEnumerable(Of String) = objReply.SelectNodes("Reports/ReportUnit/Factory/Report").Cast(Of XmlElement)().Select(
            Function(r) r.ParentNode.ParentNode.Attributes("DateTimeUnit").Value & "/" & r.ParentNode.Attributes("UID").Value & "/" & r.GetAttribute("Name"))
        ' The out-of-range report is absent, and the same-day reports of the two plants share one
        ' day key.
        Assert.Equal({"20240305/PL_A/REP_A1.pdf", "20240305/PL_A/REP_A2.pdf", "20240305/PL_B/REP_B.pdf", "20240306/PL_A/REP_A3.pdf"}, colReports.OrderBy(Function(r) r, StringComparer.Ordinal).ToArray())
    End Sub

    <Fact>
    Public Sub WebGetReportDataAnswersTheReportsOfTheMachinesBetweenTheDatesWithTheirFiles()
        ' The report file names are "--"-separated, with the machine UID as the second part.
        ' REP_10 names MCH_10, whose UID begins with MCH_1, so the match has to be on the whole
        ' part. REP_Late falls outside the dates.
        Dim strData As String = WriteData(
            Obj("MMSMachine", "MCH_1", "CF_ConfigurationTop"), Obj("MMSMachine", "MCH_10", "CF_ConfigurationTop"), Obj("MMSFile", "FIL_1", "CF_ConfigurationTop"),
            Report("REP_1", "CF_ConfigurationTop", "2024/03/05", "anna--MCH_1--PRG_1--0--5--0--SN1.pdf"),
            Report("REP_10", "CF_ConfigurationTop", "2024/03/05", "anna--MCH_10--PRG_1--0--5--0--SN2.pdf"),
            Report("REP_Late", "CF_ConfigurationTop", "2024/04/10", "anna--MCH_1--PRG_1--0--5--0--SN3.pdf"),
            Rel("SPFFileComposition", "FIL_1", "REP_1"))
        Dim strRequest As String = WriteRequest("MMSWebGetReportData", "<StartDate>2024/03/01-00:00:00:000</StartDate><EndDate>2024/03/31-00:00:00:000</EndDate><MachineUID>MCH_1</MachineUID>")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, strData, strRequest), strRequest)

        ' The composition file of REP_1 is returned beside the report, and the UIDs are compared
        ' sorted.
        Assert.Equal({"FIL_1", "REP_1"}, UIDs(objReply))
    End Sub

    <Fact>
    Public Sub WebGetReportDataCountAnswersTheFactorysLastReportsWithFiles()
        ' Hand-written composition links whose IObject has its own CreationDate on day {2} and the
        ' UID "file.report". Each gives a PL_Count report its file.
        Dim strFile As String = "<Rel><IObject UID=""{0}.{1}"" Config=""PL_Count"" CreationDate=""2024/03/0{2}-10:00:00:000""/><IRel DefUID=""SPFFileComposition"" UID1=""{0}"" UID2=""{1}""/></Rel>"
        ' PL_Count has three reports with files and one newer report without a file; REP_Other has
        ' a file but belongs to PL_A. With QueryCount 2 the expected answer is the two newest
        ' reports that have files, REP_2 and REP_3. REP_NoFile is skipped even though it is the
        ' newest.
        Dim strData As String = WriteData(Obj("SPFPlant", "PL_Count", "CF_ConfigurationTop"),
            Report("REP_1", "PL_Count", "2024/03/01"), Report("REP_2", "PL_Count", "2024/03/02"), Report("REP_3", "PL_Count", "2024/03/03"),
            Report("REP_NoFile", "PL_Count", "2024/03/09"), Report("REP_Other", "PL_A", "2024/03/09"),
            Obj("MMSFile", "FIL_1", "PL_Count"), Obj("MMSFile", "FIL_2", "PL_Count"), Obj("MMSFile", "FIL_3", "PL_Count"), Obj("MMSFile", "FIL_4", "PL_A"),
            String.Format(strFile, "FIL_1", "REP_1", 1), String.Format(strFile, "FIL_2", "REP_2", 2), String.Format(strFile, "FIL_3", "REP_3", 3),
            String.Format(strFile, "FIL_4", "REP_Other", 4))
        Dim strRequest As String = WriteRequest("MMSWebGetReportDataCount", "<QueryCount>2</QueryCount>", "PL_Count")
        ' The same query with SortOrder ASC runs in the same start right after the first one.
        Dim strAscending As String = WriteRequest("MMSWebGetReportDataCount", "<QueryCount>2</QueryCount><SortOrder>ASC</SortOrder>", "PL_Count")

        Dim strOutput As String = RunStart(0, strData, strRequest, strAscending)

        Assert.Equal({"REP_2", "REP_3"}, UIDs(ReplyOf(strOutput, strRequest)))
        ' The second request is answered from the cache the first one filled, in its own order.
        Assert.Equal({"REP_2", "REP_3"}, ReplyOf(strOutput, strAscending).SelectNodes("Container/*/IObject").Cast(Of XmlElement)().Select(Function(o) o.GetAttribute("UID")).ToArray())
    End Sub

    <Fact>
    Public Sub WebGetReportDataCountTakesTheMachinesCalibrationRecordsOnceThoughOfSeveralFiles()
        ' REC_1 has two files and REC_2 has one, and both belong to MCH_1. REC_Other has a file
        ' but no machine link. Joining records to their files would give REC_1 twice unless
        ' repeats are dropped.
        Dim strData As String = WriteData(Obj("MMSMachine", "MCH_1", "PL_A"), Obj("MMSCalibrationRecord", "REC_1", "PL_A"), Obj("MMSCalibrationRecord", "REC_2", "PL_A"),
            Obj("MMSCalibrationRecord", "REC_Other", "PL_A"), Obj("MMSFile", "FIL_1", "PL_A"), Obj("MMSFile", "FIL_2", "PL_A"), Obj("MMSFile", "FIL_3", "PL_A"), Obj("MMSFile", "FIL_4", "PL_A"),
            Rel("MMSMachineCalibrationRecords", "MCH_1", "REC_1", "PL_A"), Rel("MMSMachineCalibrationRecords", "MCH_1", "REC_2", "PL_A"),
            Rel("SPFFileComposition", "FIL_1", "REC_1", "PL_A"), Rel("SPFFileComposition", "FIL_2", "REC_1", "PL_A"), Rel("SPFFileComposition", "FIL_3", "REC_2", "PL_A"),
            Rel("SPFFileComposition", "FIL_4", "REC_Other", "PL_A"))
        Dim strRequest As String = WriteRequest("MMSWebGetReportDataCount", "<ReportType>CalibrationReport</ReportType><MachineUID>MCH_1</MachineUID>", "PL_A")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, strData, strRequest), strRequest)

        ' The sorted UIDs show each of the machine's records exactly once, with no record of
        ' another machine.
        Assert.Equal({"REC_1", "REC_2"}, UIDs(objReply))
    End Sub

    <Fact>
    Public Sub WebGetReportDataNewAnswersTheReportsOfExactlyTheMachinesAndRoutines()
        ' REP_P10 differs only in the routine part (PRG_10) and REP_M10 only in the machine part
        ' (MCH_10). Each UID starts with the one asked for, so both parts of the file name must
        ' match whole.
        Dim strData As String = WriteData(
            Obj("MMSMachine", "MCH_1", "CF_ConfigurationTop"), Obj("MMSProgram", "PRG_1", "CF_ConfigurationTop", "<IMMSProgram MMSProgramProdRevUID=""REV-1""/>"),
            Report("REP_1", "CF_ConfigurationTop", "2024/03/05", "anna--MCH_1--PRG_1--0--5--0--SN1.pdf"),
            Report("REP_P10", "CF_ConfigurationTop", "2024/03/05", "anna--MCH_1--PRG_10--0--5--0--SN2.pdf"),
            Report("REP_M10", "CF_ConfigurationTop", "2024/03/05", "anna--MCH_10--PRG_1--0--5--0--SN3.pdf"))
        Dim strRequest As String = WriteRequest("MMSWebGetReportDataNew", "<StartDate>2024/03/01-00:00:00:000</StartDate><EndDate>2024/03/31-00:00:00:000</EndDate>" &
            "<MachineUID>MCH_1</MachineUID><RoutineUID>PRG_1</RoutineUID>")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, strData, strRequest), strRequest)

        Assert.Equal({"REP_1"}, UIDs(objReply))
    End Sub

    <Fact>
    Public Sub WebGetReportDataPerDayGroupsTheConfigurationsReportsByTheUnit()
        Dim strData As String = WriteData(Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"),
            Report("REP_1", "PL_A", "2024/03/05"), Report("REP_2", "PL_A", "2024/03/20"), Report("REP_3", "PL_A", "2024/04/02"),
            Report("REP_B", "PL_B", "2024/03/05"), Report("REP_Late", "PL_A", "2024/06/10"))
        ' This request uses the Month unit and names PL_A, so REP_B is left out for its plant and
        ' REP_Late for its date.
        Dim strRequest As String = WriteRequest("MMSWebGetReportDataPerDay", "<StartDate>2024/03/01-00:00:00:000</StartDate><EndDate>2024/04/30-00:00:00:000</EndDate><DateTimeUnit>Month</DateTimeUnit>", "PL_A")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, strData, strRequest), strRequest)

        ' Here the DateTimeUnit key sits on the Report element, the parent of each File, and for
        ' the Month unit it is six digits, year then month.
        Dim colFiles As IEnumerable(Of String) = objReply.SelectNodes("Reports/Report/File").Cast(Of XmlElement)().Select(
            Function(f) f.ParentNode.Attributes("DateTimeUnit").Value & "/" & f.GetAttribute("Name"))
        ' The two reports of the first month share one key, and the report of the next month gets
        ' its own.
        Assert.Equal({"202403/REP_1.pdf", "202403/REP_2.pdf", "202404/REP_3.pdf"}, colFiles.OrderBy(Function(f) f, StringComparer.Ordinal).ToArray())
    End Sub

    <Fact>
    Public Sub MoveUploadedFileToFolderMovesTheSessionsUploadUnderANewNameBesideOneOfTheSameName()
        ' The upload sits in a temp folder named by the session ID, the same ID RunStart gives the
        ' start, and a file of the same name already sits in the target folder.
        Dim strUploads As String = Path.Combine(Path.GetTempPath(), mstrSessionID)
        Directory.CreateDirectory(strUploads)
        File.WriteAllText(Path.Combine(strUploads, "plan.txt"), "new plan")
        Dim strTarget As String = Path.Combine(ViewDir(), "Uploads" & mstrSessionID)
        Directory.CreateDirectory(strTarget)
        File.WriteAllText(Path.Combine(strTarget, "plan.txt"), "old plan")
        Dim strRequest As String = WriteRequest("MMSMoveUploadedFileToFolder", "<FileName>plan.txt</FileName><TargetFolder>Uploads" & mstrSessionID & "</TargetFolder>")

        ' The request names the target folder relative to the view folder and gives only the file
        ' name, not the upload path.
        Dim objReply As XmlElement = ReplyOf(RunStart(0, WriteData(), strRequest), strRequest)

        Try
            ' The existing plan.txt is kept and the upload gets "_1" before the extension. The
            ' reply's File element holds the full path of the new file.
            Assert.Equal(Path.Combine(strTarget, "plan_1.txt"), objReply.SelectSingleNode("File").InnerText)
            Assert.Equal("new plan", File.ReadAllText(Path.Combine(strTarget, "plan_1.txt")))
            ' The upload is moved and not copied, so the session's copy is gone.
            Assert.False(File.Exists(Path.Combine(strUploads, "plan.txt")))
        Finally
            ' Both folders lie outside the test's folder and are removed even when an assertion
            ' fails.
            Directory.Delete(strTarget, True)
            Directory.Delete(strUploads, True)
        End Try
    End Sub

    <Fact>
    Public Sub UpdatePictureFileStoresTheUploadsAsTheProductsPicturesAndClearsTheSlotsAfter()
        Dim strUploads As String = Path.Combine(Path.GetTempPath(), mstrSessionID)
        Directory.CreateDirectory(strUploads)
        ' Two uploads in the session's temp folder. The product's third picture slot points at an
        ' older picture named by the session ID in the Products folder.
        File.WriteAllText(Path.Combine(strUploads, "front.png"), "front")
        File.WriteAllText(Path.Combine(strUploads, "side.png"), "side")
        Dim strProducts As String = Path.Combine(ViewDir(), "Products")
        Directory.CreateDirectory(strProducts)
        File.WriteAllText(Path.Combine(strProducts, mstrSessionID & ".png"), "old")
        ' The design document holds only the third picture slot, so after the request the test can
        ' check all three slots: two filled with the new pictures and one emptied.
        Dim strData As String = WriteData(Obj("SPFDesignDocMaster", "DOC_1", "CF_ConfigurationTop", "<IMMSExternalProduct MMSProductProductID=""P1"" MMSProductPictureFile3=""" & mstrSessionID & ".png""/>"))
        Dim strRequest As String = WriteRequest("MMSUpdatePictureFile", "<Object><SPFDesignDocMaster><IObject UID=""DOC_1""/></SPFDesignDocMaster></Object>" &
            "<FileName>front.png</FileName><FileName>side.png</FileName><RemoveExistings>true</RemoveExistings>")

        ' The reply's PictureFile elements give the names the request stored the uploads under, in
        ' the order of the FileName elements.
        Dim objReply As XmlElement = ReplyOf(RunStart(0, strData, strRequest), strRequest)

        Dim colPictures As String() = objReply.SelectNodes("PictureFile").Cast(Of XmlNode)().Select(Function(n) n.InnerText).ToArray()
        Try
            ' Reading each stored picture checks both the contents and the order: the first name
            ' holds the front upload and the second the side upload.
            Assert.Equal({"front", "side"}, colPictures.Select(Function(p) File.ReadAllText(Path.Combine(strProducts, p))).ToArray())
            Dim objProduct As XmlElement = DirectCast(ObjectInStore("DOC_1", "DATA").SelectSingleNode("IMMSExternalProduct"), XmlElement)
            ' With RemoveExistings true, the new pictures fill the first two slots and the third
            ' slot is emptied.
            Assert.Equal({colPictures(0), colPictures(1), ""}, {objProduct.GetAttribute("MMSProductPictureFile"), objProduct.GetAttribute("MMSProductPictureFile2"), objProduct.GetAttribute("MMSProductPictureFile3")})
            ' The older picture the third slot pointed at is deleted from Products as well.
            Assert.False(File.Exists(Path.Combine(strProducts, mstrSessionID & ".png")))
        Finally
            ' The stored picture names are only known from the reply, so the cleanup deletes them
            ' by those names.
            For Each strPicture As String In colPictures
                File.Delete(Path.Combine(strProducts, strPicture))
            Next
            Directory.Delete(strUploads, True)
        End Try
    End Sub

    <Fact>
    Public Sub PrepareMMSPictureFilesForViewPutsEachPictureFileInTheViewFolderForItsOwner()
        ' The vault's files are placed in vaults/VLT_1 under the test's folder. The picture is
        ' stored through CompressFile, so the test also checks that it comes out readable again.
        Dim strVault As String = Path.Combine(mstrFolder, "vaults", "VLT_1")
        Directory.CreateDirectory(strVault)
        File.WriteAllText(Path.Combine(mstrFolder, "photo.jpg"), "photo")
        SPF.Utilities.FileUtilities.CompressFile(Path.Combine(mstrFolder, "photo.jpg"), Path.Combine(strVault, "v1.jpg"))
        ' FIL_Doc's vault file is a plain copy of the same compressed picture. The only difference
        ' between the two files is their role.
        File.Copy(Path.Combine(strVault, "v1.jpg"), Path.Combine(strVault, "v2.jpg"))
        ' The picture file's UID includes the session ID, and its view copy is named after that
        ' UID in the shared Pictures folder.
        Dim strPicture As String = "FIL_" & mstrSessionID
        Dim strData As String = WriteData(
            Obj("MMSMachine", "MCH_1", "PL_A"), Obj("MMSMachine", "MCH_2", "PL_A"), Obj("SPFVault", "VLT_1", ""),
            Obj("MMSFile", strPicture, "PL_A", "<IMMSFile MMSFileFileRole=""{5819E762-9376-42EC-A489-0DC77CDC0473}""/><ISPFFile SPFRemoteFileName=""v1.jpg""/>"),
            Obj("MMSFile", "FIL_Doc", "PL_A", "<IMMSFile MMSFileFileRole=""Document""/><ISPFFile SPFRemoteFileName=""v2.jpg""/>"),
            Rel("SPFFileComposition", strPicture, "MCH_1", "PL_A"), Rel("SPFFileVault", strPicture, "VLT_1", "PL_A"),
            Rel("SPFFileComposition", "FIL_Doc", "MCH_2", "PL_A"), Rel("SPFFileVault", "FIL_Doc", "VLT_1", "PL_A"))
        Dim strRequest As String = WriteRequest("PrepareMMSPictureFilesForView", "")

        RunStart(0, strData, strRequest)

        Dim strPictures As String = Path.Combine(ViewDir(), "Pictures")
        Try
            ' Reading the original text back shows that the vault copy was decompressed into the
            ' view folder under the file's UID and the vault extension.
            Assert.Equal("photo", File.ReadAllText(Path.Combine(strPictures, strPicture & ".jpg")))
            ' The file with role Document gets no view copy, even though its vault file exists.
            Assert.False(File.Exists(Path.Combine(strPictures, "FIL_Doc.jpg")))
            ' The owning machine is found through the file's composition link and gets the view
            ' file's name as its picture file.
            Assert.Equal(strPicture & ".jpg", DirectCast(ObjectInStore("MCH_1", "MMSCore").SelectSingleNode("IMMSMachine"), XmlElement).GetAttribute("MMSMachinePictureFile"))
        Finally
            File.Delete(Path.Combine(strPictures, strPicture & ".jpg"))
        End Try
    End Sub

    <Fact>
    Public Sub RunProgramDownloadTaskPublishesTheChosenProgramsOfEachMachineOfThem()
        ' The plant is named with the session ID because the published folder is named after the
        ' plant inside the shared view folder.
        Dim strPlant As String = "PL_" & mstrSessionID
        Dim strVault As String = Path.Combine(mstrFolder, "vaults", "VLT_1")
        Directory.CreateDirectory(strVault)
        File.WriteAllText(Path.Combine(mstrFolder, "p1.prg"), "program 1")
        SPF.Utilities.FileUtilities.CompressFile(Path.Combine(mstrFolder, "p1.prg"), Path.Combine(strVault, "v1.prg"))
        ' The machine has PRG_1 and PRG_2, but the request chooses only PRG_1. Only PRG_1 has a
        ' routine file, stored compressed as v1.prg in the vault.
        Dim strData As String = WriteData(Obj("SPFPlant", strPlant, "CF_ConfigurationTop"), Obj("MMSMachine", "MCH_1", strPlant),
            Obj("MMSProgram", "PRG_1", strPlant, "<IMMSProgram MMSProgramProdRevUID=""REV-1""/><ISPFFileComposition/>"), Obj("MMSProgram", "PRG_2", strPlant, "<IMMSProgram MMSProgramProdRevUID=""REV-1""/>"),
            Obj("SPFVault", "VLT_1", ""), Obj("MMSFile", "FIL_1", strPlant, "<IMMSFile MMSFileFileRole=""Routine""/><ISPFFile SPFLocalFileName=""p1.prg"" SPFRemoteFileName=""v1.prg""/>"),
            Rel("SPFFileComposition", "FIL_1", "PRG_1", strPlant), Rel("SPFFileVault", "FIL_1", "VLT_1", strPlant),
            Rel("MMSFactoryMachines", strPlant, "MCH_1", strPlant), Rel("MMSMachinePrograms", "MCH_1", "PRG_1", strPlant), Rel("MMSMachinePrograms", "MCH_1", "PRG_2", strPlant))
        Dim strRequest As String = WriteRequest("RunProgramDownloadTask", "<Object><MMSProgram><IObject UID=""PRG_1""/></MMSProgram></Object><FactoryUID>" & strPlant & "</FactoryUID>")

        RunStart(0, strData, strRequest)

        ' Publishing writes to MMSPrograms/plant/machine, with one folder per program and a
        ' content.xml beside them.
        Dim strFactoryFolder As String = Path.Combine(ViewDir(), "MMSPrograms", strPlant)
        Try
            Dim objContent As New XmlDocument()
            objContent.Load(Path.Combine(strFactoryFolder, "MCH_1", "content.xml"))
            ' content.xml lists only the chosen program. PRG_2 is on the machine but is left out.
            Assert.Equal({"PRG_1"}, objContent.SelectNodes("PartPrograms/PartProgram/@Name").Cast(Of XmlNode)().Select(Function(n) n.Value).ToArray())
            ' The machine element of content.xml names the plant UID as its FactoryName.
            Assert.Equal(strPlant, DirectCast(objContent.SelectSingleNode("PartPrograms/Machine"), XmlElement).GetAttribute("FactoryName"))
            ' The bytes are compared against the vault file as stored. The published program under
            ' its local file name is therefore the stored, compressed file, not the decompressed
            ' text.
            Assert.Equal(File.ReadAllBytes(Path.Combine(strVault, "v1.prg")), File.ReadAllBytes(Path.Combine(strFactoryFolder, "MCH_1", "PRG_1", "p1.prg")))
        Finally
            Directory.Delete(strFactoryFolder, True)
        End Try
    End Sub

    <Fact>
    Public Sub TestMMSServerAPIGetsTheMachinesReportsThroughItsRuns()
        ' These links leave out the configuration argument of Rel. The run links EXE_1 and REP_1
        ' to MCH_1, and a parallel chain to MCH_2, so the reply has to follow the machine asked
        ' for.
        Dim strData As String = WriteData(
            Obj("MMSMachine", "MCH_1", "CF_ConfigurationTop"), Obj("MMSMachine", "MCH_2", "CF_ConfigurationTop"), Obj("MMSExecuteRecord", "EXE_1", "CF_ConfigurationTop"),
            Obj("MMSExecuteRecord", "EXE_2", "CF_ConfigurationTop"), Report("REP_1", "CF_ConfigurationTop", "2024/03/05"), Report("REP_2", "CF_ConfigurationTop", "2024/03/05"),
            Rel("MMSExecuteMachine", "EXE_1", "MCH_1"), Rel("MMSExecuteReport", "EXE_1", "REP_1"),
            Rel("MMSExecuteMachine", "EXE_2", "MCH_2"), Rel("MMSExecuteReport", "EXE_2", "REP_2"))
        Dim strRequest As String = WriteRequest("TestMMSServerAPI", "<TestFunction>GetReportData</TestFunction><MachineUID>MCH_1</MachineUID>")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, strData, strRequest), strRequest)

        ' The report hangs under the run and the run under the machine; nothing of MCH_2 appears.
        Assert.Equal("(MCH_1(EXE_1(REP_1)))", Tree(objReply))
    End Sub

    <Fact>
    Public Sub ValidateUserRefusesALockedUserAndOneWithoutIMMSUserAndLeavesTheOthersToTheLicence()
        ' The login first brings the new store up to the component schema the start put into the site's SPFFiles folder,
        ' in a new server process (the check marks itself done for the process).
        GetType(SPF.Server.Utilities.MMSSchemaUtilities).GetField("mbSchemaChecked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, False)
        ' Three users share one password. USR_ben's IMMSUser is locked, USR_carl's is open, and
        ' USR_dora has no IMMSUser at all.
        Dim strData As String = WriteData(Obj("SPFLoginUser", "USR_ben", "", "<ISPFLoginUser SPFLoginName=""ben"" SPFPassword=""pw""/><IMMSOrg MMSOrgID=""ORG1""/><IMMSUser MMSUserIsLocked=""True""/>"),
            Obj("SPFLoginUser", "USR_carl", "", "<ISPFLoginUser SPFLoginName=""carl"" SPFPassword=""pw""/><IMMSOrg MMSOrgID=""ORG1""/><IMMSUser/>"),
            Obj("SPFLoginUser", "USR_dora", "", "<ISPFLoginUser SPFLoginName=""dora"" SPFPassword=""pw""/><IMMSOrg MMSOrgID=""ORG1""/>"))
        Dim strLogin As String = "<UserName>{0}</UserName><Password>pw</Password><SessionInfo><HostName>CMM-PC1</HostName><CalledFrom>MMSThickClient</CalledFrom></SessionInfo>"
        Dim strLocked As String = WriteRequest("ValidateUser", String.Format(strLogin, "ben"))
        Dim strOpen As String = WriteRequest("ValidateUser", String.Format(strLogin, "carl"))
        Dim strNotMMS As String = WriteRequest("ValidateUser", String.Format(strLogin, "dora"))

        ' All three logins are refused, so the exit code is 3.
        Dim strOutput As String = RunStart(3, strData, strLocked, strOpen, strNotMMS)

        ' The locked user is refused with a message naming his login name.
        Assert.Equal("MMS User ben is locked.", ReplyOf(strOutput, strLocked).InnerText)
        Assert.Equal("Not a valid user to login to Smart Quality.", ReplyOf(strOutput, strNotMMS).InnerText)
        ' The open MMS user gets past both checks and fails afterwards with error number 1568, the
        ' same number as in the HoneyComb test.
        Assert.Equal("1568", ReplyOf(strOutput, strOpen).GetAttribute("Number"))
        ' The login also writes the component schema object MMSComponentCore into the SCHEMA
        ' domain at revision 01.00.
        Assert.Equal("01.00", DirectCast(ObjectInStore("MMSComponentCore", "SCHEMA").SelectSingleNode("ISchemaObj"), XmlElement).GetAttribute("SchemaRevVer"))
    End Sub

    <Fact>
    Public Sub CheckRelatedObjExistsFindsANamedObjectAtTheOtherEndOnly()
        ' MCH_1 hangs under PL_A and MCH_3 under PL_B through the same relationship definition. A
        ' name found only under the other plant must therefore not count.
        Dim strData As String = WriteData(Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"), Obj("MMSMachine", "MCH_1", "PL_A"), Obj("MMSMachine", "MCH_3", "PL_B"),
            Rel("MMSFactoryMachines", "PL_A", "MCH_1", "PL_A"), Rel("MMSFactoryMachines", "PL_B", "MCH_3", "PL_B"))
        ' From PL_A along MMSFactoryMachines, END2 asks for a machine named MCH_1 at the second
        ' end.
        Dim strEnd2 As String = WriteRequest("MMSCheckRelatedObjExists", "<OBJUID>PL_A</OBJUID><CheckEnd>END2</CheckEnd><DEFUID>MMSFactoryMachines</DEFUID><OBJDEFUID>MMSMachine</OBJDEFUID><OBJNAME>MCH_1</OBJNAME>")
        Dim strElsewhere As String = WriteRequest("MMSCheckRelatedObjExists", "<OBJUID>PL_A</OBJUID><CheckEnd>END2</CheckEnd><DEFUID>MMSFactoryMachines</DEFUID><OBJDEFUID>MMSMachine</OBJDEFUID><OBJNAME>MCH_3</OBJNAME>")
        ' This request gives no CheckEnd. It finds PL_A from MCH_1, and PL_A is the first end of
        ' that link.
        Dim strEnd1 As String = WriteRequest("MMSCheckRelatedObjExists", "<OBJUID>MCH_1</OBJUID><DEFUID>MMSFactoryMachines</DEFUID><OBJDEFUID>SPFPlant</OBJDEFUID><OBJNAME>PL_A</OBJNAME>")

        Dim strOutput As String = RunStart(0, strData, strEnd2, strElsewhere, strEnd1)

        ' MCH_3 exists, but not at PL_A's other end, so the middle answer is False.
        Assert.Equal({"True", "False", "True"}, {strEnd2, strElsewhere, strEnd1}.Select(Function(r) ReplyOf(strOutput, r).SelectSingleNode("Exists").InnerText).ToArray())
    End Sub

    <Fact>
    Public Sub GetFileInfoMeasuresTheFilesWithoutASizeFromTheVault()
        Dim strVault As String = Path.Combine(mstrFolder, "vaults", "VLT_1")
        Directory.CreateDirectory(strVault)
        ' The text written here is eleven bytes long, the size expected for FIL_1 after the run.
        File.WriteAllText(Path.Combine(mstrFolder, "a.txt"), "hello world")
        SPF.Utilities.FileUtilities.CompressFile(Path.Combine(mstrFolder, "a.txt"), Path.Combine(strVault, "v1.zip"))
        Dim strData As String = WriteData(Obj("SPFVault", "VLT_1", ""),
            Obj("MMSFile", "FIL_1", "PL_A", "<ISPFFile SPFLocalFileName=""a.txt"" SPFRemoteFileName=""v1.zip""/>"),
            Obj("MMSFile", "FIL_2", "PL_A", "<ISPFFile SPFLocalFileName=""b.txt"" SPFRemoteFileName=""v2.zip"" SPFFileSizeInByte=""99""/>"),
            Rel("SPFFileVault", "FIL_1", "VLT_1", "PL_A"), Rel("SPFFileVault", "FIL_2", "VLT_1", "PL_A"))
        Dim strRequest As String = WriteRequest("MMSGetFileInfo", "<Objects><MMSFile><IObject UID=""FIL_1""/></MMSFile><MMSFile><IObject UID=""FIL_2""/></MMSFile></Objects>")

        Try
            RunStart(0, strData, strRequest)
        Finally
            ' The run leaves a temp folder named by the session ID. The Finally removes it, and
            ' the delete would throw if the run had not made the folder.
            Directory.Delete(Path.Combine(Path.GetTempPath(), mstrSessionID), True)
        End Try

        ' FIL_1 is measured from its decompressed vault file as 11 bytes, and FIL_2 keeps its 99.
        Assert.Equal({"11", "99"}, {"FIL_1", "FIL_2"}.Select(Function(u) DirectCast(ObjectInStore(u, "MMSCore").SelectSingleNode("ISPFFile"), XmlElement).GetAttribute("SPFFileSizeInByte")).ToArray())
    End Sub

    <Fact>
    Public Sub GetMeasurementReportsAnswersTheRoutinesReportsOfExactlyTheMachine()
        ' {0} fills the report's routine UID and {1} the machine part of its file name.
        Dim strReport As String = "<IMMSReport MMSReportRoutineUID=""{0}"" MMSReportReportFile=""anna--{1}--R--0--5--0--SN1.pdf""/>"
        ' REP_10 names MCH_10 with the same routine, and REP_P2 names MCH_1 with PRG_2. Only REP_1
        ' matches both the machine and the routine.
        Dim strData As String = WriteData(Obj("MMSMachine", "MCH_1", "PL_A"),
            Obj("MMSReport", "REP_1", "PL_A", String.Format(strReport, "PRG_1", "MCH_1")), Obj("MMSReport", "REP_10", "PL_A", String.Format(strReport, "PRG_1", "MCH_10")),
            Obj("MMSReport", "REP_P2", "PL_A", String.Format(strReport, "PRG_2", "MCH_1")))
        Dim strRequest As String = WriteRequest("MMSGetMeasurementReports", "<MMSMachine>MCH_1</MMSMachine><MMSProgram>PRG_1</MMSProgram>")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, strData, strRequest), strRequest)

        Assert.Equal({"REP_1"}, UIDs(objReply))
    End Sub

    <Fact>
    Public Sub GetRolesHangsUnderEachRoleTheRolesItManages()
        ' RL_Admin manages RL_Author and RL_Author manages RL_Viewer; no role manages RL_Admin.
        Dim strData As String = WriteData(Obj("SPFRole", "RL_Admin", "", "<IMMSRole/>"), Obj("SPFRole", "RL_Author", "", "<IMMSRole/>"), Obj("SPFRole", "RL_Viewer", "", "<IMMSRole/>"),
            Rel("SPFManagesRoles", "RL_Admin", "RL_Author", ""), Rel("SPFManagesRoles", "RL_Author", "RL_Viewer", ""))
        Dim strRequest As String = WriteRequest("MMSGetRoles", "<IncludeMangedRoles>true</IncludeMangedRoles>")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, strData, strRequest), strRequest)

        ' Every role appears at the top. Under each role hang the roles it manages directly and
        ' through others, so RL_Viewer reaches RL_Admin through RL_Author.
        Assert.Equal("(RL_Admin(RL_Author,RL_Viewer),RL_Author(RL_Viewer),RL_Viewer)", Tree(objReply))
    End Sub

    ''' <summary>MMSGetServerInfo reads the site's folder (HttpRuntime); the settings of the site stay for the requests after it (MMSGetMMSViewURL).</summary>
    <Fact>
    Public Sub GetServerInfoDescribesTheSitesModuleAndSchema()
        ' The module's file version is read from MMSServerModule.dll next to the test assembly.
        ' This is the version the reply must report.
        Dim strModule As String = Path.Combine(Path.GetDirectoryName(New Uri(GetType(Api002PartTwoTests).Assembly.CodeBase).LocalPath), "MMSServerModule.dll")
        ' The schema version comes from the CompSchema object loaded with the data.
        Dim strData As String = WriteData("<CompSchema><IObject UID=""MMSComponentCore"" Name=""MMSComponentCore""/><ISchemaObj SchemaRevVer=""01.02""/></CompSchema>")
        Dim strRequest As String = WriteRequest("MMSGetServerInfo", "")
        Dim strViewURL As String = WriteRequest("MMSGetMMSViewURL", "")

        Dim strOutput As String = RunStart(0, strData, strRequest, strViewURL)
        Dim objReply As XmlElement = ReplyOf(strOutput, strRequest)

        ' The expected values are the site's URI and name as the start reports them, the module's
        ' file version and the loaded schema revision, read from the reply's elements in that
        ' order.
        Assert.Equal({"http://localhost/MMSServer/", "MMSServer", Diagnostics.FileVersionInfo.GetVersionInfo(strModule).FileVersion, "01.02"},
            {"ServerURI", "SiteName", "ServerFileVersion", "SchemaVersion"}.Select(Function(e) objReply.SelectSingleNode(e).InnerText).ToArray())
        ' The view URL is built from the site path and the two view settings that ViewDir also
        ' combines, and it ends with a slash.
        Assert.Equal("/MMSViewDir/FileService/", ReplyOf(strOutput, strViewURL).SelectSingleNode("ViewURL").InnerText)
    End Sub

    <Fact>
    Public Sub GetWorkflowsReportExpandsTheFactorysWorkflowsInProgress()
        ' {0} fills the workflow status and {1} the factory UID the workflow belongs to.
        Dim strWorkflow As String = "<ISPFObjectWorkflow SPFWorkflowStatus=""{0}""/><ISPFWorkflow MMSWorkflowFactoryUID=""{1}""/>"
        ' WF_Done has status WF-C and WF_B belongs to PL_B, so only WF_1 is expected. It has a
        ' step and an item program.
        Dim strData As String = WriteData(Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"),
            Obj("SPFWorkflow", "WF_1", "", String.Format(strWorkflow, "WF", "PL_A")), Obj("SPFWorkflow", "WF_Done", "", String.Format(strWorkflow, "WF-C", "PL_A")),
            Obj("SPFWorkflow", "WF_B", "", String.Format(strWorkflow, "WF", "PL_B")), Obj("SPFWorkflowStep", "STP_1", ""),
            Obj("MMSProgram", "PRG_1", "PL_A", "<IMMSProgram MMSProgramProdRevUID=""REV-1""/><ISPFWorkflowItem/>"),
            Rel("SPFWorkflowWorkflowStep", "WF_1", "STP_1", ""), Rel("SPFItemWorkflow", "PRG_1", "WF_1", "PL_A"))
        Dim strRequest As String = WriteRequest("MMSGetWorkflowsReport", "", "PL_A")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, strData, strRequest), strRequest)

        ' The expanded workflow shows its item and its step under it.
        Assert.Equal("(WF_1(PRG_1,STP_1))", Tree(objReply))
    End Sub

    <Fact>
    Public Sub WorkflowAPIGivesTheInterfacesTemplatesOpenToTheFactory()
        ' {0} sets whether a template is restricted to the plants of its scope links.
        Dim strScope As String = "<ISPFWorkflowTemplate/><IMMSAccessControl MMSScopeRestricted=""{0}""/>"
        ' TPL_Open has no access control, TPL_Free is not restricted, TPL_A is restricted to PL_A,
        ' TPL_B to PL_B, and TPL_Other is tied to another interface. For IMMSMachine in PL_A the
        ' expected answer leaves out TPL_B and TPL_Other.
        Dim strData As String = WriteData(Obj("SPFPlant", "PL_B", "CF_ConfigurationTop"),
            Obj("SPFWorkflow", "TPL_Open", "", "<ISPFWorkflowTemplate/>"), Obj("SPFWorkflow", "TPL_Free", "", String.Format(strScope, "False")),
            Obj("SPFWorkflow", "TPL_A", "", String.Format(strScope, "True")), Obj("SPFWorkflow", "TPL_B", "", String.Format(strScope, "True")),
            Obj("SPFWorkflow", "TPL_Other", "", "<ISPFWorkflowTemplate/>"),
            Rel("SPFInterfaceDefWorkflowTemplate", "IMMSMachine", "TPL_Open", ""), Rel("SPFInterfaceDefWorkflowTemplate", "IMMSMachine", "TPL_Free", ""),
            Rel("SPFInterfaceDefWorkflowTemplate", "IMMSMachine", "TPL_A", ""), Rel("SPFInterfaceDefWorkflowTemplate", "IMMSMachine", "TPL_B", ""),
            Rel("SPFInterfaceDefWorkflowTemplate", "IMMSProgram", "TPL_Other", ""),
            Rel("MMSAccessControlScope", "TPL_A", "PL_A", ""), Rel("MMSAccessControlScope", "TPL_B", "PL_B", ""))
        Dim strRequest As String = WriteRequest("MMSWorkflowAPI", "<WorkflowAPI>GetWorkflowsForAttach</WorkflowAPI><InterfaceDef>IMMSMachine</InterfaceDef><FactoryUID>PL_A</FactoryUID>")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, strData, strRequest), strRequest)

        Assert.Equal({"TPL_A", "TPL_Free", "TPL_Open"}, UIDs(objReply))
    End Sub

    <Fact>
    Public Sub SOIGetReportDataBySeriaNoAnswersTheReportsOfTheSerialWithTheirFiles()
        ' EXE_1 ran PRG_1 on MCH_1 and has the reports SN1 and SN2. EXE_Other ran PRG_2 on the
        ' same machine with its own SN1 report, so the serial alone is not enough and the program
        ' has to be matched too.
        Dim strData As String = WriteData(
            Obj("MMSMachine", "MCH_1", "PL_A"), Obj("MMSProgram", "PRG_1", "PL_A", "<IMMSProgram MMSProgramProdRevUID=""REV-1""/>"),
            Obj("MMSProgram", "PRG_2", "PL_A", "<IMMSProgram MMSProgramProdRevUID=""REV-1""/>"),
            Obj("MMSExecuteRecord", "EXE_1", "PL_A"), Obj("MMSExecuteRecord", "EXE_Other", "PL_A"), Obj("MMSFile", "FIL_1", "PL_A"),
            Obj("MMSReport", "REP_SN1", "PL_A", "<IMMSReport MMSReportSerialNo=""SN1""/>"), Obj("MMSReport", "REP_SN2", "PL_A", "<IMMSReport MMSReportSerialNo=""SN2""/>"),
            Obj("MMSReport", "REP_Other", "PL_A", "<IMMSReport MMSReportSerialNo=""SN1""/>"),
            Rel("MMSExecuteMachine", "EXE_1", "MCH_1", "PL_A"), Rel("MMSExecuteProgram", "EXE_1", "PRG_1", "PL_A"),
            Rel("MMSExecuteReport", "EXE_1", "REP_SN1", "PL_A"), Rel("MMSExecuteReport", "EXE_1", "REP_SN2", "PL_A"),
            Rel("MMSExecuteMachine", "EXE_Other", "MCH_1", "PL_A"), Rel("MMSExecuteProgram", "EXE_Other", "PRG_2", "PL_A"),
            Rel("MMSExecuteReport", "EXE_Other", "REP_Other", "PL_A"), Rel("SPFFileComposition", "FIL_1", "REP_SN1", "PL_A"))
        Dim strRequest As String = WriteRequest("MMSSOIGetReportDataBySeriaNo", "<ProgramUID>PRG_1</ProgramUID><MachineUID>MCH_1</MachineUID><SerialNo>SN1</SerialNo>")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, strData, strRequest), strRequest)

        ' Only REP_SN1 is returned, with its composition file hanging under it.
        Assert.Equal("(REP_SN1(FIL_1))", Tree(objReply))
    End Sub

    <Fact>
    Public Sub RaiseEventRecordsTheEventOnTheObjectAndAttachesTheEventsWorkflow()
        ' The event links to template TPL_1. Its first step has one recipient, and that recipient
        ' is the login user from WriteData.
        Dim strData As String = WriteData(Obj("MMSMachine", "MCH_1", "PL_A"), Obj("SQRaisedEvent", "EVT_Overheat", ""), Obj("SPFWorkflow", "TPL_1", "", "<ISPFWorkflowTemplate/>"),
            Obj("SPFWorkflowStep", "STP_1", ""), Obj("SPFWorkflowStepRecipient", "RCP_1", ""),
            Rel("SPFWorkflowFirstStep", "TPL_1", "STP_1", ""), Rel("SPFWorkflowStepStepRecipient", "STP_1", "RCP_1", ""), Rel("SPFRecipientUser", "RCP_1", "USR_anna", ""),
            Rel("MMSFactoryMachines", "PL_A", "MCH_1", "PL_A"), Rel("SQEventWorkflowTemplate", "EVT_Overheat", "TPL_1", ""), Rel("SPFInterfaceDefWorkflowTemplate", "IMMSMachine", "TPL_1", ""))
        Dim strRequest As String = WriteRequest("MMSRaiseEvent", "<EventName>EVT_Overheat</EventName><ObjectUID>MCH_1</ObjectUID>", "PL_A")

        Dim objReply As XmlElement = ReplyOf(RunStart(0, strData, strRequest), strRequest)

        ' The template's first step waits on anna, the login user.
        Assert.Equal("True", objReply.SelectSingleNode("HasAction").InnerText)
        ' Exactly one workflow is attached, and its item is the machine.
        Assert.StartsWith("MCH_1>", Assert.Single(RelsInStore("SPFItemWorkflow")))
        ' The raised event is stored as a new object linked from the machine, and its UID is
        ' created by the request.
        Dim colRaised As String() = RelsInStore("MMSMachineRaisesEvent")
        Assert.Single(colRaised)
        ' UID2 is taken by cutting the known "MCH_1>" prefix off the single link.
        Dim objEvent As XmlElement = ObjectInStore(colRaised(0).Substring("MCH_1>".Length), "DATA")
        ' The raised event's name begins with the event name and a dash, so the rest of the name
        ' is not compared.
        Assert.StartsWith("EVT_Overheat-", DirectCast(objEvent.SelectSingleNode("IObject"), XmlElement).GetAttribute("Name"))
        ' Attaching the workflow adds the ISPFWorkflowItem interface to the machine.
        Assert.NotNull(ObjectInStore("MCH_1", "MMSCore").SelectSingleNode("ISPFWorkflowItem"))
    End Sub

    <Fact>
    Public Sub MoveMachineIntoASubFactoryOfItsFactoryOnlyRehangsIt()
        ' SUB_1 is a sub factory of the machine's own plant, and the machine also has an execute
        ' record there.
        Dim strData As String = WriteData(
            Obj("MMSSubFactory", "SUB_1", "PL_A"), Obj("MMSMachine", "MCH_1", "PL_A"), Obj("MMSExecuteRecord", "EXE_1", "PL_A"),
            Rel("MMSFactorySubFactories", "PL_A", "SUB_1", "PL_A"), Rel("MMSFactoryMachines", "PL_A", "MCH_1", "PL_A"), Rel("MMSExecuteMachine", "EXE_1", "MCH_1", "PL_A"))
        Dim strRequest As String = WriteRequest("MMSMoveMachine", "<NewFactoryUID>SUB_1</NewFactoryUID><MachineUID>MCH_1</MachineUID><NewMachineName>CMM 1</NewMachineName>")

        RunStart(0, strData, strRequest)

        ' The plant link is replaced by a sub factory link, so no plant link remains.
        Assert.Empty(RelsInStore("MMSFactoryMachines"))
        Assert.Equal({"SUB_1>MCH_1"}, RelsInStore("MMSSubFactoryMachines"))
        Dim objMachine As XmlElement = DirectCast(ObjectInStore("MCH_1", "MMSCore").SelectSingleNode("IObject"), XmlElement)
        ' Unlike a move to another plant, the machine keeps PL_A as its configuration and keeps
        ' its name, although the request gives a new one.
        Assert.Equal({"PL_A", "MCH_1"}, {objMachine.GetAttribute("Config"), objMachine.GetAttribute("Name")})
    End Sub

    <Fact>
    Public Sub ProcessExpiredDataLogsOutTheLinkedInsOfAnUnknownSession()
        ' Only the linked-in session ID is sent. The request finds LI_1 through its session ID
        ' S_1.
        Dim strRequest As String = WriteRequest("MMSProcessExpiredData", "<MMSLinkedInSessionID>S_1</MMSLinkedInSessionID>")

        RunStart(0, WriteLinkedInData(), strRequest)

        ' The linked-in is deleted, as in the logout by IP, and its login record is closed.
        Assert.Null(ObjectInStore("LI_1", "MMSCore"))
        Assert.NotEqual(SPF.SPFDate.TerminationDateServerString, DirectCast(ObjectInStore("LR_1", "MMSCore").SelectSingleNode("IMMSLoginKindRecord"), XmlElement).GetAttribute("MMSLoginKindRecordEndTime"))
    End Sub

#End Region

End Class
