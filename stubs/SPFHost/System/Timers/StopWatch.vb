' Stand-in for the engineering-data server: its stopwatch (the server's own type in System.Timers),
' which shows the time elapsed.
Namespace System.Timers

    Public Class StopWatch
        Private ReadOnly mobjWatch As New System.Diagnostics.Stopwatch()

        Public Sub Start()
            mobjWatch.Start()
        End Sub

        Public Sub [Stop]()
            mobjWatch.Stop()
        End Sub

        Public ReadOnly Property Elapsed As TimeSpan
            Get
                Return mobjWatch.Elapsed
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return mobjWatch.Elapsed.ToString()
        End Function
    End Class

End Namespace
