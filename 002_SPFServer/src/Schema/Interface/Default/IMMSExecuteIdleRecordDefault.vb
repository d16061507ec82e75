' Ends an execute-idle utilization record when the idle end time is set or changed in an update.
' OnUpdate stores the end time's display value in a shared field before calling the base.
' OnUpdated runs after it and creates and ends an ExecuteIdle record only when that field is
' non-empty.
Imports SPF.Diagnostics
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.DataAccess
Imports SPF.Server.QueryEngine
Imports SPF.Server.Context
Imports SPF.Server.Utilities

Namespace Schema.Interface.Default
    Public Class IMMSExecuteIdleRecordDefault
        Inherits IMMSExecuteIdleRecordBase


#Region "Constructor"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region

        ''' <summary>
        ''' Cleared at each OnUpdate. It stays empty when the end time's state is neither Updated
        ''' nor Set, or when its display value is empty.
        ''' </summary>
        Protected mstrEndTimeValue As String = String.Empty
        Public Overrides Sub OnUpdate(ByVal e As Model.UpdateEventArgs)
            mstrEndTimeValue = String.Empty
            If Me.Properties.Contains(MMSCommonUtilities.CMMSExecuteIdleEndTime) Then
                Select Case Me.Properties(MMSCommonUtilities.CMMSExecuteIdleEndTime).CurrentValue.UpdateState
                    Case PropertyValueUpdateStates.Updated, PropertyValueUpdateStates.Set
                        mstrEndTimeValue = Me.Properties(MMSCommonUtilities.CMMSExecuteIdleEndTime).ToDisplayValue()

                End Select
            End If
            MyBase.OnUpdate(e)
        End Sub

        Public Overrides Sub OnUpdated(ByVal e As Model.SuppressibleEventArgs)
            ' Both checks must pass, so an update that leaves the end time untouched skips the
            ' record.
            If Me.Properties.Contains(MMSCommonUtilities.CMMSExecuteIdleEndTime) AndAlso Not String.IsNullOrEmpty(mstrEndTimeValue) Then
                Dim objUtilizationRecord As New UtilizationRecord(Me, UtilizationRecordType.ExecuteIdle)
                objUtilizationRecord.OnEndRecord()
            End If
            MyBase.OnUpdated(e)
        End Sub


    End Class
End Namespace
