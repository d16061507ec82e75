' Holds the utilization records kept under one cache key, tagged with the session ID they were
' recorded under. The list is created on first access. AddRecord drops an existing record of the
' same type before adding, so adding only through it keeps one record per type. Both remove
' methods delete only the first match.
Imports System.Runtime.Caching
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities
Namespace Utilities
Public Class RecordContainer

    Private mstrSPFSessionID As String
    Public Sub New(pstrSessionID As String)
        mstrSPFSessionID = pstrSessionID
    End Sub

    Private mobjRecords As List(Of UtilizationRecord) = Nothing
    ''' <summary>
    ''' This should be the session ID from the record.  Not necessarily an ID for a live SPF session.
    ''' </summary>
    Public ReadOnly Property SPFSessionID As String
        Get
            Return mstrSPFSessionID
        End Get
    End Property
    Public ReadOnly Property Records As List(Of UtilizationRecord)
        Get
            ' Reading Records therefore never returns Nothing, while the remove methods check the
            ' field directly and create no list.
            If mobjRecords Is Nothing Then
                mobjRecords = New List(Of UtilizationRecord)
            End If
            Return mobjRecords
        End Get
    End Property
    Public Sub AddRecord(ByVal peRecordType As UtilizationRecordType, ByVal pobjRecord As IObject)
        'We don't want to have two Execute Records
        'This makes sure we get only one.
        RemoveRecordType(peRecordType)
        Records.Add(New UtilizationRecord(pobjRecord, peRecordType))
    End Sub
    Public Sub RemoveRecord(ByVal pobjRecord As IObject)
        If mobjRecords IsNot Nothing AndAlso mobjRecords.Count > 0 Then
            ' Exit For after Remove is required, because continuing a For Each over a changed List
            ' throws InvalidOperationException.
            For Each objRecord In mobjRecords
                If objRecord.Record.UID = pobjRecord.UID Then
                    mobjRecords.Remove(objRecord)
                    Exit For
                End If
            Next
        End If
    End Sub
    Public Sub RemoveRecordType(ByVal peRecordType As UtilizationRecordType)
        If mobjRecords IsNot Nothing AndAlso mobjRecords.Count > 0 Then
            For Each objRecord In mobjRecords
                If objRecord.RecordType = peRecordType Then
                    mobjRecords.Remove(objRecord)
                    Exit For
                End If
            Next
        End If
    End Sub
End Class
End Namespace
