' Looks up one assembly by product ID, product name or both, and writes it back to the client as
' XML. OnDeSerialize fills the two fields from the request. OnHandlerBody reads those fields to
' choose a lookup and stores the hit in BaseItem. OnSerialize then turns BaseItem into the reply,
' so the three steps depend on running in that order.
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Utilities

Namespace SPF.Server.APIs
Public Class MMSGetAssembly
    Inherits ServerAPI


#Region "Member Variables"

    ''' <summary>
    ''' Both fields stay empty strings unless the request supplies the matching node, and
    ''' OnHandlerBody treats blank or whitespace values as absent.
    ''' </summary>
    Private mstrProductName As String = ""
    Private mstrProductID As String = ""

#End Region


    ''' <summary>
    ''' Gets the product name and product ID from the client request
    ''' </summary>
    Protected Overrides Sub OnDeSerialize()
        Dim objXMLRequestHelper As XMLRequestHelper

        objXMLRequestHelper = New XMLRequestHelper()

        mstrProductName = objXMLRequestHelper.XMLSelectSingleNodeValue("ProductName")
        mstrProductID = objXMLRequestHelper.XMLSelectSingleNodeValue("ProductID")

        ' A request with at least one usable key passes, and it is rejected before any lookup only
        ' when both are blank.
        If String.IsNullOrWhiteSpace(mstrProductName) AndAlso String.IsNullOrWhiteSpace(mstrProductID) Then
            Throw New Exception("Product Name and Product ID are both not provided in the server request for MMSGetAssembly")
        End If

    End Sub


    Protected Overrides Sub OnHandlerBody()
        ' The combined lookup is used when both keys are given; otherwise whichever single key is
        ' non-blank decides the lookup.
        If Not String.IsNullOrWhiteSpace(mstrProductName) AndAlso Not String.IsNullOrWhiteSpace(mstrProductID) Then
            ' get part by product Id and name
            Me.BaseItem = TCIntCommonUtilities.GetAssemblyByProductIdAndName(mstrProductID, mstrProductName)
        ElseIf Not String.IsNullOrWhiteSpace(mstrProductID) Then
            ' get part by product Id
            Me.BaseItem = TCIntCommonUtilities.GetAssemblyByProductID(mstrProductID)
        ElseIf Not String.IsNullOrWhiteSpace(mstrProductName) Then
            ' get part by product name
            Me.BaseItem = TCIntCommonUtilities.GetAssemblyByName(mstrProductName)
        End If
        Return

    End Sub


    Protected Overrides Sub OnSerialize()
        If Me.BaseItem IsNot Nothing Then
            ' get the Reply and Object
            Dim nod As Xml.XmlNode = Context.SPFRequestContext.Instance.Response.AppendChild(Context.SPFRequestContext.Instance.Response.CreateElement("Reply"))
            ' The serialized element is deep-imported into the Response document, because an
            ' XmlDocument only accepts child nodes that belong to it.
            Dim el As Xml.XmlElement = Context.SPFRequestContext.Instance.Serializer.Serialize(Me.BaseItem, New Components.Core.Serialization.EFXmlSerializationWriter())
            nod.AppendChild(Context.SPFRequestContext.Instance.Response.ImportNode(el, True))
        Else
            ' When nothing matched, the reply holds an empty Container element rather than an
            ' error.
            Dim nod As Xml.XmlNode = Context.SPFRequestContext.Instance.Response.AppendChild(Context.SPFRequestContext.Instance.Response.CreateElement("Reply"))
            Dim nodContainer As Xml.XmlNode = nod.AppendChild(Context.SPFRequestContext.Instance.Response.CreateElement("Container"))
        End If
    End Sub

End Class
End Namespace
