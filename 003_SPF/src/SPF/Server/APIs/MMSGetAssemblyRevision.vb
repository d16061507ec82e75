' Looks up a single assembly revision by product name, product ID or both, together with a
' required revision, and returns it serialized in a Reply element. OnDeSerialize rejects requests
' that lack the revision or lack both name and ID. OnHandlerBody stores the lookup result in
' BaseItem. OnSerialize writes that item out, or an empty Container when nothing was found.
Imports System.Web
Imports System.Xml
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities

Namespace SPF.Server.APIs
    ''' <summary>
    ''' MMSGetAssemblyRevision
    ''' </summary>
    Public Class MMSGetAssemblyRevision
        Inherits ServerAPI
        Private mstrProductName As String = ""
        Private mstrProductID As String = ""
        Private mstrProductRevision As String = ""

        Protected Overrides Sub OnDeSerialize()
            'Parse the request node and grab all we need.
            Dim objHelper As New XMLRequestHelper

            mstrProductName = objHelper.XMLSelectSingleNodeValue("ProductName")
            mstrProductID = objHelper.XMLSelectSingleNodeValue("ProductID")
            ' Only one of the two identifiers is needed; this throws only when both are blank or
            ' whitespace.
            If String.IsNullOrWhiteSpace(mstrProductName) AndAlso String.IsNullOrWhiteSpace(mstrProductID) Then
                Throw New Exception("Product Name and Product ID are both not provided in the server request for MMSGetAssemblyRevision")
            End If
            mstrProductRevision = objHelper.XMLSelectSingleNodeValue("ProductRevision")
            If String.IsNullOrWhiteSpace(mstrProductRevision) Then
                Throw New Exception("ProductRevision is not provided in the server request for MMSGetAssemblyRevision")
            End If

        End Sub

        Protected Overrides Sub OnHandlerBody()
            ' Branches go from most specific to least: with both name and ID the combined lookup
            ' is used, otherwise whichever one is present.
            If Not String.IsNullOrWhiteSpace(mstrProductName) AndAlso Not String.IsNullOrWhiteSpace(mstrProductID) Then
                Me.BaseItem = TCIntCommonUtilities.GetAssemblyByNameIDAndProductRevision(mstrProductName, mstrProductID, mstrProductRevision)
            ElseIf Not String.IsNullOrWhiteSpace(mstrProductName) Then
                Me.BaseItem = TCIntCommonUtilities.GetAssemblyByNameAndProductRevision(mstrProductName, mstrProductRevision)
            ElseIf Not String.IsNullOrWhiteSpace(mstrProductID) Then
                Me.BaseItem = TCIntCommonUtilities.GetAssemblyByProductIDAndRevision(mstrProductID, mstrProductRevision)
            End If
        End Sub

        Protected Overrides Sub OnSerialize()
            If Me.BaseItem IsNot Nothing Then
                Dim replyNode As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
                ' ImportNode makes a deep copy owned by the Response document, which is what lets
                ' it be appended under Reply.
                Dim assemblyNode As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(Me.BaseItem, New EFXmlSerializationWriter)
                replyNode.AppendChild(SPFRequestContext.Instance.Response.ImportNode(assemblyNode, True))
            Else
                ' A revision that was not found still yields a well-formed reply: a Reply holding
                ' one empty Container element.
                Dim replyNode As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
                Dim containerNode As XmlNode = replyNode.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Container"))
            End If
        End Sub
    End Class
End Namespace
