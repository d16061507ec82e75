' Closes a using record when its end time is set. OnUpdate notes whether MMSUsingEndTime was
' changed in this update, and OnUpdated, after the change is applied, uses that note to end the
' utilization record before running the base handler.
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Utilities

Namespace Schema.Interface.Default
    Public Class IMMSUsingRecordDefault
        Inherits IMMSUsingRecordBase

#Region "IMMSUsingRecord"

#Region "Members"
        Protected mstrEndTimeValue As String = String.Empty
#End Region

#Region "Constructors"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region

#Region "Overrides"

        Public Overrides Sub OnUpdate(ByVal e As UpdateEventArgs)
            ' Cleared on every update so that an end time noted during an earlier update never
            ' triggers a second end-record call.
            mstrEndTimeValue = String.Empty
            If Me.Properties.Contains("MMSUsingEndTime") Then
                Dim enumMMSUsingEndTimePropValueUpdateState As PropertyValueUpdateStates = Me.Properties("MMSUsingEndTime").CurrentValue.UpdateState
                ' Only a value inserted or changed in this update counts; an end time that is
                ' already stored and untouched leaves the field empty.
                If enumMMSUsingEndTimePropValueUpdateState = PropertyValueUpdateStates.Updated OrElse enumMMSUsingEndTimePropValueUpdateState = PropertyValueUpdateStates.Inserted Then
                    mstrEndTimeValue = Me.Properties("MMSUsingEndTime").ToDisplayValue
                End If
            End If

            MyBase.OnUpdate(e)
        End Sub

        Public Overrides Sub OnUpdated(ByVal e As SuppressibleEventArgs)
            If Me.Properties.Contains("MMSUsingEndTime") AndAlso Not String.IsNullOrEmpty(mstrEndTimeValue) Then
                Dim objUsingRecord As New UtilizationRecord(Me, UtilizationRecordType.UsingRecord)
                objUsingRecord.OnEndRecord()
            End If
            MyBase.OnUpdated(e)
        End Sub

#End Region

#End Region
    End Class
End Namespace
