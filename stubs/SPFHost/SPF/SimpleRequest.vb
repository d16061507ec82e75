' Stand-in for the engineering-data server: a request this server sends to itself (a <Query>
' document with the session it runs in). Sent requests wait in Sent; the start runs them, in
' order, after the request that sent them.
Imports System.Xml

Namespace SPF

    Public Class SimpleRequest
        Private ReadOnly mstrServerURL As String
        Private ReadOnly mstrSessionID As String
        Private ReadOnly mstrClient As String
        Private ReadOnly mobjRequest As New XmlDocument()

        Public Sub New(ByVal pstrServerURL As String, ByVal pstrSessionID As String, ByVal pstrClient As String)
            mstrServerURL = pstrServerURL
            mstrSessionID = pstrSessionID
            mstrClient = pstrClient
            mobjRequest.AppendChild(mobjRequest.CreateElement("Query"))
        End Sub

        Public ReadOnly Property Request As XmlDocument
            Get
                Return mobjRequest
            End Get
        End Property

        ''' <summary>Adds an element with the value to the query.</summary>
        Public Sub AddQueryElement(ByVal pstrName As String, ByVal pstrValue As String)
            Dim lobjElement As XmlElement = mobjRequest.CreateElement(pstrName)
            lobjElement.InnerText = pstrValue
            mobjRequest.DocumentElement.AppendChild(lobjElement)
        End Sub

        ''' <summary>The requests sent and not yet run.</summary>
        Friend Shared ReadOnly Property Sent As New Queue(Of SimpleRequest)

        ''' <summary>Sends the request and returns without waiting for the reply.</summary>
        Public Sub ExecuteAsync()
            Sent.Enqueue(Me)
        End Sub
    End Class

End Namespace
