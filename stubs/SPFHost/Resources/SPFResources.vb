' Stand-in for the engineering-data server: the server's message texts by number. The stand-in reads
' a text from the appSetting "SPFResource.<number>"; without one it gives the number.
Imports System.Configuration

Namespace SPF.Server.Resources

    Public NotInheritable Class SPFResources

        Private Sub New()
        End Sub

        Public Shared Function GetString(ByVal plngNumber As Long) As String
            Dim lstrText As String = ConfigurationManager.AppSettings("SPFResource." & plngNumber)
            If String.IsNullOrEmpty(lstrText) Then lstrText = "SPF message " & plngNumber
            Return lstrText
        End Function

    End Class

End Namespace
