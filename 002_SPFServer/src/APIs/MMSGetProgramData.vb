' Loads the objects of definition MMSProgram and expands them through the graph definition
' DGD_MMSProgramFileGraph, returning the expanded collection under a Reply node. Configuration
' filtering is switched off for the query. The caller's setting is put back on both the normal
' path and the error path. OnDeSerialize reads nothing, so the request carries no parameters.
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Schema.Model
Imports SPF.Server.Context
Imports SPF.Diagnostics
Imports System.Xml
Imports SPF.Server.Components.Core.Serialization
Imports System.Collections.Generic

Namespace APIs
	Public Class MMSGetProgramData
		Inherits ServerAPI

		Public Sub New()
			mstrGraphDefUIDForData = "DGD_MMSProgramFileGraph"
		End Sub

		Private mstrGraphDefUIDForData As String
		Private mcolProgramResult As StructuredObjectCollection

		Protected Overrides Sub OnDeSerialize()
			'do nothing
		End Sub

		Protected Overrides Sub OnHandlerBody()
			' Saved first so it can be restored afterwards, since the flag lives on the shared
			' request context and outlasts this call.
			Dim blnIgnoreConfiguration As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
			Try

				Dim lobjStopWatch As New System.Timers.StopWatch
				lobjStopWatch.Start()

				SPFRequestContext.Instance.IgnoreConfiguration = True

				SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSProgram")
				' The * name pattern runs together with the ObjDefUID filter added just above.
				Dim lcolAMSApplication As Schema.Collections.IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName("*")
				' When nothing matches, no expansion runs and the result stays Nothing, which
				' OnSerialize replaces with an empty collection.
				If lcolAMSApplication.Count > 0 Then
					Dim lcolCoreQueryResults As New Schema.Model.StructuredObjectCollection
					lcolCoreQueryResults.AddRange(lcolAMSApplication)
					SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(lcolCoreQueryResults)
					mcolProgramResult = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(mstrGraphDefUIDForData, False)
					lobjStopWatch.Stop()
					Tracing.Info(TracingTypes.Server, "Time elapsed for Server API MMSGetProgramData: " & lobjStopWatch.ToString())
				End If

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
			If mcolProgramResult Is Nothing Then
				mcolProgramResult = New StructuredObjectCollection
			End If
			Dim lxmlNew As XmlElement
			lxmlNew = SPFRequestContext.Instance.Serializer.Serialize(mcolProgramResult, New ExpandGraphSerializationWriter)
			lxmlDataNode.AppendChild(SPFRequestContext.Instance.Response.ImportNode(lxmlNew, True))
		End Sub
	End Class
End Namespace
