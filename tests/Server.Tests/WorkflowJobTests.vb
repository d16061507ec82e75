Imports System.Collections.Specialized
Imports System.IO
Imports System.Xml
Imports SPF.Server.Context
Imports SPF.Server.Schema.Interface.Generated
Imports Xunit

''' <summary>
''' The workflow jobs of 002 run through the server stand-in's start (SPFStart.modStart.Run) on the
''' stand-in's workflow service: attaching a template (MMSAttachWorkflow, SPFAttachWorkflow run later,
''' MMSRaiseEvent in Api002PartTwoTests), signing a step off (MMSWorkflowAPI), the active and overdue
''' steps, the calibration task's workflow and its process step. The test writes the data and
''' request files; each test has its own store.
''' </summary>
Public Class WorkflowJobTests
    Inherits StartTestBase

#Region "Helpers"

    ''' <summary>The top configuration, the login user anna, the plant PL_A with the machine MCH_1; the items given follow.</summary>
    Private Function WriteData(ByVal ParamArray parrItems As String()) As String
        Dim strFile As String = Path.Combine(mstrFolder, "data.xml")
        File.WriteAllText(strFile, "<Container>" &
            Obj("SPFConfiguration", "CF_ConfigurationTop", "") &
            Obj("SPFLoginUser", "USR_anna", "", "<ISPFLoginUser SPFLoginName=""anna""/><IMMSOrg MMSOrgID=""ORG1""/>") &
            Obj("SPFPlant", "PL_A", "CF_ConfigurationTop") & Obj("MMSMachine", "MCH_1", "PL_A") &
            String.Join("", parrItems) & "</Container>")
        Return strFile
    End Function

    ''' <summary>Writes the request file of the API with the query's elements given, in PL_A.</summary>
    Private Shadows Function WriteRequest(ByVal pstrApi As String, ByVal pstrElements As String) As String
        Dim strFile As String = Path.Combine(mstrFolder, pstrApi & Guid.NewGuid().ToString("N").Substring(0, 6) & ".xml")
        File.WriteAllText(strFile, "<Query API=""" & pstrApi & """ Config=""PL_A"">" & pstrElements & "</Query>")
        Return strFile
    End Function

    ''' <summary>Runs the start on the test's store (arguments as the start takes them); returns what it printed.</summary>
    Private Function RunStart(ByVal ParamArray parrArguments As String()) As String
        Dim colSettings As NameValueCollection = StartSettings(mstrFolder)
        colSettings("SessionID") = mstrSessionID
        Using objOut As New StringWriter()
            Dim intExit As Integer = SPFStart.modStart.Run(parrArguments, colSettings, objOut)
            Assert.True(intExit = 0, "Exit code " & intExit & ":" & Environment.NewLine & objOut.ToString())
            Return objOut.ToString()
        End Using
    End Function

    ''' <summary>The tree of the reply's structure by the objects' names, as "Name(child,child)", children sorted.</summary>
    Private Shared Function Tree(ByVal pobjReply As XmlElement) As String
        Dim colNames As New Dictionary(Of String, String)
        For Each objIdentity As XmlElement In pobjReply.SelectNodes("Container/*/IObject")
            colNames(objIdentity.GetAttribute("OBID")) = objIdentity.GetAttribute("Name")
        Next
        Return TreeOf(DirectCast(pobjReply.SelectSingleNode("Container/Structure"), XmlElement), colNames)
    End Function

    Private Shared Function TreeOf(ByVal pobjNode As XmlElement, ByVal pcolNames As Dictionary(Of String, String)) As String
        Dim colChildren As New List(Of String)
        For Each objChild As XmlElement In pobjNode.SelectNodes("obj")
            colChildren.Add(TreeOf(objChild, pcolNames))
        Next
        Dim strName As String = If(pobjNode.Name = "obj", pcolNames(pobjNode.GetAttribute("obid")), "")
        Return strName & If(colChildren.Count = 0, "", "(" & String.Join(",", colChildren.OrderBy(Function(c) c, StringComparer.Ordinal)) & ")")
    End Function

    ''' <summary>The value of the object of the reply's container named pstrName, as "Interface/@Property".</summary>
    Private Shared Function ValueOf(ByVal pobjReply As XmlElement, ByVal pstrName As String, ByVal pstrPath As String) As String
        Dim objNode As XmlNode = pobjReply.SelectSingleNode("Container/*[IObject/@Name='" & pstrName & "']/" & pstrPath)
        Return If(objNode Is Nothing, Nothing, objNode.Value)
    End Function

    ''' <summary>The live objects of the class def in the store after a run, in every configuration.</summary>
    Private Shared Function Stored(ByVal pstrClassDefUID As String) As List(Of IObject)
        SPFRequestContext.BeginRequest(New RequestDocument()).IgnoreConfiguration = True
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", pstrClassDefUID)
        Return SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery().OfType(Of IObject)().ToList()
    End Function

    Private Shared Function Text(ByVal pobjObject As IObject, ByVal pstrPropertyDefUID As String) As String
        Return pobjObject.Properties.Item(pstrPropertyDefUID).ToDisplayValue()
    End Function

    ''' <summary>A relationship of its own UID (a template's step is the end of several relationships of the same ends).</summary>
    Private Shared Function Link(ByVal pstrRelDefUID As String, ByVal pstrUID1 As String, ByVal pstrUID2 As String) As String
        Return "<Rel><IObject UID=""" & pstrRelDefUID & ":" & pstrUID1 & "." & pstrUID2 & """ Config=""""/><IRel DefUID=""" & pstrRelDefUID & """ UID1=""" & pstrUID1 & """ UID2=""" & pstrUID2 & """/></Rel>"
    End Function

    ''' <summary>
    ''' A workflow template of the steps given in order, each "Name|days|process step class|user UID"
    ''' (the parts after the name may be empty); a step named N has the step def WFSD_N and, where a
    ''' user is given, a recipient that is the user.
    ''' </summary>
    Private Shared Function Template(ByVal pstrUID As String, ByVal ParamArray parrSteps As String()) As String
        Dim strItems As String = Obj("SPFWorkflow", pstrUID, "", "<ISPFWorkflowTemplate/>")
        Dim strPrevious As String = Nothing
        For Each strStep As String In parrSteps
            Dim arrParts As String() = (strStep & "|||").Split("|"c)
            Dim strUID As String = pstrUID & "_" & arrParts(0)
            strItems &= Obj("SPFWorkflowStep", strUID, "", "<ISPFObjectWorkflowStep" &
                If(arrParts(1) = "", "", " SPFStepDuration=""" & arrParts(1) & """") &
                If(arrParts(2) = "", "", " SPFStepProcessStep=""SPF.Server.Components.Workflow.ProcessSteps." & arrParts(2) & """") & "/>").Replace("Name=""" & strUID & """", "Name=""" & arrParts(0) & """") &
                Obj("SPFWorkflowStepDef", "WFSD_" & arrParts(0), "") &
                Link("SPFWorkflowWorkflowStep", pstrUID, strUID) & Link("SPFWorkflowStepStepDef", strUID, "WFSD_" & arrParts(0)) &
                If(strPrevious Is Nothing, Link("SPFWorkflowFirstStep", pstrUID, strUID), Link("SPFWorkflowStepSuccessStep", strPrevious, strUID))
            If arrParts(3) <> "" Then
                strItems &= Obj("SPFWorkflowStepRecipient", strUID & "_R", "") & Link("SPFWorkflowStepStepRecipient", strUID, strUID & "_R") & Link("SPFRecipientUser", strUID & "_R", arrParts(3))
            End If
            strPrevious = strUID
        Next
        Return strItems
    End Function

    ''' <summary>The element of a request that names the stored object.</summary>
    Private Shared Function Named(ByVal pstrElement As String, ByVal pstrClassDefUID As String, ByVal pstrUID As String) As String
        Return "<" & pstrElement & "><" & pstrClassDefUID & "><IObject UID=""" & pstrUID & """/></" & pstrClassDefUID & "></" & pstrElement & ">"
    End Function

#End Region

#Region "Attach"

    <Fact>
    Public Sub AttachGivesTheObjectAWorkflowOfTheFactoryWhoseFirstStepWaitsOnItsRecipient()
        Dim strData As String = WriteData(Template("TPL_Release", "Check|2||USR_anna", "Publish|5"))
        Dim strAttach As String = WriteRequest("MMSAttachWorkflow", Named("WorkflowTemplate", "SPFWorkflow", "TPL_Release") & Named("Object", "MMSMachine", "MCH_1"))
        Dim strReport As String = WriteRequest("MMSGetWorkflowsReport", "")

        Dim strOutput As String = RunStart("-data", strData, strAttach, strReport)

        Assert.Equal("True", ReplyOf(strOutput, strAttach).SelectSingleNode("HasAction").InnerText)
        ' The report takes the workflows in progress of the request's factory (the workflow's MMSWorkflowFactoryUID).
        Dim objReport As XmlElement = ReplyOf(strOutput, strReport)
        Assert.Equal("(TPL_Release(Check,MCH_1,Publish))", Tree(objReport))
        Assert.Equal({"RS", "NS"}, {ValueOf(objReport, "Check", "ISPFObjectWorkflowStep/@SPFStepStatus"), ValueOf(objReport, "Publish", "ISPFObjectWorkflowStep/@SPFStepStatus")})
        Assert.StartsWith(SPF.SPFDate.CreateServer(Date.UtcNow.AddDays(2)).ToServerString().Substring(0, 10), ValueOf(objReport, "Check", "ISPFObjectWorkflowStep/@SPFStepDueDate"))
        Assert.Null(ValueOf(objReport, "Publish", "ISPFObjectWorkflowStep/@SPFStepDueDate"))
    End Sub

    <Fact>
    Public Sub AttachRunLaterToSeveralObjectsCompletesItsNotificationInTheRequestItSent()
        Dim strData As String = WriteData(Template("TPL_Release", "Check|2||USR_anna"), Obj("MMSMachine", "MCH_2", "PL_A"))
        Dim strAttach As String = WriteRequest("SPFAttachWorkflow", Named("WorkflowTemplate", "SPFWorkflow", "TPL_Release") &
            "<Objects><MMSMachine><IObject UID=""MCH_1""/></MMSMachine><MMSMachine><IObject UID=""MCH_2""/></MMSMachine></Objects><RunAsync>True</RunAsync>")

        Dim strOutput As String = RunStart("-data", strData, strAttach)

        Assert.Equal("False", ReplyOf(strOutput, strAttach).SelectSingleNode("HasAction").InnerText)
        Assert.Equal("False", ReplyOf(strOutput, strAttach, " (sent by the request)").SelectSingleNode("HasAction").InnerText)
        Dim objNotification As IObject = Assert.Single(Stored("SPFWorkflowNotification"))
        Assert.Equal({"2", "2", "Completed"}, {"SPFNotificationCount", "SPFNotificationDone", "SPFNotificationStatus"}.Select(Function(p) Text(objNotification, p)).ToArray())
        Assert.StartsWith("Attach workflow PL_A ", objNotification.Name)
        Assert.Equal({"MCH_1", "MCH_2"}, Stored("SPFWorkflow").Where(Function(w) w.UID <> "TPL_Release").Select(Function(w) w.GetEnd2Relationships().GetRels("SPFItemWorkflow").GetEnd1s()(0).UID).OrderBy(Function(u) u, StringComparer.Ordinal).ToArray())
    End Sub

    ''' <summary>In an MMS session (made by a ValidateUser action before it in the run), a user without a role in the factory has no steps there, as the step query's comment says.</summary>
    <Fact>
    Public Sub AUserWithoutARoleInTheFactoryHasNoStepsThereInAnMMSSession()
        Dim strData As String = WriteData(Template("TPL_Release", "Check|2||USR_anna"), Obj("SPFLoginUser", "USR_ben", "", "<ISPFLoginUser SPFLoginName=""ben""/><IMMSOrg MMSOrgID=""ORG1""/><IMMSUser/>"))
        Dim strSession As String = WriteRequest("ValidateUser", "<UserAction>MMSLockMMSUser</UserAction><UserName>ben</UserName>")
        Dim strAttach As String = WriteRequest("SPFAttachWorkflow", Named("WorkflowTemplate", "SPFWorkflow", "TPL_Release") & Named("Object", "MMSMachine", "MCH_1"))

        Dim strOutput As String = RunStart("-data", strData, strSession, strAttach)

        Assert.Equal("False", ReplyOf(strOutput, strAttach).SelectSingleNode("HasAction").InnerText)
    End Sub

#End Region

#Region "Steps"

    <Fact>
    Public Sub SigningOffTheLastWaitingStepRunsTheReleaseStepsAndEndsTheWorkflow()
        Dim strData As String = WriteData(Template("TPL_Release", "Check|2||USR_anna", "Routine||MMSReleaseRoutine", "Plan||MMSReleaseInspectionPlan"))
        Dim strAttach As String = WriteRequest("MMSAttachWorkflow", Named("WorkflowTemplate", "SPFWorkflow", "TPL_Release") & Named("Object", "MMSMachine", "MCH_1"))
        Dim strActive As String = WriteRequest("MMSAllActiveSteps", "")
        Dim objActive As XmlElement = ReplyOf(RunStart("-data", strData, strAttach, strActive), strActive)
        Dim strStepUID As String = objActive.SelectSingleNode("Container/SPFWorkflowStep/IObject[@Name='Check']/@UID").Value
        Dim strSignOff As String = WriteRequest("MMSWorkflowAPI", "<WorkflowAPI>SignOffStep</WorkflowAPI><StepUID>" & strStepUID & "</StepUID><Comments>Checked</Comments>")
        Dim strCompleted As String = WriteRequest("MMSGetWorkflowsReport", "<CompletedStartDate>2000/01/01-00:00:00:000</CompletedStartDate><CompletedEndDate>2999/01/01-00:00:00:000</CompletedEndDate>")

        Dim strOutput As String = RunStart(strSignOff, strActive, strCompleted)

        Assert.Empty(ReplyOf(strOutput, strActive).ChildNodes)
        ' A completed workflow ends: the report of workflows completed between the dates finds it.
        Dim objCompleted As XmlElement = ReplyOf(strOutput, strCompleted)
        Assert.Equal("(TPL_Release(Check,MCH_1,Plan,Routine))", Tree(objCompleted))
        Assert.Equal("WF-C", ValueOf(objCompleted, "TPL_Release", "ISPFObjectWorkflow/@SPFWorkflowStatus"))
        Assert.Equal({"CS", "CS", "CS"}, {"Check", "Routine", "Plan"}.Select(Function(s) ValueOf(objCompleted, s, "ISPFObjectWorkflowStep/@SPFStepStatus")).ToArray())
    End Sub

    <Fact>
    Public Sub ActiveStepsAreTheRunningWorkflowsStepsAtRSAndOverdueOnesThosePastTheirDueDate()
        Dim strWorkflow As String = "<ISPFObjectWorkflow SPFWorkflowStatus=""{0}""/>"
        Dim strStep As String = "<ISPFObjectWorkflowStep SPFStepStatus=""{0}"" SPFStepDueDate=""{1}""/>"
        Dim strData As String = WriteData(
            Obj("SPFWorkflow", "WF_Run", "PL_A", String.Format(strWorkflow, "WF")), Obj("SPFWorkflow", "WF_Done", "PL_A", String.Format(strWorkflow, "WF-C")),
            Obj("SPFWorkflowStep", "STP_Late", "PL_A", String.Format(strStep, "RS", "2024/03/05-08:00:00:000")),
            Obj("SPFWorkflowStep", "STP_InTime", "PL_A", String.Format(strStep, "RS", "2999/03/05-08:00:00:000")),
            Obj("SPFWorkflowStep", "STP_Next", "PL_A", String.Format(strStep, "NS", "2024/03/05-08:00:00:000")),
            Obj("SPFWorkflowStep", "STP_OfDone", "PL_A", String.Format(strStep, "RS", "2024/03/05-08:00:00:000")),
            Link("SPFWorkflowWorkflowStep", "WF_Run", "STP_Late"), Link("SPFWorkflowWorkflowStep", "WF_Run", "STP_InTime"),
            Link("SPFWorkflowWorkflowStep", "WF_Run", "STP_Next"), Link("SPFWorkflowWorkflowStep", "WF_Done", "STP_OfDone"),
            Link("SPFItemWorkflow", "MCH_1", "WF_Run"))
        Dim strActive As String = WriteRequest("MMSAllActiveSteps", "")
        Dim strOverdue As String = WriteRequest("MMSAllOverdueSteps", "")

        Dim strOutput As String = RunStart("-data", strData, strActive, strOverdue)

        Assert.Equal("(STP_InTime(WF_Run(MCH_1)),STP_Late(WF_Run(MCH_1)))", Tree(ReplyOf(strOutput, strActive)))
        Assert.Equal("(STP_Late(WF_Run(MCH_1)))", Tree(ReplyOf(strOutput, strOverdue)))
    End Sub

#End Region

#Region "Calibration"

    ''' <summary>The calibration scheduler with the task TSK_1 of MCH_1, due, its template TPL_Cal and its assignee anna.</summary>
    Private Shared Function CalibrationTask(ByVal ParamArray parrTemplate As String()) As String
        Return Obj("SPFScheduler", "CalibrationScheduler", "") &
            Obj("MMSMachineCalibrationTask", "TSK_1", "", "<ISPFSchedulerTask SPFSchTskStatus=""e1SchdReady"" SPFSchTskStartDate=""2024/03/05-08:00:00:000"" SPFSchTskInterval=""0"" SPFSchTskFrequency=""5""/>" &
                "<IMMSMachineCalibrationTask MMSCalibrationDayInterval=""2"" MMSCalibrationIntervalUnit=""W""/>") &
            Obj("SPFRecipientFormat", "RFR_W", "") & Template("TPL_Cal", parrTemplate) &
            Link("SPFInterfaceDefScheduler", "IMMSMachineCalibrationTask", "CalibrationScheduler") & Link("MachineCalibrationSchedulerTask", "MCH_1", "TSK_1") &
            Link("MMSMachineCalibrationWorkflowTemplate", "TSK_1", "TPL_Cal") & Link("MMSMachineCalibrationAssignee", "TSK_1", "USR_anna")
    End Function

    <Fact>
    Public Sub ACalibrationPollRecordsTheCalibrationAndGivesItTheWorkflowOfTheAssignee()
        Dim strData As String = WriteData(CalibrationTask("CalibrateMachine|3"))
        Dim strActive As String = WriteRequest("MMSAllActiveSteps", "")

        RunStart("-data", strData, "-poll", "CalibrationScheduler")
        Dim objActive As XmlElement = ReplyOf(RunStart(strActive), strActive)

        Dim objRecord As IObject = Assert.Single(Stored("MMSCalibrationRecord"))
        Assert.Equal("False", Text(objRecord, "MMSCalibrationRecordCompleted"))
        Assert.Equal("MCH_1", objRecord.GetEnd2Relationships().GetRels("MMSMachineCalibrationRecords").GetEnd1s()(0).UID)
        ' The copy of the template's step waits on the assignee (the recipient the task adds to WFSD_CalibrateMachine).
        Assert.Equal("(CalibrateMachine(TPL_Cal(" & objRecord.Name & "),USR_anna_W))", Tree(objActive))
        Dim colRecipients As List(Of IObject) = Stored("SPFWorkflowStepRecipient").Where(Function(r) r.Name = "USR_anna_W").ToList()
        Assert.NotEmpty(colRecipients)
        Assert.All(colRecipients, Sub(r) Assert.Equal("USR_anna", r.GetEnd1Relationships().GetRels("SPFRecipientUser").GetEnd2s()(0).UID))
    End Sub

    <Fact>
    Public Sub ASecondPollInALaterRunMakesNoRecordWhileTheFirstRecordsWorkflowRuns()
        Dim strData As String = WriteData(CalibrationTask("CalibrateMachine|3"))

        RunStart("-data", strData, "-poll", "CalibrationScheduler")
        Dim strOutput As String = RunStart("-poll", "CalibrationScheduler")

        ' The task was due again (its start moved on two weeks, still past) and ran, but the record of the first poll holds its running workflow.
        Assert.Equal("TSK_1", ReplyOf(strOutput, "poll").SelectSingleNode("Task/@UID").Value)
        Assert.Single(Stored("MMSCalibrationRecord"))
    End Sub

    <Fact>
    Public Sub AWorkflowReachingTheMachineCalibratedStepCompletesTheRecordAndMovesTheDatesOn()
        Dim strData As String = WriteData(CalibrationTask("Calibrated||MachineCalibratedProcess"),
            Obj("MMSCalibrationRecord", "REC_1", "PL_A", "<IMMSCalibrationRecord MMSCalibrationRecordCompleted=""False""/>"),
            Link("MMSMachineCalibrationRecords", "MCH_1", "REC_1"))
        Dim strAttach As String = WriteRequest("MMSAttachWorkflow", Named("WorkflowTemplate", "SPFWorkflow", "TPL_Cal") & Named("Object", "MMSCalibrationRecord", "REC_1"))

        RunStart("-data", strData, strAttach)

        Dim datNow As Date = Date.UtcNow
        Assert.Equal("True", Text(Stored("MMSCalibrationRecord").Single(), "MMSCalibrationRecordCompleted"))
        Dim objMachine As IObject = Stored("MMSMachine").Single()
        Assert.StartsWith(SPF.SPFDate.CreateServer(datNow).ToServerString().Substring(0, 10), Text(objMachine, "MMSMachineLastCalibration"))
        Assert.StartsWith(SPF.SPFDate.CreateServer(datNow.AddDays(14)).ToServerString().Substring(0, 10), Text(objMachine, "MMSMachineNextCalibration"))
        Assert.StartsWith(SPF.SPFDate.CreateServer(datNow.AddDays(14)).ToServerString().Substring(0, 10), Text(Stored("MMSMachineCalibrationTask").Single(), "SPFSchTskStartDate"))
    End Sub

#End Region

End Class
