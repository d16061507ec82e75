' Returns detail information for one product by expanding its part revisions through a graph
' definition. OnDeSerialize requires a ProductID and lets ProductDetails choose the graph
' definition. OnHandlerBody finds the first part master for the product and expands all of its
' revisions. OnSerialize writes the resulting collection, or an empty one, into the Reply element.
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities

Namespace SPF.Server.APIs
Public Class MMSGetPartDetailsInfo
    Inherits ServerAPI
    ''' <summary>
    ''' This is the default graph. A ProductDetails value of "IncludeDocuments" switches to
    ''' DGD_MMSPartDetailWithDocs and "DocumentsOnly" switches to DGD_MMSPartDetailDocsOnly, both
    ''' compared ignoring case. Any other value keeps this default.
    ''' </summary>
    Private mstrGraphDefUID As String = "DGD_MMSPartDetailInfoGraph"
    Private mstrProductID As String = ""
    Private mcolResults As StructuredObjectCollection

    Protected Overrides Sub OnDeSerialize()
        Dim objXMLHelper As New XMLRequestHelper
        mstrProductID = objXMLHelper.XMLSelectSingleNodeValue("ProductID")
        ' A missing or empty ProductID stops the request here, before any query runs.
        If String.IsNullOrEmpty(mstrProductID) Then Throw New System.Exception("ProductID is not given in ServerAPI MMSGetPartDetailsInfo")
        Dim sProductDetails As String = objXMLHelper.XMLSelectSingleNodeValue("ProductDetails")
        If Not String.IsNullOrEmpty(sProductDetails) Then
            If sProductDetails.Equals("IncludeDocuments", StringComparison.InvariantCultureIgnoreCase) Then
                mstrGraphDefUID = "DGD_MMSPartDetailWithDocs"
            ElseIf sProductDetails.Equals("DocumentsOnly", StringComparison.InvariantCultureIgnoreCase) Then
                mstrGraphDefUID = "DGD_MMSPartDetailDocsOnly"
            End If
        End If
    End Sub

    Protected Overrides Sub OnHandlerBody()
        Dim objPartMaster As ISPFDocumentMaster = Nothing
        Dim objParts As Schema.Collections.IObjectDictionary = TCIntCommonUtilities.GetParts(mstrProductID, String.Empty)
        ' If there are no parts, mcolResults stays Nothing, and OnSerialize turns that into an
        ' empty collection.
        If objParts Is Nothing Then Exit Sub
        Dim objEnumerator As Schema.Collections.IObjectEnumerator = objParts.GetEnumerator
        While objEnumerator.MoveNext
            If objEnumerator.Value.ClassDefinitionUID = "SPFDesignDocMaster" Then
                objPartMaster = objEnumerator.Value.Interfaces.Item("ISPFDocumentMaster")
                mcolResults = GetDetailsInforForPart(objPartMaster)
                Exit While
            End If
        End While
        objEnumerator = Nothing
    End Sub

    Protected Overrides Sub OnSerialize()
        Dim objReplyNode As Xml.XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
        ' Makes sure the reply always holds a serialized collection, even when no part master was
        ' found.
        If mcolResults Is Nothing Then mcolResults = New Schema.Model.StructuredObjectCollection
        Dim objXML As Xml.XmlElement = SPFRequestContext.Instance.Serializer.Serialize(mcolResults, New Components.Core.Serialization.EFXmlSerializationWriter)
        objReplyNode.AppendChild(SPFRequestContext.Instance.Response.ImportNode(objXML, True))

    End Sub

    ''' <summary>
    ''' Queues every revision of the master as an expansion root, then runs the selected graph
    ''' definition over them and returns the expanded objects.
    ''' </summary>
    Private Function GetDetailsInforForPart(ByVal pobjPartMaster As Schema.Interface.Generated.ISPFDocumentMaster) As StructuredObjectCollection
        Dim objSC As New StructuredObjectCollection
        objSC.AddRange(pobjPartMaster.GetDocumentRevisions(False))
        SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(objSC)
        Return SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(mstrGraphDefUID, False)
    End Function

    ''' <summary>
    ''' Overload for at most two revisions. Nothing arguments are skipped, and the previous revision
    ''' is added before the current one.
    ''' </summary>
    Private Function GetDetailsInforForPart(ByVal pobjCurrentPartRevision As Schema.Interface.Generated.IObject, ByVal pobjPreviousPartRevision As Schema.Interface.Generated.IObject) As StructuredObjectCollection
        Dim objSC As New StructuredObjectCollection
        If Not pobjPreviousPartRevision Is Nothing Then
            objSC.Add(pobjPreviousPartRevision)
        End If
        If Not pobjCurrentPartRevision Is Nothing Then
            objSC.Add(pobjCurrentPartRevision)
        End If
        SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(objSC)
        Return SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(mstrGraphDefUID, False)
    End Function
End Class
End Namespace
