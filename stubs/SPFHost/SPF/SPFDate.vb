' Stand-in for the engineering-data server: server dates. The server keeps dates as text in the
' form yyyy/MM/dd-HH:mm:ss:fff; an open (never ending) date is 9999/12/31-23:59:59:999.
Imports System.Globalization

Namespace SPF

    Public Class SPFDate
        Private Const ServerFormat As String = "yyyy/MM/dd-HH:mm:ss:fff"
        Public Const TerminationDateServerString As String = "9999/12/31-23:59:59:999"

        Private ReadOnly mdatDate As Date

        Private Sub New(ByVal pdatDate As Date)
            mdatDate = pdatDate
        End Sub

        ''' <summary>A server date from a date, or from text (server form or any form .NET reads); empty text gives the open date.</summary>
        Public Shared Function CreateServer(ByVal pobjDate As Object) As SPFDate
            If TypeOf pobjDate Is Date Then Return New SPFDate(CDate(pobjDate))
            Dim lstrDate As String = If(pobjDate Is Nothing, String.Empty, pobjDate.ToString().Trim())
            If lstrDate.Length = 0 Then lstrDate = TerminationDateServerString
            Dim ldatDate As Date
            If Date.TryParseExact(lstrDate, ServerFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, ldatDate) _
                OrElse Date.TryParseExact(lstrDate, "yyyy/MM/dd-HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, ldatDate) _
                OrElse Date.TryParse(lstrDate, CultureInfo.InvariantCulture, DateTimeStyles.None, ldatDate) Then
                Return New SPFDate(ldatDate)
            End If
            Throw New FormatException("Not a server date: " & lstrDate)
        End Function

        ''' <summary>A date of this machine's clock, as the server date (the server keeps UTC, as the store writes it).</summary>
        Public Shared Function CreateLocal(ByVal pdatDate As Date) As SPFDate
            Return New SPFDate(pdatDate.ToUniversalTime())
        End Function

        Public ReadOnly Property ServerDate As Date
            Get
                Return mdatDate
            End Get
        End Property

        Public Function ToServerString() As String
            Return mdatDate.ToString(ServerFormat, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The date on this machine's clock, for display.</summary>
        Public Function ToDateTimeDisplayString() As String
            Return mdatDate.ToLocalTime().ToString("G", CultureInfo.CurrentCulture)
        End Function

        Public Overrides Function ToString() As String
            Return ToServerString()
        End Function
    End Class

End Namespace
