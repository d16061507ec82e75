' Stand-in for the engineering-data server: an exception written as XML (type, message, stack and
' inner exceptions), as the server returns errors.
Imports System.Xml

Namespace SPF.Server.Utilities

    Public Class SerializableException
        Private ReadOnly mobjException As Exception

        Private Sub New(ByVal pobjException As Exception)
            mobjException = pobjException
        End Sub

        Public Shared Function FromException(ByVal pobjException As Exception) As SerializableException
            Return New SerializableException(pobjException)
        End Function

        Public Function ToXml() As XmlDocument
            Dim lobjDocument As New XmlDocument()
            Dim lobjParent As XmlNode = lobjDocument
            Dim lobjException As Exception = mobjException
            While lobjException IsNot Nothing
                Dim lobjElement As XmlElement = lobjDocument.CreateElement(If(lobjParent Is lobjDocument, "Exception", "InnerException"))
                lobjElement.SetAttribute("Type", lobjException.GetType().FullName)
                lobjElement.AppendChild(lobjDocument.CreateElement("Message")).InnerText = lobjException.Message
                lobjElement.AppendChild(lobjDocument.CreateElement("StackTrace")).InnerText = If(lobjException.StackTrace, String.Empty)
                lobjParent.AppendChild(lobjElement)
                lobjParent = lobjElement
                lobjException = lobjException.InnerException
            End While
            Return lobjDocument
        End Function
    End Class

End Namespace
