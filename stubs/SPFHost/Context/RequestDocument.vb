' Stand-in for the engineering-data server: the request of the current context. Paths ("X" or "/X")
' are taken from the request element, as XMLRequestHelper takes them.
Imports System.Xml
Imports SPF.Server.Utilities

Namespace SPF.Server.Context

    Public Class RequestDocument
        Inherits XmlDocument

        Public Overloads Function SelectNodes(ByVal pstrPath As String) As XmlNodeList
            If DocumentElement Is Nothing Then Return MyBase.SelectNodes("/*")
            Return DocumentElement.SelectNodes(XMLRequestHelper.RelativePath(pstrPath))
        End Function

        Public Overloads Function SelectSingleNode(ByVal pstrPath As String) As XmlNode
            If DocumentElement Is Nothing Then Return Nothing
            Return DocumentElement.SelectSingleNode(XMLRequestHelper.RelativePath(pstrPath))
        End Function
    End Class

End Namespace
