' Schedules and closes machine calibrations. When a scheduler task fires, OnProcessCalibtationTask
' finds the task's machine and stops if an uncompleted calibration record still has a running
' workflow. Otherwise it creates a new record in a transaction, and GetModifiedWorkflow copies the
' task's workflow template, putting the task's assignees on the calibrate step.
' GetWorkflowContainer then turns that copy into Container XML, which is instantiated and attached
' to the record. When the calibrate step finishes, OnMachineCalibrated marks the record completed
' and moves the task start date and the machine's last and next calibration dates. All steps share
' the request-wide SPFRequestContext.Instance, using its IgnoreConfiguration flag, its Transaction
' and its QueryRequest.
#Region "Imports"

Imports System.Xml
Imports System.Text
Imports System.Security.Cryptography
Imports SPF.Common.Configuration
Imports SPF.Common.PropertyModel.Enums
Imports SPF.Diagnostics
Imports SPF.Server.DataAccess
Imports SPF.Server.Context
Imports SPF.Server.Resources
Imports SPF.Server.Classes.Workflow
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model.PropertyTypes

#End Region

Namespace Utilities

Public Class CalibrationUtilities

#Region "Execute workflow asynchronously"

    ''' <summary>
    ''' Entry point for a calibration scheduler task. Each missing piece (machine, template,
    ''' assignee, container or reloaded record) is traced and ends the call. Only the record
    ''' creation runs in a transaction; the workflow attach that follows does not.
    ''' </summary>
    Public Sub OnProcessCalibtationTask(ByVal pobjTask As IObject)
        ' Set before any lookup, so every later relationship walk and query in this request runs
        ' with it on; it is not reset in this method.
        SPFRequestContext.Instance.IgnoreConfiguration = True

        'Only one machine for one task
        Dim lobjMachines As IObjectDictionary = pobjTask.GetEnd2Relationships().GetRels("MachineCalibrationSchedulerTask").GetEnd1s()
        ' A task with no related machine is traced and skipped. If several machines are related,
        ' only the first one, at index 0, is used.
        If lobjMachines.Count < 1 Then
            Tracing.Warning(TracingTypes.Scheduler, "Machine object is not found from calibration scheduler task.")
            Return
        End If

        Dim lobjMachine As IObject = lobjMachines(0)

        'If the machine already has uncompleted calibration record with a running workflow, than don't create 
        Dim lobjCalibrationRecs As IObjectDictionary = GetUncompletedCalibrationRecs(lobjMachine)
        ' An uncompleted record blocks a new one only if its workflow item has at least one
        ' current workflow. Uncompleted records with no current workflow do not block, so a new
        ' record is created next to them.
        If lobjCalibrationRecs.Count > 0 Then
            Dim lenumCalibrationRec As IObjectEnumerator = lobjCalibrationRecs.GetEnumerator()

            Do While lenumCalibrationRec.MoveNext()
                Dim lISPFWorkflowItem As ISPFWorkflowItem =
                                            CType(lenumCalibrationRec.Value.Interfaces("ISPFWorkflowItem"), ISPFWorkflowItem)

                If Not lISPFWorkflowItem Is Nothing AndAlso lISPFWorkflowItem.GetCurrentWorkflows.Count > 0 Then
                    Tracing.Info(TracingTypes.Scheduler,
                                 "Machine already has uncompleted calibration task, no new task will be created.")
                    Return
                End If
            Loop
        End If

        ' The same variable now holds the workflow templates related at end 2 of the task, not
        ' machines; only the first template is used.
        lobjMachines = pobjTask.GetEnd1Relationships().GetRels("MMSMachineCalibrationWorkflowTemplate").GetEnd2s()
        If lobjMachines.Count < 1 Then
            Tracing.Warning(TracingTypes.Scheduler,
                             "Workflow template is not found from calibration scheduler task for machine " &
                             lobjMachine.Name)
        Else
            Dim lobjWflowTemplate As IObject = lobjMachines(0)
            ' These assignees (users or roles) later become the recipients of the calibrate step
            ' in GetModifiedWorkflow. With none, no record is created.
            Dim lobjAssignee As IObjectDictionary = pobjTask.GetEnd1Relationships.GetRels("MMSMachineCalibrationAssignee").GetEnd2s()

            If lobjAssignee.Count < 1 Then
                Tracing.Warning(TracingTypes.Scheduler,
                                 "Assignee is not found from calibration scheduler task for machine " &
                                 lobjMachine.Name)
                Return
            End If

            Dim lstrMachineConfig As String = lobjMachine.Config
            Dim lCalibrationRecord As IObject = Nothing
            ' The UID is fixed before creation so the committed record can be read back by it
            ' after the transaction.
            Dim recUID As String = Guid.NewGuid.ToString()
            ' The container comes from the machine's config. If it is Nothing, no record is made,
            ' lCalibrationRecord stays Nothing and the check below ends the call.
            Dim lobjCalibContainer As ContainerDictionary = MMSCommonUtilities.GetCreateContainerForConfig(
                lstrMachineConfig, True)

            If Not lobjCalibContainer Is Nothing Then
                'Create a calibration record and attach it to workflow
                Tracing.Info(TracingTypes.Scheduler, "Creating Calibration Record for machine " & lobjMachine.Name)
                ' The record and its machine relation are created in one transaction, and
                ' FinishCreate must run on each object before Commit.
                SPFRequestContext.Instance.Transaction.Begin()
                Dim lstrFormatedDate As String = SPFDate.CreateServer(DateTime.Now).ToServerString()
                ' For a machine named M1 and a formatted date string D, the record name is
                ' "CalibrationRecord-M1-D".
                Dim lstrRecName As String = "CalibrationRecord" & "-" & lobjMachine.Name & "-" & lstrFormatedDate
                Dim lobjNewRec As IObject

                lobjNewRec = lobjCalibContainer.CreateObject(
                    "MMSCalibrationRecord", lstrRecName, "", "", recUID)
                ' The string "False" is what GetUncompletedCalibrationRecs matches with "=False",
                ' so the record counts as uncompleted until OnMachineCalibrated writes "True".
                lobjNewRec.Interfaces("IMMSCalibrationRecord").Properties("MMSCalibrationRecordCompleted").SetValue(
                    "False")
                lobjNewRec.GetClassDefinition.FinishCreate(lobjNewRec)

                Dim lobjRelMachineRecord As IObject = lobjCalibContainer.CreateRelation(
                    "MMSMachineCalibrationRecords", lobjMachine, lobjNewRec)
                lobjRelMachineRecord.GetClassDefinition().FinishCreate(lobjRelMachineRecord)

                SPFRequestContext.Instance.Transaction.Commit()
                Tracing.Info(TracingTypes.Scheduler, "Created Calibration Record for machine " & lobjMachine.Name)

                ' The record is read back by the UID assigned above after commit; a Nothing result
                ' stops the method at the next check.
                lCalibrationRecord = MMSCommonUtilities.GetObjectByUID(recUID, "MMSCalibrationRecord", "")
            End If

            If lCalibrationRecord Is Nothing Then
                Tracing.Warning(TracingTypes.Scheduler,
                                 "Calibration record is not available for machine " & lobjMachine.Name)
                Return
            End If

            Dim lISPFWorkflow As ISPFWorkflow = CType(lobjWflowTemplate.Interfaces("ISPFWorkflow"), ISPFWorkflow)
            Dim lobjWorkflows As StructuredObjectCollection = lISPFWorkflow.GetWorkflowDetails()
            ' Only the first workflow detail of the template is copied, and the assignees are
            ' passed in for the calibrate step.
            Dim lModifiedWflow As IObjectDictionary = GetModifiedWorkflow(lobjWorkflows(0).IObject, lobjAssignee)
            Tracing.Info(TracingTypes.Scheduler,
                         "Retrieved modified workflow with new assignees for task " & pobjTask.Name)

            Dim lobjWfTemplate As ISPFWorkflowTemplate = Nothing
            Dim lobjWflow As ObjectDictionary = Nothing
            Dim lobjContainer As XmlElement
            Dim lModWfTemplate As AttachWorkflowSupport
            ' The copied objects are written into one Container element, and ReplaceUIDs rewrites
            ' that XML before instantiation. lobjWflow and lobjWfTemplate go into the instantiate
            ' call as Nothing; the attach and rollback below use whatever they hold afterwards.
            lobjContainer = CType(GetWorkflowContainer(lModifiedWflow), XmlElement)
            MMSCommonUtilities.ReplaceUIDs(lobjContainer)
            MMSCommonUtilities.InstantiateWorkflowObjsAndRels(lobjContainer, lobjWflow, lobjWfTemplate)

            Tracing.Info(TracingTypes.Scheduler, "Attach calibration record to modified workflow template")
            lModWfTemplate = New AttachWorkflowSupport()
            ' The new record is the only item attached. The instantiated template and the original
            ' template object are both handed to the attach.
            lModWfTemplate.AttachWorkflow(Nothing, New List(Of IObject) From {lCalibrationRecord}, lobjWfTemplate,
                                          True, lobjWflowTemplate)

            ' The objects instantiated from the XML are rolled back only after the attach has used
            ' them, so this order must stay. Nothing is rolled back when lobjWflow was not filled.
            If Not lobjWflow Is Nothing Then
                Dim lenumWflowObj = lobjWflow.GetEnumerator

                Do While lenumWflowObj.MoveNext
                    lenumWflowObj.Value.RollBack()
                Loop
            End If

            Tracing.Info(TracingTypes.Scheduler,
                         "Sucessfully attached calibration record to workflow.")
        End If
    End Sub

    ''' <summary>
    ''' Builds a new XmlDocument and a root Container element with fixed CompSchema, Scope and
    ''' SoftwareVersion attributes. Each object is turned into a node by GetNode and deep-copied
    ''' into the document with ImportNode. The element is returned without being appended to its
    ''' document, and the caller casts it to XmlElement.
    ''' </summary>
    Private Function GetWorkflowContainer(pobjModifiedWorkflow As IObjectDictionary) As XmlNode
        Dim lxmlWorkflowTemplateDoc As New XmlDocument()
        Dim lxmlWorkflowTemplateNode As XmlElement = lxmlWorkflowTemplateDoc.CreateElement("Container")

        lxmlWorkflowTemplateNode.SetAttribute("CompSchema", "SPFComponent")
        lxmlWorkflowTemplateNode.SetAttribute("Scope", "Data")
        lxmlWorkflowTemplateNode.SetAttribute("SoftwareVersion", "04.00.00.01")

        'append objects to XML Document
        Dim lenumWflObjs As IObjectEnumerator = pobjModifiedWorkflow.GetEnumerator()
        Do While lenumWflObjs.MoveNext()
            Dim lnode As XmlNode = MMSCommonUtilities.GetNode(lenumWflObjs.Value, lxmlWorkflowTemplateDoc)
            'Replace returned nonresolved relationship
            If lenumWflObjs.Value.ClassDefinitionUID = "Rel" Then
                Dim lRel As IRel = CType(lenumWflObjs.Value.Interfaces("IRel"), IRel)
                ' Only the XML is changed: reassign-to-user and reassign-to-role relations are
                ' written out with the participant DefUID, while the in-memory relation objects
                ' keep their own DefUID. The node is expected to have an IRel child with a DefUID
                ' attribute.
                If lRel.DefUID = "SPFWorkflowReassignToUser" OrElse lRel.DefUID = "SPFWorkflowReassignToRole" Then
                    Dim lrelNode As XmlNode = lnode.SelectSingleNode("IRel")
                    lrelNode.Attributes.GetNamedItem("DefUID").Value = "SPFWorkflowReassignToParticipant"
                End If
            End If
            lxmlWorkflowTemplateNode.AppendChild(lxmlWorkflowTemplateDoc.ImportNode(lnode, True))
        Loop
        Return lxmlWorkflowTemplateNode
    End Function

    ''' <summary>
    ''' Adds at most one reassign relation of the workflow. It checks user first, then role, then
    ''' participant, and the first one found wins; nothing is added when none exists.
    ''' </summary>
    Private Sub GetSPFWorkflowReassignToParticipant(pobjAllObjects As IObjectDictionary, pobjWflow As IObject)
        If Not pobjWflow.GetEnd1Relationships.GetRel("SPFWorkflowReassignToUser", True) Is Nothing Then
            Dim lobjObject As IObject = pobjWflow.GetEnd1Relationships.GetRel("SPFWorkflowReassignToUser", True)
            Dim lobjRel As IRel = CType(lobjObject.Interfaces("IRel"), IRel)
            pobjAllObjects.Add(lobjObject)
        ElseIf Not pobjWflow.GetEnd1Relationships.GetRel("SPFWorkflowReassignToRole", True) Is Nothing Then
            Dim lobjObject As IObject = pobjWflow.GetEnd1Relationships.GetRel("SPFWorkflowReassignToRole", True)
            Dim lobjRel As IRel = CType(lobjObject.Interfaces("IRel"), IRel)
            pobjAllObjects.Add(lobjObject)
        ElseIf Not pobjWflow.GetEnd1Relationships.GetRel("SPFWorkflowReassignToParticipant", True) Is Nothing Then
            pobjAllObjects.Add(pobjWflow.GetEnd1Relationships.GetRel("SPFWorkflowReassignToParticipant", True))
        End If
    End Sub


    ''' <summary>
    '''     When the default calibration workflow template is modifed by the users to add custom steps, the new steps must be
    '''     retrieved and put into the workflow template that will be attached to the machine
    ''' </summary>
    ''' <param name="pobjWflow"></param>
    ''' <param name="pobjAssignees"></param>
    ''' <remarks></remarks>
    Public Function GetModifiedWorkflow(
        pobjWflow As IObject, pobjAssignees As IObjectDictionary) As IObjectDictionary
        'Make a copy of workflow template
        Dim lobjAllObjects As New ObjectDictionary()
        ' Builds a flat collection of the template workflow and all related objects and relations,
        ' which GetWorkflowContainer serializes. The order is: the workflow, its reassign
        ' relation, its first-step relation, then for each step its links, the step itself and its
        ' recipients.
        lobjAllObjects.Add(pobjWflow)
        GetSPFWorkflowReassignToParticipant(lobjAllObjects, pobjWflow) 'Get reassign assignnee will be reassigned automatically by generic code after flow is attached
        lobjAllObjects.Add(pobjWflow.GetEnd1Relationships.GetRel("SPFWorkflowFirstStep", True))

        'Get all workflow steps with end 1 relationship
        Dim lobjWflowSteps As IObjectDictionary = pobjWflow.GetEnd1Relationships.GetRels("SPFWorkflowWorkflowStep", True)
        Dim lenumWflowSteps As IObjectEnumerator = lobjWflowSteps.GetEnumerator()

        Do While lenumWflowSteps.MoveNext()
            lobjAllObjects.Add(lenumWflowSteps.Value)
            Dim lRel As IRel = CType(lenumWflowSteps.Value.Interfaces("IRel"), IRel)
            Dim lobjWFS As IObject = lRel.GetEnd2()

            'Get workflow step def
            Dim lobjStepDef As IRel = lobjWFS.GetEnd1Relationships.GetRel("SPFWorkflowStepStepDef", True)
            lobjAllObjects.Add(lobjStepDef)

            'Get workflow step failure/success step/status
            If Not lobjWFS.GetEnd1Relationships.GetRel("SPFWorkflowStepFailureStep", True) Is Nothing Then _
                lobjAllObjects.Add(lobjWFS.GetEnd1Relationships.GetRel("SPFWorkflowStepFailureStep", True))
            If Not lobjWFS.GetEnd1Relationships.GetRel("SPFWorkflowStepFailureStatus", True) Is Nothing Then _
                lobjAllObjects.Add(lobjWFS.GetEnd1Relationships.GetRel("SPFWorkflowStepFailureStatus", True))

            ' A step can have several success steps, so all those relations are added. Failure
            ' step, failure status, success status and checklist are single relations added only
            ' when present.
            lobjAllObjects.AddRange(lobjWFS.GetEnd1Relationships.GetRels("SPFWorkflowStepSuccessStep", True))

            If Not lobjWFS.GetEnd1Relationships.GetRel("SPFWorkflowStepSuccessStatus", True) Is Nothing Then _
                lobjAllObjects.Add(lobjWFS.GetEnd1Relationships.GetRel("SPFWorkflowStepSuccessStatus", True))

            'Get Checklist
            If Not lobjWFS.GetEnd1Relationships.GetRel(
                "SPFTemplateWorkflowStepWorkflowStepChkLst", True) Is Nothing Then _
                lobjAllObjects.Add(lobjWFS.GetEnd1Relationships.GetRel("SPFTemplateWorkflowStepWorkflowStepChkLst", True))

            'Add Workflow step to collection
            lobjAllObjects.Add(lobjWFS)

            '"Calibrate Machine" defined in initial workflow, WFSD_CalibrateMachine
            If lobjStepDef.GetEnd2.UID = "WFSD_CalibrateMachine" Then
                ' On the calibrate step (step def UID WFSD_CalibrateMachine), existing recipients
                ' are not copied; one new recipient is built for each assignee instead. With
                ' Nothing assignees the step gets no recipients in the copy.
                If Not pobjAssignees Is Nothing Then
                    'Add the new assignees to the "Calibrate Machine" workflow step
                    'WFSD_CalibrateMachine
                    Dim lobjRecipientRFR As IObject = Nothing
                    Dim lenumUsers As IObjectEnumerator = pobjAssignees.GetEnumerator()
                    Do While lenumUsers.MoveNext()
                        Dim lCurrAssigned As IObject = lenumUsers.Value
                        ' The recipient is named after the assignee plus "_W", so an assignee
                        ' named Tech1 gives "Tech1_W". ActionInBox is set to True and the format
                        ' to an empty string before FinishCreate.
                        Dim lobjRec As IObject = GeneralUtilities.InstantiateObject(
                            "SPFWorkflowStepRecipient", lCurrAssigned.Name & "_W", "", "", True)
                        lobjRec.Interfaces("ISPFWorkflowStepRecipient").Properties(
                            "SPFWFSRActionInBox").SetValue(True)
                        lobjRec.Interfaces("ISPFRecipient").Properties(
                            "SPFRecipientFormat").SetValue("")
                        lobjRec.GetClassDefinition.FinishCreate(lobjRec)
                        lobjAllObjects.Add(lobjRec)

                        Dim lrelRecipient As IObject = GeneralUtilities.InstantiateRelation(
                            "SPFWorkflowStepStepRecipient", lobjWFS, lobjRec, True)
                        lrelRecipient.GetClassDefinition.FinishCreate(lrelRecipient)
                        lobjAllObjects.Add(lrelRecipient)

                        'Add RFR
                        If lobjRecipientRFR Is Nothing Then _
                            lobjRecipientRFR =
                                SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain("RFR_W", "ADMIN")
                        Dim lrelRFR As IObject = GeneralUtilities.InstantiateRelation(
                            "SPFRecipientRFR", lobjRec, lobjRecipientRFR, True)
                        lrelRFR.GetClassDefinition.FinishCreate(lrelRFR)
                        lobjAllObjects.Add(lrelRFR)

                        ' Users get a SPFRecipientUser relation and roles a SPFRecipientRole
                        ' relation. An assignee with neither interface still gets a recipient, but
                        ' one linked only to RFR_W.
                        If lCurrAssigned.Interfaces.Contains("ISPFUser") Then
                            Dim lrelUserRec As IObject =
                                    GeneralUtilities.InstantiateRelation(
                                        "SPFRecipientUser", lobjRec, lCurrAssigned, True)
                            lrelUserRec.GetClassDefinition.FinishCreate(lrelUserRec)
                            lobjAllObjects.Add(lrelUserRec)
                        ElseIf lCurrAssigned.Interfaces.Contains("ISPFRole") Then
                            Dim lrelRoleRec As IObject =
                                    GeneralUtilities.InstantiateRelation(
                                        "SPFRecipientRole", lobjRec, lCurrAssigned, True)
                            lrelRoleRec.GetClassDefinition.FinishCreate(lrelRoleRec)
                            lobjAllObjects.Add(lrelRoleRec)
                        End If
                        Tracing.Info(TracingTypes.Scheduler,
                                     "created recipient for participant: " & lCurrAssigned.Name)
                    Loop
                End If
            Else
                'Get existing receipients
                Dim lobjReceips As IObjectDictionary =
                        lobjWFS.GetEnd1Relationships.GetRels("SPFWorkflowStepStepRecipient", True)
                ' On every other step, each existing recipient relation is copied together with
                ' the objects linked to it.
                Dim lenumReceips As IObjectEnumerator = lobjReceips.GetEnumerator()

                'Get the existing Receipients from the workflow step plus other objects connected to recipients
                Do While lenumReceips.MoveNext()
                    AddReceipient(lobjAllObjects, lenumReceips.Value)
                Loop
            End If
        Loop

        Return lobjAllObjects
    End Function

    ''' <summary>
    '''     Get all workflow step recipient related objects and add them to the object collection
    ''' </summary>
    ''' <param name="pobjAllObjects"></param>
    ''' <param name="pobjReceipRel"></param>
    ''' <remarks></remarks>
    Private Sub AddReceipient(pobjAllObjects As IObjectDictionary, pobjReceipRel As IObject)
        ' Adds the recipient relation, the recipient at its end 2 and its SPFRecipientRFR
        ' relation. It then adds a participant relation if there is one; otherwise it adds the
        ' user relation, or failing that the role relation. This matches the links made for new
        ' recipients in GetModifiedWorkflow.
        pobjAllObjects.Add(pobjReceipRel)
        Dim lRel As IRel = CType(pobjReceipRel.Interfaces("IRel"), IRel)
        Dim lobjRecip As IObject = lRel.GetEnd2()
        pobjAllObjects.Add(lobjRecip)

        pobjAllObjects.Add(lobjRecip.GetEnd1Relationships.GetRel("SPFRecipientRFR", True))
        If Not lobjRecip.GetEnd1Relationships.GetRel("SPFRecipientParticipant", True) Is Nothing Then
            pobjAllObjects.Add(lobjRecip.GetEnd1Relationships.GetRel("SPFRecipientParticipant", True))
        Else
            If Not lobjRecip.GetEnd1Relationships.GetRel("SPFRecipientUser", True) Is Nothing Then
                pobjAllObjects.Add(lobjRecip.GetEnd1Relationships.GetRel("SPFRecipientUser", True))
            ElseIf Not lobjRecip.GetEnd1Relationships.GetRel("SPFRecipientRole", True) Is Nothing Then
                pobjAllObjects.Add(lobjRecip.GetEnd1Relationships.GetRel("SPFRecipientRole", True))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Remove all uncompleted workflows and calibration records in the rare scenario
    ''' In theory, one machine should just have one uncomplete workflow/calibration record
    ''' </summary>
    ''' <param name="pobjMachine"></param>
    ''' <remarks></remarks>
    Public Sub RemoveUncompletedWFAndRecs(pobjMachine As IObject)
        ' Each uncompleted record of the machine has all its current workflows terminated, then
        ' the record itself is deleted. Records without the workflow-item interface are still
        ' deleted.
        Tracing.Info(TracingTypes.Scheduler, "Removing uncompleted workflows and calibration records for machine: " & pobjMachine.Name)
        Dim lobjCalibRecs As IObjectDictionary = GetUncompletedCalibrationRecs(pobjMachine)
        Dim lenumCalibRecs As IObjectEnumerator = lobjCalibRecs.GetEnumerator()

        Do While lenumCalibRecs.MoveNext
            Dim lISPFWorkflowItem As ISPFWorkflowItem = CType(lenumCalibRecs.Value.Interfaces("ISPFWorkflowItem"), ISPFWorkflowItem)
            If Not lISPFWorkflowItem Is Nothing Then
                Dim lenumWflow As IObjectEnumerator = lISPFWorkflowItem.GetCurrentWorkflows().GetEnumerator

                Do While lenumWflow.MoveNext
                    Dim lobjWflow As IObject = lenumWflow.Value
                    Dim lISPFObjectWorkflow As ISPFObjectWorkflow = CType(lobjWflow.ToInterface("ISPFObjectWorkflow"), ISPFObjectWorkflow)
                    If Not lISPFObjectWorkflow Is Nothing Then
                        ' The termination comment is read from resources once for each workflow
                        ' and passed to TerminateWorkflow.
                        Dim lstrComment As String = SPFResources.GetString(4135L)
                        lISPFObjectWorkflow.TerminateWorkflow(lstrComment)
                    End If
                Loop
            End If

            'Remove calibration record
            lenumCalibRecs.Value.BeginUpdate()
            ' The delete runs between BeginUpdate and FinishUpdate, the same pattern used for
            ' other updates in this class.
            lenumCalibRecs.Value.Delete()
            lenumCalibRecs.Value.FinishUpdate()
        Loop

        Tracing.Info(TracingTypes.Scheduler, "Removed uncompleted workflows and calibration records for machine: " & pobjMachine.Name)
    End Sub

#End Region

#Region "Execute workflow on steps"
    ''' <summary>
    ''' Called on "Calibrate Machine" step of calibration workflow template completed
    ''' </summary>
    ''' <param name="pobjStartingObject">WFSD_CalibrateMachine workflow step</param>
    ''' <remarks></remarks>
    Public Sub OnMachineCalibrated(pobjStartingObject As IObject)
        ' Runs when the calibrate step completes. It walks from the step to its workflow, and from
        ' the workflow's SPFItemWorkflow relation to the record at end 1. Each missing link is
        ' traced and ends the call before anything is changed.
        Dim lobjWflowStep As ISPFObjectWorkflowStep = CType(pobjStartingObject.ToInterface("ISPFObjectWorkflowStep"), ISPFObjectWorkflowStep)
        If lobjWflowStep Is Nothing Then
            Tracing.Warning(TracingTypes.Scheduler, "Failed to retrieve workflow step in OnMachineCalibrated.")
            Return
        End If

        Dim lobjWflow As ISPFWorkflow = CType(lobjWflowStep.GetWorkflow().ToInterface("ISPFWorkflow"), ISPFWorkflow)
        If lobjWflow Is Nothing Then
            Tracing.Warning(TracingTypes.Scheduler, "Failed to retrieve workflow object in OnMachineCalibrated.")
            Return
        End If

        Dim lobjItemRel = lobjWflow.GetEnd2Relationships.GetRel("SPFItemWorkflow")
        Dim lobjCalibrationRecord As IObject = Nothing
        If Not lobjItemRel Is Nothing Then lobjCalibrationRecord = lobjItemRel.GetEnd1()
        If lobjCalibrationRecord Is Nothing Then
            Tracing.Warning(TracingTypes.Scheduler, "Failed to retrieve calibration record in OnMachineCalibrated.")
            Return
        End If

        ' Once "True" is stored, GetUncompletedCalibrationRecs no longer returns this record, so
        ' the next scheduler run may create a new one.
        lobjCalibrationRecord.BeginUpdate()
        lobjCalibrationRecord.Interfaces("IMMSCalibrationRecord").Properties("MMSCalibrationRecordCompleted").SetValue("True")
        lobjCalibrationRecord.FinishUpdate()
        Tracing.Info(TracingTypes.Scheduler, "Calibration record completed: " & lobjCalibrationRecord.Name)

        'Get next cal task expt date
        SPFRequestContext.Instance.IgnoreConfiguration = True
        ' The machine is found through the MMSMachineCalibrationRecords relation made in
        ' OnProcessCalibtationTask, and the first end-1 object is used.
        Dim lobjMachines As IObjectDictionary = lobjCalibrationRecord.GetEnd2Relationships().GetRels("MMSMachineCalibrationRecords").GetEnd1s()
        If lobjMachines.Count < 1 Then
            Tracing.Warning(TracingTypes.Scheduler, "Failed to retrieve machine object for calibration record: " & lobjCalibrationRecord.Name)
            Return
        End If
        Dim lobjMachine As IObject = lobjMachines(0)

        Dim lobjCalibTasks As IObjectDictionary = lobjMachine.GetEnd1Relationships().GetRels("MachineCalibrationSchedulerTask").GetEnd2s()
        If lobjCalibTasks.Count < 1 Then
            Tracing.Warning(TracingTypes.Scheduler, "Failed to retrieve scheduler task in OnMachineCalibrated.")
            Return
        End If

        Dim lobjCalibTask As IMMSMachineCalibrationTask = CType(lobjCalibTasks(0).Interfaces("IMMSMachineCalibrationTask"), IMMSMachineCalibrationTask)
        If lobjCalibTask Is Nothing Then
            Tracing.Warning(TracingTypes.Scheduler, "Failed to retrieve IMMSMachineCalibrationTask.")
            Return
        End If

        ' The next date uses MMSCalibrationDayInterval scaled by its unit only when
        ' SPFSchTskInterval is 0; otherwise SPFSchTskInterval is added as milliseconds. Units are
        ' matched case-insensitively. For example, day interval 3 with unit "w" gives now plus 21
        ' days, and unit "Month" gives now plus 3 months.
        Dim lNewCalcExpDate As DateTimeType = Nothing
        'A check is added that when in the schedule screen, if users set the "User Interval" and "Unit" of the "Deferred Action Date" tab
        'to 0, it will disable the value in SPFSchTskInterval
        If lobjCalibTask.SPFSchTskInterval = 0 AndAlso lobjCalibTask.MMSCalibrationDayInterval > 0 Then
            'Use MMSCalibrationDayInterval
            Dim lstrUnit As String = lobjCalibTask.MMSCalibrationIntervalUnit
            ' A missing or empty unit falls back to "d", and any unit not matched below is also
            ' treated as days.
            If String.IsNullOrEmpty(lstrUnit) Then lstrUnit = "d"

            If lstrUnit.ToUpper() = "W" OrElse lstrUnit.ToUpper() = "WEEK" Then
                lNewCalcExpDate = New DateTimeType(DateTime.UtcNow.AddDays(lobjCalibTask.MMSCalibrationDayInterval * 7))
            ElseIf lstrUnit.ToUpper() = "M" OrElse lstrUnit.ToUpper() = "MONTH" Then
                lNewCalcExpDate = New DateTimeType(DateTime.UtcNow.AddMonths(lobjCalibTask.MMSCalibrationDayInterval))
            ElseIf lstrUnit.ToUpper() = "Y" OrElse lstrUnit.ToUpper() = "YEAR" Then
                lNewCalcExpDate = New DateTimeType(DateTime.UtcNow.AddYears(lobjCalibTask.MMSCalibrationDayInterval))
            Else
                lNewCalcExpDate = New DateTimeType(DateTime.UtcNow.AddDays(lobjCalibTask.MMSCalibrationDayInterval))
            End If
        Else
            ' Here the scheduler interval is taken as milliseconds, so 86400000 moves the start
            ' date one day past now (UTC).
            lNewCalcExpDate = New DateTimeType(DateTime.UtcNow.AddMilliseconds(lobjCalibTask.SPFSchTskInterval))
        End If

        ' The task's start date becomes the newly computed date, so the scheduler fires it again
        ' from there.
        lobjCalibTask.BeginUpdate(False)
        lobjCalibTask.SPFSchTskStartDate = lNewCalcExpDate
        lobjCalibTask.FinishUpdate()

        Tracing.Info(TracingTypes.Scheduler, "Updated SPFSchTskStartDate for calibration task: '" & lobjCalibTask.Name & "'")

        'Update the last and next calibration properties of the Machine
        Dim lFormatedLastCalDate As String = SPFDate.CreateServer(DateTime.UtcNow).ToServerString()
        ' The last-calibration value is the current UTC time, and the next-calibration value is
        ' the date part of the new start date.
        Dim lFormatedIntervalExpirationDate As String = SPFDate.CreateServer(lNewCalcExpDate.Date).ToServerString()

        lobjMachine.BeginUpdate(False)
        lobjMachine.Interfaces("IMMSMachine").Properties("MMSMachineLastCalibration").SetValue(lFormatedLastCalDate)
        ' A frequency above 1, or -1, counts as repeating and gets the next date. Any other
        ' frequency, such as 1 or 0, clears the next date with a formatted empty date.
        If lobjCalibTask.SPFSchTskFrequency > 1 Or lobjCalibTask.SPFSchTskFrequency = -1 Then
            lobjMachine.Interfaces("IMMSMachine").Properties("MMSMachineNextCalibration").SetValue(lFormatedIntervalExpirationDate)
        Else
            'Clear out the ext date if there is no repeat
            lobjMachine.Interfaces("IMMSMachine").Properties("MMSMachineNextCalibration").SetValue(SPFDate.CreateServer("").ToServerString())
        End If
        lobjMachine.FinishUpdate()
    End Sub
#End Region

#Region "OnReplaceCalibrationRecordsProc"
    ''' <summary>
    ''' Deletes only the first calibration scheduler task linked to the machine; a machine with no
    ''' such task is only traced.
    ''' </summary>
    Public Sub RemoveMachineCalibrationTask(pobjMachine As IObject, pobjCurrentFactory As IObject, pobjNewFactory As IObject)
        'Factory changed
        Dim lobjTasks As IObjectDictionary = pobjMachine.GetEnd1Relationships().GetRels("MachineCalibrationSchedulerTask").GetEnd2s()
        If lobjTasks.Count < 1 Then
            Tracing.Info(TracingTypes.Scheduler, "No calibration scheduler task for machine: " & pobjMachine.Name)
            Return
        End If
        'Remove calibration scheduler task
        Dim lobjTasks0 As IObject = lobjTasks(0)
        Tracing.Info(TracingTypes.Scheduler, "Deleting calibration scheduler task for machine: " & pobjMachine.Name)
        lobjTasks0.BeginUpdate()
        lobjTasks0.Delete()
        lobjTasks0.FinishUpdate()
    End Sub

    ''' <summary>
    ''' Adds three criteria to the request-wide QueryRequest: object def MMSCalibrationRecord,
    ''' Completed "=False", and a MMSMachineCalibrationRecords relation whose end 1 UID equals the
    ''' machine UID (for example "IObject~UID~=~" followed by the UID). It then runs the query at
    ''' once, so nothing else should add criteria between these calls. No match gives an empty
    ''' collection, which callers treat as "nothing uncompleted".
    ''' </summary>
    Private Function GetUncompletedCalibrationRecs(pobjMachine As IObject) As IObjectDictionary
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSCalibrationRecord")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSCalibrationRecord", "MMSCalibrationRecordCompleted", "=False")
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSMachineCalibrationRecords", ExpandRelationDirection.End1, "IObject~UID~=~" & pobjMachine.UID)
        Return SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
    End Function
#End Region

End Class

End Namespace
