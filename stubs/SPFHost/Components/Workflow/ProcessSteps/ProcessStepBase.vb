' Stand-in for the engineering-data server: a process step of a workflow. When a workflow reaches a
' step that names a process step class, the server creates the class with the step and runs Execute.
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Components.Workflow.ProcessSteps

    Public Class ProcessStepArgs
        ''' <summary>The step that runs the process step.</summary>
        Friend Property StartingObj As IObject
    End Class

    Public MustInherit Class ProcessStepBase
        Private ReadOnly mobjStep As ISPFObjectWorkflowStep
        Private ReadOnly mobjArgs As ProcessStepArgs

        Protected Sub New(ByVal pobjStep As ISPFObjectWorkflowStep, ByVal pobjProcessStepArgs As ProcessStepArgs)
            mobjStep = pobjStep
            mobjArgs = pobjProcessStepArgs
        End Sub

        Public ReadOnly Property [Step] As ISPFObjectWorkflowStep
            Get
                Return mobjStep
            End Get
        End Property

        ''' <summary>The step that runs the process step (the workflow's step that names the class).</summary>
        Public ReadOnly Property StartingObj As IObject
            Get
                Return If(mobjArgs Is Nothing, Nothing, mobjArgs.StartingObj)
            End Get
        End Property

        Public MustOverride Sub Execute()
    End Class

End Namespace
