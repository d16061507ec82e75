' Queries the relationships whose DefUID equals the value sent in the request and returns them
' under a Reply node. The result is stored in the base class dictionary, which OnSerialize reads
' back. Configuration filtering is turned off only for the query and is restored afterwards,
' including when the query fails.
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Schema.Model
Imports SPF.Server.Context
Imports SPF.Diagnostics
Imports System.Xml
Imports SPF.Server.Components.Core.Serialization

Namespace APIs
	Public Class MMSGetRels
		Inherits ServerAPI

		Private mstrRelDEFUID As String

		Protected Overrides Sub OnDeSerialize()
			Dim lobjXMLHelper As New Utilities.XMLRequestHelper
			' The value is used unchanged as the DefUID filter, even when it is empty.
			mstrRelDEFUID = lobjXMLHelper.XMLSelectSingleNodeValue("DefUID")
		End Sub

		Protected Overrides Sub OnHandlerBody()
			Dim blnIgnoreConfiguration As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
			Try
				Dim lobjStopWatch As New System.Timers.StopWatch
				lobjStopWatch.Start()

				SPFRequestContext.Instance.IgnoreConfiguration = True

				' The expansion direction must be set before the relationship query runs, because
				' the query reads it.
				SPFRequestContext.Instance.QueryRequest.ExpandRelationDirection = DataAccess.ExpandRelationDirection.DBToSession
				SPFRequestContext.Instance.QueryRequest.AddQueryRelProperty("IRel", "DefUID", mstrRelDEFUID)
				MyBase.BaseDictionary = SPFRequestContext.Instance.QueryRequest.QueryForRelationship(DataAccess.QueryType.QueryRelForDuplicate, "")

				SPFRequestContext.Instance.IgnoreConfiguration = blnIgnoreConfiguration

			Catch lobjEx As Exception
				SPFRequestContext.Instance.IgnoreConfiguration = blnIgnoreConfiguration
				Tracing.[Error](TracingTypes.Server, lobjEx)
				Throw lobjEx
			End Try
		End Sub

		Protected Overrides Sub OnSerialize()
			Dim lxmlDataNode As XmlNode
			'Create a reply node, since the response element always contains at least 1 reply
			lxmlDataNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
			' With no relationships found, the Reply stays empty instead of holding an empty
			' serialized element.
			If MyBase.BaseDictionary IsNot Nothing AndAlso MyBase.BaseDictionary.Count > 0 Then
				lxmlDataNode.AppendChild(SPFRequestContext.Instance.Response.ImportNode(SPFRequestContext.Instance.Serializer.Serialize(MyBase.BaseDictionary, New EFXmlSerializationWriter), True))
			End If
		End Sub
	End Class
End Namespace
