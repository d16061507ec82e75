' Stand-in for the engineering-data server: the workflow service over the store.
' A template is an SPFWorkflow with ISPFWorkflowTemplate; its steps (SPFWorkflowWorkflowStep) run in
' order from SPFWorkflowFirstStep along SPFWorkflowStepSuccessStep; each step names its recipients
' (SPFWorkflowStepStepRecipient, whose recipient is a user, SPFRecipientUser, or a role,
' SPFRecipientRole), its duration in days (SPFStepDuration) and, where it has one, the process step
' class it runs (SPFStepProcessStep, the class's full name). Attaching a template to objects makes
' for each one a workflow (SPFWorkflowStatus WF, related to it by SPFItemWorkflow) with a copy of
' every step and its recipients, and makes the first step active. An active step has status RS and
' is due (SPFStepDueDate) its duration after it became active; one that names a process step runs
' it (the class made with the step and its arguments, then Execute) and is done. A step signed off
' or done has status CS and makes the next one active; after the last one the workflow is complete
' (WF-C) and ends (terminated, as the server ends completed workflows).
Imports SPF.Server.Components.Workflow.ProcessSteps
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Utilities

Namespace SPF.Server.Classes.Workflow

    Friend NotInheritable Class WorkflowEngine

        Friend Const StepActive As String = "RS"
        Friend Const StepNotReached As String = "NS"
        Friend Const StepDone As String = "CS"
        Friend Const WorkflowRunning As String = "WF"
        Friend Const WorkflowComplete As String = "WF-C"
        Friend Const WorkflowTerminated As String = "WF-T"

        Private Sub New()
        End Sub

