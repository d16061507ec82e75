' Brings CAD data for an external product revision into SPF. When the revision's latest document
' version already holds files, those files are converted; when it holds none, the TC MMS Link tool
' exports the revision from Teamcenter, the PLMXML it writes is parsed, and the attached files are
' saved and converted. RunTCFileDownloadTask drives this in a fresh folder under C:\temp, which
' its Finally removes. GenerateTCMMSLinkFiles writes the tool's input and batch files,
' ConvertToCADFile calls PcDmisCADConverter.exe, and SaveDownloadFile and SaveCADFile upload
' results to the version's vault and relate them. RunTCFileDownloadTaskAsSchedulerTask downloads
' nothing; it creates or resets a scheduler task related to the revision and stores the save flag
' on it.
Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Diagnostics
Imports System.IO
Imports AttributeLibrary
Imports SPF.Server.Utilities
Imports System.Xml
Imports System.Configuration

Namespace SPF.Server.Utilities

    ''' <summary>
    ''' Holds no fields; every method works from its arguments, SPFRequestContext.Instance and the
    ''' application settings.
    ''' </summary>
    Public Class TCIntFileUtilities

        ''' <summary>
        ''' Run TC MMS Link tool to download from TC, and convert SolidWorks files to CAD
        ''' </summary>
        ''' <param name="pobjProductRevision"></param>
        ''' <param name="pbSaveDownloadFiles">Save download files as MMSFile</param>
        ''' <remarks></remarks>
        Public Sub RunTCFileDownloadTask(pobjProductRevision As IObject, pbSaveDownloadFiles As Boolean, pbConvertSolidworksFile As Boolean)

            ' Declared before the Try so the Finally can tell whether a folder was made; it stays
            ' empty when the revision check or the version lookup throws first, and cleanup is
            ' then skipped.
            Dim strTempFolder As String = String.Empty

            ' There are two paths. If the latest version already holds files, only those files are
            ' converted, and pbSaveDownloadFiles is not consulted. If it holds none, Teamcenter is
            ' queried through the TC MMS Link batch, and the exported attachments are saved and
            ' converted.
            Try
                ' Only revisions carrying IMMSExternalProductRevision have the ProductID and
                ' ProductRevisionRevision properties read in the export branch; anything else is
                ' refused before a folder is created.
                If pobjProductRevision.Interfaces.Contains("IMMSExternalProductRevision") = False Then
                    Throw New Exception("Not a valid Product Revision. UID=" & pobjProductRevision.UID & ", Name=" & pobjProductRevision.Name)
                End If

                Dim objDocRev As ISPFDocumentRevision = pobjProductRevision.ToInterface("ISPFDocumentRevision")
                Tracing.Info(TracingTypes.TCInterface, "Found document revision, UID = " & objDocRev.UID)

                ' Files are taken from the latest version only, and every file saved by
                ' SaveDownloadFile or SaveCADFile is attached to this same version through
                ' SPFFileComposition.
                Dim objDocVer As ISPFDocumentVersion = objDocRev.GetLatestVersion(0).ToInterface("ISPFDocumentVersion")
                Tracing.Info(TracingTypes.TCInterface, "Found latest document version, UID = " & objDocVer.UID)

                Dim iodAllFiles As IObjectDictionary = objDocVer.GetAllFiles()

                ' A new GUID per call gives each run its own folder, so the batch file,
                ' TC_Input.txt and TC_export_dir of different runs do not share a path.
                strTempFolder = Path.Combine("C:\temp", Guid.NewGuid().ToString())
                Directory.CreateDirectory(strTempFolder)

                If iodAllFiles.Count > 0 Then
                    ' With pbConvertSolidworksFile False and files present, nothing is downloaded
                    ' or converted; the call only creates and removes the temp folder.
                    If pbConvertSolidworksFile Then
                        Dim ioeAllFiles As IObjectEnumerator = iodAllFiles.GetEnumerator

                        While ioeAllFiles.MoveNext
                            ' Files carrying IMMSCadFile are skipped; only the rest are candidates
                            ' for conversion.
                            If ioeAllFiles.Value.Interfaces.Contains("IMMSCadFile") = False Then
                                'Check if file has already been converted, if so, skip conversion
                                If ioeAllFiles.Value.GetEnd1Relationships.GetRels("MMSFileCADFile").Count > 0 Then
                                    ' SaveCADFile creates the MMSFileCADFile relationship with the
                                    ' source file as End1, so finding one here marks a source that
                                    ' an earlier run already converted.
                                    Tracing.Info(TracingTypes.TCInterface, "File " & ioeAllFiles.Value.Name & " had been converted to CAD file already.")
                                    Continue While
                                End If

                                Dim objMMSFile As ISPFFile = ioeAllFiles.Value.Interfaces("ISPFFile")

                                ' The file lands under its SPFLocalFileName in the temp folder,
                                ' and ConvertToCADFile writes its .CAD output beside it, so the
                                ' Finally cleanup removes both.
                                Dim strFullFileName As String = Path.Combine(strTempFolder, objMMSFile.SPFLocalFileName)

                                objMMSFile.Download(strFullFileName, False)

                                Dim fiDownloadFile As FileInfo = New FileInfo(strFullFileName)

                                ' A file missing after Download only produces a warning; the loop
                                ' goes on with the next file.
                                If fiDownloadFile.Exists Then
                                    If Me.IsFileSupportedForCADConversion(fiDownloadFile.Extension) Then
                                        ' The inner Try keeps one failed conversion or save from
                                        ' ending the loop; the error is traced and the next file
                                        ' is tried.
                                        Try
                                            Dim fiCADFile As FileInfo = ConvertToCADFile(fiDownloadFile)

                                            ' ConvertToCADFile returns Nothing when a .CAD of that
                                            ' name already exists, and can return a FileInfo for a
                                            ' file that was never written, so both checks are
                                            ' needed before saving.
                                            If fiCADFile IsNot Nothing AndAlso fiCADFile.Exists Then
                                                ' Passing objMMSFile makes SaveCADFile relate this
                                                ' source to the new CAD file, which is what the End1
                                                ' check above finds on later runs.
                                                SaveCADFile(objDocVer, fiCADFile, fiDownloadFile, objMMSFile)
                                            Else
                                                Tracing.Warning(TracingTypes.TCInterface, "Failed to convert file " & fiDownloadFile.Name)
                                            End If
                                        Catch ex As Exception
                                            Tracing.Error(TracingTypes.TCInterface, ex)
                                        End Try
                                    Else
                                        Tracing.Info(TracingTypes.TCInterface, "File format is not supported for conversion into PcDmis CAD, file: " & fiDownloadFile.Name)
                                    End If
                                Else
                                    Tracing.Warning(TracingTypes.TCInterface, "Failed to download file from SPF, file name " & objMMSFile.Name)
                                End If
                            End If
                        End While
                    End If
                Else
                    'Get MMS link from Teamcenter
                    Dim strProductID As String = objDocRev.Interfaces("IMMSExternalProductRevision").Properties("ProductID").ToDisplayValue
                    ' Both display values are written into TC_Input.txt and also compared with the
                    ' Product and ProductRevision of each PLMXML occurrence below, so they must
                    ' equal what the export writes.
                    Dim strProductRevision As String = objDocRev.Interfaces("IMMSExternalProductRevision").Properties("ProductRevisionRevision").ToDisplayValue

                    ' Writes TC_Input.txt and TC_MMS_Download.bat into the temp folder and returns
                    ' the batch path; throws when the TC_MMS_Download_Path setting, its folder or
                    ' its TC_MMS_Download.xml is missing.
                    Dim strBatchFile As String = GenerateTCMMSLinkFiles(strProductID, strProductRevision, strTempFolder)
                    Dim fiBatchFile As FileInfo = New FileInfo(strBatchFile)

                    If fiBatchFile.Exists Then
                        ' The batch is passed by file name together with the temp folder it was
                        ' written to. Its exit code is not used; success is judged only by whether
                        ' TC_export_dir exists afterwards.
                        TCIntCommonUtilities.ExecCMDP(fiBatchFile.Name, strTempFolder, "")

                        ' TC_export_dir is looked for under the temp folder, which
                        ' GenerateTCMMSLinkFiles handed to the tool as -out_file_dir.
                        Dim diTCExportFolder As DirectoryInfo = New DirectoryInfo(Path.Combine(strTempFolder, "TC_export_dir"))

                        If diTCExportFolder.Exists Then
                            Dim fiPLMXMLFile As FileInfo = Nothing

                            '1. Find an xml file that has PLMXML as parent node
                            '2. Use PLMXML reader to parse the file
                            '3. Get Occurrence by Product ID and Revision
                            '4. Get file paths of AssociatedAttachments for the ProductRevision version
                            '5. Use our TC MMS LInk to download 
                            '6. Conver to CAD file 
                            '7. Save CAD and maybe save download file as well
                            For Each objFile As FileInfo In diTCExportFolder.GetFiles()
                                ' Only the first XML file containing a PLMXML element is
                                ' processed; the Exit For after its block ends the scan even when
                                ' no occurrence in it matched.
                                fiPLMXMLFile = objFile
                                ' The extension test runs first, so IsPLMXMLFile only loads .xml
                                ' files. An XML file that fails to load throws out of the whole
                                ' method, after the Finally has removed the temp folder.
                                If fiPLMXMLFile.Extension.ToUpper = ".XML" AndAlso IsPLMXMLFile(fiPLMXMLFile) Then
                                    Tracing.Info(TracingTypes.TCInterface, "Reading PLMXML file: " & fiPLMXMLFile.FullName)
                                    Dim objPLMXMLReader As PLMXMLReader = New PLMXMLReader()
                                    Dim objProductView As ProductView = objPLMXMLReader.ReadPLMXLMLFile(fiPLMXMLFile.FullName)
                                    Tracing.Info(TracingTypes.TCInterface, "Finished reading PLMXML file: " & fiPLMXMLFile.FullName)
                                    Tracing.Info(TracingTypes.TCInterface, "Number of occurrences: " & objProductView.Occurrences.Count)

                                    For Each objProductOccurrence As Occurrence In objProductView.Occurrences
                                        ' Both product ID and revision must match. The first
                                        ' matching occurrence is used, and the Exit For after its
                                        ' attachments skips any later ones.
                                        If objProductOccurrence.Product.productId = strProductID AndAlso objProductOccurrence.ProductRevision.revision = strProductRevision Then
                                            Tracing.Info(TracingTypes.TCInterface, "Found PLMXML Occurrence, Product ID=" & strProductID & ", revisio=" & strProductRevision)

                                            For Each objAssociatedAttachment As AssociatedAttachment In objProductOccurrence.AssociatedAttachments
                                                For Each objExternalFile As ExternalFile In objAssociatedAttachment.DataSet.ExternalFiles
                                                    Dim objDownloadedFile As IObject = Nothing

                                                    ' objDownloadedFile stays Nothing unless the file is
                                                    ' saved, and SaveDownloadFile also returns Nothing
                                                    ' when the version has no vault; in either case
                                                    ' SaveCADFile creates no MMSFileCADFile link.
                                                    If pbSaveDownloadFiles Then
                                                        objDownloadedFile = SaveDownloadFile(objDocVer, objExternalFile.FileInfo)
                                                        Tracing.Info(TracingTypes.TCInterface, "Saved download file: " & objExternalFile.FileInfo.FullName)
                                                    End If

                                                    ' The support test looks only at the extension, for
                                                    ' example .sldprt or .prt1. Saving above happens
                                                    ' whatever the result.
                                                    If IsFileSupportedForCADConversion(objExternalFile.FileInfo.Extension) Then
                                                        Tracing.Info(TracingTypes.TCInterface, "Supported for CAD conversion for file: " & objExternalFile.FileInfo.FullName)

                                                        Try
                                                            Tracing.Info(TracingTypes.TCInterface, "Converting to CAD file for: " & objExternalFile.FileInfo.FullName)
                                                            Dim fiCADFile As FileInfo = ConvertToCADFile(objExternalFile.FileInfo)

                                                            If fiCADFile IsNot Nothing AndAlso fiCADFile.Exists Then
                                                                Tracing.Info(TracingTypes.TCInterface, "Converted to CAD file: " & fiCADFile.FullName)
                                                                SaveCADFile(objDocVer, fiCADFile, objExternalFile.FileInfo, objDownloadedFile)
                                                                ' After the first successful conversion, the loop
                                                                ' over this dataset's external files ends, so later
                                                                ' files of the same dataset are neither saved nor
                                                                ' converted; other datasets are still processed.
                                                                Exit For
                                                            End If
                                                        Catch ex As Exception
                                                            ' A conversion error is traced and the next external
                                                            ' file is tried, so one failing file does not end
                                                            ' the loop.
                                                            Tracing.Error(TracingTypes.TCIntegration, ex)
                                                        End Try
                                                    Else
                                                        Tracing.Info(TracingTypes.TCInterface, "Not supported for CAD conversion for file: " & objExternalFile.FileInfo.FullName)
                                                    End If
                                                Next
                                            Next

                                            Exit For
                                        End If
                                    Next

                                    Exit For
                                End If
                            Next

                        Else
                            Tracing.Info(TracingTypes.TCInterface, "Folder does not exist. Batch command probably failed. Folder=" & diTCExportFolder.FullName)
                        End If
                    Else
                        Tracing.Warning(TracingTypes.TCInterface, "Batch file not exist: " & strBatchFile)
                    End If
                End If

            Catch ex As Exception
                Throw ex
            Finally
                ' Runs on success and failure alike; the IsNullOrEmpty test skips cleanup when the
                ' method threw before the folder path was set.
                If Not String.IsNullOrEmpty(strTempFolder) AndAlso Directory.Exists(strTempFolder) Then
                    Try
                        ' Cleanup errors, such as a file still held open, are traced and not
                        ' rethrown, so they never replace an exception already leaving the Try.
                        Dim diTempFolder As DirectoryInfo = New DirectoryInfo(strTempFolder)

                        '1. Delete all files in the temp folder
                        '2. Delete all files and subfolders in tempfolder 
                        '3. Delete temp folder
                        For Each objFile As FileInfo In diTempFolder.GetFiles()
                            objFile.Delete()
                        Next

                        For Each objDirectoryInfo As DirectoryInfo In diTempFolder.GetDirectories()
                            '2
                            For Each objFile As FileInfo In objDirectoryInfo.GetFiles()
                                objFile.Delete()
                            Next

                            '2
                            objDirectoryInfo.Delete(True)
                        Next

                        '3
                        diTempFolder.Delete(True)
                    Catch ex As Exception
                        Tracing.Error(TracingTypes.TCInterface, ex)
                    End Try
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Loads the whole file and returns True when any element named PLMXML appears anywhere,
        ''' not only as the root. A file that is not well-formed XML makes Load throw instead of
        ''' returning False.
        ''' </summary>
        Private Function IsPLMXMLFile(ByVal fileInfo As FileInfo) As Boolean
            Dim blnIsPLMXMLFile As Boolean = False

            Dim xmlDoc As XmlDocument = New XmlDocument()
            ' With no resolver, external DTDs and entities referenced by the exported file are not
            ' fetched while loading.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(fileInfo.FullName)

            If xmlDoc.GetElementsByTagName("PLMXML").Count > 0 Then
                blnIsPLMXMLFile = True
            End If

            Return blnIsPLMXMLFile
        End Function

        ''' <summary>
        ''' Makes one scheduler task carry the request for this revision. An existing task in state
        ''' e1SchdReady or e1SchdProcessed is reused; in any other case a new task is created and
        ''' related to the revision.
        ''' </summary>
        Public Sub RunTCFileDownloadTaskAsSchedulerTask(pobjProductRevision As IObject, pbSaveDownloadFiles As Boolean)

            '1. Make sure there is a scheduler task for product revision
            '2. Reset task to e1SchdReady and unlock it
            '3. If there is not scheduler task, create one
            Dim iodRels = CType(pobjProductRevision.Interfaces("IObject"), IObject).GetEnd1Relationships.GetRels("MMSProductRevisionFileTask").GetEnd2s

            ' Only the first related task is examined. If its status is neither Ready nor
            ' Processed, control falls through and a further task is created and related.
            If iodRels.Count > 0 Then
                Dim objSchedulerTask As ISPFSchedulerTask = iodRels(0).Interfaces("ISPFSchedulerTask")

                ' A task that is still waiting is only unlocked and given the new save flag; its
                ' status is left unchanged.
                If objSchedulerTask.SPFSchTskStatus = "e1SchdReady" Then
                    objSchedulerTask.BeginUpdate()

                    If objSchedulerTask.SPFSchTskLocked Then
                        objSchedulerTask.SPFSchTskLocked = False
                    End If

                    ' The flag is stored as text, True or False from Boolean.ToString, and
                    ' replaces whatever an earlier request set.
                    objSchedulerTask.Interfaces("IMMSTCFileDownloadingTask").Properties("MMSTCFileDownloadingTaskSaveFiles").SetValue(pbSaveDownloadFiles.ToString)

                    objSchedulerTask.FinishUpdate()
                    Exit Sub
                ElseIf objSchedulerTask.SPFSchTskStatus = "e1SchdProcessed" Then
                    objSchedulerTask.BeginUpdate()
                    objSchedulerTask.SPFSchTskStatus = "e1SchdReady"

                    If objSchedulerTask.SPFSchTskLocked Then
                        objSchedulerTask.SPFSchTskLocked = False
                    End If

                    objSchedulerTask.Interfaces("IMMSTCFileDownloadingTask").Properties("MMSTCFileDownloadingTaskSaveFiles").SetValue(pbSaveDownloadFiles.ToString)

                    objSchedulerTask.FinishUpdate()
                    Exit Sub
                End If
            End If

            'create a scheduler task
            Dim objOfSchTsk As IObject = Nothing
            ' The SPFSchedulerTask class definition supplies the domain for the new task.
            Dim objClassDef As IClassDef = SPFRequestContext.Instance.QueryRequest.GetObject(SPF.Server.DataAccess.GetObjType.ClassDef, "SPFSchedulerTask").Interfaces("IClassDef")
            Dim objClassDomainDict As IObjectDictionary = objClassDef.GetClassDomains()
            Dim strSchedTaskClassDomain As String = ""

            ' A domain UID is taken only when the class has exactly one class domain; with none or
            ' several, the task is instantiated with an empty domain.
            If objClassDomainDict.Count = 1 Then
                strSchedTaskClassDomain = objClassDomainDict(0).UID
            End If

            ' The create and query configurations are copied from the current request, so the task
            ' records the configuration the requesting user was working in.
            Dim ConfigIID As String = SPFRequestContext.Instance.CreateConfiguration().GetCurrentConfig().GetSchedulerString()
            Dim QConfigIID As String = SPFRequestContext.Instance.QueryConfiguration().GetCurrentConfig().GetSchedulerString()
            objOfSchTsk = GeneralUtilities.InstantiateObject("SPFSchedulerTask", "TCFileTask-" & pobjProductRevision.Name, "", strSchedTaskClassDomain, False)

            Dim objISPFScheduleTask As ISPFSchedulerTask = objOfSchTsk.Interfaces("ISPFSchedulerTask")

            objISPFScheduleTask.SPFSchTskLocked = False
            objISPFScheduleTask.SPFSchTskContextCreateConfig = New ObjectsType(ConfigIID)
            objISPFScheduleTask.SPFSchTskContextQueryConfig = New ObjectsType(QConfigIID)
            objISPFScheduleTask.SPFSchTskContextIncludeHigherConfig = True
            ' The task carries the RL_Super_User role and the superuser account as its context,
            ' while SPFSchTskSubmitter still records the logged-in user who asked for it.
            objISPFScheduleTask.SPFSchTskContextRoles = New ObjectsType("RL_Super_User")
            objISPFScheduleTask.SPFSchTskContextUser = "superuser"
            objISPFScheduleTask.SPFSchTskSubmitter = SPFRequestContext.Instance.LoginUser.Name
            objISPFScheduleTask.SPFSchTskFrequency = 1
            objISPFScheduleTask.SPFSchTskInterval = 30000
            objISPFScheduleTask.SPFSchTskLocked = False
            objISPFScheduleTask.SPFSchTskEnabled = True
            ' The start date is taken from UTC now, not local time.
            objISPFScheduleTask.SPFSchTskStartDate = New DateTimeType(DateTime.UtcNow)
            objISPFScheduleTask.SPFSchTskStatus = "e1SchdReady"
            objISPFScheduleTask.SPFSchTskNotifyUser = "e1NotifyYes"

            ' The save flag is set through IMMSTCFileDownloadingTask before FinishCreate is called
            ' on the task.
            objOfSchTsk.Interfaces("IMMSTCFileDownloadingTask").Properties("MMSTCFileDownloadingTaskSaveFiles").SetValue(pbSaveDownloadFiles.ToString)

            ' As with every create in this class, the object is finished first and related
            ' afterwards.
            objISPFScheduleTask.GetClassDefinition.FinishCreate(objISPFScheduleTask)

            ' The revision is End1 and the task End2, which is the side the lookup at the top of
            ' this method reads on later calls.
            Dim objRel As IObject = GeneralUtilities.InstantiateRelation("MMSProductRevisionFileTask", pobjProductRevision.Interfaces("IObject"), objOfSchTsk, False)

            objRel.GetClassDefinition.FinishCreate(objRel)

        End Sub

