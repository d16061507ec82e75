Imports System.Configuration
Imports System.Security.Principal
Imports SPF.Server.Authentication
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated

Namespace Utilities
    ''' <summary>
    ''' Keeps the shared list of client sessions and two expiring caches. Changes to the list and to
    ''' a session's linked-ins are made under mobjSyncLock.
    ''' </summary>
    Public Class MMSSessionManager

        Private Shared mobjMMSClientSessions As List(Of MMSSession) = Nothing
        Private Shared mobjSyncLock As New Object

        Private Shared mobjLinkedInsCache As MMSExpirationCache = Nothing
        Public Shared ReadOnly Property LinkedInsCache() As MMSExpirationCache
            Get
                SyncLock mobjSyncLock
                    If mobjLinkedInsCache Is Nothing Then
                        mobjLinkedInsCache = New MMSExpirationCache

                        'Le't set the default time for the expiration time span ...
                        mobjLinkedInsCache.ExpirationTimeSpan = New TimeSpan(0, 3, 0)

                        'Try to see if we find a config property ...
                        '
                        Dim lstrExpirationMinutes As String = String.Empty
                        ' The setting is read only when the cache is first created, so a change needs
                        ' a restart to take effect.
                        If Not ConfigurationManager.AppSettings("LinkedInExpireMinutes") Is Nothing Then

                            lstrExpirationMinutes = ConfigurationManager.AppSettings("LinkedInExpireMinutes")
                            Diagnostics.Tracing.Info(Diagnostics.TracingTypes.ServerConsole, _
                                "LinkedInExpireMinutes: " & lstrExpirationMinutes)

                            'Now attempt to set an alternate time span ...
                            Dim intMinutes As Integer = 3
                            ' If parsing fails, TryParse sets intMinutes to 0, which the check below
                            ' raises to 3. For example, "abc" gives 3 minutes, "1" gives 3 and "10"
                            ' gives 10.
                            Integer.TryParse(lstrExpirationMinutes, intMinutes)

                            'Let's not set a time shorter than the default, just to be safe ...
                            '
                            If intMinutes < 3 Then
                                intMinutes = 3
                            End If

                            mobjLinkedInsCache.ExpirationTimeSpan = New TimeSpan(0, intMinutes, 0)

                        End If
                    End If
                End SyncLock
                Return mobjLinkedInsCache
            End Get
        End Property

        Private Shared mobjUserLoginsCache As MMSExpirationCache = Nothing
        Public Shared ReadOnly Property UserLoginsCache() As MMSExpirationCache
            Get
                SyncLock mobjSyncLock
                    If mobjUserLoginsCache Is Nothing Then
                        mobjUserLoginsCache = New MMSExpirationCache
                        ' Fixed at 5 minutes, with no config override.
                        mobjUserLoginsCache.ExpirationTimeSpan = New TimeSpan(0, 5, 0)
                    End If
                End SyncLock
                Return mobjUserLoginsCache
            End Get
        End Property

        Public Shared Property SessionUtcOffSet() As String
            Get
                Dim lobjMMSSession = GetCurrentSession()
                If lobjMMSSession IsNot Nothing Then
                    Return lobjMMSSession.UtcOffset
                Else
                    Return String.Empty
                End If
            End Get
            Set(ByVal value As String)
                Dim lobjMMSSession = GetCurrentSession()
                If lobjMMSSession IsNot Nothing Then
                    Diagnostics.Tracing.Info(Diagnostics.TracingTypes.ServerConsole, "UtcOffset for Session '" & lobjMMSSession.SessionID & "' is '" & value & "'")
                    lobjMMSSession.UtcOffset = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' This function returns the session for the specified user and machine name, or
        ''' nothing if one is not found in the session list.
        ''' </summary>
        ''' <param name="pstrCalledFrom"></param>
        ''' <param name="pstrUserName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function FindLoginSession(ByVal pstrCalledFrom As String, ByVal pstrUserName As String) As MMSSession
            Try
                If mobjMMSClientSessions IsNot Nothing Then
                    SyncLock mobjSyncLock
                        For Each lobjMMSSession As MMSSession In mobjMMSClientSessions
                            ' Matches on both CalledFrom and UserName and returns the first match.
                            ' Returning from inside SyncLock releases the lock.
                            If lobjMMSSession.CalledFrom = pstrCalledFrom AndAlso lobjMMSSession.UserName = pstrUserName Then
                                Return lobjMMSSession
                            End If
                        Next
                    End SyncLock
                End If
            Catch ex As Exception
                ' Errors are logged and the method returns Nothing, so callers cannot tell a
                ' failure from "no session".
                Diagnostics.Tracing.Error(Diagnostics.TracingTypes.ServerConsole, ex)
            End Try
            Return Nothing
        End Function

        Public Shared Function ValidateMMSUserLogin(ByVal pstrCalledFrom As String, ByVal pstrUserName As String) As Boolean

            Dim lobjMMSSession As MMSSession = FindLoginSession(pstrCalledFrom, pstrUserName)

            ' A login is refused only when a session for the same user and caller exists and is
            ' still active in the session state service. A stale entry does not block a new login.
            If lobjMMSSession IsNot Nothing AndAlso IsValidSession(lobjMMSSession.SessionID) Then
                ' Login already happened by this user and session is active.
                Return False
            Else
                ' Login attempt for this user.
                Return True
            End If

        End Function

        ''' <summary>
        ''' This function returns the session by session id, or
        ''' nothing if one is not found in the session list.
        ''' </summary>
        ''' <param name="pstrSessionID"></param>
        ''' <returns></returns>
        ''' <remarks>Both static and not static.</remarks>
        Public Shared Function FindSessionBySessionID(ByVal pstrSessionID As String) As MMSSession
            If mobjMMSClientSessions IsNot Nothing Then
                For Each lobjMMSSession As MMSSession In mobjMMSClientSessions
                    ' Returns the first entry with this ID.
                    If lobjMMSSession.SessionID = pstrSessionID Then
                        Return lobjMMSSession
                    End If
                Next
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Find Login Session By session id
        ''' </summary>
        ''' <returns>MMSSession</returns>
        ''' <remarks></remarks>
        Public Shared Function GetCurrentSession() As MMSSession
            Return FindSessionBySessionID(SPFRequestContext.Instance.SessionID)
        End Function

        ''' <summary>
        ''' Validate whether a session is active.
        ''' </summary>
        ''' <param name="pstrSessionId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function IsValidSession(ByVal pstrSessionId As String) As Boolean

            Try
                ' A non-blank state string means the session is active. Any error while reading it
                ' counts as inactive.
                If Not String.IsNullOrWhiteSpace(SPFApplicationContext.Instance.SessionStateService.GetSessionState(pstrSessionId)) Then
                    Return True
                End If
            Catch ex As Exception
                Diagnostics.Tracing.Error(Diagnostics.TracingTypes.ServerConsole, ex)
            End Try

            Return False
        End Function

        ''' <summary>
        ''' This method will create a new login session for a specified user and machine name.
        ''' </summary>
        ''' <param name="pstrUserName"></param>
        ''' <param name="pstrHostName"></param>
        ''' <param name="pstrCalledFrom"></param>
        ''' <param name="pstrSessionID"></param>
        ''' <returns></returns>
        ''' <remarks>Both static and not static.</remarks>
        Public Shared Function CreateAndAddUserLoginSession(ByVal pstrUserName As String, _
                                                     ByVal pstrHostName As String, _
                                                     ByVal pstrCalledFrom As String, _
                                                     ByVal pstrSessionID As String) As MMSSession
            Try
                'Create the session
                '
                Dim lobjMMSSession As New MMSSession(pstrUserName, pstrHostName, pstrCalledFrom, pstrSessionID)

                'Now add it to the list of client sessions if it doesn't exist.
                '
                If mobjMMSClientSessions Is Nothing Then
                    mobjMMSClientSessions = New List(Of MMSSession)
                End If
                SyncLock mobjSyncLock
                    mobjMMSClientSessions.Add(lobjMMSSession)
                End SyncLock

                Return lobjMMSSession

            Catch ex As Exception
                Diagnostics.Tracing.Error(Diagnostics.TracingTypes.ServerConsole, ex)
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' This method will remove a user login session from the list of active sessions.
        ''' </summary>
        ''' <param name="pobjMMSSession"></param>
        ''' <remarks>Both static and not static.</remarks>
        Private Shared Sub RemoveUserLoginSession(ByVal pobjMMSSession As MMSSession)
            Try
                SyncLock mobjSyncLock
                    ' Errors are ignored, and removing a session that is not in the list does
                    ' nothing.
                    If (mobjMMSClientSessions IsNot Nothing) AndAlso (mobjMMSClientSessions.Contains(pobjMMSSession)) Then
                        mobjMMSClientSessions.Remove(pobjMMSSession)
                    End If
                End SyncLock
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' This method will remove a user login session.
        ''' </summary>
        ''' <param name="pstrSessionID"></param>
        ''' <param name="pbLogout"></param>
        ''' <remarks>Before calling this method, ensure that 'Manager.Clean()' has already been called.</remarks>
        Public Shared Sub RemoveUserLoginSession(ByVal pstrSessionID As String, Optional ByVal pbLogout As Boolean = False)
            ' Unless this is a logout, the current request's own session is kept.
            If Not pbLogout AndAlso pstrSessionID = SPFRequestContext.Instance.SessionID Then
                Return
            End If
            If mobjMMSClientSessions IsNot Nothing Then
                Dim lobjMMSSession As MMSSession = Nothing
                'check if session exist and retrieve
                For Each lobjMMSSession1 As MMSSession In mobjMMSClientSessions
                    If lobjMMSSession1.SessionID = pstrSessionID Then
                        lobjMMSSession = lobjMMSSession1
                        Exit For
                    End If
                Next


                'Now check in any checked out licenses for productivity.
                '
                'Check if session exist and remove
                If lobjMMSSession IsNot Nothing Then
                    ' Licenses must be checked in while the session is still in the list, because
                    ' the license manager looks it up by ID. If a check-in throws, the session is
                    ' not removed and its state is kept.
                    Dim lobjMMSLicenseManager = New MMSLicenseManager(pstrSessionID)
                    lobjMMSLicenseManager.ReleaseCheckedoutLicenses()
                    'Now remove the session.
                    RemoveUserLoginSession(lobjMMSSession)
                End If
            End If

            'From SPF 6.3.x, UserSessions and related properties (including UserSessionManager) are marshalled inside ISessionStateService
            If Not pbLogout Then
                SPFApplicationContext.Instance.SessionStateService.RemoveSessionState(pstrSessionID)
            End If
        End Sub

        Public Shared Sub CleanupLinkedInsForSession(ByVal pobjMMSSession As MMSSession, ByVal peExpirationType As ExpirationType)
            If pobjMMSSession IsNot Nothing AndAlso pobjMMSSession.LinkedIns.Count > 0 Then
                ' Each linked-in is passed to the machine status utilities along with the
                ' expiration type. The session's linked-in list is not changed here.
                For Each lobjLinkedIn In pobjMMSSession.LinkedIns
                    Dim lobjMMSStatusUtilities As New MMSMachineStatusUtilities()
                    lobjMMSStatusUtilities.ProcessExpiredLoginSession(lobjLinkedIn, peExpirationType)
                Next lobjLinkedIn
            End If
        End Sub

        ''' <summary>
        ''' This method will add a linked-in CheckoutDetails object
        ''' to the session's list of linked-ins.
        ''' </summary>
        ''' <param name="pstrSessionID"></param>
        ''' <param name="pobjLinkedIn"></param>
        ''' <remarks></remarks>
        Public Shared Sub AddLinkedInForSession( _
            ByVal pstrSessionID As String, _
            ByVal pobjLinkedIn As IObject)

            ' The cache entry is keyed by the current request's session ID, not by pstrSessionID.
            LinkedInsCache.AddCacheData(SPFRequestContext.Instance.SessionID, SPFRequestContext.Instance.RequestSettings, AddressOf LinkedInsCache.LinkedInRemovedCallback)
            Dim lobjMMSSession As MMSSession = FindSessionBySessionID(pstrSessionID)
            If lobjMMSSession IsNot Nothing Then
                SyncLock mobjSyncLock
                    lobjMMSSession.LinkedIns.Add(pobjLinkedIn)
                End SyncLock
            End If

        End Sub

        ''' <summary>
        ''' This method will remove a linked-in CheckoutDetails object
        ''' from the session's list of linked-ins.
        ''' </summary>
        ''' <param name="pstrSessionID"></param>
        ''' <param name="pstrLinkedInUID"></param>
        ''' <remarks></remarks>
        Public Shared Sub RemoveLinkedInForSession( _
            ByVal pstrSessionID As String, _
            ByVal pstrLinkedInUID As String)

            Dim lobjMMSSession As MMSSession = FindSessionBySessionID(pstrSessionID)
            If lobjMMSSession IsNot Nothing AndAlso lobjMMSSession.LinkedIns.Count > 0 Then
                SyncLock mobjSyncLock
                    For Each lobjLinkedIn In lobjMMSSession.LinkedIns
                        If lobjLinkedIn.UID = pstrLinkedInUID Then
                            ' Exit For straight after Remove is required, because changing the
                            ' list ends the For Each enumerator. Only the first linked-in with
                            ' this UID is removed.
                            lobjMMSSession.LinkedIns.Remove(lobjLinkedIn)
                            Exit For
                        End If
                    Next lobjLinkedIn
                End SyncLock
            End If

        End Sub

        ''' <summary>
        ''' This method will refresh the DateTime value for a specific user and machine
        ''' </summary>
        ''' <param name="pstrSessionID"></param>
        ''' <remarks></remarks>
        Public Shared Sub ClientPulse(ByVal pstrSessionID As String)
            If mobjMMSClientSessions Is Nothing Then Return
            For Each lobjMMSSession As MMSSession In mobjMMSClientSessions
                If lobjMMSSession.SessionID = pstrSessionID Then
                    ' Both caches are refreshed only for a session found in the list. An unknown
                    ' ID does nothing.
                    lobjMMSSession.ClientPulse()

                    LinkedInsCache.RefreshCacheData(pstrSessionID)
                    ' The user-login cache key has the USERLOGIN_ prefix, so session "abc" is
                    ' refreshed under "USERLOGIN_abc".
                    UserLoginsCache.RefreshCacheData("USERLOGIN_" & pstrSessionID)

                    Exit For
                End If
            Next
        End Sub

    End Class
End Namespace