#Region "Attach"

        ''' <summary>Makes a workflow from the template for each object and starts it; returns the first.</summary>
        Friend Shared Function Attach(ByVal pobjNotification As IObject, ByVal pcolObjects As IEnumerable(Of IObject), ByVal pobjTemplate As IObject) As ISPFObjectWorkflow
            Dim lobjTransaction As Transaction = SPFRequestContext.Instance.Transaction
            Dim lobjFirst As IObject = Nothing
            lobjTransaction.Begin()
            Try
                Dim lcolTemplateSteps As List(Of IObject) = OrderedSteps(pobjTemplate)
                Dim lintCount As Integer = 0
                For Each lobjItem As IObject In pcolObjects
                    Dim lobjWorkflow As IObject = NewWorkflow(pobjTemplate, lcolTemplateSteps, lobjItem)
                    If lobjFirst Is Nothing Then lobjFirst = lobjWorkflow
                    lintCount += 1
                Next
                If pobjNotification IsNot Nothing Then
                    pobjNotification.BeginUpdate()
                    pobjNotification.Properties.Item("SPFNotificationDone").SetValue(lintCount)
                    pobjNotification.Properties.Item("SPFNotificationStatus").SetValue("Completed")
                    pobjNotification.FinishUpdate()
                End If
                lobjTransaction.Commit()
            Catch
                If lobjTransaction.InTransaction Then lobjTransaction.Rollback()
                Throw
            End Try
            Return If(lobjFirst Is Nothing, Nothing, DirectCast(lobjFirst.ToInterface("ISPFObjectWorkflow"), ISPFObjectWorkflow))
        End Function

        ''' <summary>The steps of a template (or workflow) in their order: the first step, then each one's success step.</summary>
        Friend Shared Function OrderedSteps(ByVal pobjWorkflow As IObject) As List(Of IObject)
            Dim lcolSteps As New List(Of IObject)
            Dim lobjStep As IObject = FirstOf(pobjWorkflow.GetEnd1Relationships().GetRels("SPFWorkflowFirstStep").GetEnd2s())
            While lobjStep IsNot Nothing AndAlso Not lcolSteps.Any(Function(s) s.UID = lobjStep.UID)
                lcolSteps.Add(lobjStep)
                lobjStep = FirstOf(lobjStep.GetEnd1Relationships().GetRels("SPFWorkflowStepSuccessStep").GetEnd2s())
            End While
            Return lcolSteps
        End Function

        Private Shared Function FirstOf(ByVal pcolObjects As IObjectDictionary) As IObject
            Return If(pcolObjects.Count = 0, Nothing, pcolObjects(0))
        End Function

        ''' <summary>The workflow of the item: a copy of the template's steps and recipients, its first step made active.</summary>
        Private Shared Function NewWorkflow(ByVal pobjTemplate As IObject, ByVal pcolTemplateSteps As List(Of IObject), ByVal pobjItem As IObject) As IObject
            Dim lobjWorkflow As IObject = GeneralUtilities.InstantiateObject("SPFWorkflow", pobjTemplate.Name, pobjTemplate.Description, "", True)
            lobjWorkflow.Properties.Item("SPFWorkflowStatus").SetValue(WorkflowRunning)
            lobjWorkflow.GetClassDefinition().FinishCreate(lobjWorkflow)

            Dim lobjPrevious As IObject = Nothing
            For Each lobjTemplateStep As IObject In pcolTemplateSteps
                Dim lobjStep As IObject = GeneralUtilities.InstantiateObject("SPFWorkflowStep", lobjTemplateStep.Name, lobjTemplateStep.Description, "", True)
                For Each lstrProperty As String In {"SPFStepDuration", "SPFStepProcessStep"}
                    Dim lobjValue As IProperty = lobjTemplateStep.Properties.Item(lstrProperty, False)
                    If lobjValue IsNot Nothing AndAlso lobjValue.Value IsNot Nothing Then lobjStep.Properties.Item(lstrProperty).SetValue(lobjValue.Value)
                Next
                lobjStep.Properties.Item("SPFStepStatus").SetValue(StepNotReached)
                lobjStep.GetClassDefinition().FinishCreate(lobjStep)
                Relate("SPFWorkflowWorkflowStep", lobjWorkflow, lobjStep)
                If lobjPrevious Is Nothing Then Relate("SPFWorkflowFirstStep", lobjWorkflow, lobjStep) Else Relate("SPFWorkflowStepSuccessStep", lobjPrevious, lobjStep)
                For Each lobjRecipient As IObject In lobjTemplateStep.GetEnd1Relationships().GetRels("SPFWorkflowStepStepRecipient").GetEnd2s()
                    Dim lobjCopy As IObject = GeneralUtilities.InstantiateObject("SPFWorkflowStepRecipient", lobjRecipient.Name, "", "", True)
                    lobjCopy.GetClassDefinition().FinishCreate(lobjCopy)
                    Relate("SPFWorkflowStepStepRecipient", lobjStep, lobjCopy)
                    For Each lstrRelDef As String In {"SPFRecipientUser", "SPFRecipientRole"}
                        For Each lobjParticipant As IObject In lobjRecipient.GetEnd1Relationships().GetRels(lstrRelDef).GetEnd2s()
                            Relate(lstrRelDef, lobjCopy, lobjParticipant)
                        Next
                    Next
                Next
                lobjPrevious = lobjStep
            Next

            ' Attaching makes the object a workflow item: one that lacks the layer gains it, stored with it.
            If Not pobjItem.Interfaces.Contains("ISPFWorkflowItem") Then
                pobjItem.BeginUpdate()
                Dim lobjLayer As IInterface = pobjItem.Interfaces.Item("ISPFWorkflowItem", True)
                pobjItem.FinishUpdate()
            End If

            ' The workflow is updated while it is related to its item: the relationship's create may set its values.
            lobjWorkflow.BeginUpdate()
            Relate("SPFItemWorkflow", pobjItem, lobjWorkflow)
            lobjWorkflow.FinishUpdate()

            Dim lcolSteps As List(Of IObject) = OrderedSteps(lobjWorkflow)
            If lcolSteps.Count = 0 Then Finish(lobjWorkflow) Else Activate(lcolSteps(0))
            Return lobjWorkflow
        End Function

        Private Shared Sub Relate(ByVal pstrRelDefUID As String, ByVal pobjEnd1 As IObject, ByVal pobjEnd2 As IObject)
            Dim lobjRel As IObject = GeneralUtilities.InstantiateRelation(pstrRelDefUID, pobjEnd1, pobjEnd2, True)
            lobjRel.GetClassDefinition().FinishCreate(lobjRel)
        End Sub

#End Region

#Region "Steps"

        ''' <summary>Makes the step active, due its duration (days) from now; a step naming a process step runs it and is done.</summary>
        Private Shared Sub Activate(ByVal pobjStep As IObject)
            Dim lintDays As Integer = 0
            Integer.TryParse(TextOf(pobjStep, "SPFStepDuration"), lintDays)
            pobjStep.BeginUpdate()
            pobjStep.Properties.Item("SPFStepStatus").SetValue(StepActive)
            pobjStep.Properties.Item("SPFStepDueDate").SetValue(New DateTimeType(Date.UtcNow.AddDays(lintDays)))
            pobjStep.FinishUpdate()

            Dim lstrProcessStep As String = TextOf(pobjStep, "SPFStepProcessStep")
            If String.IsNullOrEmpty(lstrProcessStep) Then Return
            Dim lobjType As Type = AppDomain.CurrentDomain.GetAssemblies().Select(Function(a) a.GetType(lstrProcessStep, False)).FirstOrDefault(Function(t) t IsNot Nothing)
            If lobjType Is Nothing OrElse Not GetType(ProcessStepBase).IsAssignableFrom(lobjType) Then
                Throw New TypeLoadException("The process step class " & lstrProcessStep & " of workflow step " & pobjStep.Name & " is in no plug-in.")
            End If
            Dim lobjArgs As New ProcessStepArgs With {.StartingObj = pobjStep}
            DirectCast(Activator.CreateInstance(lobjType, pobjStep.ToInterface("ISPFObjectWorkflowStep"), lobjArgs), ProcessStepBase).Execute()
            Complete(pobjStep)
        End Sub

        ''' <summary>The step is done: the next one becomes active, or after the last one the workflow is complete.</summary>
        Friend Shared Sub Complete(ByVal pobjStep As IObject)
            pobjStep.BeginUpdate()
            pobjStep.Properties.Item("SPFStepStatus").SetValue(StepDone)
            pobjStep.FinishUpdate()
            Dim lobjNext As IObject = FirstOf(pobjStep.GetEnd1Relationships().GetRels("SPFWorkflowStepSuccessStep").GetEnd2s())
            If lobjNext IsNot Nothing Then
                Activate(lobjNext)
            Else
                Dim lobjWorkflow As IObject = WorkflowOf(pobjStep)
                If lobjWorkflow IsNot Nothing Then Finish(lobjWorkflow)
            End If
        End Sub

        ''' <summary>The workflow is complete and ends.</summary>
        Private Shared Sub Finish(ByVal pobjWorkflow As IObject)
            SetStatus(pobjWorkflow, WorkflowComplete)
            pobjWorkflow.Terminate()
        End Sub

        Friend Shared Sub SetStatus(ByVal pobjWorkflow As IObject, ByVal pstrStatus As String)
            pobjWorkflow.BeginUpdate()
            pobjWorkflow.Properties.Item("SPFWorkflowStatus").SetValue(pstrStatus)
            pobjWorkflow.FinishUpdate()
        End Sub

        Friend Shared Function WorkflowOf(ByVal pobjStep As IObject) As IObject
            Return FirstOf(pobjStep.GetEnd2Relationships().GetRels("SPFWorkflowWorkflowStep").GetEnd1s())
        End Function

        Friend Shared Function TextOf(ByVal pobjObject As IObject, ByVal pstrPropertyDefUID As String) As String
            Dim lobjProperty As IProperty = pobjObject.Properties.Item(pstrPropertyDefUID, False)
            Return If(lobjProperty Is Nothing OrElse lobjProperty.Value Is Nothing, String.Empty, lobjProperty.Value.ToString())
        End Function

        ''' <summary>The step waits on the user: a recipient of it is the user, or a role the user holds in the current configuration.</summary>
        Friend Shared Function IsRecipient(ByVal pobjStep As IObject, ByVal pobjUser As IObject) As Boolean
            Dim lobjUser As ISPFUser = TryCast(pobjUser.ToInterface("ISPFUser"), ISPFUser)
            Dim lcolRoles As IObjectDictionary = Nothing
            For Each lobjRecipient As IObject In pobjStep.GetEnd1Relationships().GetRels("SPFWorkflowStepStepRecipient").GetEnd2s()
                For Each lobjParticipant As IObject In lobjRecipient.GetEnd1Relationships().GetRels("SPFRecipientUser").GetEnd2s()
                    If lobjParticipant.UID = pobjUser.UID Then Return True
                Next
                For Each lobjRole As IObject In lobjRecipient.GetEnd1Relationships().GetRels("SPFRecipientRole").GetEnd2s()
                    If lobjUser Is Nothing Then Exit For
                    If lcolRoles Is Nothing Then lcolRoles = lobjUser.GetValidRolesForConfig(SPFRequestContext.Instance.QueryConfiguration.GetCurrentConfig())
                    If lcolRoles.OfType(Of IObject)().Any(Function(r) r.UID = lobjRole.UID) Then Return True
                Next
            Next
            Return False
        End Function

        ''' <summary>The steps at the status that wait on the user (see IsRecipient), in the request's query configuration.</summary>
        Friend Shared Function StepsOfUserAtStatus(ByVal pobjUser As IObject, ByVal pstrStepStatus As String) As StructuredObjectCollection
            Dim lcolSteps As New StructuredObjectCollection()
            Dim lobjQuery As New SPF.Server.QueryEngine.QueryRequest()
            lobjQuery.AddQueryProperty("ISPFObjectWorkflowStep", "SPFStepStatus", "=" & pstrStepStatus)
            For Each lobjStep As IObject In lobjQuery.RunByAdvancedQuery()
                If IsRecipient(lobjStep, pobjUser) Then lcolSteps.Add(lobjStep)
            Next
            Return lcolSteps
        End Function

