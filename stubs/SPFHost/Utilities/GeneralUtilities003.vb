' Stand-in for the engineering-data server: the view folder address and the document helpers that
' 003 calls besides GeneralUtilities.vb.
Imports SPF.Server.Context
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Utilities

    Partial Public NotInheritable Class GeneralUtilities

        ''' <summary>
        ''' The address of the server's view folder (the folder of the SPFViewDir setting, served as the
        ''' virtual directory SPFViewDir of the server's web site): scheme and host of the request, or
        ''' this machine; with pblnIncludeSessionID it ends in the folder of the current session.
        ''' </summary>
        Public Shared Function PrepareSPFServerViewDirURL(ByVal pblnIncludeSessionID As Boolean) As String
            Dim lobjRequestUrl As Uri = SPFRequestContext.Instance.RequestUrl
            Dim lstrURL As String
            If lobjRequestUrl IsNot Nothing AndAlso lobjRequestUrl.IsAbsoluteUri Then
                lstrURL = lobjRequestUrl.GetLeftPart(UriPartial.Authority) & "/SPFViewDir/"
            Else
                lstrURL = Uri.UriSchemeHttp & Uri.SchemeDelimiter & Environment.MachineName & "/SPFViewDir/"
            End If
            If pblnIncludeSessionID Then lstrURL &= SPFRequestContext.Instance.SessionID & "/"
            Return lstrURL
        End Function

    End Class

    ''' <summary>Revisions of documents across configurations.</summary>
    Public NotInheritable Class DocMgmtUtilities

        Private Sub New()
        End Sub

        ''' <summary>The revision of the same master before the one given, as seen in the current configuration.</summary>
        Public Shared Function GetPreviousRevisionInConfig(ByVal pobjRevision As ISPFDocumentRevision, ByVal pblnCacheOnly As Boolean) As ISPFDocumentRevision
            Throw New NotImplementedException("DocMgmtUtilities.GetPreviousRevisionInConfig: queries (issue 6)")
        End Function

    End Class

End Namespace
