' Workflow process step for releasing an inspection plan, built on ProcessStepBase.
Imports SPF.Server.Components.Workflow.ProcessSteps
Imports SPF.Server.Context
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities
Imports SPF.Server.Components.Core.Serialization

Namespace Components.Workflow.ProcessSteps

    ''' <summary>
    ''' Process step for the release of an inspection plan.
    ''' </summary>
    Public Class MMSReleaseInspectionPlan
        Inherits ProcessStepBase


        ''' <summary>
        ''' Hands the workflow step and its process-step arguments straight to ProcessStepBase.
        ''' </summary>
        Public Sub New(ByVal pobjStep As ISPFObjectWorkflowStep, ByVal pobjProcessStepArgs As ProcessStepArgs)
            MyBase.new(pobjStep, pobjProcessStepArgs)
        End Sub

        Public Overrides Sub Execute()
        End Sub


    End Class
End Namespace
