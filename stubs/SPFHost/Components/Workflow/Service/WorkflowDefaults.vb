' Stand-in for the engineering-data server: the layers of workflows, their steps and the objects
' workflows are attached to; what they do is WorkflowEngine's.
Imports SPF.Server.Classes.Workflow
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Model.PropertyTypes

Namespace SPF.Server.Schema.Interface.Default

    ''' <summary>The ISPFWorkflow layer of a workflow (or template): its steps.</summary>
    Public Class ISPFWorkflowDefault
        Inherits InterfaceBase
        Implements ISPFWorkflow

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFWorkflow", pblnInstantiateRequiredItems)
        End Sub

        Public Function GetWorkflowSteps() As IObjectDictionary Implements ISPFWorkflow.GetWorkflowSteps
            Return GetEnd1Relationships().GetRels("SPFWorkflowWorkflowStep").GetEnd2s()
        End Function

        ''' <summary>The workflow with its steps, in their order, below it.</summary>
        Public Function GetWorkflowDetails() As StructuredObjectCollection Implements ISPFWorkflow.GetWorkflowDetails
            Dim lcolDetails As New StructuredObjectCollection()
            Dim lobjWorkflow As StructuredObject = lcolDetails.Add(Core.Head)
            For Each lobjStep As IObject In WorkflowEngine.OrderedSteps(Core.Head)
                lobjWorkflow.Children.Add(lobjStep)
            Next
            Return lcolDetails
        End Function
    End Class

    ''' <summary>The ISPFObjectWorkflow layer of a workflow: its state and the steps waiting on users.</summary>
    Public Class ISPFObjectWorkflowDefault
        Inherits InterfaceBase
        Implements ISPFObjectWorkflow

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFObjectWorkflow", pblnInstantiateRequiredItems)
        End Sub

        Private Function ActiveSteps() As IEnumerable(Of IObject)
            Return GetEnd1Relationships().GetRels("SPFWorkflowWorkflowStep").GetEnd2s().OfType(Of IObject)().Where(Function(s) WorkflowEngine.TextOf(s, "SPFStepStatus") = WorkflowEngine.StepActive)
        End Function

        ''' <summary>An active step of the workflow is among the steps waiting on the user.</summary>
        Public Function HasUserAnyActions(ByVal pobjUser As ISPFLoginUser) As Boolean Implements ISPFObjectWorkflow.HasUserAnyActions
            If pobjUser Is Nothing Then Return False
            Dim lcolMine As New HashSet(Of String)
            Dim lobjUser As ISPFLoginUserDefault = TryCast(pobjUser.ToInterface("ISPFLoginUser"), ISPFLoginUserDefault)
            If lobjUser Is Nothing Then Return False
            Dim lcolLevel As IEnumerable(Of StructuredObject) = lobjUser.GetWorkflowStepsAtStatus(WorkflowEngine.StepActive, True, False)
            While lcolLevel.Any()
                For Each lobjNode As StructuredObject In lcolLevel
                    If lobjNode.IObject IsNot Nothing Then lcolMine.Add(lobjNode.IObject.UID)
                Next
                lcolLevel = lcolLevel.SelectMany(Function(n) n.Children).ToList()
            End While
            Return ActiveSteps().Any(Function(s) lcolMine.Contains(s.UID))
        End Function

        ''' <summary>The active steps past their due date.</summary>
        Public Function GetOverDueSteps() As IObjectDictionary Implements ISPFObjectWorkflow.GetOverDueSteps
            Dim lcolSteps As New ObjectDictionary()
            For Each lobjStep As IObject In ActiveSteps()
                Dim lstrDue As String = WorkflowEngine.TextOf(lobjStep, "SPFStepDueDate")
                If lstrDue <> String.Empty AndAlso New DateTimeType(lstrDue).Date < Date.UtcNow Then lcolSteps.Add(lobjStep)
            Next
            Return lcolSteps
        End Function

        ''' <summary>Ends the workflow before its last step.</summary>
        Public Sub TerminateWorkflow(ByVal pstrComment As String) Implements ISPFObjectWorkflow.TerminateWorkflow
            WorkflowEngine.SetStatus(Core.Head, WorkflowEngine.WorkflowTerminated)
            Core.Head.Terminate()
        End Sub
    End Class

    ''' <summary>The ISPFObjectWorkflowStep layer of a workflow step.</summary>
    Public Class ISPFObjectWorkflowStepDefault
        Inherits InterfaceBase
        Implements ISPFObjectWorkflowStep

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFObjectWorkflowStep", pblnInstantiateRequiredItems)
        End Sub

        Public ReadOnly Property SPFStepStatus As String Implements ISPFObjectWorkflowStep.SPFStepStatus
            Get
                Return GetText("SPFStepStatus")
            End Get
        End Property

        Public Function GetWorkflow() As IObject Implements ISPFObjectWorkflowStep.GetWorkflow
            Return WorkflowEngine.WorkflowOf(Core.Head)
        End Function

        ''' <summary>Signs the active step off: it is done and the workflow moves on.</summary>
        Public Sub SignOff(ByVal pstrComments As String, ByVal pstrMessageToNextStep As String, ByVal pstrPassword As String, ByVal pblnSuppressNotification As Boolean) Implements ISPFObjectWorkflowStep.SignOff
            If SPFStepStatus <> WorkflowEngine.StepActive Then Throw New InvalidOperationException("The workflow step " & Name & " is not active.")
            WorkflowEngine.Complete(Core.Head)
        End Sub
    End Class

    ''' <summary>The ISPFWorkflowItem layer of an object workflows are attached to.</summary>
    Public Class ISPFWorkflowItemDefault
        Inherits InterfaceBase
        Implements ISPFWorkflowItem

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFWorkflowItem", pblnInstantiateRequiredItems)
        End Sub

        ''' <summary>The object's workflows still running.</summary>
        Public Function GetCurrentWorkflows() As IObjectDictionary Implements ISPFWorkflowItem.GetCurrentWorkflows
            Dim lcolWorkflows As New ObjectDictionary()
            For Each lobjWorkflow As IObject In GetEnd1Relationships().GetRels("SPFItemWorkflow").GetEnd2s()
                If WorkflowEngine.TextOf(lobjWorkflow, "SPFWorkflowStatus") = WorkflowEngine.WorkflowRunning Then lcolWorkflows.Add(lobjWorkflow)
            Next
            Return lcolWorkflows
        End Function
    End Class

End Namespace
