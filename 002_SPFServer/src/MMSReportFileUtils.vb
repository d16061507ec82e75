' Parses a report file name whose parts are joined by double hyphens into read-only fields. The
' fields are user, machine, routine, three tolerance counts, serial number, and an optional date,
' index and measurement count. Both constructors end in SplitReportFileName: one takes the name
' directly, the other gets it from a report object through MMSCommonUtilities.GetReportFileName.
' An instance is filled once and never changes afterwards.
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities
Imports System
Imports System.IO

Public Class MMSReportFileUtils
    Private mstrFileName As String 'Original file name including extension
    Private mintNameValuesCount As Integer = 0 'total parts of the file name splitted by "--"
    Private mstrUserName As String = String.Empty '1st part of file name
    Private mstrMachineName As String = String.Empty '2nd part of file name
    Private mstrRoutineName As String = String.Empty '3rd part of file name
    Private mstrNegativeTolCount As String '4th part of file name
    Private mstrInTolCount As String '5th part of file name
    Private mstrPositiveTolCount As String '6th part of file name
    Private mstrSerialNo As String = String.Empty '7th part of file name
    Private mstrReportDate As String = String.Empty '8th part of file name
    Private mstrReportIndex As String = String.Empty '9th part of file name
    Private mintMeasurementCount As Integer = 0 '10th part of file name

    Public Sub New(ByVal pstrReportFileName As String)
        SplitReportFileName(pstrReportFileName)
    End Sub

    Public Sub New(ByVal pobjReport As IObject)
        Dim lstrFileName As String = MMSCommonUtilities.GetReportFileName(pobjReport)
        SplitReportFileName(lstrFileName)
    End Sub

    Public ReadOnly Property ReportFileName() As String
        Get
            Return mstrFileName
        End Get
    End Property

    Public ReadOnly Property UserName() As String
        Get
            Return mstrUserName
        End Get
    End Property

    Public ReadOnly Property MachineName() As String
        Get
            Return mstrMachineName
        End Get
    End Property

    Public ReadOnly Property RoutineName() As String
        Get
            Return mstrRoutineName
        End Get
    End Property

    ''' <summary>
    ''' Tolerance counts are kept as the raw text of their parts and are not checked to be numbers.
    ''' </summary>
    Public ReadOnly Property NegativeTolCount() As String
        Get
            Return mstrNegativeTolCount
        End Get
    End Property

    Public ReadOnly Property InTolCount() As String
        Get
            Return mstrInTolCount
        End Get
    End Property

    Public ReadOnly Property PositiveTolCount() As String
        Get
            Return mstrPositiveTolCount
        End Get
    End Property

    Public ReadOnly Property SerialNo() As String
        Get
            Return mstrSerialNo
        End Get
    End Property

    Public ReadOnly Property ReportDate() As String
        Get
            Return mstrReportDate
        End Get
    End Property

    Public ReadOnly Property ReportIndex() As String
        Get
            Return mstrReportIndex
        End Get
    End Property

    ''' <summary>
    ''' Zero when the tenth part is missing or is not a valid integer.
    ''' </summary>
    Public ReadOnly Property MeasurementCount() As Integer
        Get
            Return mintMeasurementCount
        End Get
    End Property

    ''' <summary>
    ''' Lets callers tell which optional parts were present; for example, 7 means date, index and
    ''' measurement count are all absent.
    ''' </summary>
    Public ReadOnly Property NameValuesCount() As Integer
        Get
            Return mintNameValuesCount
        End Get
    End Property

    Public Function FileExtension() As String
        ' Includes the leading dot, e.g. .xml, and is empty when the name has no extension.
        Dim lstrFileExtension As String = Path.GetExtension(mstrFileName)
        Return lstrFileExtension
    End Function

    Private Sub SplitReportFileName(ByVal pstrReportFileName As String)
        mstrFileName = pstrReportFileName
        ' Directory and extension are dropped before splitting, so neither can end up in a part; a
        ' Nothing name gives Nothing here and makes Split throw.
        Dim lstrReportName As String = Path.GetFileNameWithoutExtension(pstrReportFileName)
        Dim lstrNameValues() As String
        ' StringSplitOptions.None keeps empty parts, so a run of four hyphens yields an empty part
        ' between its neighbors and shifts every later part by one position.
        lstrNameValues = lstrReportName.Split(New String() {"--"}, StringSplitOptions.None)
        mintNameValuesCount = lstrNameValues.Count
        ' The first seven parts are required: a name with fewer raises IndexOutOfRangeException
        ' partway through, after the earlier fields have already been set.
        mstrUserName = lstrNameValues(0)
        mstrMachineName = lstrNameValues(1)
        mstrRoutineName = lstrNameValues(2)
        mstrNegativeTolCount = lstrNameValues(3)
        mstrInTolCount = lstrNameValues(4)
        mstrPositiveTolCount = lstrNameValues(5)
        mstrSerialNo = lstrNameValues(6)
        ' Example: u--m--r--2--10--1--S9--d--3--40.xml has ten parts, giving ReportDate d,
        ' ReportIndex 3 and MeasurementCount 40; any parts past the tenth are ignored.
        If lstrNameValues.Count > 7 Then
            mstrReportDate = lstrNameValues(7)
        End If
        If lstrNameValues.Count > 8 Then
            mstrReportIndex = lstrNameValues(8)
        End If
        If lstrNameValues.Count > 9 Then
            Dim lstrMeasurementCount As String = lstrNameValues(9)
            ' TryParse writes 0 into the field on failure, so text such as abc leaves
            ' MeasurementCount at 0 rather than throwing.
            Integer.TryParse(lstrMeasurementCount, mintMeasurementCount)
        End If
    End Sub
End Class
