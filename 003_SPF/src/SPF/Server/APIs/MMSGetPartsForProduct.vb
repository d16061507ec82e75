' Returns every sub-component beneath a product as a flat sequence of product entries in a Reply
' element. OnDeSerialize requires both ProductID and ProductRevision. OnHandlerBody resolves the
' product and collects its sub-components into mobjParts. OnSerialize writes each collected entry
' with ProductSerializer.
Imports System.Web
Imports System.Xml
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Context
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Serializers
Imports SPF.Server.Utilities

Namespace SPF.Server.APIs
    ''' <summary>
    ''' MMSGetPartsForProduct
    ''' </summary>
    Public Class MMSGetPartsForProduct
        Inherits ServerAPI
        Private mstrProductID As String = ""
        Private mstrProductRevision As String = ""
        Private mobjProduct As IObject
        Private mobjParts As StructuredObjectCollection

        Protected Overrides Sub OnDeSerialize()
            Dim objHelper As New XMLRequestHelper

            mstrProductID = objHelper.XMLSelectSingleNodeValue("ProductID")
            If String.IsNullOrWhiteSpace(mstrProductID) Then
                Throw New Exception("ProductID is not provided in the server request for MMSGetPartsForProduct")
            End If
            mstrProductRevision = objHelper.XMLSelectSingleNodeValue("ProductRevision")
            If String.IsNullOrWhiteSpace(mstrProductRevision) Then
                Throw New Exception("ProductRevision is not provided in the server request for MMSGetPartsForProduct")
            End If
        End Sub

        Protected Overrides Sub OnHandlerBody()
            'Find the Product Object first.
            mobjProduct = TCIntCommonUtilities.GetAssemblyByProductID(mstrProductID)
            If mobjProduct Is Nothing Then
                Throw New Exception("Product with ID=" & mstrProductID & ", revision=" & mstrProductRevision & " not found in database.")
            End If

            mobjParts = New StructuredObjectCollection
            Dim intCurrentTopLevel As Integer = 0
            ' -1 is passed as the level argument, where MMSGetAssemblyLine passes the request's
            ' ProductLevel instead.
            TCIntCommonUtilities.GetSubComponents(mobjProduct, mobjParts, intCurrentTopLevel, -1)
        End Sub

        Protected Overrides Sub OnSerialize()
            Dim replyNode As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
            Dim objSerializer As New ProductSerializer
            ' Each StructuredObject is serialized separately and appended directly under Reply, in
            ' collection order.
            For Each objPart As SPF.Server.Schema.Model.StructuredObject In mobjParts
                objSerializer.SerializeProduct(replyNode, objPart)
            Next
        End Sub
    End Class
End Namespace
