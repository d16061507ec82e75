' A scheduler task type. Its processing writes its name to the scheduler trace and then hands the
' actual work to the base OnProcess. Its update and updated hooks hand straight on to the base
' handlers.
Imports System.Linq
Imports SPF.Common.DataAccessLayer
Imports SPF.Diagnostics
Imports SPF.Server.Context
Imports SPF.Server.ModuleInitialization
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Utilities

Namespace Schema.Interface.Default
    Public Class IMMSVirtualFactoryRunningTaskDefault
        Inherits IMMSVirtualFactoryRunningTaskBase

#Region "IMMSVirtualFactoryRunningTask"

#Region "Constructors"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region

#Region "Overrides"

        '----------------------------------------------------------------------
        ' OnProcess
        '----------------------------------------------------------------------
        '<summary>
        'This method overrides the default process method
        '</summary>
        '----------------------------------------------------------------------
        Public Overrides Sub OnProcess()
            ' Both trace lines are written before the base processing starts, so the "Processed"
            ' line does not mean the base work has finished; nothing is traced after the base call
            ' returns.
            Tracing.Info(TracingTypes.Scheduler, "Processing task: " + Name)
            Tracing.Info(TracingTypes.Scheduler, "Processed task: " + Name)

            MyBase.OnProcess()
        End Sub

#End Region

#End Region

#Region "All Interface: Updated FactoryUID if needed"
        Public Overrides Sub OnUpdate(ByVal e As UpdateEventArgs)
            If Me.Properties.Contains("MMSTaskFactoryUID") Then
            End If

            MyBase.OnUpdate(e)
        End Sub

        Public Overrides Sub OnUpdated(ByVal e As SuppressibleEventArgs)
            If Me.Properties.Contains("MMSTaskFactoryUID") Then
            End If

            MyBase.OnUpdated(e)

        End Sub

#End Region


    End Class
End Namespace
