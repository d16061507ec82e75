Imports System
Imports Microsoft.VisualBasic
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Context
Imports SPF.Server.Schema.Model
Imports SPF.Server.Serializers
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Metadata
Imports SPF.Server.Utilities

Namespace SPF.Server.APIs
    ''' <summary>
    ''' Answers a request for a product's parts. It reads a product name and ID from the request
    ''' XML, looks up the parts by both values, and writes them under a Reply element of the
    ''' response. The steps hand data along through shared state: the two fields feed OnHandlerBody,
    ''' and BaseDictionary feeds OnSerialize. So OnDeSerialize must run before OnHandlerBody, and
    ''' OnHandlerBody before OnSerialize.
    ''' </summary>
    Public Class MMSGetParts
        Inherits ServerAPI
        Private mstrProductName As String = ""
        Private mstrProductID As String = ""

        ''' <summary>
        ''' Each value is read by its node name from the request XML and kept for the lookup.
        ''' </summary>
        Protected Overrides Sub OnDeSerialize()
            Dim objXmlRequestHelper As XMLRequestHelper = New XMLRequestHelper()
            mstrProductName = objXmlRequestHelper.XMLSelectSingleNodeValue("ProductName")
            mstrProductID = objXmlRequestHelper.XMLSelectSingleNodeValue("ProductID")
        End Sub

        Protected Overrides Sub OnHandlerBody()
            ' Either value may be empty, and the result may be Nothing. OnSerialize handles both
            ' cases.
            BaseDictionary = TCIntCommonUtilities.GetParts(mstrProductID, mstrProductName)
        End Sub

        Protected Overrides Sub OnSerialize()

            ' Nothing and an empty dictionary take the same branch, so both give the same
            ' empty-Container reply.
            If (BaseDictionary IsNot Nothing AndAlso BaseDictionary.Count > 0) Then
                Dim fnodSimpleReply As Xml.XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
                Dim fobjProductSerializer As ProductSerializer = New ProductSerializer()
                ' The parts are written as children of the Reply node created just above.
                fobjProductSerializer.SerializeFlatParts(fnodSimpleReply, BaseDictionary)
            Else
                ' With no parts the reply still has a Reply root, holding an empty Container
                ' child.
                Dim fnodSimpleReply As Xml.XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
                Dim fnodProductsAssembliesContainer As Xml.XmlNode = fnodSimpleReply.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Container"))
            End If
        End Sub
    End Class
End Namespace
