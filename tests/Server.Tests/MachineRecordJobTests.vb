Imports System.Collections.Specialized
Imports System.IO
Imports System.Xml
Imports SPF.Server.Context
Imports SPF.Server.Utilities
Imports Xunit

''' <summary>
''' The machines' records run through the server stand-in's start as the server runs them:
''' the pulses a machine sends to the file service's MMSWebService (its stand-in, run by the start),
''' every record kind of the machine data loading (MMSAssetDataLoader) and of the asset management
''' (MMSAssetManagement) with what they leave in the store, and the tasks of the MMS scheduler's poll.
''' </summary>
Public Class MachineRecordJobTests
    Inherits StartTestBase

    ''' <summary>The request URL of the runs: its host is the file service's host, on loopback.</summary>
    Private Const ServerURL As String = "http://127.0.0.1/MMSServer/ServerRequest.asmx"

#Region "Helpers"

    ''' <summary>The top configuration, the login user anna, the plant PL_A and its machine MCH_1 (named CMM1); the items given follow.</summary>
    Private Function WriteData(ByVal ParamArray parrItems As String()) As String
        Dim strFile As String = Path.Combine(mstrFolder, "data.xml")
        File.WriteAllText(strFile, "<Container>" &
            Obj("SPFConfiguration", "CF_ConfigurationTop", "") &
            Obj("SPFLoginUser", "USR_anna", "", "<ISPFLoginUser SPFLoginName=""anna""/><IMMSOrg MMSOrgID=""ORG1""/><IMMSUser/>") &
            Obj("SPFPlant", "PL_A", "CF_ConfigurationTop") &
            "<MMSMachine><IObject UID=""MCH_1"" Name=""CMM1"" Config=""PL_A""/></MMSMachine>" & Rel("MMSFactoryMachines", "PL_A", "MCH_1", "PL_A") &
            String.Join("", parrItems) & "</Container>")
        Return strFile
    End Function

    ''' <summary>A record of the machine data loader for CMM1 of PL_A.</summary>
    Private Function WriteRecord(ByVal pstrStatusType As String, ByVal pstrContent As String) As String
        Return WriteRequest("MMSAssetDataLoader", "<FactoryName>PL_A</FactoryName><MachineName>CMM1</MachineName>" &
            "<MachineStatusRecord StatusType=""" & pstrStatusType & """>" & pstrContent & "</MachineStatusRecord>")
    End Function

    ''' <summary>A status of the asset management for MCH_1 of PL_A by anna.</summary>
    Private Function WriteStatus(ByVal pstrStatusType As String, ByVal pstrUID As String, Optional ByVal pstrMore As String = "") As String
        Return WriteRequest("MMSAssetManagement", "<FactoryUID>PL_A</FactoryUID><StatusType>" & pstrStatusType & "</StatusType><MachineUID>MCH_1</MachineUID>" &
            "<UID>" & pstrUID & "</UID><UserUID>USR_anna</UserUID>" & pstrMore)
    End Function

    ''' <summary>Runs the start (in the session of the test, its file service on) on the store of the test folder; asserts the number of failed requests.</summary>
    Private Function RunStart(ByVal pintFailures As Integer, ByVal ParamArray parrArguments As String()) As String
        Dim colSettings As NameValueCollection = StartSettings(mstrFolder)
        colSettings("SessionID") = mstrSessionID
        colSettings("ServerURL") = ServerURL
        colSettings("MMSWebService") = "True"
        Using objOut As New StringWriter()
            Dim intExit As Integer = SPFStart.modStart.Run(parrArguments, colSettings, objOut)
            Assert.True(intExit = pintFailures, "Exit code " & intExit & ":" & Environment.NewLine & objOut.ToString())
            Return objOut.ToString()
        End Using
    End Function

    ''' <summary>A new request context on the store after a run (configuration ignored, the runs' request URL).</summary>
    Private Shared Sub BeginCheck()
        Dim objContext As SPFRequestContext = SPFRequestContext.BeginRequest(New RequestDocument())
        objContext.IgnoreConfiguration = True
        objContext.RequestUrl = New Uri(ServerURL)
    End Sub

    ''' <summary>The stored object of the UID (after a run), or Nothing.</summary>
    Private Shared Function Stored(ByVal pstrUID As String) As SPF.Server.Schema.Interface.Generated.IObject
        BeginCheck()
        Dim colFound As SPF.Server.Schema.Collections.IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(pstrUID)
        Return If(colFound.Count = 0, Nothing, colFound(0))
    End Function

    ''' <summary>Whether the stored record has a real end time (the rule the records go by).</summary>
    Private Shared Function Ended(ByVal pstrUID As String) As Boolean
        Return MMSCommonUtilities.RecordHasEndingTime(Stored(pstrUID))
    End Function

    ''' <summary>The UIDs at End 2 of the stored object's relationships of the rel def, sorted.</summary>
    Private Shared Function Ends(ByVal pstrUID As String, ByVal pstrRelDefUID As String) As String()
        Return Stored(pstrUID).GetEnd1Relationships().GetRels(pstrRelDefUID).GetEnd2s().Cast(Of SPF.Server.Schema.Interface.Generated.IObject)().Select(Function(o) o.UID).OrderBy(Function(u) u, StringComparer.Ordinal).ToArray()
    End Function

    ''' <summary>The UIDs at End 1 of the stored object's relationships of the rel def, sorted.</summary>
    Private Shared Function Starts(ByVal pstrUID As String, ByVal pstrRelDefUID As String) As String()
        Return Stored(pstrUID).GetEnd2Relationships().GetRels(pstrRelDefUID).GetEnd1s().Cast(Of SPF.Server.Schema.Interface.Generated.IObject)().Select(Function(o) o.UID).OrderBy(Function(u) u, StringComparer.Ordinal).ToArray()
    End Function

    ''' <summary>The display value of the stored object's property.</summary>
    Private Shared Function Value(ByVal pstrUID As String, ByVal pstrInterfaceDefUID As String, ByVal pstrPropertyDefUID As String) As String
        Return Stored(pstrUID).Interfaces(pstrInterfaceDefUID).Properties(pstrPropertyDefUID)?.ToDisplayValue()
    End Function

#End Region

#Region "Pulses"

    ''' <summary>
    ''' A SERVERCONNECTION record and SendAliveMessage reach the file service at the URL the code
    ''' builds; its MachinesStatus then answers each machine's last pulse (the record's time, or the
    ''' time it came), and nothing for a machine that sent none.
    ''' </summary>
    <Fact>
    Public Sub PulsesReachTheFileServiceWhichAnswersEachMachinesLastPulse()
        Dim strData As String = WriteData("<MMSMachine><IObject UID=""MCH_2"" Name=""CMM2"" Config=""PL_A""/></MMSMachine>", Rel("MMSFactoryMachines", "PL_A", "MCH_2", "PL_A"),
            "<MMSMachine><IObject UID=""MCH_3"" Name=""CMM3"" Config=""PL_A""/></MMSMachine>", Rel("MMSFactoryMachines", "PL_A", "MCH_3", "PL_A"))
        Dim strPulse As String = WriteRecord("SERVERCONNECTION", "<Connect Time=""2024/03/05-08:00:00:000""/>")
        Dim strAlive As String = WriteRequest("MMSAssetManagement", "<FactoryUID>PL_A</FactoryUID><StatusType>SendAliveMessage</StatusType><MachineUID>MCH_2</MachineUID><UserUID>USR_anna</UserUID>")
        Dim datBefore As DateTime = DateTime.Now.AddSeconds(-1)

        RunStart(0, "-data", strData, strPulse, strAlive)

        Dim objStatus As New MMSMachineStatusUtilities()
        Assert.Equal("2024/03/05-08:00:00:000", objStatus.GetMachineLastPulse(Stored("MCH_1")))
        Dim datAlive As DateTime = DateTime.ParseExact(objStatus.GetMachineLastPulse(Stored("MCH_2")), "yyyy/MM/dd-HH:mm:ss:fff", Globalization.CultureInfo.InvariantCulture)
        Assert.InRange(datAlive, datBefore, DateTime.Now)
        Assert.Equal("", objStatus.GetMachineLastPulse(Stored("MCH_3")))
    End Sub

#End Region

#Region "Asset management"

    ''' <summary>
    ''' The logins of the asset management: a user login, a machine login under it (the machine's
    ''' linked-in), a login; each end closes its record, and the machine login's and the login's end
    ''' log the machine out.
    ''' </summary>
    <Fact>
    Public Sub AssetManagementLoginsOpenAndCloseTheirRecordsAndTheMachinesLinkedIn()
        Dim arrRequests As String() = {
            WriteStatus("StartUserLogin", "ULOG"),
            WriteStatus("StartMachineLogin", "MLOG", "<LoginUID>ULOG</LoginUID><LoginRecordType>Machine</LoginRecordType>"),
            WriteStatus("EndMachineLogin", "MLOG"), WriteStatus("EndUserLogin", "ULOG"),
            WriteStatus("StartLogin", "LOG"), WriteStatus("EndLogin", "LOG")}

        RunStart(0, {"-data", WriteData()}.Concat(arrRequests.Take(2)).ToArray())
        Dim arrLinkedIn As String() = Starts("MCH_1", "MMSLinkedInMachine")
        Assert.Equal(1, arrLinkedIn.Length)
        Assert.Equal({"MLOG"}, Ends(arrLinkedIn(0), "MMSLinkedInLoginRecord"))
        Assert.Equal({"MLOG"}, Ends("ULOG", "MMSUserLoginMachineLogins"))
        Assert.Equal({"USR_anna"}, Ends("ULOG", "MMSLoginRecordUser"))
        Assert.False(Ended("ULOG") OrElse Ended("MLOG"))
        RunStart(0, arrRequests.Skip(2).ToArray())

        Assert.True(Ended("ULOG") AndAlso Ended("MLOG") AndAlso Ended("LOG"))
        Assert.Equal({"MCH_1"}, Ends("LOG", "MMSLoginRecordMachine"))
        Assert.Null(Stored(arrLinkedIn(0)))
        Assert.Empty(Starts("MCH_1", "MMSLinkedInMachine"))
        Dim strToday As String = DateTime.Now.ToString("yyyyMMdd")
        Assert.Equal({strToday}, Ends("MCH_1", "MMSMachineUtilization").Select(Function(u) Value(u, "IMMSUtilization", "MMSUtilizationDateID")).ToArray())
        Assert.Equal({strToday}, Ends("USR_anna", "MMSUserUserUtilization").Select(Function(u) Value(u, "IMMSUserUtilization", "MMSUserUtilizationDateID")).ToArray())
    End Sub

    ''' <summary>
    ''' The runs of a login: an execute of a routine with its idle time and an exception, then an
    ''' execute of a local routine; each end closes its record, and the records hang under the execute
    ''' and the login; the linked-in shows the running routine while it runs; the run's report
    ''' (EndExecuteReport) hangs under the execute with its file in the factory's vault.
    ''' </summary>
    <Fact>
    Public Sub AssetManagementExecutesOpenAndCloseTheirRecordsUnderTheLogin()
        Dim strData As String = WriteData(Obj("MMSProgram", "PRG_1", "PL_A", "<IMMSProgram MMSProgramProdRevUID=""PR_1""/>"), Rel("MMSFactoryPrograms", "PL_A", "PRG_1", "PL_A"),
            Obj("SPFVault", "VLT_A", ""), Obj("SPFFileType", "FT_Default", ""), Rel("SPFConfigurationItemVault", "PL_A", "VLT_A"))
        Dim arrStart As String() = {WriteStatus("StartLogin", "LOG"),
            WriteStatus("StartExecute", "EXE_1", "<LoginUID>LOG</LoginUID><RoutineUID>PRG_1</RoutineUID>"),
            WriteStatus("StartExecuteIdle", "IDL_1", "<ExecuteUID>EXE_1</ExecuteUID>"),
            WriteStatus("StartExecuteException", "EXC_1", "<ExecuteUID>EXE_1</ExecuteUID><ExceptionMessage>Probe crash</ExceptionMessage>")}
        Dim arrEnd As String() = {WriteStatus("EndExecuteIdle", "IDL_1"), WriteStatus("EndExecuteException", "EXC_1"), WriteStatus("EndExecute", "EXE_1"),
            WriteStatus("EndExecuteReport", "EXE_1", "<ReportFile>rep.csv</ReportFile><SerialNo>SN7</SerialNo>"),
            WriteStatus("StartExecuteLocal", "EXE_2", "<LoginUID>LOG</LoginUID><RoutineName>Local part</RoutineName>"), WriteStatus("EndExecute", "EXE_2")}

        RunStart(0, {"-data", strData}.Concat(arrStart).ToArray())
        Dim strLinkedIn As String = Starts("MCH_1", "MMSLinkedInMachine").Single()
        Assert.Equal("PRG_1", Value(strLinkedIn, "IMMSLinkedIn", "MMSLinkedInRoutineName"))
        Assert.False(Ended("EXE_1") OrElse Ended("IDL_1") OrElse Ended("EXC_1"))
        ' The run's report, uploaded to the session's folder of the file service.
        Dim strUpload As String = Path.Combine(Environment.GetEnvironmentVariable("TEMP"), mstrSessionID)
        Directory.CreateDirectory(strUpload)
        File.WriteAllText(Path.Combine(strUpload, "rep.csv"), "x;1.0")
        RunStart(0, arrEnd)

        Assert.True(Ended("EXE_1") AndAlso Ended("IDL_1") AndAlso Ended("EXC_1") AndAlso Ended("EXE_2"))
        Assert.False(Ended("LOG"))
        Assert.Equal({"PRG_1"}, Ends("EXE_1", "MMSExecuteProgram"))
        Assert.Equal({"IDL_1"}, Ends("EXE_1", "MMSExecuteExecuteIdle"))
        Assert.Equal({"EXC_1"}, Ends("EXE_1", "MMSExecuteException"))
        Assert.Equal("Local part", Value("EXE_2", "IMMSExecuteRecord", "MMSExecuteRecordRoutineName"))
        Assert.Equal({"EXE_1", "EXE_2"}, Ends("LOG", "MMSLoginRecordExecuteRecord"))
        ' The run's report: named for the user, machine, routine and serial number, its file in the factory's vault.
        Dim strReport As String = Ends("EXE_1", "MMSExecuteReport").Single()
        Assert.Matches("^USR_anna--CMM1--PRG_1--------SN7--[0-9]{14}--0\.csv$", Value(strReport, "IMMSReport", "MMSReportReportFile"))
        Assert.Equal({"VLT_A"}, Ends(Starts(strReport, "SPFFileComposition").Single(), "SPFFileVault"))
    End Sub

    ''' <summary>
    ''' What a logged-in machine goes through besides runs: a general exception, a service and a use
    ''' (each a record under the login and the machine, shown on the linked-in while it lasts);
    ''' each end closes its record.
    ''' </summary>
    <Fact>
    Public Sub AssetManagementExceptionServiceAndUseOpenAndCloseTheirRecords()
        Dim arrStart As String() = {WriteStatus("StartLogin", "LOG"),
            WriteStatus("StartGeneralException", "GEX", "<LoginUID>LOG</LoginUID><ExceptionMessage>Air pressure low</ExceptionMessage>"),
            WriteStatus("StartService", "SRV", "<LoginUID>LOG</LoginUID><ServiceMessage>Filter change</ServiceMessage>"),
            WriteStatus("StartUsing", "USE", "<LoginUID>LOG</LoginUID><UsingPurpose>Teaching</UsingPurpose>")}
        Dim arrEnd As String() = {WriteStatus("EndGeneralException", "GEX"), WriteStatus("EndService", "SRV"), WriteStatus("EndUsing", "USE")}

        RunStart(0, {"-data", WriteData()}.Concat(arrStart).ToArray())
        Dim strLinkedIn As String = Starts("MCH_1", "MMSLinkedInMachine").Single()
        Assert.Equal("Air pressure low", Value(strLinkedIn, "IMMSLinkedIn", "MMSLinkedInException"))
        Assert.Equal("Teaching", Value(strLinkedIn, "IMMSLinkedIn", "MMSLinkedInUsingPurpose"))
        Assert.False(Ended("GEX") OrElse Ended("SRV") OrElse Ended("USE"))
        RunStart(0, arrEnd)

        Assert.True(Ended("GEX") AndAlso Ended("SRV") AndAlso Ended("USE"))
        Assert.Equal({"GEX"}, Ends("LOG", "MMSLoginRecordException"))
        Assert.Equal({"SRV"}, Ends("LOG", "MMSLoginRecordService"))
        Assert.Equal({"USE"}, Ends("LOG", "MMSLoginUsingRecord"))
        Assert.Equal({"SRV"}, Ends("MCH_1", "MMSMachineInService"))
        Assert.Equal({"USE"}, Ends("MCH_1", "MMSMachineUsingRecord"))
        Assert.Equal("Filter change", Value("SRV", "IMMSInService", "MMSInServiceContent"))
        Assert.Equal("", Value(strLinkedIn, "IMMSLinkedIn", "MMSLinkedInUsingPurpose"))
    End Sub

    ''' <summary>
    ''' A machine shut down ends the run and the login open on it and logs it out. A login forced
    ''' onto a machine another live session holds first returns that session's licence, which the
    ''' licence server refuses (it gave none out): the other session keeps the machine.
    ''' </summary>
    <Fact>
    Public Sub ShutdownEndsWhatIsOpenOnTheMachineAndAForcedLoginNeedsTheOtherSessionsLicenceBack()
        Dim strOtherSession As String = Guid.NewGuid().ToString("N")
        SPFApplicationContext.Instance.SessionStateService.AddSessionState(strOtherSession,
            "<Session><SPFLoginUser><ISPFLoginUser SPFLoginName=""ben""/></SPFLoginUser><ClientHostName>CMM-PC7</ClientHostName><CalledFrom>MMSThickClient</CalledFrom></Session>")
        Dim strData As String = WriteData(Obj("MMSProgram", "PRG_1", "PL_A", "<IMMSProgram MMSProgramProdRevUID=""PR_1""/>"),
            "<MMSMachine><IObject UID=""MCH_2"" Name=""CMM2"" Config=""PL_A""/></MMSMachine>", Rel("MMSFactoryMachines", "PL_A", "MCH_2", "PL_A"),
            Obj("MMSLinkedIn", "LI_Other", "PL_A", "<IMMSLinkedIn MMSLinkedInSessionID=""" & strOtherSession & """/>"), Rel("MMSLinkedInMachine", "LI_Other", "MCH_2", "PL_A"),
            Obj("MMSLoginKindRecord", "LOG_Other", "PL_A", "<IMMSLoginKindRecord MMSLoginKindRecordStartTime=""2024/03/05-08:00:00:000""/>"),
            Rel("MMSLinkedInLoginRecord", "LI_Other", "LOG_Other", "PL_A"), Rel("MMSLoginRecordMachine", "LOG_Other", "MCH_2", "PL_A"))
        Dim strShutdown As String = WriteRequest("MMSAssetManagement", "<StatusType>ShutdownMachines</StatusType><MachineUID>MCH_1</MachineUID>")
        Dim strForced As String = WriteRequest("MMSAssetManagement", "<FactoryUID>PL_A</FactoryUID><StatusType>StartLogin</StatusType><MachineUID>MCH_2</MachineUID>" &
            "<UID>LOG_2</UID><UserUID>USR_anna</UserUID><ForceLogout>True</ForceLogout>")

        Dim strOutput As String = RunStart(1, "-data", strData, WriteStatus("StartLogin", "LOG_1"),
            WriteStatus("StartExecute", "EXE_1", "<LoginUID>LOG_1</LoginUID><RoutineUID>PRG_1</RoutineUID>"), strShutdown, strForced)

        Assert.True(Ended("EXE_1") AndAlso Ended("LOG_1"))
        Assert.Empty(Starts("MCH_1", "MMSLinkedInMachine"))
        Assert.Equal("1353", ReplyOf(strOutput, strForced).GetAttribute("Number"))
        Assert.False(Ended("LOG_Other"))
        Assert.Equal({"LI_Other"}, Starts("MCH_2", "MMSLinkedInMachine"))
        Assert.Null(Stored("LOG_2"))
    End Sub

#End Region

#Region "Machine data loading"

    ''' <summary>
    ''' The login records a machine sends: a user login, a machine login under it (the machine's
    ''' linked-in; a run under it hangs under the user login too), their logouts; each record takes
    ''' the times it brings.
    ''' </summary>
    <Fact>
    Public Sub DataLoaderLoginRecordsOpenAndCloseTheLoginsAtTheirTimes()
        Dim arrLogins As String() = {
            WriteRecord("USERLOGIN", "<GUID Value=""ULOG""/><StartRecord Time=""2024/03/05-08:00:00:000""/><User Name=""anna""/><Source Type=""Client""/>"),
            WriteRecord("LOGIN", "<GUID Value=""MLOG""/><StartRecord Time=""2024/03/05-08:01:00:000""/><UserLogin GUID=""ULOG""/>"),
            WriteRecord("EXECUTE", "<GUID Value=""EXE""/><StartRecord Time=""2024/03/05-08:10:00:000""/><Routine Name=""Housing""/><Login GUID=""MLOG""/>")}
        Dim arrLogouts As String() = {
            WriteRecord("LOGOUT", "<GUID Value=""MLOG""/><EndRecord Time=""2024/03/05-09:00:00:000""/>"),
            WriteRecord("USERLOGOUT", "<GUID Value=""ULOG""/><EndRecord Time=""2024/03/05-09:01:00:000""/>")}

        RunStart(0, {"-data", WriteData()}.Concat(arrLogins).ToArray())
        Dim strLinkedIn As String = Starts("MCH_1", "MMSLinkedInMachine").Single()
        Assert.Equal({"MLOG"}, Ends(strLinkedIn, "MMSLinkedInLoginRecord"))
        Assert.Equal({"MCH_1"}, Ends("MLOG", "MMSLoginRecordMachine"))
        Assert.Equal("ULOG", Value("MLOG", "IMMSLoginMachineGroup", "MMSUserLoginUID"))
        Assert.Equal({"EXE"}, Ends("ULOG", "MMSLoginRecordExecuteRecord"))
        Assert.Equal({"USR_anna"}, Ends("ULOG", "MMSLoginRecordUser"))
        Assert.Equal("Client", Value("ULOG", "IMMSLoginKindRecord", "MMSLoginKindRecordSource"))
        Assert.False(Ended("ULOG") OrElse Ended("MLOG"))
        RunStart(0, arrLogouts)

        Assert.Equal("2024/03/05-09:00:00:000", Value("MLOG", "IMMSLoginKindRecord", "MMSLoginKindRecordEndTime"))
        Assert.Equal("2024/03/05-09:01:00:000", Value("ULOG", "IMMSLoginKindRecord", "MMSLoginKindRecordEndTime"))
        Assert.Null(Stored(strLinkedIn))
    End Sub

    ''' <summary>
    ''' The records of what a logged-in machine does: a run with an error in it, a service, a general
    ''' error; each start record opens its record under the login (the run's error under the run),
    ''' each end record closes it at its time.
    ''' </summary>
    <Fact>
    Public Sub DataLoaderExecuteServiceAndErrorRecordsOpenAndCloseTheirRecords()
        Dim arrStarts As String() = {
            WriteRecord("LOGIN", "<GUID Value=""LOG""/><StartRecord Time=""2024/03/05-08:00:00:000""/><User Name=""anna""/>"),
            WriteRecord("EXECUTE", "<GUID Value=""EXE""/><StartRecord Time=""2024/03/05-08:10:00:000""/><Routine Name=""Housing""/><Login GUID=""LOG""/>"),
            WriteRecord("ERROR", "<GUID Value=""ERR""/><StartRecord Time=""2024/03/05-08:12:00:000"" Description=""Probe crash""/><Execute GUID=""EXE""/>"),
            WriteRecord("SERVICE", "<GUID Value=""SRV""/><StartRecord Time=""2024/03/05-09:00:00:000"" Description=""Filter change""/><Login GUID=""LOG""/>"),
            WriteRecord("ERROR", "<GUID Value=""GEX""/><StartRecord Time=""2024/03/05-09:30:00:000"" Description=""Air pressure low""/><Login GUID=""LOG""/>")}
        Dim arrEnds As String() = {
            WriteRecord("ERROR", "<GUID Value=""ERR""/><EndRecord Time=""2024/03/05-08:13:00:000""/>"),
            WriteRecord("EXECUTE", "<GUID Value=""EXE""/><EndRecord Time=""2024/03/05-08:20:00:000""/>"),
            WriteRecord("SERVICE", "<GUID Value=""SRV""/><EndRecord Time=""2024/03/05-09:10:00:000""/>"),
            WriteRecord("ERROR", "<GUID Value=""GEX""/><EndRecord Time=""2024/03/05-09:40:00:000""/>")}

        RunStart(0, {"-data", WriteData()}.Concat(arrStarts).ToArray())
        Assert.False(Ended("EXE") OrElse Ended("ERR") OrElse Ended("SRV") OrElse Ended("GEX"))
        RunStart(0, arrEnds)

        Assert.Equal("Housing", Value("EXE", "IMMSExecuteRecord", "MMSExecuteRecordRoutineName"))
        Assert.Equal({"MCH_1"}, Ends("EXE", "MMSExecuteMachine"))
        Assert.Equal({"EXE"}, Ends("LOG", "MMSLoginRecordExecuteRecord"))
        Assert.Equal({"ERR"}, Ends("EXE", "MMSExecuteException"))
        Assert.Equal({"GEX"}, Ends("LOG", "MMSLoginRecordException"))
        Assert.Equal({"SRV"}, Ends("LOG", "MMSLoginRecordService"))
        Assert.Equal({"SRV"}, Ends("MCH_1", "MMSMachineInService"))
        Assert.Equal({"2024/03/05-08:13:00:000", "2024/03/05-08:20:00:000", "2024/03/05-09:10:00:000", "2024/03/05-09:40:00:000"},
            {Value("ERR", "IMMSException", "MMSExceptionEndTime"), Value("EXE", "IMMSExecuteRecord", "MMSExecuteRecordEndTime"),
             Value("SRV", "IMMSInService", "MMSInServiceEndTime"), Value("GEX", "IMMSException", "MMSExceptionEndTime")})
        Assert.False(Ended("LOG"))
    End Sub

    ''' <summary>
    ''' Records with a mistake the loading checks for are refused with its message and store nothing:
    ''' a user login without a user name, a login on a machine the factory doesn't have.
    ''' </summary>
    <Fact>
    Public Sub DataLoaderRefusesARecordWithoutUserNameOrOfAnUnknownMachine()
        Dim strNoUser As String = WriteRecord("USERLOGIN", "<GUID Value=""ULOG""/><StartRecord Time=""2024/03/05-08:00:00:000""/><User/>")
        Dim strUnknown As String = WriteRequest("MMSAssetDataLoader", "<FactoryName>PL_A</FactoryName><MachineName>CMM9</MachineName>" &
            "<MachineStatusRecord StatusType=""LOGIN""><GUID Value=""MLOG""/><StartRecord Time=""2024/03/05-08:00:00:000""/><User Name=""anna""/></MachineStatusRecord>")

        Dim strOutput As String = RunStart(2, "-data", WriteData(), strNoUser, strUnknown)

        Assert.Equal("User name is required but is not given for UserLogin record.", ReplyOf(strOutput, strNoUser).InnerText)
        Assert.Equal("Unable to find MMS Machine with IP/Name CMM9 in database", ReplyOf(strOutput, strUnknown).InnerText)
        Assert.Null(Stored("ULOG"))
        Assert.Null(Stored("MLOG"))
    End Sub

#End Region

#Region "MMS scheduler"

    ''' <summary>
    ''' A poll of the MMS scheduler processes its due, ready tasks only: the machine status check
    ''' logs out the machine of an expired session (its open login ended, its linked-in gone) and
    ''' leaves a live session's machine; the virtual factory task runs. A repeating task locked for
    ''' over two hours is unlocked and made ready again (not run in that poll), one locked lately stays.
    ''' </summary>
    <Fact>
    Public Sub MMSSchedulerPollRunsTheDueTasksAndUnlocksAStuckOne()
        Dim strLiveSession As String = Guid.NewGuid().ToString("N")
        SPFApplicationContext.Instance.SessionStateService.AddSessionState(strLiveSession, "<Session/>")
        Dim strTask As String = "<ISPFSchedulerTask SPFSchTskStatus=""{0}"" SPFSchTskLocked=""{1}"" SPFSchTskStartDate=""{2}-08:00:00:000"" SPFSchTskFrequency=""2"" SPFSchTskFailureMsg=""{3}""/>"
        Dim strLately As String = DateTime.UtcNow.AddMinutes(-10).ToString("yyyy/MM/dd-HH:mm:ss:fff")
        Dim strData As String = WriteData(Obj("SPFScheduler", "MMSScheduler", ""),
            Rel("SPFInterfaceDefScheduler", "IMMSMachineStatusCheckingTask", "MMSScheduler", ""), Rel("SPFInterfaceDefScheduler", "IMMSVirtualFactoryRunningTask", "MMSScheduler", ""),
            Obj("MMSMachineStatusCheckingTask", "TSK_Status", "", String.Format(strTask, "e1SchdReady", "False", "2024/03/05", "")),
            Obj("MMSVirtualFactoryRunningTask", "TSK_Virtual", "", String.Format(strTask, "e1SchdProcessFailed", "False", "2024/03/05", "") & "<IMMSVirtualFactoryRunningTask MMSTaskFactoryUID=""PL_A""/>"),
            Obj("MMSVirtualFactoryRunningTask", "TSK_Later", "", String.Format(strTask, "e1SchdReady", "False", "2999/03/05", "")),
            Obj("MMSVirtualFactoryRunningTask", "TSK_Stuck", "", String.Format(strTask, "e1SchdProcessing", "True", "2024/03/05", "Killed"), "CreationDate=""2024/03/05-08:00:00:000"""),
            Obj("MMSVirtualFactoryRunningTask", "TSK_Busy", "", String.Format(strTask, "e1SchdProcessing", "True", "2024/03/05", ""), "CreationDate=""" & strLately & """"),
            "<MMSMachine><IObject UID=""MCH_2"" Name=""CMM2"" Config=""PL_A""/></MMSMachine>", Rel("MMSFactoryMachines", "PL_A", "MCH_2", "PL_A"),
            Obj("MMSLinkedIn", "LI_Gone", "PL_A", "<IMMSLinkedIn MMSLinkedInSessionID=""S_Gone""/>"), Rel("MMSLinkedInMachine", "LI_Gone", "MCH_1", "PL_A"),
            Obj("MMSLoginKindRecord", "LOG_Gone", "PL_A", "<IMMSLoginKindRecord MMSLoginKindRecordStartTime=""2024/03/05-08:00:00:000""/>"),
            Rel("MMSLinkedInLoginRecord", "LI_Gone", "LOG_Gone", "PL_A"), Rel("MMSLoginRecordMachine", "LOG_Gone", "MCH_1", "PL_A"),
            Obj("MMSLinkedIn", "LI_Live", "PL_A", "<IMMSLinkedIn MMSLinkedInSessionID=""" & strLiveSession & """/>"), Rel("MMSLinkedInMachine", "LI_Live", "MCH_2", "PL_A"),
            Obj("MMSLoginKindRecord", "LOG_Live", "PL_A", "<IMMSLoginKindRecord MMSLoginKindRecordStartTime=""2024/03/05-08:00:00:000""/>"),
            Rel("MMSLinkedInLoginRecord", "LI_Live", "LOG_Live", "PL_A"), Rel("MMSLoginRecordMachine", "LOG_Live", "MCH_2", "PL_A"))

        Dim objPoll As XmlElement = ReplyOf(RunStart(0, "-data", strData, "-poll", "MMSScheduler").Replace("== poll: MMSScheduler", "== poll:"), "poll")

        Assert.Equal({"TSK_Status", "TSK_Virtual"}, objPoll.SelectNodes("Task/@UID").Cast(Of XmlNode)().Select(Function(n) n.Value).OrderBy(Function(u) u, StringComparer.Ordinal).ToArray())
        Assert.True(Ended("LOG_Gone"))
        Assert.Null(Stored("LI_Gone"))
        Assert.False(Ended("LOG_Live"))
        Assert.Equal({"LI_Live"}, Starts("MCH_2", "MMSLinkedInMachine"))
        Assert.Equal({"False", "e1SchdReady", ""}, {Value("TSK_Stuck", "ISPFSchedulerTask", "SPFSchTskLocked"), Value("TSK_Stuck", "ISPFSchedulerTask", "SPFSchTskStatus"), Value("TSK_Stuck", "ISPFSchedulerTask", "SPFSchTskFailureMsg")})
        Assert.Equal("True", Value("TSK_Busy", "ISPFSchedulerTask", "SPFSchTskLocked"))
    End Sub

#End Region

End Class
