' Returns report objects between two dates, optionally limited to a list of machines, sorted and
' expanded through the DGD_MMSReportFileGraph graph definition. OnDeSerialize reads the dates,
' machine UIDs and sort settings and builds the comparer. OnHandlerBody picks the report query
' according to whether any machines were given, then sorts the hits and expands them. OnSerialize
' writes the expanded collection under a Reply node. The dates are passed to the report queries
' exactly as read.
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Schema.Model
Imports SPF.Server.Context
Imports SPF.Diagnostics
Imports System.Xml
Imports SPF.Server.Components.Core.Serialization
Imports System.Collections.Generic
Imports System.Collections

Namespace APIs

	Public Class MMSWebGetReportData
		Inherits ServerAPI

		Public Sub New()
			mstrGraphDefUIDForData = "DGD_MMSReportFileGraph"
		End Sub

		Private mstrGraphDefUIDForData As String
		Private mstrStartDate As String = ""
		Private mstrEndDate As String = ""
		''' <summary>
		''' Stays Nothing when the request holds no MachineUID nodes, which switches the handler to
		''' the query that filters by date only.
		''' </summary>
		Private mcolMachineUIDs As SortedList
		Private mcolMachineDomainUIDs As New SortedList
		Private mcolWebReportDataResult As StructuredObjectCollection
		''' <summary>
		''' Built once in OnDeSerialize from SortProperty and SortOrder, and used by OnHandlerBody
		''' to sort the reports.
		''' </summary>
		Private mobjMMSComparer As IComparer
		Private mstrSortProperty As String = ""
		Private mstrSortOrder As String = ""

		Protected Overrides Sub OnDeSerialize()
			Dim lobjXMLHelper As New Utilities.XMLRequestHelper

			mstrStartDate = lobjXMLHelper.XMLSelectSingleNodeValue("StartDate")
			mstrEndDate = lobjXMLHelper.XMLSelectSingleNodeValue("EndDate")

			'Get the machines uids to get the report data for
			If SPFRequestContext.Instance.Request.SelectNodes("/MachineUID").Count > 0 Then
				mcolMachineUIDs = New SortedList
				' SortedList.Add throws on a repeated key, so a machine UID listed twice fails the
				' request.
				For Each lobjNode As XmlNode In SPFRequestContext.Instance.Request.SelectNodes("/MachineUID")
					mcolMachineUIDs.Add(lobjNode.InnerText, "MMSCore")
					If Not mcolMachineDomainUIDs.ContainsKey("MMSCore") Then
						mcolMachineDomainUIDs.Add("MMSCore", "MMSCore")
					End If
				Next
			End If

			mstrSortProperty = lobjXMLHelper.XMLSelectSingleNodeValue("SortProperty")
			If String.IsNullOrEmpty(mstrSortProperty) Then
				mstrSortProperty = "CreationDate"
			End If

			mstrSortOrder = lobjXMLHelper.XMLSelectSingleNodeValue("SortOrder")

			' Only "ASC", in any letter case, gives ascending order; an empty value or any other
			' text, such as "DESC" or "xyz", gives descending. With no SortProperty the default is
			' CreationDate descending.
			If String.IsNullOrEmpty(mstrSortOrder) OrElse mstrSortOrder.ToUpper <> "ASC" Then
				mobjMMSComparer = New MMSClassComparer("IObject", mstrSortProperty, MMSSortOrder.Descending)
			Else
				mobjMMSComparer = New MMSClassComparer("IObject", mstrSortProperty, MMSSortOrder.Ascending)
			End If


		End Sub


		Protected Overrides Sub OnHandlerBody()
			Try
				Dim lobjStopWatch As New System.Timers.StopWatch
				lobjStopWatch.Start()

				' Starting from an empty collection means that, when no reports match,
				' serialization writes an empty result instead of failing on Nothing.
				mcolWebReportDataResult = New StructuredObjectCollection
				Dim lcolReportObjects As Schema.Collections.IObjectDictionary = Nothing
				If mcolMachineUIDs IsNot Nothing AndAlso mcolMachineUIDs.Count > 0 Then
					Dim lcolMachines As Schema.Collections.IObjectDictionary = SPFRequestContext.Instance.QueryRequest.GetObjectsByUIDsAndDomain(mcolMachineUIDs, mcolMachineDomainUIDs)
					lcolReportObjects = Utilities.MMSCommonUtilities.GetReportsBetweenDatesForMachines(mstrStartDate, mstrEndDate, lcolMachines, Nothing)
				Else
					lcolReportObjects = Utilities.MMSCommonUtilities.GetReportsBetweenDates(mstrStartDate, mstrEndDate)
				End If

				' The reports are sorted before they are added to the expansion request, so the
				' objects handed to the graph expansion are in the chosen order.
				If lcolReportObjects.Count > 0 Then
					'Sort the reports
					lcolReportObjects.Sort(mobjMMSComparer)

					Dim lcolCoreQueryResults As New StructuredObjectCollection
					lcolCoreQueryResults.AddRange(lcolReportObjects)
					SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(lcolCoreQueryResults)
					mcolWebReportDataResult = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(mstrGraphDefUIDForData, False)
				End If

				lobjStopWatch.Stop()

				Tracing.Info(TracingTypes.Server, "Time elapsed for Server API MMSWebGetReportData: " & lobjStopWatch.ToString())

			Catch lobjEx As Exception
				Tracing.[Error](TracingTypes.Server, lobjEx)
				Throw lobjEx
			End Try
		End Sub

		Protected Overrides Sub OnSerialize()
			Dim lxmlDataNode As XmlNode
			'Create a reply node, since the response element always contains at least 1 reply
			lxmlDataNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
			If mcolWebReportDataResult Is Nothing Then
				mcolWebReportDataResult = New StructuredObjectCollection
			End If
			Dim lxmlNew As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(mcolWebReportDataResult, New EFXmlSerializationWriter)
			lxmlDataNode.AppendChild(SPFRequestContext.Instance.Response.ImportNode(lxmlNew, True))
		End Sub
	End Class

End Namespace
