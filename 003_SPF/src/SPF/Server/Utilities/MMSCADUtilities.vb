' Produces viewer files for a product's CAD data. GeneratemyVRViewFilesNew makes a GUID-named work
' folder under the myVR view directory. It then has CopyCADFilesForAssembly copy the part's
' version files out of their vault into that folder; for an assembly, the files of every line
' below it in the product graph are copied too. The native CAD file is then converted by an
' external tool. A produced .obj or .json file is moved into the myVR folder or into a numbered
' subfolder picked by DetermineSubFolder, optionally zipped, and recorded as an MMSmyVRView object
' related to the CAD file; a failed conversion is recorded the same way, carrying the tool's log
' text. The copy helpers share one vault and one file dictionary through ByRef parameters, and the
' Finally block removes the work folder.
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Utility
Imports SPF.Utilities
Imports SPF.Diagnostics
Imports SPF.Server.Schema
Imports System.IO
Imports SPF.Server.Context
Imports System.Configuration
Imports SPF.Server.Utilities
Namespace SPF.Server.Utilities
''' <summary>
''' Holds only Shared members and no fields, so there is no instance state; each call passes what it
''' needs through parameters and ByRef outputs.
''' </summary>
Public Class MMSCADUtilities

#Region "Create CAD View Files"

    ''' <summary>
    ''' Returns a dictionary with at most one MMSmyVRView object, made for the native CAD file of
    ''' the product and revision. It returns Nothing when no product, revision or native CAD file is
    ''' found, or when no copied file matches the native file's name. Exceptions are traced and
    ''' rethrown after cleanup.
    ''' </summary>
    Public Shared Function GeneratemyVRViewFilesNew(pstrPartID As String, pstrPartRevision As String) As IObjectDictionary
        Dim lobjResults As IObjectDictionary = Nothing

        Dim lstrCADFile As IObject = Nothing
        Dim lobjFiles As IObjectDictionary = Nothing
        Dim lobjMyVRFile As FileInfo = Nothing
        Dim lstrRandomFolder As String = String.Empty

        Try
            Dim lstrMMSViewDir As String = TCIntCommonUtilities.GetMMSViewDirFolder()
            Tracing.Info(TracingTypes.TCIntServer, "MMSViewDir Folder: " + lstrMMSViewDir)
            ' All view output lives under the myVR subfolder of the configured MMS view directory,
            ' which is created on first use.
            lstrMMSViewDir = System.IO.Path.Combine(lstrMMSViewDir, "myVR")
            If IO.Directory.Exists(lstrMMSViewDir) = False Then
                System.IO.Directory.CreateDirectory(lstrMMSViewDir)
                Tracing.Info(TracingTypes.TCIntServer, "Created myVR folder: " + lstrMMSViewDir)
            End If

            ' The lowercased GUID names both the temporary work folder and the final view file,
            ' e.g. '<guid>.obj', so separate calls do not share a work folder.
            Dim lstrMyVRDir As String = System.Guid.NewGuid.ToString.ToLower
            lstrRandomFolder = System.IO.Path.Combine(lstrMMSViewDir, lstrMyVRDir)
            System.IO.Directory.CreateDirectory(lstrRandomFolder)
            Tracing.Info(TracingTypes.TCIntServer, "Created CAD view folder: " + lstrRandomFolder)

            ' Passing Nothing as the target revision makes CopyCADFilesForAssembly search the
            ' product's revisions for pstrPartRevision. On return lstrCADFile holds the native CAD
            ' file object, or Nothing if no copied file had IMMSCADFile. lobjFiles holds every
            ' file copied into the work folder, and the Finally block uses it to delete them.
            CopyCADFilesForAssembly(pstrPartID, pstrPartRevision, Nothing, lstrRandomFolder, lstrCADFile, lobjFiles)

            ' Without a native CAD file or any copied file there is nothing to convert, and
            ' lobjResults stays Nothing.
            If (Not lstrCADFile Is Nothing AndAlso Not lobjFiles Is Nothing AndAlso lobjFiles.Count > 0) Then
                Dim lobjFileInfo As FileInfo = Nothing
                Dim lstrNativeCADFile As String = CType(lstrCADFile.Interfaces("ISPFFile"), ISPFFile).SPFLocalFileName
                Dim lobjFileEnum As IObjectEnumerator = lobjFiles.GetEnumerator

                ' The copied files are walked only to find the one whose local name matches the
                ' native CAD file, ignoring case; the loop ends at the first match.
                While lobjFileEnum.MoveNext
                    Dim lstrFile As String = Path.Combine(lstrRandomFolder, CType(lobjFileEnum.Value.Interfaces("ISPFFile"), ISPFFile).SPFLocalFileName)
                    lobjFileInfo = New FileInfo(lstrFile)

                    If (lobjFileInfo.Name.ToUpper = lstrNativeCADFile.ToUpper) Then
                        Dim lstrCADConversionTool As String = MMSCommonUtilities.GetCADConversionTool
                        Tracing.Info(TracingTypes.TCIntServer, "CAD Conversion Tool: " + lstrCADConversionTool)
                        Tracing.Info(TracingTypes.TCIntServer, "Converting file: " + lobjFileInfo.FullName)
                        Dim lstrLogContent As String = String.Empty
                        ' lstrLogContent receives the conversion tool's log text, if the tool
                        ' wrote one. It is used below only when no view file came back.
                        lobjMyVRFile = ConvertCADToOBJViewFile(lstrCADConversionTool, lobjFileInfo, lstrLogContent)

                        Dim lstrMyVRFile As String = String.Empty
                        ' A missing result file sends control to the Else branch, which records
                        ' the failure as an object instead of throwing.
                        If (Not lobjMyVRFile Is Nothing AndAlso lobjMyVRFile.Exists) Then
                            Tracing.Info(TracingTypes.TCIntServer, "Converted CAD file to CAD view file: " + lobjMyVRFile.Name)
                            ' The view file takes the GUID as its name and keeps the converter's
                            ' extension, e.g. '<guid>.obj', or '<guid>.json' for a 2D drawing.
                            Dim lstrRemoteFile As String = lstrMyVRDir + lobjMyVRFile.Extension
                            ' An empty subfolder name puts the file straight into myVR. A name
                            ' such as '0001' becomes a relative prefix, so lstrRemoteFile reads
                            ' '0001\<guid>.obj' and stays relative to the myVR folder.
                            Dim lstrDestinationFolder As String = DetermineSubFolder(lstrMMSViewDir)
                            If Not String.IsNullOrEmpty(lstrDestinationFolder) Then
                                lstrMyVRFile = System.IO.Path.Combine(lstrMMSViewDir, lstrDestinationFolder, lstrRemoteFile)
                                lstrRemoteFile = lstrDestinationFolder + "\" + lstrRemoteFile
                            Else
                                lstrMyVRFile = System.IO.Path.Combine(lstrMMSViewDir, lstrRemoteFile)
                            End If

                            'Move the myVR file to MMS View folder
                            lobjMyVRFile.MoveTo(lstrMyVRFile)

                            ' Compression is optional. If the configured compression tool is not
                            ' an existing file, the uncompressed view file stays in place and its
                            ' name is kept as the remote file name.
                            Dim lstrCompressTool As String = MMSCommonUtilities.GetCADCompressTool
                            Tracing.Info(TracingTypes.TCIntServer, "Compressing tool: " + lstrCompressTool)
                            If (System.IO.File.Exists(lstrCompressTool)) Then
                                Dim lobjCompressFileInfo As New IO.FileInfo(lstrCompressTool)
                                ' The archive path is the moved view file's full path, lowercased,
                                ' with its extension swapped for .zip, e.g.
                                ' ...\myVR\0001\<guid>.obj becomes ...\myvr\0001\<guid>.zip.
                                Dim lstrArchiveFile As String = lstrMyVRFile.ToLower.Replace(lobjMyVRFile.Extension.ToLower, ".zip")
                                ' The arguments are an 'a' command followed by the quoted archive
                                ' path and the quoted file to add; quoting keeps paths with spaces
                                ' intact.
                                Dim lstrArguments As String = "a " + """" + lstrArchiveFile + """" + " " + """" + lstrMyVRFile + """"
                                Tracing.Info(TracingTypes.TCIntServer, "Executing CAD view file compression with arguments: " + lstrArguments)
                                Dim lintExitCommand As Integer = MMSCommonUtilities.ExecuteCommand(lobjCompressFileInfo.FullName, lobjCompressFileInfo.DirectoryName, lstrArguments)
                                ' Success needs both exit code 0 and the archive on disk. Either
                                ' failure throws, and the outer Catch traces and rethrows while
                                ' the Finally block still removes the work folder.
                                If Not (File.Exists(lstrArchiveFile) AndAlso lintExitCommand = 0) Then
                                    Throw New Exception("Failed to compress CAD view file " + lstrMyVRFile)
                                Else
                                    Tracing.Info(TracingTypes.TCIntServer, "Sucessfully Compressed CAD view file: " + lstrMyVRFile)
                                End If

                                'Revise the remote file name with ZIP file since the original myVRfile has been deleted after compressed.
                                Dim lobjNewViewFile As New FileInfo(lstrArchiveFile)
                                If lobjNewViewFile.Exists Then
                                    ' The same subfolder prefix is kept as for the uncompressed
                                    ' name, so the stored remote name stays relative to the myVR
                                    ' folder.
                                    If Not String.IsNullOrEmpty(lstrDestinationFolder) Then
                                        lstrRemoteFile = lstrDestinationFolder + "\" + lobjNewViewFile.Name
                                    Else
                                        lstrRemoteFile = lobjNewViewFile.Name
                                    End If

                                    'Delete the original myVR file
                                    If (System.IO.File.Exists(lstrMyVRFile)) Then
                                        ' The uncompressed file is deleted only after the archive
                                        ' has been confirmed to exist, so the view data stays on
                                        ' disk in one form or the other.
                                        System.IO.File.Delete(lstrMyVRFile)
                                    End If
                                End If
                            End If

                            'Create MMSmyVRView item and relate to CADFile item.
                            Dim lstrFileName = lobjFileInfo.Name.ToLower.Replace(lobjFileInfo.Extension.ToLower, lobjMyVRFile.Extension.ToLower)
                            ' The view object is named after the CAD file with the converter's
                            ' extension, e.g. 'Pump.asm' becomes 'pump.obj'. Its remote file name
                            ' points at the stored .obj, .json or .zip relative to the myVR
                            ' folder.
                            Dim lstrMMSmyVRView = CreatemViewFile(lstrFileName, lstrRemoteFile, lstrCADFile, pstrPartID, pstrPartRevision)
                            Tracing.Info(TracingTypes.TCIntServer, "Created myVRView: " + lstrMMSmyVRView.Name)

                            ' The dictionary is created only when an object is added, so callers
                            ' get Nothing rather than an empty dictionary when no object was made.
                            If (lobjResults Is Nothing) Then
                                lobjResults = New ObjectDictionary
                            End If
                            lobjResults.Add(lstrMMSmyVRView)
                        Else
                            ' The failure record is named after the CAD file with a .log extension
                            ' and keeps the original case, e.g. 'Pump.asm' gives 'Pump.log'.
                            Dim lstrFileName = lobjFileInfo.Name.Replace(lobjFileInfo.Extension, ".log")
                            ' The converter's log text goes into the failure record, and its
                            ' remote file name is set empty.
                            Dim lstrMMSmyVRView = CreatemFailedViewFileLog(lstrFileName, lstrLogContent, lstrCADFile, pstrPartID, pstrPartRevision)
                            If (lobjResults Is Nothing) Then
                                lobjResults = New ObjectDictionary
                            End If
                            lobjResults.Add(lstrMMSmyVRView)
                        End If
                        ' Only the native CAD file is converted; the other copied files just sit
                        ' beside it in the work folder while the tool runs.
                        Exit While
                    End If
                End While
            End If

        Catch ex As Exception
            Tracing.Error(TracingTypes.TCIntServer, ex)
            Throw ex
        Finally
            'Delete the co-located CAD files in temp folder
            Try
                ' Cleanup deletes each copied file by its local name, then the whole work folder.
                ' Errors here are only traced, so they never replace the result or the exception
                ' of the main block.
                If (Not lobjFiles Is Nothing) Then
                    Dim lobjFileEnum As IObjectEnumerator = lobjFiles.GetEnumerator
                    While lobjFileEnum.MoveNext
                        If (Not String.IsNullOrEmpty(lstrRandomFolder) AndAlso IO.Directory.Exists(lstrRandomFolder)) Then
                            Dim lstrFile As String = Path.Combine(lstrRandomFolder, CType(lobjFileEnum.Value.Interfaces("ISPFFile"), ISPFFile).SPFLocalFileName)
                            If IO.File.Exists(lstrFile) Then IO.File.Delete(lstrFile)
                        End If
                    End While
                End If
                If (Not String.IsNullOrEmpty(lstrRandomFolder) AndAlso IO.Directory.Exists(lstrRandomFolder)) Then
                    ' The recursive delete also removes any other file the converter left next to
                    ' the CAD file.
                    IO.Directory.Delete(lstrRandomFolder, True)
                End If
            Catch ex As Exception
                Tracing.Error(TracingTypes.TCIntServer, ex)
            End Try
        End Try

        Return lobjResults
    End Function

    Private Shared Function ConvertCADTomyVRViewFile(pstrCADToolCommand As String, pobjCADFile As FileInfo) As FileInfo
        Dim lobjMyVRFile As FileInfo = Nothing

        Try
            If Not pobjCADFile.Exists Then Throw New Exception("CAD file not found, file='" + pobjCADFile.FullName + "'")
            If System.IO.File.Exists(pstrCADToolCommand) = False Then Throw New Exception("CAD Conversion tool not found, command='" + pstrCADToolCommand + "'")

            Dim lobjCADCompFile As New IO.FileInfo(pstrCADToolCommand)
            Dim lstrArguments As String = "-CreateMyVRFile=" + """" + pobjCADFile.FullName + """"
            Dim lintExitCommand As Integer = TCIntCommonUtilities.ExecCMDP(lobjCADCompFile.Name, lobjCADCompFile.DirectoryName, lstrArguments)

            Dim lstrMyVRFile As String = pobjCADFile.FullName.Replace(pobjCADFile.Extension, ".myVR")
            If Not (Not String.IsNullOrEmpty(lstrMyVRFile) AndAlso File.Exists(lstrMyVRFile) AndAlso lintExitCommand = 0) Then
                Throw New Exception("Failed to convert CAD file " + pobjCADFile.Name)
            Else
                lobjMyVRFile = New FileInfo(lstrMyVRFile)
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return lobjMyVRFile
    End Function

    ''' <summary>
    ''' Runs the conversion tool on a CAD file in place and returns the .obj (3D) or .json (2D) it
    ''' produced next to that file, or Nothing if no such file exists afterwards. A .log written by
    ''' the tool is read into pstrLogContent and then deleted. A missing CAD file or a missing tool
    ''' throws.
    ''' </summary>
    Private Shared Function ConvertCADToOBJViewFile(pstrCADToolCommand As String, pobjCADFile As FileInfo, ByRef pstrLogContent As String) As FileInfo
        Dim lobjMyVRFile As FileInfo = Nothing
        pstrLogContent = String.Empty

        Try
            If Not pobjCADFile.Exists Then Throw New Exception("CAD file not found, file='" + pobjCADFile.FullName + "'")
            If System.IO.File.Exists(pstrCADToolCommand) = False Then Throw New Exception("CAD Conversion tool not found, command='" + pstrCADToolCommand + "'")

            Dim lstrLogExtension As String = ".log"
            Dim lstrFileExtension As String = ".obj"
            Dim lstrCreateFileParam = "-CreateOBJFile "
            ' Is2DCADFile picks the output. 2D drawings get -CreateJSONFile and a .json result;
            ' everything else gets -CreateOBJFile and a .obj result.
            Dim lbIsCADFile2D As Boolean = Is2DCADFile(pobjCADFile.Extension)
            If lbIsCADFile2D Then
                lstrFileExtension = ".json"
                lstrCreateFileParam = "-CreateJSONFile "
            End If

            ' The output and log paths are made by swapping the CAD file's extension, e.g.
            ' C:\w\Pump.dwg gives C:\w\Pump.json and C:\w\Pump.log. Leftover copies are deleted
            ' first so an old file cannot be taken for fresh output.
            Dim lstrNewFile As String = pobjCADFile.FullName.Replace(pobjCADFile.Extension, lstrFileExtension)
            If System.IO.File.Exists(lstrNewFile) Then System.IO.File.Delete(lstrNewFile)
            Dim lstrLogFile As String = pobjCADFile.FullName.Replace(pobjCADFile.Extension, lstrLogExtension)
            If System.IO.File.Exists(lstrLogFile) Then System.IO.File.Delete(lstrLogFile)
            Dim lobjCADConvFile As New IO.FileInfo(pstrCADToolCommand)
            ' The command line is the create flag followed by the quoted, lowercased full path of
            ' the CAD file.
            Dim lstrArguments As String = lstrCreateFileParam + """" + pobjCADFile.FullName.ToLower + """"
            Tracing.Info(TracingTypes.TCIntServer, "Executing conversion with arguments: " + lstrArguments)
            Dim lintExitCommand As Integer = MMSCommonUtilities.ExecuteCommand(lobjCADConvFile.FullName, lobjCADConvFile.DirectoryName, lstrArguments)

            ' For 2D input, a .XAMLWireframe file beside the output is deleted if present, and
            ' only the .json is kept.
            If (lbIsCADFile2D) Then
                Dim lstrXAMLWireframeFile As String = lstrNewFile
                lstrXAMLWireframeFile = lstrXAMLWireframeFile.Replace(lstrFileExtension, ".XAMLWireframe")
                If System.IO.File.Exists(lstrXAMLWireframeFile) Then System.IO.File.Delete(lstrXAMLWireframeFile)
            End If

            ' The log is read before it is deleted so the caller can store its text in a failure
            ' record.
            If System.IO.File.Exists(lstrLogFile) Then
                pstrLogContent = Microsoft.VisualBasic.FileIO.FileSystem.ReadAllText(lstrLogFile)
                System.IO.File.Delete(lstrLogFile)
            End If

            Dim lstrMyVRFile As String = lstrNewFile
            ' When the output is missing or the exit code is non-zero, the log text, if there is
            ' any, is traced as an error.
            If Not (Not String.IsNullOrEmpty(lstrMyVRFile) AndAlso File.Exists(lstrMyVRFile) AndAlso lintExitCommand = 0) Then
                Dim lException As New Exception("Failed to create obj file from CAD file " + pobjCADFile.Name)
                If (Not String.IsNullOrEmpty(pstrLogContent)) Then Tracing.Error(TracingTypes.TCIntServer, pstrLogContent, lException)
            End If

            ' The return value depends only on whether the output file exists. The caller
            ' therefore tells success from failure by checking for Nothing or a missing file.
            If IO.File.Exists(lstrNewFile) Then
                lobjMyVRFile = New FileInfo(lstrNewFile)
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return lobjMyVRFile
    End Function

    ''' <summary>
    ''' Tests whether the extension occurs in a semicolon-separated list, ignoring case, so '.DWG'
    ''' matches the default '.dwg;.dxf'. The FileExtensions2D app setting, when present, replaces
    ''' that default and is read on every call.
    ''' </summary>
    Private Shared Function Is2DCADFile(pstrExtension As String) As Boolean
        Dim lstrFileExtensionsOf2D As String = ".dwg;.dxf"
        Dim lstrKey = "FileExtensions2D"
        If Not ConfigurationManager.AppSettings(lstrKey) Is Nothing Then
            lstrFileExtensionsOf2D = ConfigurationManager.AppSettings(lstrKey)
            Tracing.Info(TracingTypes.TCIntServer, "Configuration value for " + lstrKey + ": " + lstrFileExtensionsOf2D)
        End If

        If lstrFileExtensionsOf2D.ToLower.Contains(pstrExtension.ToLower) Then Return True

        Return False

    End Function

    ''' <summary>
    ''' Creates an MMSmyVRView object named after the view file and stores on it the remote file
    ''' name relative to the myVR folder, the product ID and the revision. It then links the CAD
    ''' file object to the view through an MMSFilemyVRView relation.
    ''' </summary>
    Private Shared Function CreatemViewFile(pstrFileName As String, pstrRemoteFile As String, pobjCADFile As IObject, pstrPartID As String, pstrPartRevision As String) As IObject
        Dim lobjMMSmyVRView = GeneralUtilities.InstantiateObject("MMSmyVRView", pstrFileName, String.Empty, "MMSCore", False)
        lobjMMSmyVRView.Interfaces("IMMSmyVRView").Properties("MMSmyVRViewRemoteFileName").SetValue(pstrRemoteFile)
        lobjMMSmyVRView.Interfaces("IMMSmyVRView").Properties("MMSmyVRViewProductID").SetValue(pstrPartID)
        lobjMMSmyVRView.Interfaces("IMMSmyVRView").Properties("MMSmyVRViewProductRevision").SetValue(pstrPartRevision)
        ' All properties are set before FinishCreate completes the object, and the relation is
        ' built only after that.
        lobjMMSmyVRView.GetClassDefinition.FinishCreate(lobjMMSmyVRView)

        'Relate the view file to the CAD item.
        Dim lobjRelation = GeneralUtilities.InstantiateRelation("MMSFilemyVRView", pobjCADFile, lobjMMSmyVRView, False)
        lobjRelation.GetClassDefinition.FinishCreate(lobjRelation)

        Return lobjMMSmyVRView
    End Function

    ''' <summary>
    ''' Uses the same object class and relation as a successful view, so a failure is linked to the
    ''' CAD file in the same way. It differs in its empty remote file name and in the log text
    ''' passed as the third argument, where CreatemViewFile passes an empty string.
    ''' </summary>
    Private Shared Function CreatemFailedViewFileLog(pstrFileName As String, pstrLogContent As String, pobjCADFile As IObject, pstrPartID As String, pstrPartRevision As String) As IObject
        Dim lobjLog = GeneralUtilities.InstantiateObject("MMSmyVRView", pstrFileName, pstrLogContent, "MMSCore", False)
        lobjLog.Interfaces("IMMSmyVRView").Properties("MMSmyVRViewRemoteFileName").SetValue("")
        lobjLog.Interfaces("IMMSmyVRView").Properties("MMSmyVRViewProductID").SetValue(pstrPartID)
        lobjLog.Interfaces("IMMSmyVRView").Properties("MMSmyVRViewProductRevision").SetValue(pstrPartRevision)
        lobjLog.GetClassDefinition.FinishCreate(lobjLog)

        Dim lobjRelation = GeneralUtilities.InstantiateRelation("MMSFilemyVRView", pobjCADFile, lobjLog, False)
        lobjRelation.GetClassDefinition.FinishCreate(lobjRelation)

        Return lobjLog
    End Function


    ''' <summary>
    ''' Returns an empty string while the myVR folder holds fewer than 300 files, so the view file
    ''' goes straight into it. From 300 files on, it returns a four-digit subfolder name. The name
    ''' starts at the count of existing numbered subfolders, at least 1, and moves up while that subfolder
    ''' already holds 300 or more files. The chosen subfolder is created if missing.
    ''' </summary>
    Private Shared Function DetermineSubFolder(pstrmyVRFolder As String) As String
        ' An empty result means the view file goes straight into pstrmyVRFolder.
        Dim lstrSubFolder As String = String.Empty
        Dim lobjInfo As DirectoryInfo

        Try
            lobjInfo = New DirectoryInfo(pstrmyVRFolder)

            ' Only the numbered subfolders are counted; the GUID temp folders under myVR are
            ' skipped. With one numbered folder "0001", the first candidate is "0001".
            Dim lintNextCounter As Integer = lobjInfo.GetDirectories.Count(Function(d) d.Name.All(Function(c) Char.IsDigit(c)))

            ' Only files lying directly in the myVR folder are counted here; files inside the
            ' numbered subfolders do not count.
            If lobjInfo.Exists AndAlso lobjInfo.GetFiles.Count >= 300 Then
                If lintNextCounter = 0 Then
                    'Start from 1
                    lintNextCounter = 1
                End If

                ' D4 pads to four digits, so 1 gives '0001' and 12 gives '0012'. For example, with
                ' subfolders 0001 holding 300 files and 0002 holding 120, the count is 2, and
                ' '0002' is under the limit and is returned.
                lstrSubFolder = lintNextCounter.ToString("D4")
                Dim lstrPath As String = System.IO.Path.Combine(pstrmyVRFolder, lstrSubFolder)
                lobjInfo = New DirectoryInfo(lstrPath)

                ' For example, with one numbered folder 0001 that is full at 300 files, the
                ' candidate 0001 is full, so the counter moves to 2. Folder 0002 does not exist,
                ' the loop stops, and 0002 is created below.
                While lobjInfo.Exists AndAlso lobjInfo.GetFiles.Count >= 300
                    If lintNextCounter = 0 Then
                        'Start from 1
                        lintNextCounter = 1
                    Else
                        lintNextCounter += 1
                    End If

                    lstrSubFolder = lintNextCounter.ToString("D4")
                    lstrPath = System.IO.Path.Combine(pstrmyVRFolder, lstrSubFolder)
                    lobjInfo = New DirectoryInfo(lstrPath)
                End While

                If Not lobjInfo.Exists Then
                    ' Only the chosen subfolder is created; the caller then moves the view file
                    ' into it.
                    lobjInfo.Create()
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try


        Return lstrSubFolder
    End Function

#End Region

#Region "Utility which possibly could be moved to MMSCommonUtilities"
    ''' <summary>
    ''' Finds the product by its ID and picks a revision: pobjTargetRevision if it is given,
    ''' otherwise the revision whose ProductRevisionRevision display value equals pstrPartRevision.
    ''' If no product or matching revision is found, it returns without setting pobjCADFile or
    ''' pobjFiles. pbDeCompressFile defaults to True, so vault files are decompressed into
    ''' pstrCopyToFolder unless the caller passes False.
    ''' </summary>
    Public Shared Sub CopyCADFilesForAssembly(pstrPartID As String,
                                                     pstrPartRevision As String,
                                                     pobjTargetRevision As ISPFDocumentRevision,
                                                     pstrCopyToFolder As String,
                                                     ByRef pobjCADFile As IObject,
                                                     ByRef pobjFiles As IObjectDictionary,
                                                     Optional pbDeCompressFile As Boolean = True,
                                                     Optional pstrTranslatedCADApp As String = "")

        Dim lobjDocMaster As IObject = TCIntCommonUtilities.GetAssemblyByProductID(pstrPartID)

        If (Not lobjDocMaster Is Nothing) Then
            Dim lobjDocRevision As ISPFDocumentRevision = pobjTargetRevision

            If (lobjDocRevision Is Nothing) Then
                Tracing.Info(TracingTypes.TCIntServer, "Trying to resolve target revision...")
                Dim lobjDocMasterDocuments As IObjectDictionary = CType(lobjDocMaster.Interfaces("ISPFDocumentMaster"), ISPFDocumentMaster).GetDocumentRevisions()
                ' The revisions are sorted by revision value, and the loop does not stop at a
                ' match. If several revisions share the requested value, the last one in sorted
                ' order is used.
                lobjDocMasterDocuments.Sort("IMMSExternalProductRevision", "ProductRevisionRevision")
                Dim lobjRevisionEnumerator As IObjectEnumerator = lobjDocMasterDocuments.GetEnumerator()

                While (lobjRevisionEnumerator.MoveNext())
                    Dim lstrRevision As String = String.Empty
                    ' Revisions without IMMSExternalProductRevision keep an empty value and are
                    ' never matched.
                    If (lobjRevisionEnumerator.Value.Interfaces.Contains("IMMSExternalProductRevision")) Then lstrRevision = lobjRevisionEnumerator.Value.Interfaces("IMMSExternalProductRevision").Properties("ProductRevisionRevision").ToDisplayValue()
                    If (Not String.IsNullOrEmpty(lstrRevision)) Then
                        If (lstrRevision = pstrPartRevision) Then
                            lobjDocRevision = lobjRevisionEnumerator.Value.Interfaces("ISPFDocumentRevision")
                            Tracing.Info(TracingTypes.TCIntServer, "Found Target Revision: " & CType(lobjDocRevision, IObject).Name & ", Revision: " & lobjDocRevision.SPFMajorRevision & ", State: " & lobjDocRevision.SPFRevState)
                        End If
                    End If
                End While
            End If

            If (Not lobjDocRevision Is Nothing) Then
                ' The vault starts as Nothing and is resolved from the first copied file. It is
                ' then reused for every later file, including sub-assembly files, through the
                ' ByRef chain.
                Dim lobjDocVault As ISPFVault = Nothing
                Tracing.Info(TracingTypes.TCIntServer, "Calling OnCopyFilesForAssembly for " + CType(lobjDocRevision, IObject).Name + " RevState = '" + lobjDocRevision.SPFRevState + "'")
                If (lobjDocRevision.SPFRevState = "e1CURRENT") Then
                    OnCopyFilesForAssembly(lobjDocMaster, lobjDocRevision, lobjDocVault, pstrCopyToFolder, pobjCADFile, pobjFiles, pbDeCompressFile, pstrTranslatedCADApp)
                Else
                    Try
                        OnCopyFilesForAssembly(lobjDocMaster, lobjDocRevision, lobjDocVault, pstrCopyToFolder, pobjCADFile, pobjFiles, pbDeCompressFile, pstrTranslatedCADApp)
                    Catch ex As Exception
                        Tracing.Error(TracingTypes.TCIntServer, ex)
                        Throw ex
                    Finally
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' For an IMMSAssembly master, expands the product-lines graph and takes its first line as the
    ''' top level. That line's files are copied with the chosen revision, and its native CAD file
    ''' becomes pobjCADFile. Every line below it is then copied recursively. A master that is not an
    ''' assembly copies only its own files.
    ''' </summary>
    Private Shared Sub OnCopyFilesForAssembly(pobjDocMaster As IObject,
                                                     pobjDocRevision As ISPFDocumentRevision,
                                                     ByRef pobjVault As ISPFVault, pstrCopyToFolder As String,
                                                     ByRef pobjCADFile As IObject,
                                                     ByRef pobjFiles As IObjectDictionary,
                                                     pbDeCompressFile As Boolean,
                                                     pstrTranslatedCADApp As String)
        Tracing.Info(TracingTypes.TCIntServer, "Entering OnCopyFilesForAssembly - " + pobjDocMaster.ClassDefinitionUID + "-" + pobjDocMaster.Name)

        If (pobjDocMaster.Interfaces.Contains("IMMSAssembly")) Then
            Dim lobjGraphLines As New StructuredObjectCollection
            Dim lobjObjList As StructuredObjectCollection = New StructuredObjectCollection
            lobjObjList.Add(pobjDocMaster)

            SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(lobjObjList)
            lobjGraphLines = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew("DGD_MMSProductLinesGraph", False)

            ' The first line of the expanded graph is used as the top-level line for the master
            ' just queued for expansion.
            Dim lobjTopLevelLine As StructuredObject = lobjGraphLines(0)

            'Get the top level CAD native file
            pobjCADFile = OnCopyFilesForPart(lobjTopLevelLine.IObject, pobjDocRevision, pobjVault, pstrCopyToFolder, pobjFiles, pbDeCompressFile, pstrTranslatedCADApp)
            'Sub-Assemblies of Top-level Assembly
            OnCopyFilesForSubAssemblies(lobjTopLevelLine.Children, pobjVault, pstrCopyToFolder, pobjFiles, pbDeCompressFile, pstrTranslatedCADApp)
        Else
            Tracing.Info(TracingTypes.TCIntServer, "Calling OnCopyFilesForPart for single item")
            pobjCADFile = OnCopyFilesForPart(pobjDocMaster, pobjDocRevision, pobjVault, pstrCopyToFolder, pobjFiles, pbDeCompressFile, pstrTranslatedCADApp)
        End If
    End Sub

    ''' <summary>
    ''' Walks the lines depth-first, copying each line's files before those of its children. The
    ''' native CAD file that OnCopyFilesForPart returns for a sub-assembly is discarded, so only the
    ''' top-level one is converted. Sub-assembly files still land in the folder and in pobjFiles.
    ''' </summary>
    Private Shared Sub OnCopyFilesForSubAssemblies(pobjAssemblyLines As StructuredObjectCollection,
                                                          ByRef pobjVault As ISPFVault,
                                                          pstrCopyToFolder As String,
                                                          ByRef pobjFiles As IObjectDictionary,
                                                          pbDeCompressFile As Boolean,
                                                          pstrTranslatedCADApp As String)
        Tracing.Info(TracingTypes.TCIntServer, "Sub-assembly count: " & pobjAssemblyLines.Count)
        If (pobjAssemblyLines.Count > 0) Then
            For Each lobjStructuredObject As StructuredObject In pobjAssemblyLines
                ' Passing Nothing as the revision makes OnCopyFilesForPart use the latest revision
                ' of each sub-part.
                OnCopyFilesForPart(lobjStructuredObject.IObject, Nothing, pobjVault, pstrCopyToFolder, pobjFiles, pbDeCompressFile, pstrTranslatedCADApp)
                OnCopyFilesForSubAssemblies(lobjStructuredObject.Children, pobjVault, pstrCopyToFolder, pobjFiles, pbDeCompressFile, pstrTranslatedCADApp)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies every file of the latest version of the given revision, or of the latest revision
    ''' when none is given. It returns the last copied file that carries IMMSCADFile, or Nothing
    ''' when none does.
    ''' </summary>
    Private Shared Function OnCopyFilesForPart(pobjAssembly As IObject,
                                                      pobjDocRevision As ISPFDocumentRevision,
                                                      ByRef pobjVault As ISPFVault,
                                                      pstrCopyToFolder As String,
                                                      ByRef pobjFiles As IObjectDictionary,
                                                      pbDeCompressFile As Boolean,
                                                      pstrTranslatedCADApp As String) As IObject

        Dim lobjCADFile As IObject = Nothing

        Try
            Dim lobjDocMaster As ISPFDocumentMaster = CType(pobjAssembly.Interfaces("ISPFDocumentMaster"), ISPFDocumentMaster)
            Tracing.Info(TracingTypes.TCIntServer, "lobjDocMaster.UID: " + lobjDocMaster.UID)
            Dim lobjDocRevision As ISPFDocumentRevision = pobjDocRevision
            If (lobjDocRevision Is Nothing) Then
                lobjDocRevision = CType(lobjDocMaster.GetLatestRevision()(0).Interfaces("ISPFDocumentRevision"), ISPFDocumentRevision)
            End If

            Tracing.Info(TracingTypes.TCIntServer, "lobjDocRevision.UID: " + lobjDocRevision.UID)
            Dim lobjDocVersion As ISPFDocumentVersion = CType(lobjDocRevision.GetLatestVersion()(0).Interfaces("ISPFDocumentVersion"), ISPFDocumentVersion)
            Tracing.Info(TracingTypes.TCIntServer, "lobjDocVersion.UID: " + lobjDocVersion.UID)
            Tracing.Info(TracingTypes.TCIntServer, CType(lobjDocRevision, IObject).Name + ", Revision State: " + lobjDocRevision.SPFRevState + ", Revision: " + lobjDocRevision.SPFMajorRevision)

            ' All files of the version are copied, not only the native CAD file.
            Dim lobjLocalFiles As IObjectDictionary = lobjDocVersion.GetAllFiles
            Tracing.Info(TracingTypes.TCIntServer, "Version file count: " & lobjLocalFiles.Count)
            Dim lobjFileEnum As IObjectEnumerator = lobjLocalFiles.GetEnumerator
            While lobjFileEnum.MoveNext
                'Copy the CAD native file into the folder
                If lobjFileEnum.Value.Interfaces.Contains("IMMSCADFile") Then
                    lobjCADFile = OnCopyingFile(lobjFileEnum.Value, pobjVault, pstrCopyToFolder, pobjFiles, pbDeCompressFile, pstrTranslatedCADApp)
                Else
                    OnCopyingFile(lobjFileEnum.Value, pobjVault, pstrCopyToFolder, pobjFiles, pbDeCompressFile, pstrTranslatedCADApp)
                End If
            End While
        Catch ex As Exception
            Tracing.Error(TracingTypes.TCIntServer, ex)
            Throw ex
        End Try

        Return lobjCADFile
    End Function

    ''' <summary>
    ''' Copies one file from its vault into pstrCopyToFolder under its local file name, adds it to
    ''' pobjFiles and returns the same object it was given. The vault is taken from this file only
    ''' while the shared pobjVault is still Nothing.
    ''' </summary>
    Private Shared Function OnCopyingFile(pobjFileToCopy As IObject,
                                                 ByRef pobjVault As ISPFVault,
                                                 pstrCopyToFolder As String,
                                                 ByRef pobjFiles As IObjectDictionary,
                                                 pbDeCompressFile As Boolean,
                                                 pstrTranslatedCADApp As String) As IObject
        Dim lobjCADFile As IObject = pobjFileToCopy
        Tracing.Info(TracingTypes.TCIntServer, "pobjFileToCopy: " + pobjFileToCopy.Name)
        Dim lobjFile As ISPFFile = CType(lobjCADFile.Interfaces("ISPFFile"), ISPFFile)

        If (pobjVault Is Nothing) Then pobjVault = lobjFile.GetVault
        If (pobjVault Is Nothing) Then
            Throw New Exception("Failed to get vault for file: " + lobjFile.SPFLocalFileName + " File UID=" + lobjFile.UID)
        End If

        'GC-1542
        If String.IsNullOrEmpty(lobjFile.SPFRemoteFileName) Then Throw New Exception("Remote file name of a CAD file is not valid.")

        ' The vault copy is found by joining the vault's local path with the file's remote name.
        Dim lstrFileInRepository As String = System.IO.Path.Combine(pobjVault.SPFLocalPath, lobjFile.SPFRemoteFileName)

        'GC-1542
        If Not System.IO.File.Exists(lstrFileInRepository) Then Throw New Exception("Failed to find file in vault, file UID = " + lobjFile.UID)

        ' The destination uses the local file name; GeneratemyVRViewFilesNew later matches files
        ' on that same name, both to find the native file and to delete the copies.
        Dim lstrDestinationFile As String = System.IO.Path.Combine(pstrCopyToFolder, lobjFile.SPFLocalFileName)
        ' With pbDeCompressFile set, the vault file is expanded by FileUtilities.DeCompressFile.
        ' Otherwise it is copied as is, overwriting any existing destination file.
        If (pbDeCompressFile) Then
            FileUtilities.DeCompressFile(lstrFileInRepository, lstrDestinationFile, False)
        Else
            System.IO.File.Copy(lstrFileInRepository, lstrDestinationFile, True)
        End If
        Tracing.Info(TracingTypes.TCIntServer, "File copied: " + lstrDestinationFile)

        ' The dictionary is created on first use, so a caller that passed Nothing gets it back
        ' through the ByRef parameter.
        If (pobjFiles Is Nothing) Then pobjFiles = New ObjectDictionary
        pobjFiles.Add(CType(lobjFile, IObject))

        Return lobjCADFile
    End Function

    Private Shared Function OnDetermineCADFile(pobjNativeCADFile As IObject, pstrTranslatedCADApp As String) As IObject
        Dim lobjCADFile As IObject = pobjNativeCADFile
        Dim lobjTranslatedCADLinkClass = SPFRequestContext.Instance.ProcessCache(QueryTypes.ClassDefinitionByName, "MMSCADFileTranslated")

        If (Not lobjTranslatedCADLinkClass Is Nothing) Then
            Dim lobjEnd2s As IObjectDictionary = pobjNativeCADFile.GetEnd1Relationships.GetRels("MMSCADFileTranslated").GetEnd2s
            Dim lobjEnd2sEnum As IObjectEnumerator = lobjEnd2s.GetEnumerator
            While lobjEnd2sEnum.MoveNext
                If (lobjEnd2sEnum.Value.Interfaces.Contains("IHxGnAppRef") = True) Then
                    If lobjEnd2sEnum.Value.Interfaces("IHxGnAppRef").Properties("HxGnAppName").ToDisplayValue = pstrTranslatedCADApp Then
                        lobjCADFile = lobjEnd2sEnum.Value
                        Exit While
                    End If
                End If
            End While
        End If

        Return lobjCADFile
    End Function

    ''' <summary>
    ''' Has the CAD conversion tool remove a child reference from a parent CAD file, passing
    ''' -DeleteCADFileChild and both quoted paths. A non-zero exit code throws, and any error is
    ''' traced and rethrown.
    ''' </summary>
    Public Shared Sub RemoveChildCADFile(pstrParentCADFile As String, pstrChildCADFile As String)
        Try
            'Invoke CAD conversion tool
            Dim lstrCADConvertionCommand As String = MMSCommonUtilities.GetCADConversionTool
            Dim lstrArguments As String = "-DeleteCADFileChild " + """" + pstrParentCADFile + """" + " " + """" + pstrChildCADFile + """"
            Tracing.Info(TracingTypes.TCIntServer, "Executing delete child CAD command with arguments: " + lstrArguments)
            ' The tool runs with the parent file's folder as its working directory.
            Dim lstrExecFolder As String = Path.GetDirectoryName(pstrParentCADFile)
            Dim lintExitCommand As Integer = MMSCommonUtilities.ExecuteCommand(lstrCADConvertionCommand, lstrExecFolder, lstrArguments)

            If lintExitCommand <> 0 Then
                Throw New Exception("CadTestApp command return a failed status, arguments=" + lstrArguments)
            End If
        Catch ex As Exception
            Tracing.Error(TracingTypes.TCIntServer, ex)
            Throw ex
        End Try
    End Sub

#End Region

End Class
End Namespace
