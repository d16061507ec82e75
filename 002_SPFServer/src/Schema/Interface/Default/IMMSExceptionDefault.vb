' Ends a utilization record when an exception object's end time is set or changed. OnUpdate copies
' the end time's display value into a field before the base update runs. OnUpdated reads that
' field afterwards, so the two must run in that order for the same update. The record type depends
' on whether any execute-exception relationship points at this object.
Imports SPF.Diagnostics
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.DataAccess
Imports SPF.Server.QueryEngine
Imports SPF.Server.Context
Imports SPF.Server.Utilities

Namespace Schema.Interface.Default
    Public Class IMMSExceptionDefault
        Inherits IMMSExceptionBase

#Region "Constructor"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region

        ''' <summary>
        ''' Holds the end time captured in OnUpdate. It is reset to empty at the start of each
        ''' update, so an untouched end time never ends a record.
        ''' </summary>
        Private mstrEndTimeValue As String = String.Empty
        Public Overrides Sub OnUpdate(ByVal e As Model.UpdateEventArgs)
            mstrEndTimeValue = String.Empty
            If Me.Properties.Contains(MMSCommonUtilities.CMMSExceptionEndTime) Then
                ' Only the Updated and Set states capture a value; any other state leaves the
                ' field empty.
                Select Case Me.Properties(MMSCommonUtilities.CMMSExceptionEndTime).CurrentValue.UpdateState
                    Case PropertyValueUpdateStates.Updated, PropertyValueUpdateStates.Set
                        mstrEndTimeValue = Me.Properties(MMSCommonUtilities.CMMSExceptionEndTime).ToDisplayValue()
                End Select
            End If
            MyBase.OnUpdate(e)
        End Sub

        Public Overrides Sub OnUpdated(ByVal e As Model.SuppressibleEventArgs)
            If Me.Properties.Contains(MMSCommonUtilities.CMMSExceptionEndTime) AndAlso Not String.IsNullOrEmpty(mstrEndTimeValue) Then
                Dim objUtilizationRecord As UtilizationRecord
                ' For example, one or more end-2 relationships of the execute-exception definition
                ' give ExecuteException, and zero gives GeneralException.
                If IsExecuteException(Me) Then
                    objUtilizationRecord = New UtilizationRecord(Me, UtilizationRecordType.ExecuteException)
                    objUtilizationRecord.OnEndRecord()
                Else
                    objUtilizationRecord = New UtilizationRecord(Me, UtilizationRecordType.GeneralException)
                    objUtilizationRecord.OnEndRecord()
                End If
            End If
            MyBase.OnUpdated(e)
        End Sub

        Private Function IsExecuteException(ByVal pobjException As IObject) As Boolean
            Dim liExecuteCount = pobjException.GetEnd2Relationships().GetRels(MMSCommonUtilities.CMMSExecuteException).Count
            Return liExecuteCount > 0
        End Function

    End Class
End Namespace
