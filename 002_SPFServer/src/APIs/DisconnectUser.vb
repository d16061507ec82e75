Imports System.IO
Imports System.Xml
Imports SPF.Diagnostics
Imports SPF.Server.Components
Imports SPF.Server.Context
Imports SPF.Server.Licensing
Imports SPF.Server.Utilities
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Services
Imports SPF.Server.Components.Login.APIs

Namespace APIs
    ''' <summary>
    ''' Extends the base disconnect API with session bookkeeping. The stored session's CalledFrom is
    ''' written into the request before parsing. The server-side login session and a per-session
    ''' temp folder are cleared around the base handler.
    ''' </summary>
    Public Class DisconnectUser
        Inherits SPF.Server.Components.Login.APIs.DisconnectUser

        Protected Overrides Sub OnDeSerialize()
            ' With no current session, or no SessionInfo/CalledFrom node in the request, the
            ' request is left as received.
            Dim objSession As MMSSession = MMSSessionManager.GetCurrentSession()
            If Not objSession Is Nothing Then
                Dim objHelper As New XMLRequestHelper
                Dim nodeCalledFrom As XmlNode = objHelper.XMLSelectSingleNode("SessionInfo/CalledFrom")
                If Not nodeCalledFrom Is Nothing Then
                    nodeCalledFrom.InnerText = objSession.CalledFrom
                End If
            End If

            ' Runs after the overwrite, so the base parser sees the session's CalledFrom instead
            ' of the value sent in the request.
            MyBase.OnDeSerialize()
        End Sub

        Protected Overrides Sub OnHandlerBody()
            Try
                MMSSessionManager.RemoveUserLoginSession(SPFRequestContext.Instance.SessionID, True)

                MyBase.OnHandlerBody()

                ' The folder is TEMP\<session ID>. It is deleted recursively only after the base
                ' handler returns, and only if it exists.
                Dim strTemp As String = IO.Path.Combine(Environment.GetEnvironmentVariable("TEMP"), SPFRequestContext.Instance.SessionID)
                If Directory.Exists(strTemp) Then
                    Directory.Delete(strTemp, True)
                End If
            Catch ex As Exception
                ' Any failure here, including one from the base handler, is traced and then
                ' rethrown to the caller.
                Tracing.Error(TracingTypes.General, ex)
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Only the two listed license types release anything; any other value does nothing. For
        ''' K_INSPECT_C the feature string becomes "FEATURE=233", and for K_PROCLIENT_C it becomes
        ''' "FEATURE=232". A failed check-in is turned into an exception naming the key.
        ''' </summary>
        Private Sub OnReleaseAdditionalLicense()
            Dim objHelper As New XMLRequestHelper
            Dim strType As String = objHelper.XMLSelectSingleNodeValue("LicenseType")
            If strType = "K_INSPECT_C" OrElse strType = "K_PROCLIENT_C" Then
                Tracing.Info(TracingTypes.Login, "Releasing additional license, type = " & strType)
                Dim objToken As Token = New Token
                Dim strUserName As String = SPFRequestContext.Instance.UserName
                Dim strSessionID As String = SPFRequestContext.Instance.SessionID
                Dim strFeatureName As String = "FEATURE="
                If strType = "K_INSPECT_C" Then
                    strFeatureName &= CStr(233)
                ElseIf strType = "K_PROCLIENT_C" Then
                    strFeatureName &= CStr(232)
                End If

                If Not objToken.Checkin(strUserName, strSessionID, strFeatureName) Then
                    Throw New Exception("Failed to release license for key: " & strType)
                End If
            End If
        End Sub

    End Class
End Namespace
