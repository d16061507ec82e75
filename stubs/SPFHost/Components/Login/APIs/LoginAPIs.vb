' Stand-in for the engineering-data server: the login and logout APIs, which open and close a
' session for a user.
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Schema.Interface.Generated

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
            Throw New NotImplementedException("ValidateUser: sessions and login (issue 6)")
        End Sub

        Protected Overrides Sub OnHandlerBody()
            Throw New NotImplementedException("ValidateUser: sessions and login (issue 6)")
        End Sub

        ''' <summary>Opens the session of a user the web server has already authenticated.</summary>
        Protected Sub OnProcessAuthenticatedLogin()
            Throw New NotImplementedException("ValidateUser: sessions and login (issue 6)")
        End Sub

        Protected Overrides Sub OnSerialize()
            Throw New NotImplementedException("ValidateUser: sessions and login (issue 6)")
        End Sub
    End Class

    Public Class DisconnectUser
        Inherits ServerAPI

        Protected Overrides Sub OnDeSerialize()
            Throw New NotImplementedException("DisconnectUser: sessions and login (issue 6)")
        End Sub

        Protected Overrides Sub OnHandlerBody()
            Throw New NotImplementedException("DisconnectUser: sessions and login (issue 6)")
        End Sub
    End Class

End Namespace
