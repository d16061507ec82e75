' Returns report data for a set of machines over a date range. OnDeSerialize reads and checks the
' machine UIDs, model, dates and relationship flag and stores them in fields. OnHandlerBody loads
' the machines, times the call and asks MMSChartUtilities for the chart data. OnSerialize writes
' that collection under a Reply node with an MMSReporlSerializationWriter. The result field is the
' only hand-off from the handler to serialization.
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Schema.Model
Imports SPF.Server.Context
Imports SPF.Diagnostics
Imports System.Xml
Imports SPF.Server.Components.Core.Serialization
Imports System.Collections.Generic
Imports SPF.Server.Utilities

Namespace APIs

	''' <summary>
	''' A web API to get the report data for specific machines between the date range
	''' </summary>
	''' <remarks></remarks>
	Public Class MMSGetMachinesUsingReportData
		Inherits ServerAPI

		''' <summary>
		''' Keys are machine UIDs, each mapped to the domain MMSCore. The field stays Nothing when
		''' the request has no MachineUID node, and OnDeSerialize then raises an error.
		''' </summary>
		Private mcolMachineUIDs As SortedList
		''' <summary>
		''' Holds each distinct domain once. Because every UID is given MMSCore, it ends up with at
		''' most that one entry.
		''' </summary>
		Private mcolMachineDomainUIDs As New SortedList
		Private mstrStartDate As String = ""
		Private mstrEndDate As String = ""
		Private mstrMMSModel As String = ""
		Private mbIncludeRelationship As Boolean = False
		Private mcolChartDataResult As StructuredObjectCollection

		Protected Overrides Sub OnDeSerialize()
			Dim lobjXMLHelper As New Utilities.XMLRequestHelper
			Dim lstrIncludeRelationship As String

			'Get the machines uids to get the report data for
			If SPFRequestContext.Instance.Request.SelectNodes("/MachineUID").Count > 0 Then
				mcolMachineUIDs = New SortedList
				For Each lobjNode As XmlNode In SPFRequestContext.Instance.Request.SelectNodes("/MachineUID")
					mcolMachineUIDs.Add(lobjNode.InnerText, "MMSCore")
					If Not mcolMachineDomainUIDs.ContainsKey("MMSCore") Then
						mcolMachineDomainUIDs.Add("MMSCore", "MMSCore")
					End If
				Next
			End If
			If mcolMachineUIDs Is Nothing OrElse mcolMachineUIDs.Count < 1 Then
				Throw New Exception("Machine UIDs are not provided in the request for MMSGetMachinesUsingReportData")
			End If

			'Get the model
			mstrMMSModel = lobjXMLHelper.XMLSelectSingleNodeValue("MMSModel")
			If mstrMMSModel = "" Then
				Throw New Exception("MMSModel is not provided in the request for MMSGetMachinesUsingReportData")
			End If

			'Get the start date
			mstrStartDate = lobjXMLHelper.XMLSelectSingleNodeValue("StartDate")
			If mstrStartDate = "" Then
				Throw New Exception("Start Date is not provided in the request for MMSGetMachinesUsingReportData")
			End If

			'Get the end date
			mstrEndDate = lobjXMLHelper.XMLSelectSingleNodeValue("EndDate")
			If mstrEndDate = "" Then
				Throw New Exception("End Data is not provided in the request for MMSGetMachinesUsingReportData")
			End If

			'Get the include relationship
			lstrIncludeRelationship = lobjXMLHelper.XMLSelectSingleNodeValue("IncludeRelationship")
			' An empty or unparsable value leaves the flag False, because TryParse writes False on
			' failure. Only text that Boolean.TryParse accepts, such as "true", turns the flag on.
			If Not lstrIncludeRelationship = String.Empty Then
				Boolean.TryParse(lstrIncludeRelationship, mbIncludeRelationship)
			End If

		End Sub

		Protected Overrides Sub OnHandlerBody()
			Try

				' The comparer is set before the data call so the chart utility orders objects by
				' CreationDate, oldest first.
				Dim lobjMMSChartUtilities As New MMSChartUtilities
				'To sort the objects in the collection
				lobjMMSChartUtilities.MMSComparer = New MMSClassComparer("IObject", "CreationDate", MMSSortOrder.Ascending)

				'Get all the machines
				Dim lcolMachines As Schema.Collections.IObjectDictionary = SPFRequestContext.Instance.QueryRequest.GetObjectsByUIDsAndDomain(mcolMachineUIDs, mcolMachineDomainUIDs)

				Dim lobjStopWatch As Stopwatch = New Stopwatch
				lobjStopWatch.Start()
				mcolChartDataResult = lobjMMSChartUtilities.MMSGetMachineUsingReportData(mstrMMSModel, lcolMachines, mstrStartDate, mstrEndDate, mbIncludeRelationship)
				lobjStopWatch.Stop()
				Tracing.Info(TracingTypes.Reporting, "Machines Count: " & lcolMachines.Count & ", Time for MMSGetMachinesUsingReportData: " & lobjStopWatch.Elapsed.ToString())
			Catch lobjEx As Exception
				Tracing.[Error](TracingTypes.Server, lobjEx)
				Throw lobjEx
			End Try
		End Sub

		Protected Overrides Sub OnSerialize()
			Dim lxmlDataNode As XmlNode
			'Create a reply node, since the response element always contains at least 1 reply
			lxmlDataNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
			' When no result was set, an empty collection is serialized, so the Reply still gets a
			' child element.
			If mcolChartDataResult Is Nothing Then
				mcolChartDataResult = New StructuredObjectCollection
			End If

			Dim lobjStopWatch As Stopwatch = New Stopwatch
			lobjStopWatch.Start()
			'Serialize all the data (serialization is the same for the different types of charts)
			Dim lxmlNew As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(mcolChartDataResult, New MMSReporlSerializationWriter("MMSMachine"))
			lxmlDataNode.AppendChild(SPFRequestContext.Instance.Response.ImportNode(lxmlNew, True))
			lobjStopWatch.Stop()

			Tracing.Info(TracingTypes.Reporting, "Time taken to serialize in API MMSGetMachinesUsingReportData: " & lobjStopWatch.Elapsed.ToString())
		End Sub
	End Class

End Namespace
