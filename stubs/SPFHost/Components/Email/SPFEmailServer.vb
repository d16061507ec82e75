' Stand-in for the engineering-data server: its mail service. A message goes by SMTP to the mail
' server and port the start's settings name (a mail sink on this machine).
Imports System.Net.Mail
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Components.Email

    Public Class SPFEmailServer
        Implements ISPFEmailServer

        Private ReadOnly mstrHost As String
        Private ReadOnly mintPort As Integer
        Private ReadOnly mstrFrom As String

        ''' <summary>A mail service sending through the SMTP server of the host and port, from the address given (else mms@localhost).</summary>
        Public Sub New(ByVal pstrHost As String, ByVal pintPort As Integer, ByVal pstrFrom As String)
            mstrHost = pstrHost
            mintPort = pintPort
            mstrFrom = If(String.IsNullOrEmpty(pstrFrom), "mms@localhost", pstrFrom)
        End Sub

        Public Function NewMessage(ByVal pblnHtml As Boolean) As ISPFEmail Implements ISPFEmailServer.NewMessage
            Return New SPFEmail(pblnHtml)
        End Function

        Public Sub SendEmail(ByVal pstrTo As String, ByVal pobjMessage As ISPFEmail) Implements ISPFEmailServer.SendEmail
            Using lobjMail As New MailMessage(mstrFrom, pstrTo, pobjMessage.SPFSubject, pobjMessage.SPFBody)
                lobjMail.IsBodyHtml = DirectCast(pobjMessage, SPFEmail).IsHtml
                Using lobjClient As New SmtpClient(mstrHost, mintPort)
                    lobjClient.Send(lobjMail)
                End Using
            End Using
        End Sub
    End Class

    ''' <summary>A message of the mail service.</summary>
    Public Class SPFEmail
        Implements ISPFEmail

        Friend Sub New(ByVal pblnHtml As Boolean)
            IsHtml = pblnHtml
        End Sub

        Friend ReadOnly Property IsHtml As Boolean
        Public Property SPFSubject As String Implements ISPFEmail.SPFSubject
        Public Property SPFBody As String Implements ISPFEmail.SPFBody
    End Class

End Namespace
