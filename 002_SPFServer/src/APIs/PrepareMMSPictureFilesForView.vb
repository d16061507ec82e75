' Collects the MMSFile objects whose MMSFileFileRole matches a fixed UID and passes each to
' MMSPictureFileUtilities.AddMMSPictureFileToMMSViewDir, all inside one transaction. Configuration
' filtering is switched off for the query and restored in Finally, so the caller's setting
' survives errors. Failures are rolled back, traced and rethrown. On success the reply is an empty
' Reply element.
Imports System.Xml
Imports SPF.Diagnostics
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Utilities
Namespace APIs
Public Class PrepareMMSPictureFilesForView
    Inherits ServerAPI

    Protected Overrides Sub OnDeSerialize()
    End Sub

    Protected Overrides Sub OnHandlerBody()
        ' The current setting is saved before the transaction begins so that the Finally block can
        ' restore it whatever happens.
        Dim pbOldIgnoreConfig As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
        SPFRequestContext.Instance.Transaction.Begin()
        Try
            SPFRequestContext.Instance.IgnoreConfiguration = True
            SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSFile")
            ' Combined with the interface added above, this limits the advanced query to IMMSFile
            ' objects with this exact file-role value.
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSFile", "MMSFileFileRole", "{5819E762-9376-42EC-A489-0DC77CDC0473}")
            Dim pdicMMSPictureFilesQueryResult As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
            
            Tracing.Info(TracingTypes.MMS, "Query count for MMSFile Picture File: " & pdicMMSPictureFilesQueryResult.Count)
            Dim putilities As MMSPictureFileUtilities = New MMSPictureFileUtilities
            ' An empty result skips the loop but still reaches the commit.
            If (pdicMMSPictureFilesQueryResult.Count > 0) Then
                Dim pobjMMSPictureFileEnum As IObjectEnumerator = pdicMMSPictureFilesQueryResult.GetEnumerator
                While pobjMMSPictureFileEnum.MoveNext
                    putilities.AddMMSPictureFileToMMSViewDir(pobjMMSPictureFileEnum.Value)
                End While
                pobjMMSPictureFileEnum = Nothing
            End If
            SPFRequestContext.Instance.Transaction.Commit()
        Catch ex As Exception
            If (SPFRequestContext.Instance.Transaction.InTransaction) Then SPFRequestContext.Instance.Transaction.Rollback()
            Tracing.Error(TracingTypes.MMS, ex)
            ' The exception is rethrown after rollback and tracing, so the client sees the
            ' failure.
            Throw
        Finally
            SPFRequestContext.Instance.IgnoreConfiguration = pbOldIgnoreConfig
        End Try
    End Sub

    Protected Overrides Sub OnSerialize()
        ' The reply carries no data; only the Reply element is appended.
        Dim pnodReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
    End Sub

End Class
End Namespace
