Imports SPF.Diagnostics
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.DataAccess
Imports SPF.Server.QueryEngine
Imports SPF.Server.Context
Imports SPF.Server.Utilities


Namespace Schema.Interface.Default
    ''' <summary>
    ''' Each scheduled run loads MMS data first and then does the base task's processing, so a
    ''' failed load never stops the base step.
    ''' </summary>
    Public Class IMMSDataLoaderSchedulerTaskDefault
        Inherits IMMSDataLoaderSchedulerTaskBase


#Region "Constructor"
        ''' <summary>
        ''' The flag goes straight to the base constructor, and this class adds no setup of its own.
        ''' </summary>
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region

        Public Overrides Sub OnProcess()

            Try
                ' Errors from the load are only traced and swallowed, so MyBase.OnProcess below
                ' still runs even when loading fails.
                Dim loMMSDataLoadingUtilities As New MMSDataLoadingUtilities()
                ' A new utilities object is built on each run, and this class keeps no reference
                ' to it between runs.
                loMMSDataLoadingUtilities.MMSDataLoading()

            Catch Ex As Exception
                ' Errors from building the utilities object are caught here as well as errors from
                ' the load itself.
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
