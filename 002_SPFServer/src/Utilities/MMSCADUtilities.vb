' Merges a child CAD file into a parent CAD file kept in a vault. The parent's stored copy is
' decompressed into the child's folder, and the child is decompressed if needed. The external CAD
' conversion tool is then run there with -AppendCADFileChild. Only on a zero exit code is the
' merged parent compressed back over its vault copy, and errors are traced and rethrown.
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Context
Imports SPF.Utilities
Imports SPF.Diagnostics


Namespace Utilities
    Public Class MMSCADUtilities
        ''' <summary>
        ''' Appends a child CAD file to a parent CAD file
        ''' </summary>
        ''' <param name="pobjParentCADFile"></param>
        ''' <param name="pstrChildCADFullPath"></param>
        ''' <remarks></remarks>
        Public Shared Sub AppendCADFile(ByVal pobjParentCADFile As IObject, ByVal pstrChildCADFullPath As String)
            Dim strDecompressedParentCAD As String = String.Empty
            Try
                ' The child must already exist; its folder becomes the working directory for the
                ' tool and the place the parent is decompressed to.
                If IO.File.Exists(pstrChildCADFullPath) = False Then
                    Throw New Exception("Child CAD file doesn't exist, file = " & pstrChildCADFullPath)
                End If

                Dim strChildCADFilePath As String = IO.Path.GetDirectoryName(pstrChildCADFullPath)


                Dim objParentCADFileInterface As ISPFFile
                objParentCADFileInterface = pobjParentCADFile.Interfaces("ISPFFile")

                Dim objVault As ISPFVault = objParentCADFileInterface.GetVault()
                If (objVault Is Nothing) Then
                    Throw New Exception("Failed to get vault for file: " & objParentCADFileInterface.SPFLocalFileName & " File UID=" & objParentCADFileInterface.UID)
                End If

                ' The stored parent lives at the vault's local path joined with the file's remote
                ' name, not its local name.
                Dim strAbsoluteParentCADFileInVaultFullPath As String = IO.Path.Combine(objVault.SPFLocalPath, objParentCADFileInterface.SPFRemoteFileName)
                If IO.File.Exists(strAbsoluteParentCADFileInVaultFullPath) = False Then
                    Throw New Exception("Failed to find file in vault, file UID = " & objParentCADFileInterface.UID)
                End If


                ' The decompressed parent takes the file's local name inside the child's folder,
                ' and that path is what the tool receives.
                strDecompressedParentCAD = IO.Path.Combine(strChildCADFilePath, objParentCADFileInterface.SPFLocalFileName)
                FileUtilities.DeCompressFile(strAbsoluteParentCADFileInVaultFullPath, strDecompressedParentCAD)
                If IO.File.Exists(strDecompressedParentCAD) = False Then
                    Throw New Exception("Failed to decompress file to " & strDecompressedParentCAD)
                End If

                'Make sure child cad file is decompressed
                Dim strTempDecompressedChildCADFile As String
                If FileUtilities.IsFileCompressed(pstrChildCADFullPath) Then
                    'Get a temp file
                    strTempDecompressedChildCADFile = IO.Path.Combine(strChildCADFilePath, IO.Path.GetTempFileName())
                    FileUtilities.DeCompressFile(pstrChildCADFullPath, strTempDecompressedChildCADFile, True)
                    If IO.File.Exists(strTempDecompressedChildCADFile) Then
                        IO.File.Move(strTempDecompressedChildCADFile, pstrChildCADFullPath)
                    End If
                End If


                Dim strCadTestAppFullPath As String = MMSCommonUtilities.GetCADConversionTool()
                Dim strArguments As String = "-AppendCADFileChild """ & strDecompressedParentCAD & """ """ & pstrChildCADFullPath & """"

                Tracing.Info(TracingTypes.MMSSERVER, "Executing append CAD child command with arguments: " & strArguments)
                'we don't need to pass the -NT switch because when the cad app is called, it will detect the tool is running under windows services and prompt user.
                Dim intResults As Integer = MMSCommonUtilities.ExecuteCommand(strCadTestAppFullPath, strChildCADFilePath, strArguments)
                If intResults <> 0 Then
                    Throw New Exception("CadTestApp command return a failed status, arguments=" & strArguments)
                End If
                'put decompressed file back into the vault
                FileUtilities.CompressFile(strDecompressedParentCAD, strAbsoluteParentCADFileInVaultFullPath)
            Catch ex As Exception
                ' Every failure, including the checks above, is written to the MMSSERVER trace
                ' before being rethrown to the caller.
                Tracing.[Error](TracingTypes.MMSSERVER, ex)
                Throw ex
            End Try
        End Sub
    End Class
End Namespace
