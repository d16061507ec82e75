' Ends a login utilization record when an update sets or changes a login-kind record's end time,
' except for records whose source is "MMS Client". OnUpdate decides and stores the end time's
' display value before the base update. OnUpdated uses the stored value afterwards to create and
' end a LoginRecord-type UtilizationRecord.
Imports SPF.Diagnostics
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.DataAccess
Imports SPF.Server.QueryEngine
Imports SPF.Server.Context
Imports SPF.Server.Utilities

Namespace Schema.Interface.Default
    Public Class IMMSLoginKindRecordDefault
        Inherits IMMSLoginKindRecordBase


#Region "Constructor"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region
        ''' <summary>
        ''' Empty unless this update set or changed the end time and the source is not "MMS Client".
        ''' </summary>
        Private mstrEndTimeValue As String = String.Empty
        Public Overrides Sub OnUpdate(ByVal e As Model.UpdateEventArgs)
            mstrEndTimeValue = String.Empty

            If Me.Properties.Contains(MMSCommonUtilities.CMMSLoginKindRecordEndTime) Then
                Select Case Me.Properties(MMSCommonUtilities.CMMSLoginKindRecordEndTime).CurrentValue.UpdateState
                    Case PropertyValueUpdateStates.Updated, PropertyValueUpdateStates.Set
                        Dim strSource As String = String.Empty
                        ' A missing source property counts as an empty source, which is not "MMS
                        ' Client", so the end time is still captured.
                        If Me.Properties(MMSCommonUtilities.CMMSLoginKindRecordSource) IsNot Nothing Then
                            strSource = Me.Properties(MMSCommonUtilities.CMMSLoginKindRecordSource).ToDisplayValue()
                        End If
                        If strSource <> "MMS Client" Then
                            mstrEndTimeValue = Me.Properties(MMSCommonUtilities.CMMSLoginKindRecordEndTime).ToDisplayValue()
                        End If
                End Select
            End If

            MyBase.OnUpdate(e)
        End Sub

        Public Overrides Sub OnUpdated(ByVal e As Model.SuppressibleEventArgs)
            ' With the field empty, no record is created even though the end time property exists.
            If Me.Properties.Contains(MMSCommonUtilities.CMMSLoginKindRecordEndTime) AndAlso Not String.IsNullOrEmpty(mstrEndTimeValue) Then
                Dim objUtilizationRecord As New UtilizationRecord(Me, UtilizationRecordType.LoginRecord)
                objUtilizationRecord.OnEndRecord()
            End If
            MyBase.OnUpdated(e)
        End Sub


    End Class
End Namespace
