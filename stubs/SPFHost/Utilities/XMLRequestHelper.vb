' Stand-in for the engineering-data server: reads values from the request of the current context.
' A path ("X", "/X" or "X/Y") is taken from the request element (the document element).
Imports System.Xml
Imports SPF.Server.Context

Namespace SPF.Server.Utilities

    Public Class XMLRequestHelper

        Private Shared ReadOnly Property RequestElement As XmlNode
            Get
                Return SPFRequestContext.Instance.Request.DocumentElement
            End Get
        End Property

        Friend Shared Function RelativePath(ByVal pstrPath As String) As String
            Return pstrPath.TrimStart("/"c)
        End Function

        Public Function XMLSelectSingleNode(ByVal pstrPath As String) As XmlNode
            If RequestElement Is Nothing Then Return Nothing
            Return RequestElement.SelectSingleNode(RelativePath(pstrPath))
        End Function

        Public Function XMLSelectNodes(ByVal pstrPath As String) As XmlNodeList
            If RequestElement Is Nothing Then Return New XmlDocument().SelectNodes("*")
            Return RequestElement.SelectNodes(RelativePath(pstrPath))
        End Function

        ''' <summary>The text of the node at the path; empty when the request has none.</summary>
        Public Function XMLSelectSingleNodeValue(ByVal pstrPath As String) As String
            Dim lobjNode As XmlNode = XMLSelectSingleNode(pstrPath)
            If lobjNode Is Nothing Then Return String.Empty
            Return lobjNode.InnerText
        End Function

    End Class

End Namespace