#End Region

    End Class

    ''' <summary>The notification of an attach run later (asynchronously): how many objects it covers, how many are done, its status.</summary>
    Friend NotInheritable Class WorkflowNotifications

        Private Sub New()
        End Sub

        Friend Shared Function NotificationName(ByVal pstrConfigName As String) As String
            Return "Attach workflow " & pstrConfigName & " " & SPF.SPFDate.CreateServer(Date.UtcNow).ToServerString()
        End Function

        Friend Shared Function NotificationDescription(ByVal pstrConfigName As String) As String
            Return "Workflows attached to objects of " & pstrConfigName
        End Function

        ''' <summary>A new notification (SPFWorkflowNotification), pending, for the number of objects given.</summary>
        Friend Shared Function Create(ByVal pstrName As String, ByVal pstrDescription As String, ByVal plngCount As Long) As IObject
            Dim lobjNotification As IObject = GeneralUtilities.InstantiateObject("SPFWorkflowNotification", pstrName, pstrDescription, "", True)
            lobjNotification.Properties.Item("SPFNotificationCount").SetValue(plngCount)
            lobjNotification.Properties.Item("SPFNotificationStatus").SetValue("Pending")
            lobjNotification.GetClassDefinition().FinishCreate(lobjNotification)
            Return lobjNotification
        End Function

    End Class

End Namespace
