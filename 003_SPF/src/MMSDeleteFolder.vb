' Deletes a folder object and, when asked, everything it contains, inside one transaction.
' OnDeSerialize hands the request's "Object" node to the base class, and OnHandlerBody uses the
' object the base class resolves from it. OnHandlerBody begins the transaction, calls DeleteFolder
' and commits; on any exception it rolls back if a transaction is open, logs and rethrows.
' DeleteFolder expands the folder through a graph definition and recurses into subfolders. It
' deletes document content through its master and deletes product documents directly, then deletes
' the folder itself. OnSerialize writes an empty Reply element.
Imports SPF.Server.Context
Imports SPF.Server.Utilities
Imports SPF.Server.APIs
Imports SPF.Diagnostics
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Public Class MMSDeleteFolder
    Inherits MMSDeleteObject

    Protected Overrides Sub OnDeSerialize()
        Dim helper As New XMLRequestHelper
        ' The base class reads the target object from this node, and OnHandlerBody later retrieves
        ' it through ObjectItem.
        MyBase.DeSerializeObject(helper.XMLSelectSingleNode("Object"))
    End Sub

    Protected Overrides Sub OnHandlerBody()
        Try
            Dim objFolder As IObject = MyBase.ObjectItem.GetObject
            ' When the object cannot be resolved, nothing is deleted, no transaction is started
            ' and no error is raised.
            If Not objFolder Is Nothing Then
                SPFRequestContext.Instance.Transaction.Begin()
                Me.DeleteFolder(objFolder, True)
                SPFRequestContext.Instance.Transaction.Commit()
            End If
        Catch ex As Exception
            ' A failure before Begin, such as GetObject throwing, leaves no open transaction, so
            ' the rollback is guarded.
            If SPFRequestContext.Instance.Transaction.InTransaction Then
                SPFRequestContext.Instance.Transaction.Rollback()
            End If
            Tracing.Error(TracingTypes.Utilities, ex)
            Throw ex
        End Try
    End Sub

    Protected Sub DeleteFolder(ByVal pobjFolder As IObject, ByVal pbRecursive As Boolean)
        If pbRecursive Then
            Dim objContainer As New StructuredObjectCollection
            objContainer.Add(pobjFolder)
            ' The folder is queued on the request-wide query object, and the graph run on the next
            ' line expands the queued objects.
            SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(objContainer)

            Dim expandedFolder As StructuredObjectCollection = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew("DGD_MMSFolderContentGraph", False)
            For Each soFolder As StructuredObject In expandedFolder
                For Each soContent As StructuredObject In soFolder.Children
                    Dim objMaster As ISPFDocumentMaster = Nothing
                    ' Subfolders are handled by the same recursive call, so their contents are
                    ' deleted before they are, all within the caller's transaction.
                    If soContent.IObject.ClassDefinitionUID = "MMSFolder" Then
                        DeleteFolder(soContent.IObject, True)
                    Else
                        ' A revision or version is resolved up to its master so that the whole
                        ' document is removed through DeletePartMaster, whichever level sits in
                        ' the folder.
                        If soContent.IObject.Interfaces.Contains("ISPFDocumentMaster") Then
                            objMaster = soContent.IObject.Interfaces.Item("ISPFDocumentMaster")
                            DeletePartMaster(objMaster, True, True, True)
                        ElseIf soContent.IObject.Interfaces.Contains("ISPFDocumentRevision") Then
                            objMaster = (CType(soContent.IObject.Interfaces.Item("ISPFDocumentRevision"), ISPFDocumentRevision)).GetDocumentMaster
                            DeletePartMaster(objMaster, True, True, True)
                        ElseIf soContent.IObject.Interfaces.Contains("ISPFDocumentVersion") Then
                            objMaster = (CType(soContent.IObject.Interfaces.Item("ISPFDocumentVersion"), ISPFDocumentVersion)).GetMaster
                            DeletePartMaster(objMaster, True, True, True)
                        ElseIf soContent.IObject.Interfaces.Contains("IMMSProdDocument") Then
                            ' Product documents have no master path and are deleted directly
                            ' inside their own update bracket.
                            soContent.IObject.BeginUpdate()
                            soContent.IObject.Delete()
                            soContent.IObject.FinishUpdate()
                        End If
                    End If
                Next
            Next
        End If


        ' The folder goes last, after its contents; with pbRecursive False only the folder itself
        ' is deleted.
        pobjFolder.BeginUpdate()
        pobjFolder.Delete()
        pobjFolder.FinishUpdate()
    End Sub

    Protected Overrides Sub OnSerialize()
        Dim objXMLElement As System.Xml.XmlNode

        'Create element in the ~/Response node
        objXMLElement = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
    End Sub

End Class
