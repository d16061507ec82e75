' Prepares a viewing folder for one object chosen by the client and reports the files copied into
' it. OnDeSerialize takes the object from the request's Object node, plus an optional translated
' CAD application. OnHandlerBody re-reads that object by UID and resets the folder
' SPFViewDir\<session ID>\<object UID>. It then copies files attached through SPFFileComposition
' straight from the vault, and adds the CAD files of a related product revision through
' MMSCADUtilities. Both steps feed the shared mobjFiles list and mobjCADFile, which OnSerialize
' turns into File elements with flags for the assembly CAD and compressed folders.
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Diagnostics
Imports System.IO
Imports System.Configuration
Imports System.Xml
Imports SPF.Server.Schema

Namespace SPF.Server.APIs
Public Class MMSPrepareFilesForView
    Inherits ServerAPI

#Region "Member Variables"

    ''' <summary>
    ''' Created lazily on the first composition file. If none is found it is still Nothing when
    ''' passed to CopyCADFilesForAssembly, and OnSerialize skips the file list while it stays
    ''' Nothing.
    ''' </summary>
    Private mobjFiles As IObjectDictionary = Nothing
    Private mobjCADFile As IObject = Nothing
    ''' <summary>
    ''' A blank value here lets OnHandlerBody fall back to the application named on the file
    ''' composition object.
    ''' </summary>
    Private mstrTranslatedCADApp As String = String.Empty

#End Region


    Protected Overrides Sub OnDeSerialize()
        Dim objXMLRequestHelper As XMLRequestHelper = New XMLRequestHelper()
        DeSerializeObject(objXMLRequestHelper.XMLSelectSingleNode("Object"))
        mstrTranslatedCADApp = objXMLRequestHelper.XMLSelectSingleNodeValue("TranslatedCADApp")
    End Sub


    Protected Overrides Sub OnHandlerBody()
        Try

            '''''''''''''''' TCINT-109 The original code is designed for only one CAD file and move CAD file to assembly root folder.
            ''''''''''''''' The changed code will prepare Parts drawings and CAD files in assembly folder.
            ''''''''''''''' The parts drawing and CAD files only copied to \SPFViews folder from vault

            ' repull download item
            Me.BaseItem = Context.SPFRequestContext.Instance.QueryRequest.RunByUID(Me.ObjectItem.GetObject().UID)(0)
            ' The object was re-read by UID just above and the first result taken, so BaseItem
            ' holds the stored object rather than the one built from the request XML; the UID must
            ' resolve to at least one object.
            Tracing.Info(TracingTypes.TCINTServer, "Requeried download item: " + Me.BaseItem.ClassDefinitionUID + ", " + Me.BaseItem.Name)

            Dim strViewDirPath As String = String.Empty
            Dim strSPFViewDirRoot As String = ConfigurationManager.AppSettings("SPFViewDir")
            If Not Directory.Exists(strSPFViewDirRoot) Then Directory.CreateDirectory(strSPFViewDirRoot)
            Dim strSessionIDFolder As String = Path.Combine(strSPFViewDirRoot, Context.SPFRequestContext.Instance.SessionID)
            If Not Directory.Exists(strSessionIDFolder) Then Directory.CreateDirectory(strSessionIDFolder)
            strViewDirPath = Path.Combine(strSessionIDFolder, Me.BaseItem.UID)
            ' The object folder is deleted and recreated so each request starts from an empty
            ' folder, while the root and session folders are created only when missing.
            If Directory.Exists(strViewDirPath) Then Directory.Delete(strViewDirPath, True)
            Directory.CreateDirectory(strViewDirPath)

            'Get FileCompostion and CADRevision Object
            Dim objFileComp As IObject = Nothing
            Dim objCADRevObject As IObject = Nothing
            ' MMSProgram, MMSInspectionPlan and MMSProdDocument are each both the file composition
            ' and the end of a relationship to a CAD revision, through their own relationship
            ' definition. SPFDesignDocRevision is itself the CAD revision. Any other class is used
            ' as a composition only if it has ISPFFileComposition; otherwise nothing is copied.
            If Me.BaseItem.ClassDefinitionUID = "MMSProgram" Then
                objFileComp = Me.BaseItem
                objCADRevObject = GetCADRevision(objFileComp, "MMSProductRevisionPartProgram")
            ElseIf Me.BaseItem.ClassDefinitionUID = "MMSInspectionPlan" Then
                objFileComp = Me.BaseItem
                objCADRevObject = GetCADRevision(objFileComp, "MMSProductRevisionInspectionPlan")
            ElseIf Me.BaseItem.ClassDefinitionUID = "MMSProdDocument" Then
                objFileComp = Me.BaseItem
                objCADRevObject = GetCADRevision(objFileComp, "MMSProductDocument")
            ElseIf Me.BaseItem.ClassDefinitionUID = "SPFDesignDocRevision" Then
                objCADRevObject = Me.BaseItem
            Else
                If Me.BaseItem.Interfaces.Contains("ISPFFileComposition") Then
                    objFileComp = Me.BaseItem
                End If
            End If

            ' prepare Parts Drawing Files if FileComposition exists
            If objFileComp IsNot Nothing Then
                Tracing.Info(TracingTypes.TCINTServer, "Prepare files for FileComposition object: " & objFileComp.Name)

                ' check if translated CAD App is specified
                If String.IsNullOrEmpty(mstrTranslatedCADApp) AndAlso objFileComp.Interfaces.Contains("ILanreFenAppRef") Then
                    mstrTranslatedCADApp = objFileComp.Interfaces.Item("ILanreFenAppRef").Properties.Item("LanreFenAppName").ToDisplayValue()
                End If

                ' get Files related to Parts
                Dim objAllFiles As IObjectDictionary = objFileComp.GetEnd2Relationships().GetRels("SPFFileComposition").GetEnd1s()
                ' copy files from vault
                Dim objFileIterator As IObjectEnumerator = objAllFiles.GetEnumerator()
                Do While objFileIterator.MoveNext()
                    ' get the file object for the next file in the iteration.
                    Dim objFile As ISPFFile = objFileIterator.Value.Interfaces("ISPFFile")
                    Dim objVault As ISPFVault = objFile.GetVault()
                    If objVault Is Nothing Then
                        ' A file without a vault stops the handler with an exception, which the
                        ' outer Catch traces and rethrows.
                        Throw New Exception("Failed to get vault for file: " & objFile.SPFLocalFileName & " File UID=" & objFile.UID)
                    End If
                    ' copy file from vault
                    Dim strFileVaultPath As String = IO.Path.Combine(objVault.SPFLocalPath, objFile.SPFRemoteFileName)
                    If Not File.Exists(strFileVaultPath) Then
                        Throw New Exception("Failed to find file in vault, file UID = " & objFile.UID)
                    End If
                    Dim strFileViewDirPath As String = IO.Path.Combine(strViewDirPath, objFile.SPFLocalFileName)
                    ' Overwrite is allowed, so two composition files sharing a local name leave
                    ' the later one on disk while both stay in mobjFiles.
                    File.Copy(strFileVaultPath, strFileViewDirPath, True)
                    Tracing.Info(TracingTypes.TCINTServer, "File copied: " & strFileViewDirPath)

                    ' add the file object to the list
                    If mobjFiles Is Nothing Then mobjFiles = New ObjectDictionary()
                    mobjFiles.Add(objFileIterator.Value)
                Loop
                objFileIterator = Nothing

            End If

            ' prepare CAD files 
            If objCADRevObject IsNot Nothing Then
                ' The product ID and revision read from IMMSExternalProductRevision identify which
                ' CAD files CopyCADFilesForAssembly gathers. The same folder and mobjFiles receive
                ' them after any composition files.
                Tracing.Info(TracingTypes.TCINTServer, "Prepare files for CadRevision Object: " & objCADRevObject.Name)
                ' get the product ID and revision
                Dim strPartID As String = objCADRevObject.Interfaces.Item("IMMSExternalProductRevision").Properties.Item("ProductID").ToDisplayValue()
                Dim strPartRev As String = objCADRevObject.Interfaces.Item("IMMSExternalProductRevision").Properties.Item("ProductRevisionRevision").ToDisplayValue()

                ' get the SPFDocumentRevision object
                Dim objSPFDocRev As ISPFDocumentRevision = objCADRevObject.Interfaces("ISPFDocumentRevision")

                ' copy CAD files to view dir
                MMSCADUtilities.CopyCADFilesForAssembly(strPartID, strPartRev, objSPFDocRev, strViewDirPath, mobjCADFile, mobjFiles, False, mstrTranslatedCADApp)
            End If


        Catch ex As Exception
            Tracing.Error(TracingTypes.TCINTServer, ex)
            ' Errors are traced to TCINTServer and rethrown so the request fails.
            Throw ex
        End Try
    End Sub


    Protected Overrides Sub OnSerialize()
        ' get the Reply and Object
        Dim nodReply As XmlNode = Context.SPFRequestContext.Instance.Response.AppendChild(Context.SPFRequestContext.Instance.Response.CreateElement("Reply"))
        Dim strSPFServerViewDirURL As String = GeneralUtilities.PrepareSPFServerViewDirURL(True)
        If Me.BaseItem IsNot Nothing Then
            ' The URL gets the object UID and a slash to match the folder named by UID in
            ' OnHandlerBody.
            strSPFServerViewDirURL += Me.BaseItem.UID + "/"
        End If

        ' add the view url node
        Dim nodViewURL As XmlNode = Context.SPFRequestContext.Instance.Response.CreateElement("ViewURL")
        nodViewURL.InnerText = strSPFServerViewDirURL
        nodReply.AppendChild(nodViewURL)

        If (mobjFiles IsNot Nothing) Then
            Dim objFileIterator As IObjectEnumerator = mobjFiles.GetEnumerator()
            Do While objFileIterator.MoveNext()
                ' get the file object for the next file in the iteration.
                Dim objFile As ISPFFile = objFileIterator.Value.Interfaces("ISPFFile")
                'Add file to the response
                Dim strFileName As String = objFile.SPFLocalFileName
                Dim nodFile As XmlNode = Context.SPFRequestContext.Instance.Response.CreateElement("File")
                Dim nodAttrName As XmlAttribute = Context.SPFRequestContext.Instance.Response.CreateAttribute("Name")
                nodAttrName.InnerText = strFileName
                nodFile.Attributes.SetNamedItem(nodAttrName)
                Dim nodAttrUID As XmlAttribute = Context.SPFRequestContext.Instance.Response.CreateAttribute("UID")
                nodAttrUID.InnerText = objFile.UID
                nodFile.Attributes.SetNamedItem(nodAttrUID)
                Dim nodAttrCreationTime As XmlAttribute = Context.SPFRequestContext.Instance.Response.CreateAttribute("ServerTime")
                nodAttrCreationTime.InnerText = SPFDate.CreateServer(objFileIterator.Value.CreationDate.Date).ToServerString()
                nodFile.Attributes.SetNamedItem(nodAttrCreationTime)
                ' check if the file is the assembly CAD
                If mobjCADFile IsNot Nothing AndAlso strFileName.ToUpper() = DirectCast(mobjCADFile.Interfaces.Item("ISPFFile"), ISPFFile).SPFLocalFileName.ToUpper() Then
                    Dim AssemblyCADAttr As XmlAttribute = Context.SPFRequestContext.Instance.Response.CreateAttribute("IsAssemblyCAD")
                    AssemblyCADAttr.InnerText = "True"
                    nodFile.Attributes.SetNamedItem(AssemblyCADAttr)
                End If
                ' The checks go interface, then property, then value, so files without IMMSFile or
                ' without MMSFileIsCompressed are left unflagged, and only a display value of True
                ' sets IsCompressedFolderFile.
                If objFileIterator.Value.Interfaces.Contains("IMMSFile") Then
                    If (objFileIterator.Value.Interfaces.Item("IMMSFile").Properties.Contains("MMSFileIsCompressed")) Then
                        If (objFileIterator.Value.Interfaces.Item("IMMSFile").Properties.Item("MMSFileIsCompressed").ToDisplayValue() = "True") Then

                            Dim isCompressedFolderFileattr As XmlAttribute = Context.SPFRequestContext.Instance.Response.CreateAttribute("IsCompressedFolderFile")
                            isCompressedFolderFileattr.InnerText = "True"
                            nodFile.Attributes.SetNamedItem(isCompressedFolderFileattr)
                            Tracing.Info(TracingTypes.TCINTServer, "IsCompressedFolderFile is set to true for file" + objFileIterator.Value.Name)
                        End If
                    End If
                End If
                nodReply.AppendChild(nodFile)
            Loop
            objFileIterator = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the first End1 of the named relationship, in the dictionary's enumeration order,
    ''' that carries IMMSExternalProductRevision. Returns Nothing when none does, and the caller
    ''' then skips the CAD copy.
    ''' </summary>
    Private Function GetCADRevision(ByVal pobjBaseItem As IObject, ByVal pstrRelDefEnd2ToCADRev As String) As IObject
        Dim objCRevs As IObjectDictionary = pobjBaseItem.GetEnd2Relationships().GetRels(pstrRelDefEnd2ToCADRev).GetEnd1s()
        Dim objCRevsIterator As IObjectEnumerator = objCRevs.GetEnumerator()
        Do While objCRevsIterator.MoveNext()
            If objCRevsIterator.Value.Interfaces.Contains("IMMSExternalProductRevision") Then
                ' return the fist CAD revision
                Return objCRevsIterator.Value
            End If
        Loop
        objCRevsIterator = Nothing
        Return Nothing
    End Function

End Class
End Namespace
