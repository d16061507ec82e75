' Returns the most recent reports of a given type, up to a requested count and optionally for one
' machine, sorted by a property the request names. OnDeSerialize parses the count, type, machine
' and sort options into fields. OnHandlerBody fetches measurement reports through a per-factory
' cache and other types straight from the database query, then fills the result collection.
' OnSerialize writes that collection under a Reply element.
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Utilities
Imports SPF.Diagnostics

Namespace APIs

    Public Class MMSWebGetReportDataCount
        Inherits ServerAPI

        ''' <summary>
        ''' Raw QueryCount text; mintQueryCount holds the parsed value, which stays 10 unless the
        ''' request gives another number.
        ''' </summary>
        Private mstrQueryCount As String = String.Empty
        Private mintQueryCount As Integer = 10
        Private mcolWebReportDataResult As StructuredObjectCollection
        Private mstrReportType As String = "MeasurementReport"
        Private mstrMachineUID As String = String.Empty
        Private mobjMMSComparer As IComparer
        Private mstrSortProperty As String = ""
        Private mstrSortOrder As String = ""

        Protected Overrides Sub OnDeSerialize()

            Dim lobjXMLRequestHelper As New XMLRequestHelper

            mstrSortProperty = lobjXMLRequestHelper.XMLSelectSingleNodeValue("SortProperty")
            If String.IsNullOrEmpty(mstrSortProperty) Then mstrSortProperty = "CreationDate"

            mstrSortOrder = lobjXMLRequestHelper.XMLSelectSingleNodeValue("SortOrder")

            If String.IsNullOrEmpty(mstrSortOrder) OrElse mstrSortOrder.ToUpper() <> "ASC" Then
                mobjMMSComparer = New MMSClassComparer("IObject", mstrSortProperty, MMSSortOrder.Descending)
            Else
                mobjMMSComparer = New MMSClassComparer("IObject", mstrSortProperty, MMSSortOrder.Ascending)
            End If

            mstrQueryCount = lobjXMLRequestHelper.XMLSelectSingleNodeValue("QueryCount")

            ' An absent QueryCount leaves mintQueryCount at its default of 10; only the text field
            ' is set here.
            If String.IsNullOrEmpty(mstrQueryCount) Then
                mstrQueryCount = "10"
            Else
                ' Non-numeric text such as "ten" fails the request here. Numbers are not
                ' range-checked, so "0" or "-5" reach the query unchanged.
                If Not Integer.TryParse(mstrQueryCount, mintQueryCount) Then
                    Throw New Exception("QueryCount for server API MMSWebGetReportDataCount is not valid: " & mstrQueryCount)
                End If
            End If

            mstrReportType = lobjXMLRequestHelper.XMLSelectSingleNodeValue("ReportType")
            ' Defaults to MeasurementReport, which selects the cached path in OnHandlerBody.
            If String.IsNullOrEmpty(mstrReportType) Then mstrReportType = "MeasurementReport"

            mstrMachineUID = lobjXMLRequestHelper.XMLSelectSingleNodeValue("MachineUID")


            Tracing.Info(TracingTypes.MMSServerModule, "ReportType = '" & mstrReportType & "', MachineUID = '" & mstrMachineUID & "'")

        End Sub

        Protected Overrides Sub OnHandlerBody()
            Try
                Dim lobjElapsedTimeLocal As New Timers.StopWatch
                lobjElapsedTimeLocal.Start()

                'Get all WorkStream reports
                Dim lobjReports As IObjectDictionary = Nothing
                Dim lobjMMSDBQueryUtilities As MMSDBQueryUtilities = Nothing

                ' The comparison is case-sensitive, so only the exact text MeasurementReport uses
                ' the factory cache; any other spelling takes the direct query below.
                If mstrReportType = "MeasurementReport" Then
                    ' The UID of the current create configuration is the cache key, so each
                    ' factory context has its own cached reports.
                    Dim lobjCurrentFactory As ISPFConfigurationItem = SPFRequestContext.Instance.CreateConfiguration.GetCurrentConfig()
                    'Get the factory reports from cache
                    lobjReports = FactoryReportCache.GetFactoryReports(lobjCurrentFactory.UID, mintQueryCount)
                    ' The lookup uses the factory UID and count but not MachineUID, so on a cache
                    ' hit this request's machine filter plays no part. On a miss, the reports are
                    ' queried, sorted and stored under the factory UID alone.
                    If lobjReports Is Nothing Then
                        lobjMMSDBQueryUtilities = New MMSDBQueryUtilities()
                        lobjReports = lobjMMSDBQueryUtilities.GetLastReportsWithFiles(mintQueryCount, mstrReportType, mstrMachineUID)


                        ' Reports are sorted before caching. A cache hit is sorted again with the
                        ' comparer of the current request.
                        lobjReports.Sort(mobjMMSComparer)
                        FactoryReportCache.CreateFactoryReports(lobjCurrentFactory.UID, lobjReports)
                    Else
                        lobjReports.Sort(mobjMMSComparer)
                    End If
                Else
                    lobjMMSDBQueryUtilities = New MMSDBQueryUtilities()
                    ' Non-measurement types bypass the cache and always query the database with
                    ' type, count and machine.
                    lobjReports = lobjMMSDBQueryUtilities.GetLastReportsWithFiles(mintQueryCount, mstrReportType, mstrMachineUID)
                    lobjReports.Sort(mobjMMSComparer)
                End If

                ' An empty report set still produces an empty collection, so OnSerialize has a
                ' value to serialize.
                mcolWebReportDataResult = New StructuredObjectCollection

                If lobjReports.Count > 0 Then
                    mcolWebReportDataResult.AddRange(lobjReports)
                End If

                lobjElapsedTimeLocal.Stop()
                Tracing.Info(TracingTypes.MMSServerModule, "Time elapsed for Server API MMSWebGetReportDataCount: " & lobjElapsedTimeLocal.ToString)

            Catch ex As Exception
                Tracing.[Error](TracingTypes.MMSServerModule, ex)
                Throw ex
            End Try

        End Sub

        Protected Overrides Sub OnSerialize()
            ' The serialized element belongs to another document, so it is imported into the
            ' response document before being appended under Reply.
            Dim lobjXMLReply As Xml.XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
            Dim lobjOutputXMLReply As Xml.XmlElement = SPFRequestContext.Instance.Serializer.Serialize(mcolWebReportDataResult, New EFXmlSerializationWriter())
            lobjXMLReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(lobjOutputXMLReply, True))
        End Sub
    End Class
End Namespace
