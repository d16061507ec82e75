Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Diagnostics
Imports SPF.Server.Context
Imports SPF.Server.QueryEngine
Imports SPF.Server.DataAccess
Imports SPF.Server.Utilities


Namespace Schema.Interface.Default
    ''' <summary>
    ''' Each run of this scheduled task handles expired login sessions through
    ''' MMSMachineStatusUtilities and then runs the base processing.
    ''' </summary>
    Public Class IMMSMachineStatusCheckingTaskDefault
        Inherits IMMSMachineStatusCheckingTaskBase

#Region "Constructor"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region

        ''' <summary>
        ''' Expired login sessions are processed on each run. Errors are only traced, so
        ''' MyBase.OnProcess still runs.
        ''' </summary>
        Public Overrides Sub OnProcess()

            Try
                ' This trace marks the start of every run, so a run that failed can still be found
                ' in the log.
                Tracing.Info(TracingTypes.ServerLogic, "IMMSMachineStatusCheckingTask processing...")


                Dim loMachineStatusUtilities As New MMSMachineStatusUtilities()
                ' ExpirationType.ExpiredScheduler is the expiration type passed to the utility for
                ' sessions handled by this scheduled run.
                loMachineStatusUtilities.ProcessExpiredLoginSessions(ExpirationType.ExpiredScheduler)

            Catch Ex As Exception
                ' The catch also covers failures in constructing the utilities object, not only in
                ' session processing.
                Tracing.Error(Diagnostics.TracingTypes.ServerLogic, Ex)
            End Try
            MyBase.OnProcess()
        End Sub

        ''' <summary>
        ''' Re-inserting is left entirely to the base class.
        ''' </summary>
        Public Overrides Sub OnReInserting()


            MyBase.OnReInserting()
        End Sub

    End Class
End Namespace
