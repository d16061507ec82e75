' Stand-in for the engineering-data server: the licence token. The stand-in's licence server has no
' licences: every checkout is refused, with the reason in the details.
Namespace SPF.Server.Licensing

    Public Class Token

        ''' <summary>Asks for a licence of the feature; always refused here.</summary>
        Public Function Checkout(ByVal pstrUser As String, ByVal pstrHost As String, ByVal pblnFromTool As Boolean, ByVal pstrFeature As String, ByVal pblnP2P As Boolean, ByRef pstrDetails As String) As Boolean
            pstrDetails = "No licence available for " & pstrFeature & "."
            Return False
        End Function

        ''' <summary>Returns a licence of the feature; none was given out, so none is returned.</summary>
        Public Function Checkin(ByVal pstrUser As String, ByVal pstrHost As String, ByVal pstrFeature As String) As Boolean
            Return False
        End Function
    End Class

End Namespace
