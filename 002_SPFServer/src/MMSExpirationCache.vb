' Wraps a System.Runtime.Caching MemoryCache with string keys, non-null values and one
' sliding-expiration window per instance. Callers add an entry together with a removal callback,
' and each read through GetCacheData or RefreshCacheData pushes that entry's expiry back. The
' three callback methods have the CacheEntryRemovedCallback signature, so they can be passed to
' AddCacheData. Each of them ignores removals other than expiry, and the first two rebuild a
' request context from settings stored in the entry before running expired-session or
' expired-login processing.
Imports SPF.Server.Context
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Diagnostics
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Utilities
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.Caching

Public Class MMSExpirationCache
    ''' <summary>
    ''' Each instance owns its own MemoryCache, created on first use, so two instances never share
    ''' entries even though both use the same name.
    ''' </summary>
    Private mobjMemCache As Lazy(Of MemoryCache) = New Lazy(Of MemoryCache)(Function() New MemoryCache("Local", Nothing))
    Private mobjTimeSpan As TimeSpan
    Public Sub New()
        ' Default window of 30 minutes; an owner may change it through ExpirationTimeSpan before
        ' adding entries.
        mobjTimeSpan = New TimeSpan(0, 30, 0)
    End Sub

    Public ReadOnly Property LocalCache As MemoryCache
        Get
            Return mobjMemCache.Value
        End Get
    End Property
    Public Property ExpirationTimeSpan As TimeSpan
        Get
            Return mobjTimeSpan
        End Get
        Set(value As TimeSpan)
            mobjTimeSpan = value
        End Set
    End Property
    Public Function AddCacheData(pstrKey As String, pobjCacheData As Object, pobjRemovedCallback As CacheEntryRemovedCallback) As Boolean
        If (String.IsNullOrWhiteSpace(pstrKey) = True) Then
            Throw New ArgumentNullException("Key cannot be null")
        End If

        If (pobjCacheData Is Nothing) Then
            Throw New ArgumentNullException("Cache Data cannot be null")
        End If

        ' MemoryCache.Add does not replace an existing key and returns False instead, so the old
        ' entry is removed first. That removal fires the old entry's callback with reason Removed,
        ' which the callbacks in this class ignore.
        If (LocalCache.Contains(pstrKey)) Then
            LocalCache.Remove(pstrKey)
        End If

        Tracing.Info(TracingTypes.ServerCommand, "Adding cached data for session: " & pstrKey & ", expiration time span in seconds: " & ExpirationTimeSpan.TotalSeconds)
        Dim lobjPolicy As CacheItemPolicy = New CacheItemPolicy()
        ' The window is read at add time, so changing ExpirationTimeSpan later affects only
        ' entries added afterwards; each read of the entry restarts its window.
        lobjPolicy.SlidingExpiration = ExpirationTimeSpan
        lobjPolicy.RemovedCallback = pobjRemovedCallback
        Return LocalCache.Add(pstrKey, pobjCacheData, lobjPolicy)
    End Function
    Public Function GetCacheData(pstrKey As String) As Object
        If (String.IsNullOrWhiteSpace(pstrKey) = True) Then
            Throw New ArgumentNullException("Key cannot be null")
        End If

        ' Reading through MemoryCache.Get resets the sliding expiry; if the entry expires between
        ' Contains and Get, Get itself returns Nothing.
        If (LocalCache.Contains(pstrKey)) Then
            Return LocalCache.Get(pstrKey)
        End If

        Return Nothing
    End Function
    Public Sub RefreshCacheData(pstrKey As String)
        ' The result is discarded: the call is made only to restart the entry's sliding window,
        ' and like GetCacheData it throws on a blank key.
        Dim lobjResult As Object = GetCacheData(pstrKey)

        'Nothing to do, Just Refreshing in terms of Expiration TimeSpan
    End Sub
    Public Function RemoveCacheData(pstrKey As String) As Boolean
        If (String.IsNullOrWhiteSpace(pstrKey) = True) Then
            Throw New ArgumentNullException("KEY cannot be null")
        End If

        Dim lobjResult As Object = Nothing
        If (LocalCache.Contains(pstrKey)) Then
            lobjResult = LocalCache.Remove(pstrKey)
        End If

        ' True only when an entry existed and was removed; AddCacheData rejects null values, so a
        ' present entry yields a non-null result.
        Return Not (lobjResult Is Nothing)
    End Function
    Public Sub LinkedInRemovedCallback(pobjArgs As CacheEntryRemovedArguments)
        ' Runs only for sliding-window expiry; explicit removal, including replacement in
        ' AddCacheData, leaves linked-in machines untouched.
        If (pobjArgs.RemovedReason <> CacheEntryRemovedReason.Expired) Then
            Return
        End If

        ' The entry value must be the SPFRequestSettings stored for the session; a value of
        ' another type makes CType throw.
        Dim lobjContext As SPFRequestSettings = CType(pobjArgs.CacheItem.Value, SPFRequestSettings)
        If (lobjContext Is Nothing) Then
            Return
        End If

        Dim lstrSessionId As String = CType(pobjArgs.CacheItem.Key, String)
        ' Expiry callbacks run outside any request, so the stored settings are installed as the
        ' current request context for the loop, and the object Initialize returns is disposed when
        ' the Using block ends.
        Using (SPFRequestContext.Initialize(lobjContext))
            Dim lobjMachines As List(Of IObject) = MMSCommonUtilities.GetLinkedInsBySessionID(lstrSessionId)
            For Each lobjMachine As IObject In lobjMachines
                Tracing.Info(TracingTypes.ServerCommand, "Processing expired linked-in: " & lobjMachine.Name)

                ' Fills in a user name only if the restored context has none; once it is set from
                ' the first machine's CreationUser, it stays for the remaining machines.
                If (String.IsNullOrEmpty(SPFRequestContext.Instance.UserName) = True) Then
                    SPFRequestContext.Instance.UserName = lobjMachine.CreationUser
                End If

                Dim lobjMachineStatusUtils As MMSMachineStatusUtilities = New MMSMachineStatusUtilities
                lobjMachineStatusUtils.ProcessExpiredLoginSession(lobjMachine, ExpirationType.ExpiredCacheMachine)

                Tracing.Info(TracingTypes.ServerCommand, "Processed expired linked-in: " & lobjMachine.Name)
            Next

        End Using

    End Sub
    Public Sub UserLoginRemovedCallback(pobjArgs As CacheEntryRemovedArguments)
        If (pobjArgs.RemovedReason <> CacheEntryRemovedReason.Expired) Then
            Return
        End If

        ' The entry value is a two-item list: index 0 holds the request settings and index 1 holds
        ' the user role string.
        Dim lobjParamsList As List(Of Object) = CType(pobjArgs.CacheItem.Value, List(Of Object))
        If (lobjParamsList Is Nothing) Then
            Return
        Else
            Dim lobjContext As SPFRequestSettings = CType(lobjParamsList(0), SPFRequestSettings)
            Dim lstrUserRole As String = CType(lobjParamsList(1), String)

            Dim lstrSessionId As String = CType(pobjArgs.CacheItem.Key, String)
            ' Strips the prefix so the key becomes the bare session id, e.g. USERLOGIN_abc gives
            ' abc; Replace removes the text wherever it occurs, not only at the start.
            If (lstrSessionId.StartsWith("USERLOGIN_") = True) Then
                lstrSessionId = lstrSessionId.Replace("USERLOGIN_", "")
            End If

            Using (SPFRequestContext.Initialize(lobjContext))
                Tracing.Info(TracingTypes.ServerCommand, "Processing expired user login, UID=" & lstrUserRole)
                Dim lobjMachineStatusUtil As MMSMachineStatusUtilities = New MMSMachineStatusUtilities
                lobjMachineStatusUtil.ProcessExpiredUserLogin(lstrSessionId, lstrUserRole)
                Tracing.Info(TracingTypes.ServerCommand, "Processed expired user login, UID=" & lstrUserRole)
            End Using

        End If

    End Sub
    Public Sub GenericExpiredMethod(pobjArgs As CacheEntryRemovedArguments)
        If (pobjArgs.RemovedReason <> CacheEntryRemovedReason.Expired) Then
            Return
        End If

        ' Expiry is only logged here; nothing else is done with the entry.
        Dim pstrCacheKey As String = CType(pobjArgs.CacheItem.Key, String)
        Tracing.Info(TracingTypes.ServerCommand, "Cache Item Expired, Key='" & pstrCacheKey & "'")
    End Sub
End Class
