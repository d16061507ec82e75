Imports SPF.Server.Schema.Interface.Generated
Imports System.Runtime.Caching

Namespace Utilities
    Public Class UniqueKeyUtilities

        Private Shared mobjSyncLock As New Object()

        'Note that the local cache and database only deal with the valid/invalid flag rather than the actual obj to be used for performance
        Private Shared mobjUniqueKeysCache As MMSExpirationCache = Nothing
        ''' <summary>
        ''' Created on first access with a sliding window of 10 seconds (TimeSpan 0 h, 0 min, 10 s).
        ''' </summary>
        Public Shared ReadOnly Property UniqueKeysCache As MMSExpirationCache
            Get
                SyncLock mobjSyncLock
                    If mobjUniqueKeysCache Is Nothing Then
                        mobjUniqueKeysCache = New MMSExpirationCache()
                        mobjUniqueKeysCache.ExpirationTimeSpan = New TimeSpan(0, 0, 10)
                    End If
                End SyncLock

                Return mobjUniqueKeysCache
            End Get
        End Property


        ''' <summary>
        ''' return {1,2,0} (1-key exists in cache 2-key exists in DB 0-key is unique
        ''' </summary>
        ''' <param name="pstrUniqueKey"></param>
        ''' <param name="pobjData"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function IsUniqueKeyUnique(ByVal pstrUniqueKey As String, ByVal pobjData As IObject) As Integer
            'check local cache first
            SyncLock mobjSyncLock
                ' The check and the add share one lock, so when two callers send the same key,
                ' only the first gets past here and the second gets 1.
                If UniqueKeysCache.LocalCache.Contains(pstrUniqueKey) Then
                    Return 1
                End If

                'Save in the cache for the next 10 seconds
                Dim objPolicy As New CacheItemPolicy()
                ' The key is added before the database is checked, so it stays reserved for the
                ' window even when the database then reports it as existing.
                objPolicy.SlidingExpiration = UniqueKeysCache.ExpirationTimeSpan
                objPolicy.RemovedCallback = New CacheEntryRemovedCallback(AddressOf UniqueKeysCache.GenericExpiredMethod)
                UniqueKeysCache.LocalCache.Add(pstrUniqueKey, pobjData, objPolicy)
            End SyncLock


            'check database
            Dim objDBQueryUtil As New MMSDBQueryUtilities()
            ' The database check runs outside the lock and is reached only by the caller that has
            ' just put the key in the cache.
            If (objDBQueryUtil.IsUniqueKeyExistsInDB(pstrUniqueKey, "DATA")) Then
                Return 2
            End If

            Return 0
        End Function

    End Class
End Namespace
