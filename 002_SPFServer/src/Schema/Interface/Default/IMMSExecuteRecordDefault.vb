' Ends an execute utilization record once an update sets or changes the record's end time.
' OnUpdate stores the end time's display value in a protected field before the base update runs.
' OnUpdated reads it afterwards to decide whether to build an ExecuteRecord-type UtilizationRecord
' and call OnEndRecord.
Imports SPF.Diagnostics
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.DataAccess
Imports SPF.Server.QueryEngine
Imports SPF.Server.Context
Imports SPF.Server.Utilities

Namespace Schema.Interface.Default
    Public Class IMMSExecuteRecordDefault
        Inherits IMMSExecuteRecordBase


#Region "Constructor"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region
        ''' <summary>
        ''' Protected so subclasses share it. It is reset to empty at the start of every OnUpdate,
        ''' so a previous update's value never carries over.
        ''' </summary>
        Protected mstrEndTimeValue As String = String.Empty
        Public Overrides Sub OnUpdate(ByVal e As Model.UpdateEventArgs)
            mstrEndTimeValue = String.Empty
            If Me.Properties.Contains(MMSCommonUtilities.CMMSExecuteRecordEndTime) Then
                ' Only Updated or Set capture the value; other states leave the field empty, and
                ' OnUpdated then does nothing.
                Select Case Me.Properties(MMSCommonUtilities.CMMSExecuteRecordEndTime).CurrentValue.UpdateState
                    Case PropertyValueUpdateStates.Updated, PropertyValueUpdateStates.Set
                        mstrEndTimeValue = Me.Properties(MMSCommonUtilities.CMMSExecuteRecordEndTime).ToDisplayValue()
                End Select
            End If
            MyBase.OnUpdate(e)
        End Sub

        Public Overrides Sub OnUpdated(ByVal e As Model.SuppressibleEventArgs)
            If Me.Properties.Contains(MMSCommonUtilities.CMMSExecuteRecordEndTime) AndAlso Not String.IsNullOrEmpty(mstrEndTimeValue) Then
                Dim objUtilizationRecord As New UtilizationRecord(Me, UtilizationRecordType.ExecuteRecord)
                objUtilizationRecord.OnEndRecord()
            End If
            MyBase.OnUpdated(e)
        End Sub


    End Class
End Namespace
