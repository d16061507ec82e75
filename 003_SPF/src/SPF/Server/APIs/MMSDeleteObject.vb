' Handles a delete request for a single object and picks the deletion path from the object's class
' definition. OnDeSerialize reads the target object and the IncludePlans, IncludeRoutines,
' IncludeProdDocs and DeleteTransition options into fields, and OnHandlerBody uses them. Plants go
' to MMSCommonUtilities.DeleteFactoriesWithData, part masters are deleted depth-first through
' DeletePartMaster with their children and the selected related objects, and part revisions go
' through DeletePartRevisions. When a deleted master is an assembly child, OnRemoveChildFromParent
' edits the parent's CAD file in a temp folder and the handler writes it back to the vault,
' keeping a backup that is restored if the work fails. Every successful request answers with an
' empty Reply element.
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Imports SPF.Utilities
Imports SPF.Server.Utilities
Imports SPF.Diagnostics

Namespace SPF.Server.APIs
Public Class MMSDeleteObject
    Inherits ServerAPI
    ''' <summary>
    ''' These flags default to False and change only when the request supplies a value that
    ''' Boolean.TryParse accepts ("True" or "False", in any case). They are passed to every
    ''' DeletePartMaster and DeletePartRevisions call.
    ''' </summary>
    Private mbIncludePlans As Boolean = False
    Private mbIncludeRoutines As Boolean = False
    Private mbIncludeProdDocs As Boolean = False
    ''' <summary>
    ''' Used only by the SPFPlant branch. It is Nothing when the request has no DeleteTransition
    ''' node.
    ''' </summary>
    Private mstrTransition As String

    Protected Overrides Sub OnDeSerialize()

        Dim objXMLHelper As New XMLRequestHelper
        ' The Object node goes to the base class, and OnHandlerBody later reads the target through
        ' ObjectItem.
        DeSerializeObject(objXMLHelper.XMLSelectSingleNode("Object"))
        Dim sValue As String = objXMLHelper.XMLSelectSingleNodeValue("IncludePlans")
        If Not String.IsNullOrEmpty(sValue) Then Boolean.TryParse(sValue, mbIncludePlans)
        sValue = objXMLHelper.XMLSelectSingleNodeValue("IncludeRoutines")
        If Not String.IsNullOrEmpty(sValue) Then Boolean.TryParse(sValue, mbIncludeRoutines)
        sValue = objXMLHelper.XMLSelectSingleNodeValue("IncludeProdDocs")
        ' Unlike the two flags above, this one has no empty check. TryParse on an empty or missing
        ' value fails and writes False, which equals the default anyway.
        Boolean.TryParse(sValue, mbIncludeProdDocs)
        mstrTransition = objXMLHelper.XMLSelectSingleNodeValue("DeleteTransition")
    End Sub

    Protected Overrides Sub OnHandlerBody()
        ' If no object is resolved, the handler does nothing and raises no error.
        Dim objObject As IObject = ObjectItem.GetObject
        If Not objObject Is Nothing Then
            ' These are set only once a vault backup exists, and the catch block uses them to put
            ' the original vault file back.
            Dim sVaultTarget As String = Nothing
            Dim sVaultBackup As String = Nothing
            Try
                ' This branch opens no transaction here, so the catch block's InTransaction check
                ' decides whether anything is rolled back.
                If objObject.ClassDefinitionUID = "SPFPlant" Then
                    'Plant has transition values associated with facility. It needs special code to delete it.
                    Dim objPlants As SPF.Server.Schema.Collections.IObjectDictionary = New Schema.Collections.ObjectDictionary
                    objPlants.Add(objObject)
                    MMSCommonUtilities.DeleteFactoriesWithData(objPlants, mstrTransition)
                Else
                    ' Everything in the Select, including the vault file write, runs inside this
                    ' transaction, so a failure in any step rolls back the object deletions.
                    SPFRequestContext.Instance.Transaction.Begin()
                    Select Case objObject.ClassDefinitionUID
                        Case "SPFDesignDocMaster"
                            Dim objCADFiles As List(Of String) = Nothing
                            Dim pobjSPFDocumentMaster As ISPFDocumentMaster = objObject.Interfaces.Item("ISPFDocumentMaster")
                            ' Only assembly children can appear in another product's CAD file, so
                            ' only they need the parent's file edited before the child is deleted.
                            If objObject.Interfaces.Contains("IMMSAssemblyChild") Then
                                'Check whether this child is used by another product (assembly).
                                Dim objParentProducts As IObjectDictionary = objObject.GetEnd2Relationships.GetRels("MMSAssemblyAssemblyChild").GetEnd1s
                                ' This returns Nothing or a two-item list. Index 0 is the edited
                                ' parent CAD file in the temp folder, and index 1 is the parent's
                                ' vault path.
                                objCADFiles = OnRemoveChildFromParent(objParentProducts, pobjSPFDocumentMaster)
                            End If

                            ' This runs before the vault write, so a deletion failure throws
                            ' before the vault file is touched.
                            DeletePartMaster(pobjSPFDocumentMaster, mbIncludePlans, mbIncludeRoutines, mbIncludeProdDocs)
                            If objCADFiles IsNot Nothing Then
                                sVaultTarget = objCADFiles(1)
                                ' The current vault file is copied beside the temp file with a
                                ' ".bak" suffix. sVaultBackup is assigned only after the copy
                                ' succeeds, so a failed copy never triggers a restore from a file
                                ' that does not exist.
                                System.IO.File.Copy(sVaultTarget, objCADFiles(0) & ".bak", True)
                                sVaultBackup = objCADFiles(0) & ".bak"
                                ' Compresses the edited temp file over the vault file. A False
                                ' result becomes an exception, so the backup is restored and the
                                ' transaction is rolled back.
                                Dim bTrace As Boolean = FileUtilities.CompressFile(objCADFiles(0), objCADFiles(1), False)
                                If Not bTrace Then Throw New System.Exception("Failed to write file to vault: " & objCADFiles(1))
                            End If
                        Case "SPFDesignDocRevision"
                            Dim objObjects As IObjectDictionary = New ObjectDictionary
                            objObjects.Add(objObject)
                            DeletePartRevisions(objObjects, mbIncludePlans, mbIncludeRoutines, mbIncludeProdDocs)
                        ' These classes get a plain delete (BeginUpdate, Delete, FinishUpdate),
                        ' and no related objects are removed.
                        Case "MMSInspectionPlan", "MMSProgram"
                            objObject.BeginUpdate()
                            objObject.Delete()
                            objObject.FinishUpdate()
                        Case Else
                            ' Any other class whose UID starts with "MMS" gets the same plain
                            ' delete. Every other class, for example an SPF class other than the
                            ' three listed, throws and is rolled back.
                            If objObject.ClassDefinitionUID.StartsWith("MMS") Then
                                objObject.BeginUpdate()
                                objObject.Delete()
                                objObject.FinishUpdate()
                            Else
                                Throw New System.Exception("Not supported object for this method to delete object with class = " & objObject.ClassDefinitionUID)
                            End If

                    End Select
                    SPFRequestContext.Instance.Transaction.Commit()
                    ' sVaultBackup is cleared before the delete. If deleting the backup throws,
                    ' the catch block then does not copy the old file over the already committed
                    ' vault file.
                    If sVaultBackup IsNot Nothing Then
                        Dim sBackup As String = sVaultBackup
                        sVaultBackup = Nothing
                        System.IO.File.Delete(sBackup)
                    End If
                End If
            Catch ex As Exception
                ' The vault file is restored before rollback so the CAD file matches the data that
                ' the rollback puts back.
                If sVaultBackup IsNot Nothing Then
                    System.IO.File.Copy(sVaultBackup, sVaultTarget, True)
                End If
                If SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Rollback()
                End If
                Tracing.Error(TracingTypes.PLMService, ex)
                ' Rethrows after logging so the caller sees the failure.
                Throw ex
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The reply is always a bare Reply element, and DisableSerializationOfModifiedItems is set on
    ''' the base class before it is built.
    ''' </summary>
    Protected Overrides Sub OnSerialize()
        DisableSerializationOfModifiedItems = True
        Dim objReplyNode As Xml.XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
    End Sub

    ''' <summary>
    ''' Deletes depth-first. DeletePartChildren first recurses into every assembly child, then the
    ''' plans, routines and documents of this master's revisions are removed as requested, and the
    ''' master is deleted last. For a master A with child B, B's related objects and B itself are
    ''' gone before A's.
    ''' </summary>
    Protected Sub DeletePartMaster(ByVal pobjSPFDocumentMaster As ISPFDocumentMaster, ByVal pbIncludePlans As Boolean, ByVal pbIncludeRoutines As Boolean, ByVal pbIncludeProdDocs As Boolean)
        DeletePartChildren(pobjSPFDocumentMaster, pbIncludePlans, pbIncludeRoutines, pbIncludeProdDocs)

        If pbIncludePlans Then
            DeletePartPlans(pobjSPFDocumentMaster)
        End If
        If pbIncludeRoutines Then
            DeletePartRoutines(pobjSPFDocumentMaster)
        End If
        If pbIncludeProdDocs Then
            DeletePartDocs(pobjSPFDocumentMaster)
        End If

        pobjSPFDocumentMaster.BeginUpdate()
        pobjSPFDocumentMaster.Delete()
        pobjSPFDocumentMaster.FinishUpdate()
    End Sub

    ''' <summary>
    ''' Works on a set of revisions instead of a master. It removes the selected plans, programs and
    ''' documents related to any revision in the set, then deletes each revision, and leaves the
    ''' master and any assembly children in place.
    ''' </summary>
    Protected Sub DeletePartRevisions(ByVal pobjRevisions As Schema.Collections.IObjectDictionary, ByVal pbIncludePlans As Boolean, ByVal pbIncludeRoutines As Boolean, ByVal pbIncludeProdDocs As Boolean)
        'Plans
        If pbIncludePlans Then
            Dim objInspectionPlans As IObjectDictionary = pobjRevisions.GetEnd1Relationships.GetRels("MMSProductRevisionInspectionPlan").GetEnd2s
            Dim objEnum As IObjectEnumerator = objInspectionPlans.GetEnumerator
            While objEnum.MoveNext
                objEnum.Value.BeginUpdate()
                objEnum.Value.Delete()
                objEnum.Value.FinishUpdate()
            End While
            objEnum = Nothing
        End If


        'Routines
        If pbIncludeRoutines Then
            Dim objPrograms As IObjectDictionary = pobjRevisions.GetEnd1Relationships.GetRels("MMSProductRevisionPartProgram").GetEnd2s
            Dim objEnum As IObjectEnumerator = objPrograms.GetEnumerator
            While objEnum.MoveNext
                objEnum.Value.BeginUpdate()
                objEnum.Value.Delete()
                objEnum.Value.FinishUpdate()
            End While
            objEnum = Nothing
        End If

        'Product Docs
        If pbIncludeProdDocs Then
            Dim objDocTypes As IObjectDictionary = pobjRevisions.GetEnd1Relationships.GetRels("MMSProductDocument").GetEnd2s
            Dim objEnum As IObjectEnumerator = objDocTypes.GetEnumerator
            While objEnum.MoveNext
                objEnum.Value.BeginUpdate()
                objEnum.Value.Delete()
                objEnum.Value.FinishUpdate()
            End While
            objEnum = Nothing
        End If
        ' Revisions are deleted after their related objects, in the dictionary's enumeration
        ' order.
        Dim objEnumerator As IObjectEnumerator = pobjRevisions.GetEnumerator
        While objEnumerator.MoveNext
            objEnumerator.Value.BeginUpdate()
            objEnumerator.Value.Delete()
            objEnumerator.Value.FinishUpdate()
        End While
        objEnumerator = Nothing
    End Sub

    ''' <summary>
    ''' Follows MMSAssemblyAssemblyChild from this master (end 1) to its children (end 2). Each
    ''' child is deleted as a full part master with the same flags, which recurses through the whole
    ''' assembly tree.
    ''' </summary>
    Protected Sub DeletePartChildren(ByVal pobjPartMaster As ISPFDocumentMaster, ByVal pbIncludePlans As Boolean, ByVal pbIncludeRoutines As Boolean, ByVal pbIncludeProdDocs As Boolean)
        Dim objChildParts As IObjectDictionary = pobjPartMaster.GetEnd1Relationships.GetRels("MMSAssemblyAssemblyChild").GetEnd2s
        Dim objEnum As IObjectEnumerator = objChildParts.GetEnumerator
        While objEnum.MoveNext
            Dim objChildPartMaster As ISPFDocumentMaster = objEnum.Value.Interfaces("ISPFDocumentMaster")

            DeletePartMaster(objChildPartMaster, pbIncludePlans, pbIncludeRoutines, pbIncludeProdDocs)
        End While
        objEnum = Nothing
    End Sub

    ''' <summary>
    ''' Collects the inspection plans related to any revision of the master, not only the latest
    ''' one, and deletes each plan.
    ''' </summary>
    Protected Sub DeletePartPlans(ByVal pobjPartMaster As ISPFDocumentMaster)
        Dim objRevisions As IObjectDictionary = pobjPartMaster.GetDocumentRevisions
        Dim objInspectionPlans As IObjectDictionary = objRevisions.GetEnd1Relationships.GetRels("MMSProductRevisionInspectionPlan").GetEnd2s
        Dim objEnum As IObjectEnumerator = objInspectionPlans.GetEnumerator
        While objEnum.MoveNext
            objEnum.Value.BeginUpdate()
            objEnum.Value.Delete()
            objEnum.Value.FinishUpdate()
        End While
        objEnum = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as DeletePartPlans, for programs linked through MMSProductRevisionPartProgram.
    ''' </summary>
    Protected Sub DeletePartRoutines(ByVal pobjPartMaster As ISPFDocumentMaster)
        Dim objRevisions As IObjectDictionary = pobjPartMaster.GetDocumentRevisions
        Dim objPrograms As IObjectDictionary = objRevisions.GetEnd1Relationships.GetRels("MMSProductRevisionPartProgram").GetEnd2s
        Dim objEnum As IObjectEnumerator = objPrograms.GetEnumerator
        While objEnum.MoveNext
            objEnum.Value.BeginUpdate()
            objEnum.Value.Delete()
            objEnum.Value.FinishUpdate()
        End While
        objEnum = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern, for documents linked through MMSProductDocument.
    ''' </summary>
    Protected Sub DeletePartDocs(ByVal pobjPartMaster As ISPFDocumentMaster)

        Dim objRevisions As IObjectDictionary = pobjPartMaster.GetDocumentRevisions
        Dim objDocTypes As IObjectDictionary = objRevisions.GetEnd1Relationships.GetRels("MMSProductDocument").GetEnd2s
        Dim objEnum As IObjectEnumerator = objDocTypes.GetEnumerator
        While objEnum.MoveNext
            objEnum.Value.BeginUpdate()
            objEnum.Value.Delete()
            objEnum.Value.FinishUpdate()
        End While
        objEnum = Nothing
    End Sub

    ''' <summary>
    ''' Finds the CAD file on the latest version of the latest revision of a parent product and of
    ''' the child. It decompresses both files from their vaults into a per-session temp folder and
    ''' strips the child from the parent file there. It returns Nothing if either argument is
    ''' Nothing or either CAD file is not found; otherwise it returns the temp parent path and the
    ''' parent's vault path so the caller can compress the file back.
    ''' </summary>
    Protected Function OnRemoveChildFromParent(ByVal pobjParentProducts As IObjectDictionary, ByVal pobjSPFDocumentMaster As ISPFDocumentMaster) As List(Of String)
        Dim arrReturn As List(Of String) = Nothing
        Try
            Dim objParentCADFile As IObject = Nothing
            Dim objChildFileCADFile As IObject = Nothing
            If pobjParentProducts Is Nothing Then
                Return arrReturn
            End If

            If pobjSPFDocumentMaster Is Nothing Then
                Return arrReturn
            End If
            Dim objParentEnum As IObjectEnumerator = pobjParentProducts.GetEnumerator
            Dim pobjTopSPFDocumentMaster As ISPFDocumentMaster = Nothing
            ' Only the first parent in enumeration order is examined. The loop ends after one
            ' pass, either at the missing-file check or at the unconditional Exit While below.
            While objParentEnum.MoveNext
                pobjTopSPFDocumentMaster = objParentEnum.Value.Interfaces("ISPFDocumentMaster")
                Dim objParentRevisions As IObjectDictionary = pobjTopSPFDocumentMaster.GetLatestRevision
                If objParentRevisions.Count > 0 Then
                    'Only one revision is set as latest.
                    Dim pobjTopSPFDocumentRevision As ISPFDocumentRevision = objParentRevisions(0).Interfaces("ISPFDocumentRevision")
                    Dim objVersions As IObjectDictionary = pobjTopSPFDocumentRevision.GetLatestVersion
                    If objVersions.Count > 0 Then
                        'Has only one version.
                        Dim pobjLatestSPFDocumentVersion As ISPFDocumentVersion = objVersions(0).Interfaces("ISPFDocumentVersion")
                        Dim objFiles As IObjectDictionary = pobjLatestSPFDocumentVersion.GetAllFiles
                        Dim objEnum As IObjectEnumerator = objFiles.GetEnumerator
                        While objEnum.MoveNext
                            ' The first file that carries IMMSCADFile is used, and the version's
                            ' other files are ignored.
                            If objEnum.Value.Interfaces.Contains("IMMSCADFile") Then
                                objParentCADFile = objEnum.Value
                                Exit While
                            End If
                        End While
                        objEnum = Nothing
                    End If
                End If
                ' Without a parent CAD file, the child's file is never looked up and the function
                ' returns Nothing.
                If objParentCADFile Is Nothing Then Exit While
                'Parent is not process plant family, and still has latest version.
                'Child file is same.  Need to save the updated child file to the vault with same folder and filename but as plant family UID.
                'This makes a nice copy of the new one that has updated child file.
                Dim objLatestRevisions As IObjectDictionary = pobjSPFDocumentMaster.GetLatestRevision
                If objLatestRevisions.Count > 0 Then
                    'Only one revision is set as latest.
                    Dim pobjLatestSPFDocumentRevision As ISPFDocumentRevision = objLatestRevisions(0).Interfaces("ISPFDocumentRevision")
                    Dim objVersions As IObjectDictionary = pobjLatestSPFDocumentRevision.GetLatestVersion
                    If objVersions.Count > 0 Then
                        'Has only one version.
                        Dim pobjLatestSPFDocumentVersion As ISPFDocumentVersion = objVersions(0).Interfaces("ISPFDocumentVersion")
                        Dim objFiles As IObjectDictionary = pobjLatestSPFDocumentVersion.GetAllFiles
                        Dim objEnum As IObjectEnumerator = objFiles.GetEnumerator
                        While objEnum.MoveNext
                            If objEnum.Value.Interfaces.Contains("IMMSCADFile") Then
                                objChildFileCADFile = objEnum.Value
                                Exit While
                            End If
                        End While
                        objEnum = Nothing
                    End If
                End If
                Exit While
            End While
            objParentEnum = Nothing
            If Not objParentCADFile Is Nothing AndAlso Not objChildFileCADFile Is Nothing Then
                ' The folder is %TEMP% joined with the session ID, so concurrent sessions do not
                ' share temp files. It is created on demand.
                Dim sFilePath As String = System.IO.Path.Combine(System.Environment.GetEnvironmentVariable("TEMP"), SPF.Server.Context.SPFRequestContext.Instance.SessionID)
                If (Not System.IO.Directory.Exists(sFilePath)) Then
                    System.IO.Directory.CreateDirectory(sFilePath)
                End If
                Dim sParentCADFilePath As String = String.Empty
                'Retrieve the file from vault to the temp directory.
                Dim objFile As SPF.Server.Schema.Interface.Generated.ISPFFile = objParentCADFile.Interfaces("ISPFFile")
                Dim objVault As SPF.Server.Schema.Interface.Generated.ISPFVault = objFile.GetVault
                If objVault Is Nothing Then Throw New System.Exception("Failed to get vault for file: " & objFile.SPFLocalFileName & " File UID=" & objFile.UID)
                Dim sFile As String = IO.Path.Combine(objVault.SPFLocalPath, objFile.SPFRemoteFileName)
                If Not System.IO.File.Exists(sFile) Then Throw New System.Exception("Failed to find file in vault, file UID = " & objFile.UID & " file remote name = " & objFile.SPFRemoteFileName)
                sParentCADFilePath = IO.Path.Combine(sFilePath, objFile.SPFLocalFileName)
                ' Any leftover file with the same name is removed first, so the existence check
                ' after decompression shows whether this call produced the file.
                If System.IO.File.Exists(sParentCADFilePath) Then System.IO.File.Delete(sParentCADFilePath)
                ' The returned flag is not used; success is judged by whether the file exists, on
                ' the next line.
                Dim bTrace As Boolean = FileUtilities.DeCompressFile(sFile, sParentCADFilePath, False)
                If Not System.IO.File.Exists(sParentCADFilePath) Then Throw New System.Exception("Failed to decompress file to " & sParentCADFilePath)

                Dim sChildCADFilePath As String = String.Empty
                'Retrieve the file from vault to the temp directory.
                objFile = objChildFileCADFile.Interfaces("ISPFFile")
                objVault = objFile.GetVault
                If objVault Is Nothing Then Throw New System.Exception("Failed to get vault for file: " & objFile.SPFLocalFileName & " File UID=" & objFile.UID)
                Dim sChildFile As String = IO.Path.Combine(objVault.SPFLocalPath, objFile.SPFRemoteFileName)
                If Not System.IO.File.Exists(sChildFile) Then Throw New System.Exception("Failed to find file in vault, file UID = " & objFile.UID & " file remote name = " & objFile.SPFRemoteFileName)
                sChildCADFilePath = IO.Path.Combine(sFilePath, objFile.SPFLocalFileName)
                If System.IO.File.Exists(sChildCADFilePath) Then System.IO.File.Delete(sChildCADFilePath)
                bTrace = FileUtilities.DeCompressFile(sChildFile, sChildCADFilePath, False)
                If Not System.IO.File.Exists(sChildCADFilePath) Then Throw New System.Exception("Failed to decompress file to " & sChildCADFilePath)

                'Remove the assembly instance node from the parent CAD file.
                MMSCADUtilities.RemoveChildCADFile(sParentCADFilePath, sChildCADFilePath)
                ' Index 0 is the edited temp copy and index 1 is the vault path it replaces.
                ' OnHandlerBody relies on this order.
                arrReturn = New List(Of String)
                arrReturn.Add(sParentCADFilePath)
                arrReturn.Add(sFile)
            End If
        Catch ex As Exception
            Throw ex

        End Try
        Return arrReturn
    End Function
End Class
End Namespace
