' Groups the reports created between two dates into buckets by day, week, month or year and writes
' them as XML. OnDeSerialize reads the dates and maps the DateTimeUnit text to a grouping mode.
' OnHandlerBody fetches and sorts the reports into a field shared with OnSerialize. OnSerialize
' writes a Reports element that echoes the request values, then one Report element per bucket,
' each holding one File element per report with its file name and creation date. Buckets are
' created the first time they are used, so their order follows the order of the sorted reports.
Imports System.IO
Imports System.Xml
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Context
Imports SPF.Server.Utilities
Imports SPF.Diagnostics

Namespace APIs

    ''' <summary>
    ''' This api will retrieve a list of workstream reports grouped by day, week, month or year
    ''' within a time frame.
    ''' </summary>
    Public Class MMSWebGetReportDataPerDay
        Inherits ServerAPI

        Private mstrStartDate As String = ""
        Private mstrEndDate As String = ""
        ''' <summary>
        ''' Set by OnHandlerBody and read by OnSerialize; when it is Nothing, the Reports element is
        ''' written with attributes only.
        ''' </summary>
        Private mobjReports As IObjectDictionary = Nothing
        ''' <summary>
        ''' Raw unit text, echoed back unchanged in the reply even when it matches no known unit.
        ''' </summary>
        Private mstrDateTimeUnit As String = String.Empty
        ''' <summary>
        ''' Grouping mode, which stays PerDay unless the request names another unit.
        ''' </summary>
        Private meReportDateTimeUnit As ReportDateTimeUnit = ReportDateTimeUnit.PerDay

        Protected Overrides Sub OnDeSerialize()

            Dim lobjXMLRequestHelper As New XMLRequestHelper
            mstrStartDate = lobjXMLRequestHelper.XMLSelectSingleNodeValue("StartDate")
            mstrEndDate = lobjXMLRequestHelper.XMLSelectSingleNodeValue("EndDate")
            mstrDateTimeUnit = lobjXMLRequestHelper.XMLSelectSingleNodeValue("DateTimeUnit")
            ' Matching is exact and case-sensitive. "Year", "Month" and "Week" pick their modes,
            ' while "Day", "year", an empty value or any other text keep the PerDay default.
            If mstrDateTimeUnit = "Year" Then
                meReportDateTimeUnit = ReportDateTimeUnit.PerYear
            ElseIf mstrDateTimeUnit = "Month" Then
                meReportDateTimeUnit = ReportDateTimeUnit.PerMonth
            ElseIf mstrDateTimeUnit = "Week" Then
                meReportDateTimeUnit = ReportDateTimeUnit.PerWeek
            End If
        End Sub

        Protected Overrides Sub OnHandlerBody()
            Try
                Dim lobjElapsedTimeLocal As New Timers.StopWatch
                lobjElapsedTimeLocal.Start()

                'Get all WorkStream reports

                mobjReports = MMSCommonUtilities.GetReportsBetweenDates(mstrStartDate, mstrEndDate)
                ' Sorted with the dictionary's default ordering; this API reads no sort options
                ' from the request.
                mobjReports.Sort()

                ' Runs after sorting, on the same dictionary that OnSerialize later enumerates.
                MMSCommonUtilities.SplitObjectsIntoFactories(mobjReports)

                lobjElapsedTimeLocal.Stop()
                Tracing.Info(TracingTypes.MMSServerModule, "Time elapsed for Server API MMSWebGetReportDataPerDay: " & lobjElapsedTimeLocal.ToString)

            Catch ex As Exception
                Tracing.[Error](TracingTypes.MMSServerModule, ex)
                Throw ex
            End Try
        End Sub

        Protected Overrides Sub OnSerialize()
            Dim lobjXMLResponse As Xml.XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
            Dim lobjReportsXmlNode As Xml.XmlNode = SPFRequestContext.Instance.Response.CreateElement("Reports")

            Dim lobjAttribute As Xml.XmlAttribute = Nothing

            ' The three attributes echo the request text as received and are empty when a value
            ' was not sent.
            lobjAttribute = SPFRequestContext.Instance.Response.CreateAttribute("StartDate")
            lobjAttribute.InnerText = mstrStartDate
            lobjReportsXmlNode.Attributes.SetNamedItem(lobjAttribute)

            lobjAttribute = SPFRequestContext.Instance.Response.CreateAttribute("EndDate")
            lobjAttribute.InnerText = mstrEndDate
            lobjReportsXmlNode.Attributes.SetNamedItem(lobjAttribute)

            lobjAttribute = SPFRequestContext.Instance.Response.CreateAttribute("DateTimeUnit")
            lobjAttribute.InnerText = mstrDateTimeUnit
            lobjReportsXmlNode.Attributes.SetNamedItem(lobjAttribute)

            lobjXMLResponse.AppendChild(lobjReportsXmlNode)

            If Not mobjReports Is Nothing Then
                Dim lobjReportNode As Xml.XmlNode = Nothing
                Dim lstrTmp As String = String.Empty

                ' Each report goes under the bucket label that the current grouping mode derives
                ' from its creation date.
                Dim lobjEnumerator As IObjectEnumerator = mobjReports.GetEnumerator()
                While lobjEnumerator.MoveNext()
                    Dim lstrReportFileName As String = MMSCommonUtilities.GetReportFileName(lobjEnumerator.Value)
                    Dim lstrReportCreationDate As String = lobjEnumerator.Value.CreationDate.ToString

                    Dim lstrDayFromCreationDate As String = GetDateTimeUnitFromCreationDate(lobjEnumerator.Value.CreationDate)

                    ' Looks for an existing Report node with the same label, so all reports in one
                    ' bucket share a single node; a new node is appended the first time a label is
                    ' seen.
                    lobjReportNode = lobjReportsXmlNode.SelectSingleNode(".//Report[@DateTimeUnit='" & lstrDayFromCreationDate & "']")

                    If lobjReportNode Is Nothing Then
                        lobjReportNode = SPFRequestContext.Instance.Response.CreateElement("Report")
                        Dim lobjDateAttr As Xml.XmlAttribute = SPFRequestContext.Instance.Response.CreateAttribute("DateTimeUnit")
                        lobjDateAttr.InnerText = lstrDayFromCreationDate
                        lobjReportNode.Attributes.SetNamedItem(lobjDateAttr)
                        lobjReportsXmlNode.AppendChild(lobjReportNode)
                    End If

                    If Not lobjReportNode Is Nothing Then
                        Dim lobjFileNode As Xml.XmlNode = SPFRequestContext.Instance.Response.CreateElement("File")
                        Dim lobjNameAttr As Xml.XmlAttribute = SPFRequestContext.Instance.Response.CreateAttribute("Name")
                        lobjNameAttr.InnerText = lstrReportFileName
                        lobjFileNode.Attributes.SetNamedItem(lobjNameAttr)
                        ' The CreationDate attribute is written only when its text is non-empty,
                        ' while the Name attribute is always written.
                        If Not String.IsNullOrEmpty(lstrReportCreationDate) Then
                            lobjNameAttr = SPFRequestContext.Instance.Response.CreateAttribute("CreationDate")
                            lobjNameAttr.InnerText = lstrReportCreationDate
                            lobjFileNode.Attributes.SetNamedItem(lobjNameAttr)
                        End If
                        lobjReportNode.AppendChild(lobjFileNode)
                    End If
                End While
                lobjEnumerator = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Derives a bucket label from a compact date-time string whose characters are read in
        ''' fixed positions: four of year, then two each of month, day, hour, minute and second.
        ''' PerYear reads the first four characters, PerMonth six, PerDay eight and PerWeek
        ''' fourteen. Shorter input makes Substring throw.
        ''' </summary>
        Private Function GetDateTimeUnit(ByVal pstrReportDateTime As String) As String

            Dim lstrReturn As String = pstrReportDateTime

            Select Case meReportDateTimeUnit

                Case ReportDateTimeUnit.PerDay
                    lstrReturn = pstrReportDateTime.Substring(0, 8)

                Case ReportDateTimeUnit.PerWeek
                    ' The digits are rearranged into slash, dash and colon form for
                    ' SPFDate.CreateServer. The week number is then taken from the current
                    ' culture's calendar with the same rule as GetDateTimeUnitFromCreationDate.
                    Dim lstrTempDateTime As String = pstrReportDateTime.Substring(0, 4) & "/" & pstrReportDateTime.Substring(4, 2) & "/" & pstrReportDateTime.Substring(6, 2) & "-" & pstrReportDateTime.Substring(8, 2) & ":" & pstrReportDateTime.Substring(10, 2) & ":" & pstrReportDateTime.Substring(12, 2)
                    Dim lstrDateTime As Date = SPFDate.CreateServer(lstrTempDateTime).ServerDate
                    Dim lobjCalendar As System.Globalization.Calendar = System.Globalization.DateTimeFormatInfo.CurrentInfo.Calendar
                    lstrReturn = "Week " & lobjCalendar.GetWeekOfYear(lstrDateTime, Globalization.CalendarWeekRule.FirstDay, DayOfWeek.Sunday).ToString

                Case ReportDateTimeUnit.PerMonth
                    lstrReturn = pstrReportDateTime.Substring(0, 6)

                Case ReportDateTimeUnit.PerYear
                    lstrReturn = pstrReportDateTime.Substring(0, 4)
            End Select
            Return lstrReturn
        End Function

        ''' <summary>
        ''' Derives the bucket label from a report's creation date. PerDay gives eight digits of
        ''' year, month and day, PerMonth six, PerYear four, and PerWeek the text "Week " followed
        ''' by a number.
        ''' </summary>
        Private Function GetDateTimeUnitFromCreationDate(ByVal pobjCreationDate As PropertyTypes.DateTimeType) As String
            Dim lstrReturn As String = String.Empty

            Select Case meReportDateTimeUnit

                Case ReportDateTimeUnit.PerDay
                    lstrReturn = pobjCreationDate.Date.ToString("yyyyMMdd")

                Case ReportDateTimeUnit.PerWeek
                    Dim lobjCalendar As System.Globalization.Calendar = System.Globalization.DateTimeFormatInfo.CurrentInfo.Calendar
                    ' With FirstDay and Sunday, week 1 is the possibly partial week that contains
                    ' January 1, and each Sunday starts a new week. A January 1 that falls on a
                    ' Saturday is Week 1 and the next day begins Week 2. The label carries no
                    ' year, so the same week number in two years maps to one Report node.
                    lstrReturn = "Week " & lobjCalendar.GetWeekOfYear(pobjCreationDate.Date, Globalization.CalendarWeekRule.FirstDay, DayOfWeek.Sunday).ToString

                Case ReportDateTimeUnit.PerMonth
                    ' Month and year labels keep the year digits, unlike week labels.
                    lstrReturn = pobjCreationDate.Date.ToString("yyyyMM")

                Case ReportDateTimeUnit.PerYear
                    lstrReturn = pobjCreationDate.Date.ToString("yyyy")
            End Select

            Return lstrReturn

        End Function
    End Class
End Namespace
