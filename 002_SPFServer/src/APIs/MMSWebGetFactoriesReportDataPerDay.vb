Imports SPF.Server.DataAccess
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.BusinessObject
Imports SPF.Server.Components.Core.Schema
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Components.Core.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Utilities
Imports SPF.Server.Schema.Model
Imports SPF.Diagnostics
Imports System.Xml
Imports System.Timers
Imports SPF.Server.Components.Core.Schema.Model

Namespace APIs
''' <summary>
''' Lists reports created between two dates, grouped first by a time unit (day, week, month or year)
''' and then by factory, in a hand-built XML tree: Reports, then ReportUnit, then Factory, then
''' Report.
''' </summary>
Public Class MMSWebGetFactoriesReportDataPerDay
    Inherits ServerAPI

    Private mstrStartDate As String = ""
    Private mstrEndDate As String = ""

    Private mobjReports As IObjectDictionary = Nothing
    ''' <summary>
    ''' The raw request value is echoed back as an attribute, even when it is not one of the
    ''' recognized units.
    ''' </summary>
    Private mstrDateTimeUnit As String = String.Empty
    Private meReportDateTimeUnit As ReportDateTimeUnit = ReportDateTimeUnit.PerDay

    Protected Overrides Sub OnDeSerialize()
        Dim objHelper As New XMLRequestHelper

        mstrStartDate = objHelper.XMLSelectSingleNodeValue("StartDate")
        mstrEndDate = objHelper.XMLSelectSingleNodeValue("EndDate")
        mstrDateTimeUnit = objHelper.XMLSelectSingleNodeValue("DateTimeUnit")

        ' The match is exact and case-sensitive. Only "Year", "Month" and "Week" change the unit;
        ' "Day", "week" or an empty value keep PerDay.
        If mstrDateTimeUnit = "Year" Then  'PerYear
            meReportDateTimeUnit = ReportDateTimeUnit.PerYear
        ElseIf mstrDateTimeUnit = "Month" Then 'PerMonth
            meReportDateTimeUnit = ReportDateTimeUnit.PerMonth
        ElseIf mstrDateTimeUnit = "Week" Then 'PerWeek
            meReportDateTimeUnit = ReportDateTimeUnit.PerWeek
        End If
    End Sub

    Protected Overrides Sub OnHandlerBody()
        Try

            Dim objTimer As New StopWatch
            objTimer.Start()
            ' Sorting matters: ReportUnit and Factory elements are created the first time a report
            ' needs them, so this order fixes the order of units and factories in the reply.
            mobjReports = MMSCommonUtilities.GetReportsBetweenDates(mstrStartDate, mstrEndDate, True)
            mobjReports.Sort()

            objTimer.Stop()
            Tracing.Info(TracingTypes.Application, "Time elapsed for Server API MMSWebGetReportDataPerDay: " & objTimer.ToString)

        Catch ex As Exception
            Tracing.Error(TracingTypes.Application, ex)
            Throw ex
        End Try
    End Sub

    Protected Overrides Sub OnSerialize()
        Dim objReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

        ' The root element echoes the raw request values so the client can see which range and
        ' unit the grouping used.
        Dim objReports As XmlNode = SPFRequestContext.Instance.Response.CreateElement("Reports")
        Dim objAtrr As XmlAttribute = SPFRequestContext.Instance.Response.CreateAttribute("StartDate")
        objAtrr.InnerText = mstrStartDate
        objReports.Attributes.SetNamedItem(objAtrr)
        objAtrr = SPFRequestContext.Instance.Response.CreateAttribute("EndDate")
        objAtrr.InnerText = mstrEndDate
        objReports.Attributes.SetNamedItem(objAtrr)
        objAtrr = SPFRequestContext.Instance.Response.CreateAttribute("DateTimeUnit")
        objAtrr.InnerText = mstrDateTimeUnit
        objReports.Attributes.SetNamedItem(objAtrr)
        objReply.AppendChild(objReports)

        Dim objReportUnit As XmlNode = Nothing

        If mobjReports IsNot Nothing Then
            Dim objEnum As IObjectEnumerator = mobjReports.GetEnumerator
            While objEnum.MoveNext
                Dim objReport As IObject = objEnum.Value
                Dim strDateTimeUnit As String = GetDateTimeUnitFromCreationDate(objReport.CreationDate)
                ' The XPath lookup reuses an existing ReportUnit with the same key, so all reports
                ' that share a key land in one element.
                objReportUnit = objReports.SelectSingleNode(String.Format(".//ReportUnit[@DateTimeUnit='{0}']", strDateTimeUnit))
                If objReportUnit Is Nothing Then
                    objReportUnit = SPFRequestContext.Instance.Response.CreateElement("ReportUnit")
                    Dim objDataTimeUnitAttribute As XmlAttribute = SPFRequestContext.Instance.Response.CreateAttribute("DateTimeUnit")
                    objDataTimeUnitAttribute.InnerText = strDateTimeUnit
                    objReportUnit.Attributes.SetNamedItem(objDataTimeUnitAttribute)
                    objReports.AppendChild(objReportUnit)
                End If

                ' This is always true here, because a missing unit was created just above.
                If objReportUnit IsNot Nothing Then
                    Dim objFactory As XmlNode = Nothing
                    ' The report's Config is taken as its factory UID. An empty Config groups the
                    ' report under the configuration top instead.
                    Dim strFactoryUID As String = objReport.Config
                    If String.IsNullOrEmpty(strFactoryUID) Then
                        strFactoryUID = "CF_ConfigurationTop"
                    End If
                    ' The lookup is scoped to the current ReportUnit, so the same factory appears
                    ' once in each unit it has reports in.
                    objFactory = objReportUnit.SelectSingleNode(String.Format(".//Factory[@UID='{0}']", strFactoryUID))
                    If objFactory Is Nothing Then
                        Dim objFactoryObj As IObject = Nothing
                        If strFactoryUID <> "CF_ConfigurationTop" Then
                            objFactoryObj = MMSCommonUtilities.GetFactoryForObject(objReport)
                        Else
                            objFactoryObj = SPFRequestContext.Instance.QueryRequest.GetObject(GetObjType.ConfigurationTop, "CF_ConfigurationTop")
                        End If

                        ' If the factory object cannot be resolved, no Factory element is made and
                        ' the report is left out of the reply. The lookup is retried for the next
                        ' report with the same UID.
                        If objFactoryObj IsNot Nothing Then
                            objFactory = SPFRequestContext.Instance.Response.CreateElement("Factory")
                            Dim objAttribute1 As XmlAttribute = SPFRequestContext.Instance.Response.CreateAttribute("Name")
                            objAttribute1.InnerText = objFactoryObj.Name
                            objFactory.Attributes.SetNamedItem(objAttribute1)
                            objAttribute1 = SPFRequestContext.Instance.Response.CreateAttribute("UID")
                            objAttribute1.InnerText = objFactoryObj.UID
                            objFactory.Attributes.SetNamedItem(objAttribute1)
                            objReportUnit.AppendChild(objFactory)
                        End If
                    End If

                    If objFactory IsNot Nothing Then
                        Dim strReportName As String = MMSCommonUtilities.GetReportFileName(objReport)
                        Dim strCreationDate As String = objReport.CreationDate.ToString
                        Dim objReportNode As XmlNode = SPFRequestContext.Instance.Response.CreateElement("Report")
                        Dim objAttribute As XmlAttribute = SPFRequestContext.Instance.Response.CreateAttribute("Name")
                        objAttribute.InnerText = strReportName
                        objReportNode.Attributes.SetNamedItem(objAttribute)
                        ' The CreationDate attribute is omitted when the date's string form is
                        ' empty.
                        If Not String.IsNullOrEmpty(strCreationDate) Then
                            objAttribute = SPFRequestContext.Instance.Response.CreateAttribute("CreationDate")
                            objAttribute.InnerText = strCreationDate
                            objReportNode.Attributes.SetNamedItem(objAttribute)
                        End If
                        objFactory.AppendChild(objReportNode)
                    End If
                End If
            End While
            objEnum = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Maps a creation date to the grouping key for the selected unit. Reports with equal keys
    ''' share one ReportUnit element.
    ''' </summary>
    Private Function GetDateTimeUnitFromCreationDate(pobjCreationDate As PropertyTypes.DateTimeType) As String
        Dim strUnit As String = String.Empty
        Select Case meReportDateTimeUnit
            Case ReportDateTimeUnit.PerDay
                ' The key uses eight digits for year, month and day, so all reports from one
                ' calendar day share a key.
                strUnit = pobjCreationDate.Date.ToString("yyyyMMdd")
            Case ReportDateTimeUnit.PerWeek
                Dim dfi As System.Globalization.DateTimeFormatInfo = System.Globalization.DateTimeFormatInfo.CurrentInfo
                Dim cal As System.Globalization.Calendar = dfi.Calendar
                ' Weeks come from the current culture's calendar. They start on Sunday, and week 1
                ' is the week holding January 1. The key holds no year, so the same week number in
                ' different years maps to one unit.
                strUnit = "Week " + cal.GetWeekOfYear(pobjCreationDate.Date, System.Globalization.CalendarWeekRule.FirstDay, DayOfWeek.Sunday).ToString

            Case ReportDateTimeUnit.PerMonth
                ' The key uses six digits for year and month, so every day of a month collapses
                ' into one unit.
                strUnit = pobjCreationDate.Date.ToString("yyyyMM")
            Case ReportDateTimeUnit.PerYear
                ' The key uses four digits for the year alone.
                strUnit = pobjCreationDate.Date.ToString("yyyy")
        End Select
        Return strUnit
    End Function
End Class
End Namespace
