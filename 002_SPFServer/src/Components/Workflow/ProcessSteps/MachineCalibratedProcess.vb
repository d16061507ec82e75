' Workflow process step that, when executed, hands the workflow's starting object to
' CalibrationUtilities.OnMachineCalibrated. The constructor only forwards the step and its
' arguments to ProcessStepBase.
Imports SPF.Server.Components.Workflow.ProcessSteps
Imports SPF.Server.Context
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities

Namespace Components.Workflow.ProcessSteps

    ''' <summary>
    ''' Handles the starting object once its machine has been calibrated.
    ''' </summary>
    Public Class MachineCalibratedProcess
        Inherits ProcessStepBase


        Public Sub New(ByVal pobjStep As ISPFObjectWorkflowStep, ByVal pobjProcessStepArgs As ProcessStepArgs)
            MyBase.new(pobjStep, pobjProcessStepArgs)
        End Sub

        Public Overrides Sub Execute()
            Dim pputility As New CalibrationUtilities
            ' StartingObj comes from ProcessStepBase and is passed on unchanged.
            pputility.OnMachineCalibrated(Me.StartingObj)
        End Sub


    End Class
End Namespace
