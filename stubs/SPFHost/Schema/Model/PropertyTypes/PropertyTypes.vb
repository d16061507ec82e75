' Stand-in for the engineering-data server: typed property values.
Namespace SPF.Server.Schema.Model.PropertyTypes

    ''' <summary>A date-time property value; shown in the server form yyyy/MM/dd-HH:mm:ss:fff.</summary>
    Public Class DateTimeType
        Private ReadOnly mdatDate As Date

        Public Sub New(ByVal pdatDate As Date)
            mdatDate = pdatDate
        End Sub

        Public Sub New(ByVal pstrServerDate As String)
            mdatDate = SPFDate.CreateServer(pstrServerDate).ServerDate
        End Sub

        Public ReadOnly Property [Date] As Date
            Get
                Return mdatDate
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return SPFDate.CreateServer(mdatDate).ToServerString()
        End Function
    End Class

    ''' <summary>A date (year, month, day) property value.</summary>
    Public Class YMDType
        Private ReadOnly mdatDate As Date

        Public Sub New(ByVal pdatDate As Date)
            mdatDate = pdatDate.Date
        End Sub

        Public ReadOnly Property [Date] As Date
            Get
                Return mdatDate
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return mdatDate.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

    ''' <summary>A property value naming objects: UIDs joined by "~".</summary>
    Public Class ObjectsType
        Private ReadOnly mcolUIDs As New List(Of String)

        Public Sub New(ByVal pstrUIDs As String)
            If Not String.IsNullOrEmpty(pstrUIDs) Then mcolUIDs.AddRange(pstrUIDs.Split("~"c))
        End Sub

        Friend ReadOnly Property UIDs As List(Of String)
            Get
                Return mcolUIDs
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return String.Join("~", mcolUIDs)
        End Function
    End Class

End Namespace
