Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Diagnostics
Imports SPF.Server.PubSub
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Utilities
Imports System
Imports System.Runtime.Caching

''' <summary>
''' Keeps one process-wide expiration cache that is built lazily on the first read of Cache, plus a
''' shared handler that receives cache-entry removal arguments.
''' </summary>
Public Class NotificationCache
    ''' <summary>
    ''' Shared lock object that serialises the creation of the cache, so concurrent first reads
    ''' build only one instance.
    ''' </summary>
    Private Shared mobjSyncLock As Object = New Object
    Private Shared mobjNotificationCache As MMSExpirationCache = Nothing
    Public Shared ReadOnly Property Cache As MMSExpirationCache
        Get
            ' Created on first access with an eight-hour sliding expiration, so an entry stays
            ' only while it is read at least once every eight hours.
            If (mobjNotificationCache Is Nothing) Then
                SyncLock mobjSyncLock
                    ' This second check inside the lock lets a thread that waited here find the
                    ' cache already built and skip creating another.
                    If (mobjNotificationCache Is Nothing) Then
                        Dim lobjCache As New MMSExpirationCache
                        lobjCache.ExpirationTimeSpan = New TimeSpan(8, 0, 0)
                        ' The shared field is set only after the expiration span has been
                        ' configured.
                        mobjNotificationCache = lobjCache
                    End If
                End SyncLock
            End If
            Return mobjNotificationCache
        End Get
    End Property
    Public Shared Function GetNotifications(pstrFactoryUID As String) As List(Of IMMSActivityBase)
        Return Nothing
    End Function
    Public Shared Sub OnRemoveCache(pobjArgs As CacheEntryRemovedArguments)
        ' Entries removed because they expired return at once, and other removal reasons run on to
        ' the end of the method.
        If (pobjArgs.RemovedReason = CacheEntryRemovedReason.Expired) Then
            Return
        End If

    End Sub

End Class
