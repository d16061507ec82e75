' Holds the details of one measurement report and builds its file name from them. ReportDate
' defaults to ReportTime reformatted as a fourteen-digit year-to-second stamp. ReportFileName
' joins the parts with "--" and caches the result.
Imports SPF
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Generated

Public Class MMSReportInfo

    Private mstrReportFileName As String = String.Empty
    Private mstrReportDate As String = String.Empty

    Public Property UserName As String

    Public Property MachineName As String

    Public Property RoutineName As String

    Public Property RoutineUID As String

    Public Property NegativeTolCount As String

    Public Property InTolCount As String

    Public Property PositiveTolCount As String

    Public Property SerialNo As String

    Public Property ReportTime As String

    Public Property ReportDate As String
        Get
            If String.IsNullOrEmpty(mstrReportDate) Then
                ' The stamp is built from ReportTime only while no date has been set, and is then
                ' cached.
                Dim objSPFDate As SPFDate = SPFDate.CreateServer(ReportTime)
                Dim datMMSDate As DateTime = objSPFDate.ServerDate
                mstrReportDate = datMMSDate.ToString("yyyyMMddHHmmss")
            End If

            Return mstrReportDate
        End Get
        Set(ByVal value As String)
            mstrReportDate = value
        End Set
    End Property

    Public Property ReportIndex As String


    ''' <summary>
    ''' The default of -1, like zero, leaves the count out of the file name.
    ''' </summary>
    Public Property MeasurementCount As Integer = -1

    Public Property ReportFileExtension As String

    Public ReadOnly Property ReportFileName As String
        Get
            ' Built once and cached, so later changes to the parts do not alter the name. E.g.
            ' parts u, m, r, 1, 2, 3, s, D, 0, count 5 and extension ".x" give
            ' "u--m--r--1--2--3--s--D--0--5.x".
            If String.IsNullOrEmpty(mstrReportFileName) Then
                mstrReportFileName = UserName & "--" & MachineName & "--" & RoutineName
                mstrReportFileName = mstrReportFileName & "--" & NegativeTolCount
                mstrReportFileName = mstrReportFileName & "--" & InTolCount
                mstrReportFileName = mstrReportFileName & "--" & PositiveTolCount
                mstrReportFileName = mstrReportFileName & "--" & SerialNo
                mstrReportFileName = mstrReportFileName & "--" & ReportDate
                mstrReportFileName = mstrReportFileName & "--" & ReportIndex

                'Add count
                If (MeasurementCount > 0) Then
                    mstrReportFileName = mstrReportFileName & "--" & MeasurementCount
                End If

                ' The extension is appended with no separator, so any dot must be part of it.
                mstrReportFileName = mstrReportFileName & ReportFileExtension
            End If

            Return mstrReportFileName
        End Get
    End Property

    Public Property ReportFileNameFullPath As String
End Class
