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

        ''' <summary>
        ''' The revision of the same master (SPFDocumentRevisions) created last before the one given,
        ''' among those in the query configuration (unless the request ignores it); Nothing when there is none.
        ''' </summary>
        Public Shared Function GetPreviousRevisionInConfig(ByVal pobjRevision As ISPFDocumentRevision, ByVal pblnCacheOnly As Boolean) As ISPFDocumentRevision
            Dim lobjPrevious As IObject = Nothing
            Dim lobjConfiguration As SPF.Server.SPFConfiguration = SPFRequestContext.Instance.QueryConfiguration()
            For Each lobjMaster As IObject In pobjRevision.GetEnd2Relationships().GetRels("SPFDocumentRevisions").GetEnd1s()
                For Each lobjRevision As IObject In lobjMaster.GetEnd1Relationships().GetRels("SPFDocumentRevisions").GetEnd2s()
                    If lobjRevision.UID = pobjRevision.UID OrElse lobjRevision.CreationDate.Date >= pobjRevision.CreationDate.Date Then Continue For
                    If Not SPFRequestContext.Instance.IgnoreConfiguration AndAlso lobjConfiguration IsNot Nothing AndAlso Not String.IsNullOrEmpty(lobjRevision.Config) _
                        AndAlso Not lobjConfiguration.Levels.Contains(lobjRevision.Config) Then Continue For
                    If lobjPrevious Is Nothing OrElse lobjRevision.CreationDate.Date > lobjPrevious.CreationDate.Date Then lobjPrevious = lobjRevision
                Next
            Next
            Return If(lobjPrevious Is Nothing, Nothing, DirectCast(lobjPrevious.ToInterface("ISPFDocumentRevision"), ISPFDocumentRevision))
        End Function

    End Class

End Namespace
