' Lists the products that match a search and reports the latest revision of each. OnDeSerialize
' reads the product name, ID, TopLine flag and CreatedInDays filter. OnHandlerBody passes these to
' TCIntCommonUtilities.GetProducts and stores the result in BaseDictionary. OnSerialize then
' writes one Product element, with ID, Name and Revision, for each part master that has a latest
' revision.
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities

Namespace SPF.Server.APIs
Public Class MMSGetProducts
    Inherits ServerAPI

    Private mstrProductName As String = ""
    Private mstrProductID As String = ""
    ''' <summary>
    ''' Stays True unless the request's TopLine value parses as False.
    ''' </summary>
    Private mbIsTopLine As Boolean = True
    ''' <summary>
    ''' Passed to GetProducts as text without being checked here.
    ''' </summary>
    Private mstrCreatedInDays As String
    Protected Overrides Sub OnDeSerialize()
        Dim objXMLHelper As New XMLRequestHelper
        mstrProductName = objXMLHelper.XMLSelectSingleNodeValue("ProductName")
        mstrProductID = objXMLHelper.XMLSelectSingleNodeValue("ProductID")

        Dim sValue As String = objXMLHelper.XMLSelectSingleNodeValue("TopLine")
        ' TryParse sets its result to False when it fails, so it parses into a local first. A
        ' TopLine value that is not "True" or "False" (any case) keeps the default.
        Dim bTopLine As Boolean
        If Boolean.TryParse(sValue, bTopLine) Then mbIsTopLine = bTopLine
        mstrCreatedInDays = objXMLHelper.XMLSelectSingleNodeValue("CreatedInDays")
    End Sub

    Protected Overrides Sub OnHandlerBody()
        BaseDictionary = TCIntCommonUtilities.GetProducts(mstrProductID, mstrProductName, mbIsTopLine, mstrCreatedInDays)
    End Sub

    Protected Overrides Sub OnSerialize()
        ' An empty or missing result gives a Reply that holds an empty Container element instead
        ' of Products.
        If Not BaseDictionary Is Nothing AndAlso BaseDictionary.Count > 0 Then
            Dim objReplyNode As Xml.XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
            Dim objContainerNode As Xml.XmlNode = objReplyNode.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Products"))

            Dim objEnumerator As Schema.Collections.IObjectEnumerator = BaseDictionary.GetEnumerator
            While objEnumerator.MoveNext
                Dim objPart As SPF.Server.Schema.Interface.Generated.IObject = objEnumerator.Value
                ' Objects of other classes are skipped, so a non-empty result can still produce an
                ' empty Products element.
                If objPart.ClassDefinitionUID = "SPFDesignDocMaster" Then
                    Dim pobjSPFDocumentMaster As Schema.Interface.Generated.ISPFDocumentMaster = objPart.Interfaces.Item("ISPFDocumentMaster")
                    Dim objLatestProductRevision As Schema.Interface.Generated.IObject = Nothing
                    Dim objRevisions As Schema.Collections.IObjectDictionary = pobjSPFDocumentMaster.GetLatestRevisions

                    ' After sorting on ProductRevisionRevision, the loop keeps the last revision
                    ' in that order, and that revision is the one reported.
                    objRevisions.Sort("IMMSExternalProductRevision", "ProductRevisionRevision")
                    Dim objEnumRevisions As Schema.Collections.IObjectEnumerator = objRevisions.GetEnumerator
                    While objEnumRevisions.MoveNext
                        objLatestProductRevision = objEnumRevisions.Value
                    End While
                    objEnumRevisions = Nothing
                    ' A master with no latest revisions produces no Product element.
                    If Not objLatestProductRevision Is Nothing Then
                        Dim objProduct As Xml.XmlNode = SPFRequestContext.Instance.Response.CreateElement("Product")

                        Dim objIDAttr As Xml.XmlAttribute = SPFRequestContext.Instance.Response.CreateAttribute("ID")
                        ' ID and Revision come from the chosen revision's
                        ' IMMSExternalProductRevision properties, while Name comes from the part
                        ' master itself.
                        objIDAttr.InnerText = objLatestProductRevision.Interfaces("IMMSExternalProductRevision").Properties.Item("ProductID").ToDisplayValue
                        objProduct.Attributes.SetNamedItem(objIDAttr)
                        Dim objNameAtttr As Xml.XmlAttribute = SPFRequestContext.Instance.Response.CreateAttribute("Name")
                        objNameAtttr.InnerText = objPart.Name
                        objProduct.Attributes.SetNamedItem(objNameAtttr)
                        Dim objRevitionAttr As Xml.XmlAttribute = SPFRequestContext.Instance.Response.CreateAttribute("Revision")
                        objRevitionAttr.InnerText = objLatestProductRevision.Interfaces("IMMSExternalProductRevision").Properties.Item("ProductRevisionRevision").ToDisplayValue
                        objProduct.Attributes.SetNamedItem(objRevitionAttr)

                        objContainerNode.AppendChild(objProduct)
                    End If
                End If
            End While
            objEnumerator = Nothing
        Else
            Dim objReplyNode As Xml.XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
            Dim objContainerNode As Xml.XmlNode = objReplyNode.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Container"))
        End If
    End Sub
End Class
End Namespace
