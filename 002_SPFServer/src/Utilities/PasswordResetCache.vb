' Issues six-digit password reset codes, each mapped in a shared expiring cache to the user object
' it was issued for. The cache is created lazily with a five-minute lifetime. AddTokenToCache
' draws a random code that is not already cached, stores the user under it with an absolute expiry
' and returns the code. The removal callback traces entries that expire.
Imports System.Runtime.Caching
Imports System.Security.Cryptography
Imports SPF.Diagnostics
Imports SPF.Server.Schema.Interface.Generated

Namespace Utilities
Public Class PasswordResetCache

    Shared mobjSyncLock As New Object
    Private Shared mobjPasswordResetCache As MMSExpirationCache = Nothing

    Public Shared ReadOnly Property Cache As MMSExpirationCache
        Get
            ' Creating the cache under the lock means concurrent first callers share one instance.
            SyncLock mobjSyncLock
                If (mobjPasswordResetCache Is Nothing) Then
                    mobjPasswordResetCache = New MMSExpirationCache()
                    mobjPasswordResetCache.ExpirationTimeSpan = New System.TimeSpan(0, 5, 0)
                End If
            End SyncLock

            Return mobjPasswordResetCache
        End Get
    End Property

    Public Shared Function AddTokenToCache(ByVal pobjUser As IObject) As String
        ' Holding the lock across code generation and Add keeps another caller from taking the
        ' same free code in between; the nested locks in Cache reenter the same monitor on this
        ' thread.
        SyncLock mobjSyncLock
            Dim mstrCode = GetResetCode()
            Dim objPolicy As New CacheItemPolicy
            objPolicy.AbsoluteExpiration = Now.Add(Cache.ExpirationTimeSpan)
            objPolicy.RemovedCallback = AddressOf PasswordResetCache.OnRemoveCache
            Cache.LocalCache.Add(mstrCode, pobjUser, objPolicy, Nothing)
            Return mstrCode
        End SyncLock
    End Function

    Private Shared Function GetResetCode() As String
        Dim mstrCode = String.Empty
        Using rnd As New RNGCryptoServiceProvider()
            ' Redraws until the code is not already cached, so live codes stay distinct.
            Do
                mstrCode = NextSecureNumber(rnd, 100001, 999999).ToString("D6")
                If (Cache.GetCacheData(mstrCode) Is Nothing) Then
                    Exit Do
                End If
            Loop
        End Using
        Return mstrCode
    End Function

    Private Shared Function NextSecureNumber(ByVal rng As RandomNumberGenerator, ByVal minValue As Integer, ByVal maxValue As Integer) As Integer
        Dim range As UInteger = CUInt(maxValue - minValue)
        ' limit is the largest multiple of range that fits in a UInteger; rejecting draws at or
        ' above it keeps value Mod range uniform. With range 899998, results run from 100001 to
        ' 999998.
        Dim limit As UInteger = range * (UInteger.MaxValue \ range)
        Dim buffer(3) As Byte
        Dim value As UInteger
        Do
            rng.GetBytes(buffer)
            value = BitConverter.ToUInt32(buffer, 0)
        Loop While value >= limit
        Return minValue + CInt(value Mod range)
    End Function

    Public Shared Sub OnRemoveCache(ByVal pobjArgs As CacheEntryRemovedArguments)
        ' Only expiry is traced; explicit removals are not.
        If (pobjArgs.RemovedReason = CacheEntryRemovedReason.Expired) Then
            Tracing.Info(TracingTypes.MMSPasswordResetExpired, "Reset password token expired")
        End If
    End Sub
End Class
End Namespace
