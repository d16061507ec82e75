' Fills in the stored byte size of vault files that lack one. OnDeSerialize loads either a
' collection or a single object from the request. OnHandlerBody then re-queries the file objects.
' For each file whose SPFFileSizeInByte is empty, it copies the vault file to a temp folder,
' measures it and writes the length back, all inside one transaction. Any failure rolls the
' transaction back and surfaces as SPFException 1329, and the configuration-ignore flag is
' restored whatever happens. The reply is an empty Reply element.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml

Imports SPF
Imports SPF.Utilities
Imports SPF.Server.Context
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Utilities
Imports SPF.Server.Schema.Generated
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Collections
Imports System.IO

Public Class MMSGetFileInfo
    Inherits ServerAPI

    Protected Overrides Sub OnDeSerialize()
        ' An /Objects root wins over /Object; with neither root, nothing is deserialized here.
        If SPFRequestContext.Instance.Request.SelectSingleNode("/Objects") IsNot Nothing Then
            DeSerializeObjects(SPFRequestContext.Instance.Request.SelectSingleNode("/Objects"))
        ElseIf SPFRequestContext.Instance.Request.SelectSingleNode("/Object") IsNot Nothing Then
            DeSerializeObject(SPFRequestContext.Instance.Request.SelectSingleNode("/Object"))
        End If

    End Sub

    Protected Overrides Sub OnHandlerBody()
        Dim bInIgnoreConfig As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
        ' Configuration is ignored for the queries and updates below; the caller's setting is
        ' saved first and put back in the outer Finally.
        SPFRequestContext.Instance.IgnoreConfiguration = True
        Try
            Try
                Dim oRes As IObjectDictionary = Nothing
                If Not ObjectCollection Is Nothing AndAlso ObjectCollection.Count > 0 Then
                    Dim mstrObjsUIDs As New List(Of String)
                    Dim strDomainUID As String = String.Empty

                    ' Only objects exposing ISPFFile are queried. The domain passed to the query
                    ' is that of the last file met, so all the files are taken to share one
                    ' domain.
                    Dim objItr As IObjectEnumerator = ObjectCollection.GetObjects().GetEnumerator()
                    While objItr.MoveNext()
                        If (objItr.Value.Interfaces.Contains("ISPFFile")) Then
                            mstrObjsUIDs.Add(objItr.Value.UID)
                            strDomainUID = objItr.Value.DomainUID
                        End If
                    End While
                    objItr = Nothing
                    ' ArrayList.Adapter wraps the list so it can be passed where an ArrayList is
                    ' taken.
                    oRes = SPFRequestContext.Instance.QueryRequest.RunByUIDCollection(ArrayList.Adapter(mstrObjsUIDs), strDomainUID)
                Else
                    'Single object Query
                    If (ObjectItem.GetObject.Interfaces.Contains("ISPFFile")) Then
                        ' Re-querying by UID fetches the stored object, and only its first match
                        ' is used.
                        Dim objReturn As IObject = SPFRequestContext.Instance.QueryRequest.RunByUID(ObjectItem.GetObject.UID)(0)
                        oRes = New ObjectDictionary()
                        oRes.Add(objReturn)
                    End If
                End If

                If Not oRes Is Nothing Then
                    ' All size updates share one transaction, so they commit together or not at
                    ' all.
                    SPFRequestContext.Instance.Transaction.Begin()
                    Dim objFileItr As IObjectEnumerator = oRes.GetEnumerator()
                    While objFileItr.MoveNext()
                        Dim strFileSize As String = String.Empty
                        If (objFileItr.Value.Interfaces.Contains("ISPFFile")) Then
                            If Not objFileItr.Value.Interfaces("ISPFFile").Properties("SPFFileSizeInByte") Is Nothing Then
                                strFileSize = objFileItr.Value.Interfaces("ISPFFile").Properties("SPFFileSizeInByte").ToDisplayValue()
                            End If
                        End If
                        ' A size already stored is kept; only an empty or missing value triggers
                        ' copying the vault file, which is the costly step.
                        If String.IsNullOrEmpty(strFileSize) Then
                            Dim mstrTempFile As String = MMSCommonUtilities.CopyFileInVaultToTempFolder(objFileItr.Value, True)
                            If IO.File.Exists(mstrTempFile) Then
                                Dim infoFile As FileInfo = New FileInfo(mstrTempFile)
                                Try
                                    ' The length is stored as its decimal text, so a 2048-byte
                                    ' file is saved as "2048".
                                    strFileSize = infoFile.Length.ToString()
                                    'update
                                    objFileItr.Value.BeginUpdate()
                                    objFileItr.Value.Interfaces("ISPFFile").Properties("SPFFileSizeInByte", True).SetValue(strFileSize)
                                    objFileItr.Value.FinishUpdate()
                                Finally
                                    ' The temporary copy is deleted once the update has finished,
                                    ' whether or not it succeeded.
                                    infoFile.Delete()
                                End Try
                            End If
                        End If

                    End While
                    objFileItr = Nothing
                    SPFRequestContext.Instance.Transaction.Commit()
                End If
            Catch ex As Exception
                ' Rollback is only attempted when a transaction was begun, since the failure may
                ' come from the queries that run before Begin.
                If (SPFRequestContext.Instance.Transaction.InTransaction) Then
                    SPFRequestContext.Instance.Transaction.Rollback()
                End If
                ' The original exception is kept as the inner exception, so its detail is not lost
                ' behind the generic message.
                Throw New SPFException(1329, "There was an error updating the database", ex)
            End Try

        Finally
            SPFRequestContext.Instance.IgnoreConfiguration = bInIgnoreConfig
        End Try

    End Sub

    Protected Overrides Sub OnSerialize()
        Dim mobjReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
    End Sub

End Class
