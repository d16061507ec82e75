' Stand-in for the engineering-data server: its mail service. A message goes by SMTP to the mail
' server and port the start's settings name, or, when a pick-up folder is given (the start's
' SMTPPickupFolder setting), is written there as one .eml file by the mail client's own pick-up
' folder delivery, where a run and a test read it.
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

        ''' <summary>The folder each message is written to as a .eml file instead of being sent by SMTP (none: SMTP).</summary>
        Public Property PickupFolder As String

        Public Function NewMessage(ByVal pblnHtml As Boolean) As ISPFEmail Implements ISPFEmailServer.NewMessage
            Return New SPFEmail(pblnHtml)
        End Function

        Public Sub SendEmail(ByVal pstrTo As String, ByVal pobjMessage As ISPFEmail) Implements ISPFEmailServer.SendEmail
            Using lobjMail As New MailMessage(mstrFrom, pstrTo, pobjMessage.SPFSubject, pobjMessage.SPFBody)
                lobjMail.IsBodyHtml = DirectCast(pobjMessage, SPFEmail).IsHtml
                Using lobjClient As New SmtpClient(mstrHost, mintPort)
                    If Not String.IsNullOrEmpty(PickupFolder) Then
                        IO.Directory.CreateDirectory(PickupFolder)
                        lobjClient.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory
                        lobjClient.PickupDirectoryLocation = PickupFolder
                    End If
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
