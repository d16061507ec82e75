' Stand-in for the engineering-data server: the login and logout APIs, which open and close a
' session for a user. The request gives UserName, Password, UseToken and SessionInfo/HostName and
' SessionInfo/CalledFrom. A login takes a licence for the client kind (CalledFrom) from the licence
' server, which refuses every checkout: every login ends in that refusal.
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Licensing
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities

Namespace SPF.Server.Components.Login.APIs

    Public Class ValidateUser
        Inherits ServerAPI

        ''' <summary>The login name, password, client host, client kind and licence token of the request.</summary>
        Protected Property UserName As String
        Protected Property Password As String
        Protected Property HostName As String
        Protected Property CalledFrom As String
        Protected Property UseToken As String

        ''' <summary>The user who logged in.</summary>
        Protected Property LoginUser As ISPFLoginUser

        Protected Overrides Sub OnDeSerialize()
            Dim lobjRequest As New XMLRequestHelper()
            UserName = lobjRequest.XMLSelectSingleNodeValue("UserName")
            Password = lobjRequest.XMLSelectSingleNodeValue("Password")
            UseToken = lobjRequest.XMLSelectSingleNodeValue("UseToken")
            HostName = lobjRequest.XMLSelectSingleNodeValue("SessionInfo/HostName")
            CalledFrom = lobjRequest.XMLSelectSingleNodeValue("SessionInfo/CalledFrom")
        End Sub

        ''' <summary>Logs the user in with the password given.</summary>
        Protected Overrides Sub OnHandlerBody()
            Login(True)
        End Sub

        ''' <summary>Opens the session of a user the web server has already authenticated.</summary>
        Protected Sub OnProcessAuthenticatedLogin()
            Login(False)
        End Sub

        ''' <summary>Finds the user (and checks the password), takes the login licence, and makes the user the request's.</summary>
        Private Sub Login(ByVal pblnCheckPassword As Boolean)
            Dim lobjUser As IObject = SPFRequestContext.Instance.GetLoginUser(UserName)
            If lobjUser Is Nothing OrElse (pblnCheckPassword AndAlso Not SPF.Utilities.SecurityUtilities.VerifyPassword(Password, DirectCast(lobjUser.ToInterface("ISPFLoginUser"), ISPFLoginUser).SPFPassword)) Then
                Throw New System.Security.Authentication.AuthenticationException("Unknown user " & UserName & " or wrong password.")
            End If
            Dim lstrDetails As String = String.Empty
            If Not New Token().Checkout(UserName, HostName, False, CalledFrom, False, lstrDetails) Then
                Throw New SPFException(1568, "License error: $1", lstrDetails)
            End If
            LoginUser = DirectCast(lobjUser.ToInterface("ISPFLoginUser"), ISPFLoginUser)
            SPFRequestContext.Instance.UserName = UserName
            SPFRequestContext.Instance.LoginUser = LoginUser
        End Sub

        ''' <summary>Reply: the session and the user.</summary>
        Protected Overrides Sub OnSerialize()
            Dim lobjReply As System.Xml.XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
            lobjReply.AppendChild(SPFRequestContext.Instance.Response.CreateElement("SessionID")).InnerText = SPFRequestContext.Instance.SessionID
            lobjReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(SPFRequestContext.Instance.Serializer.Serialize(LoginUser, New EFXmlSerializationWriter()), True))
        End Sub
    End Class

    Public Class DisconnectUser
        Inherits ServerAPI

        Private mstrHostName As String
        Private mstrCalledFrom As String

        Protected Overrides Sub OnDeSerialize()
            Dim lobjRequest As New XMLRequestHelper()
            mstrHostName = lobjRequest.XMLSelectSingleNodeValue("SessionInfo/HostName")
            mstrCalledFrom = lobjRequest.XMLSelectSingleNodeValue("SessionInfo/CalledFrom")
        End Sub

        ''' <summary>Returns the session's login licence and forgets the session's state.</summary>
        Protected Overrides Sub OnHandlerBody()
            Call New Token().Checkin(SPFRequestContext.Instance.UserName, mstrHostName, mstrCalledFrom)
            SPFApplicationContext.Instance.SessionStateService.RemoveSessionState(SPFRequestContext.Instance.SessionID)
        End Sub

        Protected Overrides Sub OnSerialize()
            SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
        End Sub
    End Class

End Namespace
