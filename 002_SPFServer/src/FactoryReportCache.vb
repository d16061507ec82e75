' Keeps a short, per-factory list of recent report objects in memory, keyed by factory UID.
' CreateFactoryReports must run first to seed a queue for a factory: AddReportToCache only appends
' to a queue that already exists, and GetFactoryReports only reads from one. All three share one
' lazily created MMSExpirationCache whose entries drop out after an hour without being read. Each
' queue is locked on itself while it is read or changed.
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Diagnostics
Imports SPF.Server.PubSub
Imports System
Imports System.Runtime.Caching

Public Class FactoryReportCache
    ''' <summary>
    ''' Guards only the creation of the shared cache, not access to the queues stored in it.
    ''' </summary>
    Private Shared mobjSyncLock As Object = New Object
    Private Shared mobjFactoryReportsCache As MMSExpirationCache = Nothing
    Public Shared ReadOnly Property Cache As MMSExpirationCache
        Get
            ' The lock makes concurrent first callers share one cache, and the one-hour sliding
            ' window replaces the 30-minute default that MMSExpirationCache sets.
            SyncLock mobjSyncLock
                If (mobjFactoryReportsCache Is Nothing) Then
                    mobjFactoryReportsCache = New MMSExpirationCache
                    mobjFactoryReportsCache.ExpirationTimeSpan = New TimeSpan(1, 0, 0)
                End If
            End SyncLock
            Return mobjFactoryReportsCache
        End Get
    End Property
    Public Shared Sub CreateFactoryReports(pstrFactoryUID As String, pobjReports As IObjectDictionary)
        ' The dictionary's values are copied into a new queue in enumeration order, so later adds
        ' or removals on the caller's dictionary do not change the cached list.
        Dim lobjReports As New Queue(Of IObject)

        Dim lobjEnumerator As IObjectEnumerator = pobjReports.GetEnumerator()
        While lobjEnumerator.MoveNext()
            lobjReports.Enqueue(lobjEnumerator.Value)
        End While
        lobjEnumerator = Nothing

        ' AddCacheData drops any existing entry for this UID first, so calling this again reseeds
        ' the factory's list from scratch.
        Cache.AddCacheData(pstrFactoryUID, lobjReports, AddressOf OnRemoveCache)
    End Sub
    Public Shared Function GetFactoryReports(pstrFactoryUID As String, pintQueryCount As Integer) As IObjectDictionary
        Dim lobjCacheList As Object = Cache.GetCacheData(pstrFactoryUID)
        Dim lobjReports As Queue(Of IObject)
        Dim lobjReturnReports As IObjectDictionary
        If (lobjCacheList IsNot Nothing) Then
            lobjReports = CType(lobjCacheList, Queue(Of IObject))
            Tracing.Info(TracingTypes.ServerCommand, "Found reports in cache with count = '" & lobjReports.Count & "' for factory UID = '" & pstrFactoryUID & "'")
            SyncLock lobjReports
                ' All or nothing: with fewer cached reports than requested the result is Nothing,
                ' as it is on a cache miss. Example: with ten queued and a count of 3, the three
                ' earliest in queue order are returned.
                If (lobjReports.Count >= pintQueryCount) Then
                    lobjReturnReports = New ObjectDictionary
                    For Each lobjReport In lobjReports
                        lobjReturnReports.Add(lobjReport)
                        If (lobjReturnReports.Count = pintQueryCount) Then
                            Exit For
                        End If
                    Next

                Else
                    lobjReturnReports = Nothing
                End If
            End SyncLock

        End If

        Return lobjReturnReports
    End Function
    Public Shared Sub AddReportToCache(pobjReport As IObject)
        ' Reports are matched to a factory by their Config value, which must equal the UID used in
        ' CreateFactoryReports; a report whose factory has no queue yet is dropped.
        If (pobjReport IsNot Nothing AndAlso Not String.IsNullOrEmpty(pobjReport.Config)) Then
            Dim lobjCacheList As Object = Cache.GetCacheData(pobjReport.Config)
            Dim lobjReports As Queue(Of IObject)
            If (lobjCacheList IsNot Nothing) Then
                lobjReports = CType(lobjCacheList, Queue(Of IObject))
                SyncLock lobjReports
                    ' Caps each queue at ten: with ten queued, the oldest is removed before the
                    ' new report goes in, so the count stays at ten.
                    While lobjReports.Count >= 10
                        lobjReports.Dequeue()
                    End While
                    lobjReports.Enqueue(pobjReport)
                End SyncLock
            End If

        End If

    End Sub
    Public Shared Sub OnRemoveCache(pobjArgs As CacheEntryRemovedArguments)
        ' Registered as the removal callback for each factory queue; it takes no action for any
        ' removal reason.
        If (pobjArgs.RemovedReason = CacheEntryRemovedReason.Expired) Then
            Return
        End If

    End Sub

End Class
