' Stand-in for the engineering-data server: password checks.
Namespace SPF.Utilities

    Public NotInheritable Class SecurityUtilities

        Private Sub New()
        End Sub

        ''' <summary>Whether the password given is the one kept (the stand-in keeps passwords as given).</summary>
        Public Shared Function VerifyPassword(ByVal pstrPassword As String, ByVal pstrKept As String) As Boolean
            Return String.Equals(pstrPassword, pstrKept, StringComparison.Ordinal)
        End Function

    End Class

End Namespace
