' Tracks linked-in objects per session. On create it stamps the current request's session ID and
' the session's UTC offset onto the object before the base create. It registers the object with
' the session manager after the create completes, and deletion or termination unregisters it by
' UID.
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Context
Imports SPF.Server.DataAccess
Imports SPF.Diagnostics
Imports SPF.Server.QueryEngine
Imports SPF.Server.Utilities


Namespace Schema.Interface.Default
    Public Class IMMSLinkedInDefault
        Inherits IMMSLinkedInBase

#Region "Constructor"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region


        Public Overrides Sub OnCreate(ByVal e As Model.CreateEventArgs)

            ' An existing session ID is kept; only a missing property is created and set from the
            ' request context.
            If Not Me.Interfaces(CIMMSLinkedIn).Properties.Contains(MMSCommonUtilities.CMMSLinkedInSessionID) Then
                Me.Interfaces(CIMMSLinkedIn).Properties(MMSCommonUtilities.CMMSLinkedInSessionID, True).SetValue(SPFRequestContext.Instance.SessionID)
            End If

            'can be added by 2-way sync or sycn service or SPF FTP Services
            MMSCommonUtilities.CheckAndSetValue(Me, CIMMSLinkedIn, MMSCommonUtilities.CMMSLinkedInUtcOffSet,
                                                           MMSSessionManager.SessionUtcOffSet)

            MyBase.OnCreate(e)
        End Sub

        Public Overrides Sub OnCreated(ByVal e As Model.SuppressibleEventArgs)
            MyBase.OnCreated(e)
            ' Registration comes after the base call, so the object is added only once creation
            ' has gone through.
            MMSSessionManager.AddLinkedInForSession(SPFRequestContext.Instance.SessionID, Me)

        End Sub

        Public Overrides Sub OnDeleted(ByVal e As Model.SuppressibleEventArgs)
            MyBase.OnDeleted(e)
            ' Removal uses the session of the current request, not the session ID stored on the
            ' object.
            MMSSessionManager.RemoveLinkedInForSession(SPFRequestContext.Instance.SessionID, UID)
        End Sub

        Public Overrides Sub OnTerminated(ByVal e As Model.SuppressibleEventArgs)
            MyBase.OnTerminated(e)
            MMSSessionManager.RemoveLinkedInForSession(SPFRequestContext.Instance.SessionID, UID)
        End Sub

    End Class
End Namespace
