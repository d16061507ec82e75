' Looks up the product revisions for a product ID, expands them through the
' DGD_MMSProductLinesGraph graph definition, and writes each resulting object into a Reply
' element. OnDeSerialize reads the ID, OnHandlerBody fills mobjAssemblyLines, and OnSerialize
' reads it, so the handler body must run before serialization.
Imports System
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Context
Imports SPF.Server.Schema.Model
Imports SPF.Server.Serializers
Imports SPF.Server.Utilities

Namespace SPF.Server.APIs
	Public Class MMSGetAssemblyLines
		Inherits ServerAPI

		Private mstrProductID As String = String.Empty

		Private mobjAssemblyLines As StructuredObjectCollection

		Protected Overrides Sub OnDeSerialize()
			Dim objXMLRequestHelper As New XMLRequestHelper
			mstrProductID = objXMLRequestHelper.XMLSelectSingleNodeValue("ProductID")
		End Sub

		Protected Overrides Sub OnHandlerBody()
			' 1. Get product revision object from MMS objects
			' 2. Get all line objects from the product revision object

			Dim objProductRevs As Schema.Collections.IObjectDictionary = TCIntCommonUtilities.GetProducts(mstrProductID, String.Empty)

			' Set to an empty collection first, so OnSerialize finds a non-null collection when no
			' revision matches.
			mobjAssemblyLines = New StructuredObjectCollection
			If objProductRevs.Count > 0 Then
				Dim colNew As StructuredObjectCollection = New StructuredObjectCollection
				colNew.AddRange(objProductRevs)
				' The revisions are queued as roots for the graph expansion that the next line
				' runs.
				SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(colNew)
				mobjAssemblyLines = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew("DGD_MMSProductLinesGraph", False)
			End If
		End Sub

		Protected Overrides Sub OnSerialize()
			' The Reply element is appended even when nothing matched, so the client then gets an
			' empty Reply.
			Dim fnodVehiclesSimpleReply As Xml.XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

			If mobjAssemblyLines.Count > 0 Then
				Dim fobjProductSerializer As New ProductSerializer

				For Each objAssemblyLine As StructuredObject In mobjAssemblyLines
					fobjProductSerializer.SerializeProduct(fnodVehiclesSimpleReply, objAssemblyLine)
				Next
			End If
		End Sub
	End Class
End Namespace