#Region "Private functions"

        ''' <summary>
        ''' Matches the lowercased extension against a fixed list. The comparison is exact except
        ''' for the five families handled by the rewrite below.
        ''' </summary>
        Public Function IsFileSupportedForCADConversion(ByVal pstrFileExt As String) As Boolean
            Dim blnIsFileSupportedForConversion As Boolean = False
            Dim strFileExt As String = pstrFileExt.ToLower()

            ' Extensions longer than four characters that start with .mod, .prt, .asm, .xpr or
            ' .xas are cut to those four characters plus *. So .prt12 becomes .prt* and is
            ' supported, while .prt and .asm of exactly four characters skip the rewrite and hit
            ' their own cases. .catpart starts with .cat, which is not in the family list, so it
            ' is matched whole.
            If strFileExt.Length > 4 AndAlso (Not (strFileExt.Substring(0, 4) <> ".mod" AndAlso strFileExt.Substring(0, 4) <> ".prt" AndAlso strFileExt.Substring(0, 4) <> ".asm" AndAlso strFileExt.Substring(0, 4) <> ".xpr") OrElse (strFileExt.Substring(0, 4) = ".xas")) Then
                strFileExt = strFileExt.Substring(0, 4) & "*"
            End If

            ' An empty extension, as FileInfo gives for a name without a dot, reaches Case Else
            ' and returns False.
            Select Case strFileExt
                Case ".draw"
                    blnIsFileSupportedForConversion = True
                Case ".des"
                    blnIsFileSupportedForConversion = True
                Case ".dxf"
                    blnIsFileSupportedForConversion = True
                Case ".dwg"
                    blnIsFileSupportedForConversion = True
                Case ".igs"
                    blnIsFileSupportedForConversion = True
                Case ".iges"
                    blnIsFileSupportedForConversion = True
                Case ".stp"
                    blnIsFileSupportedForConversion = True
                Case ".step"
                    blnIsFileSupportedForConversion = True
                Case ".stl"
                    blnIsFileSupportedForConversion = True
                Case ".obj"
                    blnIsFileSupportedForConversion = True
                Case ".vda"
                    blnIsFileSupportedForConversion = True
                Case ".xyz"
                    blnIsFileSupportedForConversion = True
                Case ".mod*"
                    blnIsFileSupportedForConversion = True
                Case ".exp"
                    blnIsFileSupportedForConversion = True
                Case ".iso"
                    blnIsFileSupportedForConversion = True
                Case ".cat"
                    blnIsFileSupportedForConversion = True
                Case ".catpart"
                    blnIsFileSupportedForConversion = True
                Case ".catproduct"
                    blnIsFileSupportedForConversion = True
                Case ".3dxml"
                    blnIsFileSupportedForConversion = True
                Case ".jt"
                    blnIsFileSupportedForConversion = True
                Case ".x_t"
                    blnIsFileSupportedForConversion = True
                Case ".x_b"
                    blnIsFileSupportedForConversion = True
                Case ".xmt_txt"
                    blnIsFileSupportedForConversion = True
                Case ".xmt_bin"
                    blnIsFileSupportedForConversion = True
                Case ".prt*"
                    blnIsFileSupportedForConversion = True
                Case ".asm*"
                    blnIsFileSupportedForConversion = True
                Case ".xpr*"
                    blnIsFileSupportedForConversion = True
                Case ".xas*"
                    blnIsFileSupportedForConversion = True
                Case ".prt"
                    blnIsFileSupportedForConversion = True
                Case ".sat"
                    blnIsFileSupportedForConversion = True
                Case ".sab"
                    blnIsFileSupportedForConversion = True
                Case ".sldprt"
                    blnIsFileSupportedForConversion = True
                Case ".sldasm"
                    blnIsFileSupportedForConversion = True
                Case ".par"
                    blnIsFileSupportedForConversion = True
                Case ".asm"
                    blnIsFileSupportedForConversion = True
                Case ".ipt"
                    blnIsFileSupportedForConversion = True
                Case ".iam"
                    blnIsFileSupportedForConversion = True
                Case ".as3"
                    blnIsFileSupportedForConversion = True
                Case Else
                    blnIsFileSupportedForConversion = False
            End Select

            Return blnIsFileSupportedForConversion

        End Function

        ''' <summary>
        ''' Builds a -Name= Value string from the Arguments element of the given XML file. Unlike
        ''' the loop in GenerateTCMMSLinkFiles, it puts a space after each equals sign and throws
        ''' when no Arguments element exists. For children Name=a Value=x and Name=b Value=p q, the
        ''' result is -a= x -b= "p q".
        ''' </summary>
        Private Function BuildCMDArguments(ByVal pstrXMLFile As String) As String
            Dim strArguemnts As String = String.Empty
            Dim xmlDoc As XmlDocument = New XmlDocument()
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(pstrXMLFile)

            ' The .//Arguments path from the document node finds the first Arguments element at
            ' any depth.
            Dim nodeArguments As XmlNode = xmlDoc.SelectSingleNode(".//Arguments")
            Dim strArgumentName As String = String.Empty
            Dim strArgumentValue As String = String.Empty

            If Not nodeArguments Is Nothing Then
                ' Every child node must carry Name and Value attributes; GetNamedItem returns
                ' Nothing for a missing one, and reading .Value then throws.
                For Each objNode As XmlNode In nodeArguments.ChildNodes
                    If String.IsNullOrEmpty(strArguemnts) Then
                        strArguemnts = "-" & objNode.Attributes.GetNamedItem("Name").Value
                    Else
                        strArguemnts = strArguemnts & " -" & objNode.Attributes.GetNamedItem("Name").Value
                    End If


                    strArgumentValue = objNode.Attributes.GetNamedItem("Value").Value
                    If strArgumentValue.Contains(" ") Then
                        strArgumentValue = """" & strArgumentValue & """"
                    End If

                    strArguemnts = strArguemnts & "= " & strArgumentValue
                Next
            Else
                Throw New Exception("Configuration file is not valid: " & pstrXMLFile)
            End If

            Return strArguemnts
        End Function

        ''' <summary>
        ''' Registers a file already on local disk as a new MMSFile in the MMSCore domain. The
        ''' object records where the file lies; the file is then uploaded to the vault's host, moved
        ''' into the vault, and related to the document version, the vault and a file type. Returns
        ''' Nothing without creating anything when the version has no vault.
        ''' </summary>
        Private Function SaveDownloadFile(ByVal pobjDocVer As IObject, ByVal pobjFileInfo As FileInfo) As IObject
            Dim objVault As ISPFVault = CType(pobjDocVer.ToInterface("ISPFFileComposition"), ISPFFileComposition).GetVault()

            If objVault Is Nothing Then
                Tracing.Warning(TracingTypes.TCInterface, "Failed to get vault for document " & pobjDocVer.Name)
            End If

            Dim objMMSFile As IObject = Nothing

            If objVault IsNot Nothing Then
                objMMSFile = GeneralUtilities.InstantiateObject("MMSFile", pobjFileInfo.Name, "", "MMSCore", False)
                Dim objISPFMMSFile As ISPFFile = objMMSFile.ToInterface("ISPFFile")
                ' These Interfaces calls with True are made only for their effect on the new
                ' object; their returned values are discarded.
                Dim objInterface = objMMSFile.Interfaces("ISPFOwnedObj", True)
                objInterface = objMMSFile.Interfaces("IMMSFile", True)

                With objISPFMMSFile
                    ' Local directory, file name and machine name are set before FinishCreate and
                    ' describe where the file sits on this server when it is uploaded.
                    .SPFLocalDirectory = pobjFileInfo.DirectoryName
                    .SPFLocalFileName = pobjFileInfo.Name
                    .SPFLocalHostName = Environment.MachineName
                End With

                objISPFMMSFile.GetClassDefinition.FinishCreate(objISPFMMSFile)
                ' The host name is the upload target; a vault without a host throws SPFException
                ' 1506 naming the vault.
                Dim objHost As ISPFHost = CType(objVault.ToInterface("ISPFVault"), ISPFVault).GetHost
                If objHost Is Nothing Then
                    Throw New SPF.Server.SPFException(1506L, "There is no host object associated with vault ‘" + objVault.Name + "’", New String() {objVault.Name})
                End If

                Dim objSPFFileService As SPF.Server.Components.FileService.SPFFileService = New SPF.Server.Components.FileService.SPFFileService()
                ' The upload comes before MoveFileToVault, the same order SaveCADFile uses.
                objSPFFileService.UploadFileFromURL(pobjFileInfo, objHost.Name)

                objISPFMMSFile.MoveFileToVault(objVault)

                Dim objFileCompositionRel As IObject = GeneralUtilities.InstantiateRelation("SPFFileComposition", objISPFMMSFile, pobjDocVer, False)
                objFileCompositionRel.GetClassDefinition.FinishCreate(objFileCompositionRel)

                Dim objFileVaultRel As IObject = GeneralUtilities.InstantiateRelation("SPFFileVault", objISPFMMSFile, objVault, False)
                objFileVaultRel.GetClassDefinition.FinishCreate(objFileVaultRel)

                ' GetFileTypeFromFileExtension already falls back to FT_Default when no extension
                ' matches.
                Dim objFileType As ISPFFileType = GetFileTypeFromFileExtension(pobjFileInfo)
                If Not objFileType Is Nothing Then
                    Dim objFileTypeRel As IObject = GeneralUtilities.InstantiateRelation("SPFFileFileType", objMMSFile, objFileType, False)
                    objFileTypeRel.GetClassDefinition.FinishCreate(objFileTypeRel)
                Else
                    Tracing.Warning(TracingTypes.TCInterface, "Failed to get file type for file " & pobjFileInfo.Name)
                End If
            End If

            Return objMMSFile
        End Function

        ''' <summary>
        ''' Takes the same steps as SaveDownloadFile for the converted file, with three differences.
        ''' The object also gets IMMSCADFile and SPFViewInd, its file type is always the FT_CAD
        ''' object, and when a source MMSFile is given, an MMSFileCADFile relationship runs from
        ''' source to CAD file. Returns Nothing when the version has no vault.
        ''' </summary>
        Private Function SaveCADFile(ByVal pobjDocVer As IObject, ByVal pobjCADFileInfo As FileInfo, ByVal pobjConvertFromFileInfo As FileInfo, ByVal pobjMMSFile As IObject) As IObject
            Dim objVault As ISPFVault = CType(pobjDocVer.ToInterface("ISPFFileComposition"), ISPFFileComposition).GetVault()

            If objVault Is Nothing Then
                Tracing.Warning(TracingTypes.TCInterface, "Failed to get vault for document " & pobjDocVer.Name)
            Else
                Tracing.Info(TracingTypes.TCInterface, "Found vault: " & objVault.Name)
            End If

            Dim objMMSFile As IObject = Nothing

            If objVault IsNot Nothing Then
                ' The description records the source file name, for example Converted from
                ' part.sldprt.
                objMMSFile = GeneralUtilities.InstantiateObject("MMSFile", pobjCADFileInfo.Name, "Converted from " & pobjConvertFromFileInfo.Name, "MMSCore", False)
                Dim objInterface = objMMSFile.Interfaces("IMMSFile", True)
                objInterface = objMMSFile.Interfaces("IMMSCADFile", True)
                objInterface = objMMSFile.Interfaces("ISPFOwnedObj", True)
                Dim objISPFMMSFile As ISPFFile = objMMSFile.ToInterface("ISPFFile")

                With objISPFMMSFile
                    .SPFLocalDirectory = pobjCADFileInfo.DirectoryName
                    .SPFLocalFileName = pobjCADFileInfo.Name
                    .SPFLocalHostName = Environment.MachineName
                End With
                Dim objBusnFile As ISPFBusinessFile = objMMSFile.Interfaces("ISPFBusinessFile")
                objBusnFile.SPFViewInd = True
                objMMSFile.GetClassDefinition.FinishCreate(objMMSFile)
                Dim objHost As ISPFHost = CType(objVault.ToInterface("ISPFVault"), ISPFVault).GetHost
                If objHost Is Nothing Then
                    Throw New SPF.Server.SPFException(1506L, "There is no host object associated with vault ‘" + objVault.Name + "’", New String() {objVault.Name})
                End If

                Dim objSPFFileService As SPF.Server.Components.FileService.SPFFileService = New SPF.Server.Components.FileService.SPFFileService()
                objSPFFileService.UploadFileFromURL(pobjCADFileInfo, objHost.Name)

                objISPFMMSFile.MoveFileToVault(objVault)

                Tracing.Info(TracingTypes.TCInterface, "Uploaded file and moved file to vault, file: " & pobjCADFileInfo.FullName)

                Dim objFileCompositionRel As IObject = GeneralUtilities.InstantiateRelation("SPFFileComposition", objMMSFile, pobjDocVer, False)
                objFileCompositionRel.GetClassDefinition.FinishCreate(objFileCompositionRel)

                Dim objFileVaultRel As IObject = GeneralUtilities.InstantiateRelation("SPFFileVault", objMMSFile, objVault, False)
                objFileVaultRel.GetClassDefinition.FinishCreate(objFileVaultRel)

                'File type
                Dim dicFileTypes As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID("FT_CAD")
                Dim objFileType As ISPFFileType = Nothing

                ' The CAD file type is looked up by the fixed UID FT_CAD, not by extension; when
                ' it is absent, SPFException 960 is thrown.
                If dicFileTypes.Count > 0 Then
                    objFileType = dicFileTypes(0).Interfaces("ISPFFileType")

                    Dim objFileTypeRel As IObject = GeneralUtilities.InstantiateRelation("SPFFileFileType", objMMSFile, objFileType, False)
                    objFileTypeRel.GetClassDefinition.FinishCreate(objFileTypeRel)
                Else
                    Throw New SPF.Server.SPFException(960L, "Object not found", New String() {"ISPFFileType"})
                End If

                '1. dataset relation
                '2, downloaded file relation

                If pobjMMSFile IsNot Nothing Then
                    ' pobjMMSFile is End1 and the CAD file End2; RunTCFileDownloadTask reads End1
                    ' relationships of this type to skip sources already converted.
                    Dim objDataFileRel As IObject = GeneralUtilities.InstantiateRelation("MMSFileCADFile", pobjMMSFile, objMMSFile, False)
                    objDataFileRel.GetClassDefinition.FinishCreate(objDataFileRel)
                End If

            End If

            Return objMMSFile
        End Function

        ''' <summary>
        ''' Runs PcDmisCADConverter.exe from the CADConverterPath folder with the quoted source and
        ''' target paths and returns a FileInfo for the target. Returns Nothing when the target
        ''' already exists, and a FileInfo whose Exists may be False when conversion produced
        ''' nothing, so callers check both.
        ''' </summary>
        Private Function ConvertToCADFile(ByVal pobjSLDFileInfo As FileInfo) As FileInfo
            Dim fiCADFileInfo As FileInfo = Nothing
            Dim strPcDmisCADConverterPath As String = String.Empty

            If Not ConfigurationManager.AppSettings("CADConverterPath") Is Nothing Then
                strPcDmisCADConverterPath = ConfigurationManager.AppSettings("CADConverterPath")
            End If

            ' A missing setting, or a folder that does not exist, throws before any file is
            ' touched.
            If String.IsNullOrEmpty(strPcDmisCADConverterPath) OrElse Not Directory.Exists(strPcDmisCADConverterPath) Then
                Throw New Exception("CADConverterPath key is not defined in server configuration file, or the path is not valid.")
            End If

            ' The target sits beside the source with the extension text replaced by .CAD; for
            ' example C:\temp\run\part.sldprt becomes C:\temp\run\part.CAD.
            Dim strCADFileName As String = pobjSLDFileInfo.FullName.Replace(pobjSLDFileInfo.Extension, ".CAD")
            ' Path.Combine returns its second argument unchanged when that argument is already
            ' rooted, as the full name here is.
            strCADFileName = Path.Combine(pobjSLDFileInfo.Directory.FullName, strCADFileName)

            ' An existing .CAD is never overwritten or reconverted; fiCADFileInfo then stays
            ' Nothing.
            If Not File.Exists(strCADFileName) Then
                Dim strConvertArguments As String = """" & pobjSLDFileInfo.FullName & """" & " """ & strCADFileName & """"
                Tracing.Info(TracingTypes.TCInterface, "Converting file to CAD, file: " & pobjSLDFileInfo.FullName)
                Dim intExitCode As Integer = TCIntCommonUtilities.ExecCMDP("PcDmisCADConverter.exe", strPcDmisCADConverterPath, strConvertArguments)

                ' A non-zero exit code or a missing output is only traced; the caller finds out
                ' through FileInfo.Exists.
                If String.IsNullOrEmpty(strCADFileName) OrElse Not File.Exists(strCADFileName) OrElse intExitCode <> 0 Then
                    Tracing.Info(TracingTypes.TCInterface, "File didn't get converted, it could be filtered out by a rule, or conversion failed. file: " & pobjSLDFileInfo.FullName)
                End If

                fiCADFileInfo = New FileInfo(strCADFileName)
            Else
                Tracing.Info(TracingTypes.TCInterface, "There is already a CAD file with same, so skip converting. File name: " & strCADFileName)
            End If

            Return fiCADFileInfo
        End Function

        ''' <summary>
        ''' Compares the file's extension, ignoring case, with the SPFFileExtension of every file
        ''' type, which is held without the leading dot; for example, a type with stp matches
        ''' part.STP. When several types match, the last one enumerated wins; when none matches,
        ''' FT_Default in the ADMIN domain is returned.
        ''' </summary>
        Private Function GetFileTypeFromFileExtension(ByVal pobjFileInfo As FileInfo) As ISPFFileType
            Dim objFileType As ISPFFileType = Nothing

            SPFRequestContext.Instance.QueryRequest.AddQueryInterface("ISPFFileType")
            Dim iodAllFileTypes As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName("*")
            Dim ioeAllFileTypes As IObjectEnumerator = iodAllFileTypes.GetEnumerator

            While ioeAllFileTypes.MoveNext
                Dim objFT As ISPFFileType = ioeAllFileTypes.Value.ToInterface("ISPFFileType")

                If "." + objFT.SPFFileExtension.ToUpper() = pobjFileInfo.Extension.ToUpper Then
                    objFileType = objFT
                End If
            End While

            If objFileType Is Nothing Then
                objFileType = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain("FT_Default", "ADMIN").ToInterface("ISPFFileType")
            End If

            Return objFileType

        End Function

        ''' <summary>
        ''' Prepares one run of TC_MMS_Download.exe in pstrDownloadPath and returns the batch file
        ''' path; the caller runs the batch and then reads TC_export_dir.
        ''' </summary>
        Private Function GenerateTCMMSLinkFiles(ByVal pstrProductID As String, ByVal pstrRevision As String, ByVal pstrDownloadPath As String) As String
            '1. Get the configuration folder of MMS Link for TC
            '2. Build CMD arguments
            '3. Generate input file
            ' 3.1 path of inp_file
            ' 3.2 file content
            '4. Generate batch file
            Dim lstCommands As List(Of String) = Nothing
            Dim strTCMMSConfigFolder As String = String.Empty

            If Not ConfigurationManager.AppSettings("TC_MMS_Download_Path") Is Nothing Then
                strTCMMSConfigFolder = ConfigurationManager.AppSettings("TC_MMS_Download_Path")
            End If

            If String.IsNullOrEmpty(strTCMMSConfigFolder) Then
                Throw New Exception("TC_MMS_Download_Path is not defined in the server configuration file.")
            End If

            If Not Directory.Exists(strTCMMSConfigFolder) Then
                Throw New Exception("Directory specified by TC_MMS_Download_Path does not exist.")
            End If

            Tracing.Info(TracingTypes.TCInterface, "TC_MMS_Download_Path = " & strTCMMSConfigFolder)

            Dim strTCMMSConfigFile As String = Path.Combine(strTCMMSConfigFolder, "TC_MMS_Download.xml")

            If Not File.Exists(strTCMMSConfigFile) Then
                Throw New Exception("TC_MMS_Download.xml is not found in the TC_MMS_Download_Path.")
            End If

            Dim strArguments As String = String.Empty
            Dim xmlDoc As XmlDocument = New XmlDocument()
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(strTCMMSConfigFile)

            ' Unlike BuildCMDArguments, a missing Arguments element is tolerated, and the command
            ' then carries only -out_file_dir and -inp_file. Pairs are joined with = and no space,
            ' so Name=user Value=a b gives -user="a b".
            Dim nodeArguments As XmlNode = xmlDoc.SelectSingleNode(".//Arguments")
            Dim strArgumentName As String = String.Empty
            Dim strArgumentValue As String = String.Empty

            If Not nodeArguments Is Nothing Then
                For Each objNode As XmlNode In nodeArguments.ChildNodes
                    If String.IsNullOrEmpty(strArguments) Then
                        strArguments = "-" & objNode.Attributes.GetNamedItem("Name").Value
                    Else
                        strArguments = strArguments & " -" & objNode.Attributes.GetNamedItem("Name").Value
                    End If


                    strArgumentValue = objNode.Attributes.GetNamedItem("Value").Value
                    If strArgumentValue.Contains(" ") Then
                        strArgumentValue = """" & strArgumentValue & """"
                    End If

                    strArguments = strArguments & "=" & strArgumentValue
                Next
            End If

            ' Paths passed to the tool are always quoted, while config values are quoted only when
            ' they contain a space.
            strArguments = strArguments & " -out_file_dir=""" & pstrDownloadPath & """"

            'Input file
            Dim strInputFile As String = Path.Combine(pstrDownloadPath, "TC_Input.txt")
            ' The input holds the product ID and the revision, each followed by a pipe, for
            ' example 1234|A| for ID 1234 and revision A.
            Dim strInputFileContent As String = pstrProductID & "|" & pstrRevision & "|"
            File.WriteAllText(strInputFile, strInputFileContent)

            strArguments = strArguments & " -inp_file=""" & strInputFile & """"
            Tracing.Info(TracingTypes.TCInterface, "TC MMS Link Input file: " & strInputFile)
            Tracing.Info(TracingTypes.TCInterface, "TC MMS Link Input data: " & strInputFileContent)
            Tracing.Info(TracingTypes.TCInterface, "TC MMS Link command argument: " & strArguments)

            'Generate batch file
            Dim strTCMMSBatchFile As String = "TC_MMS_Download.bat"

            strTCMMSBatchFile = Path.Combine(pstrDownloadPath, strTCMMSBatchFile)
            lstCommands = New List(Of String)

            'Generate batch file content
            '1. no PWDFILE command before 
            '2. Arguments
            '3. no PWDFILEDEL after
            '4. Command

            Dim nodeCommands As XmlNode = xmlDoc.SelectSingleNode(".//Commands")
            ' Each child of Commands contributes its Line attribute as one batch line, in document
            ' order, ahead of the CALL line; with no Commands element, the batch holds only the
            ' CALL line.
            If Not nodeCommands Is Nothing Then
                For Each objNode As XmlNode In nodeCommands.ChildNodes

                    Dim strLine As String = objNode.Attributes.GetNamedItem("Line").Value
                    lstCommands.Add(strLine)
                Next
            End If

            Dim strTCMMSExe As String = Path.Combine(strTCMMSConfigFolder, "TC_MMS_Download.exe")

            ' The tool is expected beside TC_MMS_Download.xml in the configured folder, and the
            ' last batch line becomes CALL with the quoted exe path followed by the arguments
            ' built above.
            strArguments = "CALL """ & strTCMMSExe & """ " & strArguments

            lstCommands.Add(strArguments)

            'write the command lines into batch file
            File.WriteAllLines(strTCMMSBatchFile, lstCommands)

            Tracing.Info(TracingTypes.TCInterface, "TC MMS Link Batch file: " & strTCMMSBatchFile)

            Return strTCMMSBatchFile
        End Function

#End Region


    End Class

End Namespace
