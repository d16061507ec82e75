' Optionally renames a report's file value on creation so that it carries a measure count, and
' registers each created report in FactoryReportCache. The rename only happens when the
' MMSAddMeasureCountToReport app setting reads TRUE in any letter case and the report file value
' is not blank.
Imports SPF.Server.Schema

Namespace Schema.Interface.Default
    Public Class IMMSReportDefault
        Inherits Generated.IMMSReportBase

#Region "Constructors"

        Public Sub New(pblnInstantiateRequiredItems As Boolean)

            MyBase.New(pblnInstantiateRequiredItems)

        End Sub

#End Region

#Region "Create Events"

        Public Overrides Sub OnCreate(e As Model.CreateEventArgs)
            If ShouldAddMeasureCount() Then
                Dim strReportFullPath As String = Me.Interfaces("IMMSReport").Properties("MMSReportReportFile").ToDisplayValue()
                If Not String.IsNullOrEmpty(strReportFullPath) Then
                    'Open the report file to get the measure quantities and add to the file name
                    Dim objUtils As New MMSReportFileUtils(strReportFullPath)
                    ' A report file that yields more than nine name/value entries and at least one
                    ' measurement keeps its name; otherwise the database measure count is used.
                    If objUtils.NameValuesCount > 9 AndAlso objUtils.MeasurementCount > 0 Then
                    Else
                        Dim strExtName As String = System.IO.Path.GetExtension(strReportFullPath)
                        Dim objQueryUtil As New SPF.Server.Utilities.MMSDBQueryUtilities()
                        Dim iMeasureCount As Integer = objQueryUtil.GetMeasureCountForReport(strReportFullPath)
                        Dim strName As String = System.IO.Path.GetFileNameWithoutExtension(strReportFullPath)
                        ' Keeps only the file name and extension, so "C:\r\part.txt" with a stored
                        ' count of 4 becomes "part--5.txt".
                        Me.Interfaces("IMMSReport").Properties("MMSReportReportFile").SetValue(strName & "--" & CStr(iMeasureCount + 1) & strExtName)
                    End If
                End If
            End If
            MyBase.OnCreate(e)
        End Sub

        Private Function ShouldAddMeasureCount() As Boolean
            Dim strAdd As String = ""

            If Configuration.ConfigurationManager.AppSettings("MMSAddMeasureCountToReport") IsNot Nothing Then
                strAdd = Configuration.ConfigurationManager.AppSettings("MMSAddMeasureCountToReport")
            End If
            ' A missing setting stays an empty string, so it reads as False.
            Return strAdd.ToUpper() = "TRUE"
        End Function

#End Region

#Region "Created Events"

        Public Overrides Sub OnCreated(e As Model.SuppressibleEventArgs)

            MyBase.OnCreated(e)
            ' The report is cached only after base creation has finished.
            FactoryReportCache.AddReportToCache(Me)

        End Sub

#End Region

    End Class

End Namespace
