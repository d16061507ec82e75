' 7za.exe for the plug-ins on this machine: the work is done by Debian's 7za (package p7zip-full); this
' program, put where the plug-ins start 7za.exe (MMSCommonUtilities.GetCADCompressTool), only hands its
' arguments and working folder on to it and gives back its exit code.

''' <summary>
''' Runs 7za with the arguments given.
''' </summary>
Public Module mod7za

    ''' <summary>Debian's 7-Zip, found on the PATH.</summary>
    Private Const C7ZA As String = "7za"

    Public Function Main(ByVal parrArguments As String()) As Integer
        Dim lobjStartInfo As New System.Diagnostics.ProcessStartInfo(C7ZA, String.Join(" ", parrArguments.Select(Function(a) Quote(a))))
        lobjStartInfo.UseShellExecute = False
        lobjStartInfo.WorkingDirectory = Environment.CurrentDirectory
        Try
            Using lobjProcess As System.Diagnostics.Process = System.Diagnostics.Process.Start(lobjStartInfo)
                lobjProcess.WaitForExit()
                Return lobjProcess.ExitCode
            End Using
        Catch ex As Exception
            Console.Error.WriteLine("7za: " & C7ZA & " can't be started: " & ex.Message)
            Return 2
        End Try
    End Function

    ''' <summary>The argument as one word of a command line.</summary>
    Private Function Quote(ByVal pstrArgument As String) As String
        If pstrArgument.Length > 0 AndAlso pstrArgument.IndexOfAny({" "c, ControlChars.Tab, """"c}) < 0 Then Return pstrArgument
        Return """" & pstrArgument.Replace("""", "\""") & """"
    End Function

End Module
