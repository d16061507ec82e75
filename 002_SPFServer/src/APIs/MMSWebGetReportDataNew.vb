' Returns the reports between two dates for an optional set of machines and routines, sorted by a
' property the request names. OnDeSerialize collects MachineUID and RoutineUID nodes into sorted
' lists, each paired with the MMSCore domain, and builds the comparer. OnHandlerBody resolves
' those UIDs to objects and passes them with the dates to the report query. It fills the
' collection that OnSerialize writes under a Reply element.
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Configuration
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Components.Core.QueryProcessors
Imports SPF.Server.Context
Imports SPF.Server.Utilities
Imports SPF.Diagnostics
Namespace APIs
    ''' <summary>
    ''' New version of MMSWebGetReportData that 
    ''' calls GetReportsBetweenDatesForMachines
    ''' </summary>
    Public Class MMSWebGetReportDataNew
        Inherits ServerAPI
        Private mstrStartDate As String = ""
        Private mstrEndDate As String = ""
        ''' <summary>
        ''' Created only when the request has MachineUID nodes, otherwise it stays Nothing; keys are
        ''' UIDs and values the domain name.
        ''' </summary>
        Private mcolMachineUIDs As SortedList
        ''' <summary>
        ''' Created with the instance and holds at most one entry, MMSCore, however many machine
        ''' UIDs are read.
        ''' </summary>
        Private mcolMachineDomainUIDs As New SortedList
        Private mcolRoutineUIDs As SortedList
        Private mcolRoutineDomainUIDs As New SortedList
        Private mcolWebReportDataResult As StructuredObjectCollection
        Private mobjMMSComparer As IComparer
        Private mstrSortProperty As String = ""
        Private mstrSortOrder As String = ""
        Protected Overrides Sub OnDeSerialize()
            Dim lobjXMLRequestHelper As New XMLRequestHelper
            mstrStartDate = lobjXMLRequestHelper.XMLSelectSingleNodeValue("StartDate")
            mstrEndDate = lobjXMLRequestHelper.XMLSelectSingleNodeValue("EndDate")
            ' The path starts with a slash, so XPath evaluates it from the root of the request
            ' document.
            If SPFRequestContext.Instance.Request.SelectNodes("/MachineUID").Count > 0 Then
                mcolMachineUIDs = New SortedList
                For Each lobjXMLNode As Xml.XmlNode In SPFRequestContext.Instance.Request.SelectNodes("/MachineUID")
                    ' SortedList.Add throws on a duplicate key, so a MachineUID sent twice makes
                    ' deserialization fail.
                    mcolMachineUIDs.Add(lobjXMLNode.InnerText, "MMSCore")
                    ' The check keeps a single MMSCore entry, since adding the same key again
                    ' would throw.
                    If Not mcolMachineDomainUIDs.ContainsKey("MMSCore") Then
                        mcolMachineDomainUIDs.Add("MMSCore", "MMSCore")
                    End If
                Next
            End If
            If SPFRequestContext.Instance.Request.SelectNodes("/RoutineUID").Count > 0 Then
                mcolRoutineUIDs = New SortedList
                For Each lobjXMLNode As Xml.XmlNode In SPFRequestContext.Instance.Request.SelectNodes("/RoutineUID")
                    ' Routine UIDs follow the same rules as machine UIDs, including the failure on
                    ' duplicates.
                    mcolRoutineUIDs.Add(lobjXMLNode.InnerText, "MMSCore")
                    If Not mcolRoutineDomainUIDs.ContainsKey("MMSCore") Then
                        mcolRoutineDomainUIDs.Add("MMSCore", "MMSCore")
                    End If
                Next
            End If

            mstrSortProperty = lobjXMLRequestHelper.XMLSelectSingleNodeValue("SortProperty")
            If String.IsNullOrEmpty(mstrSortProperty) Then mstrSortProperty = "CreationDate"

            mstrSortOrder = lobjXMLRequestHelper.XMLSelectSingleNodeValue("SortOrder")

            ' Any SortOrder other than ASC, in any letter case, sorts descending, and an absent
            ' SortProperty sorts by CreationDate.
            If String.IsNullOrEmpty(mstrSortOrder) OrElse mstrSortOrder.ToUpper() <> "ASC" Then
                mobjMMSComparer = New MMSClassComparer("IObject", mstrSortProperty, MMSSortOrder.Descending)
            Else
                mobjMMSComparer = New MMSClassComparer("IObject", mstrSortProperty, MMSSortOrder.Ascending)
            End If

        End Sub

        Protected Overrides Sub OnHandlerBody()
            Try
                Dim lobjElapsedTimeLocal As New Timers.StopWatch
                lobjElapsedTimeLocal.Start()

                'Get all WorkStream reports
                Dim lobjReports As IObjectDictionary = Nothing
                Dim lodMachines As IObjectDictionary = Nothing
                Dim lodRoutines As IObjectDictionary = Nothing

                ' Objects are resolved only when UIDs were sent. Otherwise lodMachines stays
                ' Nothing and the report query receives Nothing for machines.
                If Not mcolMachineUIDs Is Nothing AndAlso mcolMachineUIDs.Count > 0 Then
                    lodMachines = SPFRequestContext.Instance.QueryRequest.GetObjectsByUIDsAndDomain(mcolMachineUIDs, mcolMachineDomainUIDs)
                End If

                ' Resolved independently of machines, so a request can filter by machines,
                ' routines, both or neither.
                If Not mcolRoutineUIDs Is Nothing AndAlso mcolRoutineUIDs.Count > 0 Then
                    lodRoutines = SPFRequestContext.Instance.QueryRequest.GetObjectsByUIDsAndDomain(mcolRoutineUIDs, mcolRoutineDomainUIDs)
                End If

                ' Both dates are passed as the raw request text.
                lobjReports = MMSCommonUtilities.GetReportsBetweenDatesForMachines(mstrStartDate, mstrEndDate, lodMachines, lodRoutines)

                mcolWebReportDataResult = New StructuredObjectCollection

                ' Sorting is skipped for an empty set; the result collection is still created, so
                ' serialization has a value.
                If lobjReports.Count > 0 Then
                    lobjReports.Sort(mobjMMSComparer)
                    mcolWebReportDataResult.AddRange(lobjReports)
                End If

                lobjElapsedTimeLocal.Stop()
                Tracing.Info(TracingTypes.MMSServerModule, "Time elapsed for Server API MMSWebGetReportDataNew: " & lobjElapsedTimeLocal.ToString)

            Catch ex As Exception
                Tracing.[Error](TracingTypes.MMSServerModule, ex)
                Throw ex
            End Try

        End Sub

        Protected Overrides Sub OnSerialize()
            ' The serialized collection belongs to another document, so ImportNode with a deep
            ' copy is needed before it can be appended under Reply.
            Dim lobjXMLReply As Xml.XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
            Dim lobjOutputXMLReply As Xml.XmlElement = SPFRequestContext.Instance.Serializer.Serialize(mcolWebReportDataResult, New EFXmlSerializationWriter())
            lobjXMLReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(lobjOutputXMLReply, True))
        End Sub
    End Class
End Namespace
