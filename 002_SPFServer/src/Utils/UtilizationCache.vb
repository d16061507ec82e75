Imports System.Runtime.Caching
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities
Imports SPF.Server.Context
Namespace Utilities
Public Class UtilizationCache

    Private Shared mobjSyncLock As New Object
    Private Shared mobjUtilizationCache As MMSExpirationCache = Nothing
    ''' <summary>
    ''' Created on first read, with every entry added through it given an eight-hour expiration.
    ''' </summary>
    Public Shared ReadOnly Property Cache As MMSExpirationCache
        Get
            If mobjUtilizationCache Is Nothing Then
                SyncLock mobjSyncLock
                    If mobjUtilizationCache Is Nothing Then
                        Dim objCache As New MMSExpirationCache
                        objCache.ExpirationTimeSpan = New TimeSpan(8, 0, 0)
                        mobjUtilizationCache = objCache
                    End If
                End SyncLock
            End If
            Return mobjUtilizationCache
        End Get
    End Property

    ''' <summary>
    ''' Returns the latest login record. Machine record will be preferred to the material record.
    ''' </summary>
    Public Shared Function GetLoginRecordForMachine(ByVal pstrMachineUID As String) As IObject
        ' The key may be a machine, user or job UID. Each stored value must be a RecordContainer,
        ' or the CType throws.
        Dim objItem As Object = Cache.GetCacheData(pstrMachineUID)
        If objItem IsNot Nothing Then
            Dim objContainer As RecordContainer = CType(objItem, RecordContainer)
            ' Two passes so that a MachineLoginRecord anywhere in the list wins over a LoginRecord
            ' listed before it. LoginRecord is only the fallback.
            For Each objRecord In objContainer.Records
                If objRecord.RecordType = UtilizationRecordType.MachineLoginRecord Then
                    ' The object is reloaded by UID rather than the cached IObject being returned.
                    Return MMSCommonUtilities.GetObjectByUID(objRecord.Record.UID, objRecord.Record.ClassDefinitionUID, "")
                End If
            Next
            For Each objRecord In objContainer.Records
                If objRecord.RecordType = UtilizationRecordType.LoginRecord Then
                    Return MMSCommonUtilities.GetObjectByUID(objRecord.Record.UID, objRecord.Record.ClassDefinitionUID, "")
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the latest login record. User record will be preferred to the material record.
    ''' </summary>
    Public Shared Function GetLoginRecordForUser(ByVal pstrUserUID As String) As IObject
        Dim objItem As Object = Cache.GetCacheData(pstrUserUID)
        If objItem IsNot Nothing Then
            Dim objContainer As RecordContainer = CType(objItem, RecordContainer)
            ' Same two-pass order as for machines: UserLoginRecord first, LoginRecord only when no
            ' user record exists.
            For Each objRecord In objContainer.Records
                If objRecord.RecordType = UtilizationRecordType.UserLoginRecord Then
                    Return MMSCommonUtilities.GetObjectByUID(objRecord.Record.UID, objRecord.Record.ClassDefinitionUID, "")
                End If
            Next
            For Each objRecord In objContainer.Records
                If objRecord.RecordType = UtilizationRecordType.LoginRecord Then
                    Return MMSCommonUtilities.GetObjectByUID(objRecord.Record.UID, objRecord.Record.ClassDefinitionUID, "")
                End If
            Next
        End If
        Return Nothing
    End Function

    Public Shared Function GetExecuteRecord(ByVal pstrUIDKey As String) As IObject
        Dim objItem As Object = Cache.GetCacheData(pstrUIDKey)
        If objItem IsNot Nothing Then
            Dim objContainer As RecordContainer = CType(objItem, RecordContainer)
            'Always select the Execute record in case there are multiple
            For Each objRecord In objContainer.Records
                If objRecord.RecordType = UtilizationRecordType.ExecuteRecord Then
                    Return MMSCommonUtilities.GetObjectByUID(objRecord.Record.UID, objRecord.Record.ClassDefinitionUID, "")
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing when the key is absent or holds no record of the requested type.
    ''' </summary>
    Public Shared Function GetRecordForMachine(ByVal pstrMachineUID As String, ByVal peUtilizationRecordType As UtilizationRecordType) As IObject
        Dim objItem As Object = Cache.GetCacheData(pstrMachineUID)
        If objItem IsNot Nothing Then
            Dim objContainer As RecordContainer = CType(objItem, RecordContainer)
            For Each objRecord In objContainer.Records
                If objRecord.RecordType = peUtilizationRecordType Then
                    Return MMSCommonUtilities.GetObjectByUID(objRecord.Record.UID, objRecord.Record.ClassDefinitionUID, "")
                End If
            Next
        End If
        Return Nothing
    End Function

    Public Shared Sub OnRemoveCache(pobjArgs As CacheEntryRemovedArguments)
        'This is using this for login UIDs or Job UIDs.  These items should expire everytime except when the session
        'is active.  So, if the callback happened because it expired, we check to see if the session is still active 
        'in which case we turn around and re-add them.  Otherwise, ignore and let them go away.
        If pobjArgs.RemovedReason = CacheEntryRemovedReason.Expired Then
            'Get the session Id that we supposedly logged in with and check that status
            Dim objContainer As RecordContainer = CType(pobjArgs.CacheItem.Value, RecordContainer)
            If objContainer IsNot Nothing Then
                ' A container without a session ID is never renewed.
                If Not String.IsNullOrEmpty(objContainer.SPFSessionID) Then
                    Dim strValue As String = SPFApplicationContext.Instance.SessionStateService.GetSessionState(objContainer.SPFSessionID)
                    ' A blank session state means the session is no longer live, so the entry is
                    ' dropped.
                    If Not String.IsNullOrWhiteSpace(strValue) Then
                        'The session is still in it's 20 minute window so re-add this record and give it another 8 hours.
                        Cache.AddCacheData(pobjArgs.CacheItem.Key, pobjArgs.CacheItem.Value, New CacheEntryRemovedCallback(AddressOf OnRemoveCache))
                        Return
                    End If
                End If
            End If
        End If
    End Sub
End Class
End Namespace
