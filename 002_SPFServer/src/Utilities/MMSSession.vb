Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Utilities

Namespace Utilities
    ''' <summary>
    ''' Holds one client session: who opened it, from which host and caller, and its session ID,
    ''' along with per-session license items, linked objects, the client's UTC offset and the time
    ''' of its last heartbeat.
    ''' </summary>
    Public Class MMSSession
        Private mstrUser As String = String.Empty
        Private mstrHostName As String = String.Empty
        Private mstrCalledFrom As String = String.Empty
        Private mstrSessionID As String = String.Empty
        Private mstrUtcOffset As String = String.Empty
        ''' <summary>
        ''' Time of the last heartbeat in UTC; it has meaning only once mbPulseReceived is True.
        ''' </summary>
        Private mobjLastClientPulse As DateTime
        Private mbPulseReceived As Boolean = False
        Private mcolLicensedItems As List(Of LicenseItem) = Nothing
        Private mobjLinkedIns As List(Of IObject) = Nothing

        Public Sub New(ByVal pstrUserName As String, ByVal pstrHostName As String, ByVal pstrCalledFrom As String, ByVal pstrSessionID As String)
            mstrUser = pstrUserName
            mstrHostName = pstrHostName
            mstrCalledFrom = pstrCalledFrom
            mstrSessionID = pstrSessionID
            mobjLastClientPulse = DateTime.MinValue
            mcolLicensedItems = New List(Of LicenseItem)
        End Sub
        Public ReadOnly Property UserName As String
            Get
                Return mstrUser
            End Get
        End Property

        Public ReadOnly Property HostName As String
            Get
                Return mstrHostName
            End Get
        End Property

        Public ReadOnly Property CalledFrom As String
            Get
                Return mstrCalledFrom
            End Get
        End Property

        Public ReadOnly Property SessionID As String
            Get
                Return mstrSessionID
            End Get
        End Property

        Public ReadOnly Property IsValidSession As Boolean
            Get
                ' Validity is not stored here; it is asked of the session manager by session ID on
                ' each read.
                Return MMSSessionManager.IsValidSession(mstrSessionID)
            End Get
        End Property
        ''' <summary>
        ''' Returns DateTime.MinValue until the first heartbeat arrives, so callers can tell that no
        ''' pulse has been received yet.
        ''' </summary>
        Public ReadOnly Property PulseDate As DateTime
            Get
                If mbPulseReceived Then
                    Return mobjLastClientPulse
                Else
                    Return DateTime.MinValue
                End If
            End Get
        End Property

        ''' <summary>
        ''' Hands out the live list, so callers add and remove items on the session itself. It is
        ''' recreated if it is ever Nothing.
        ''' </summary>
        Public ReadOnly Property LicensedItems As List(Of LicenseItem)
            Get
                If (mcolLicensedItems Is Nothing) Then mcolLicensedItems = New List(Of LicenseItem)
                Return mcolLicensedItems
            End Get
        End Property

        ''' <summary>
        ''' Created empty on first access; the same list is returned on later reads.
        ''' </summary>
        Public ReadOnly Property LinkedIns As List(Of IObject)
            Get
                If (mobjLinkedIns Is Nothing) Then mobjLinkedIns = New List(Of IObject)
                Return mobjLinkedIns
            End Get
        End Property
        ''' <summary>
        ''' Kept as the raw string the client sent; nothing here parses or checks it.
        ''' </summary>
        Public Property UtcOffset() As String
            Get
                Return mstrUtcOffset
            End Get
            Set(ByVal value As String)
                mstrUtcOffset = value
            End Set
        End Property
        ''' <summary>
        ''' Records a client heartbeat. The first call only marks that a pulse has arrived. Later
        ''' calls measure the time since the previous pulse and log a warning when it is under 50
        ''' seconds; for example, pulses 30 seconds apart trigger the warning. In both cases the
        ''' current UTC time is stored as the new last pulse.
        ''' </summary>
        Public Sub ClientPulse()
            If mbPulseReceived Then
                Dim lTickSpan As Long = DateTime.UtcNow.Ticks - mobjLastClientPulse.Ticks
                Dim span As New TimeSpan(lTickSpan)
                If span.TotalSeconds < 50 Then
                    Diagnostics.Tracing.Warning(Diagnostics.TracingTypes.Web, "Client pulse timer is recommended to set to at least 1 minute. It looks like your timer is set to " & span.TotalSeconds & " seconds.")
                    Diagnostics.Tracing.Info(Diagnostics.TracingTypes.Web, "User: " + UserName + ", Host: " + HostName + ", CalledFrom: " + CalledFrom)
                End If
            Else
                mbPulseReceived = True
            End If
            mobjLastClientPulse = DateTime.UtcNow
        End Sub
    End Class
End Namespace
