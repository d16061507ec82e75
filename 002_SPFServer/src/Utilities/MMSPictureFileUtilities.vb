' Copies picture files out of a file's vault into a shared picture folder, and deletes them from
' that folder. Each add method gets the file's vault, joins the vault's local path with the file's
' remote name, and decompresses that file into the folder from
' MMSCommonUtilities.GetPictureFolder. The first add names the copy after the file's UID and
' stores that name on a parent plant, user, machine or program. The second names the copy after
' the parent item's UID and sets no property. The two remove overloads delete a copy in the same
' folder, found either from a file object or from a bare file name.
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Business
Imports SPF.Server.Utilities
Imports SPF.Utilities
Imports System.IO
Imports SPF.Diagnostics
Imports SPF.Data.DataAccessLayer

Namespace Utilities
    Public Class MMSPictureFileUtilities
        ''' <summary>
        ''' Example: a file with UID "F1" whose vault copy ends in ".jpg" is decompressed to
        ''' picture-folder\F1.jpg, and "F1.jpg" is then stored on the parent item. A missing vault
        ''' or a missing vault file is traced, and nothing is thrown.
        ''' </summary>
        Public Sub AddMMSPictureFileToMMSViewDir(ByVal pobjMMSFile As IObject)
            Dim objSPFFile As ISPFFile
            ' The object must expose ISPFFile, because the vault lookup and the parent lookup both
            ' go through this view.
            objSPFFile = pobjMMSFile.Interfaces.Item("ISPFFile")

            Dim objVault As ISPFVault = Nothing
            ' If the vault lookup fails, the error is traced and objVault stays Nothing, so the
            ' method ends at the "not found" trace instead of passing the error on.
            Try
                objVault = objSPFFile.GetVault
            Catch ex As Exception
                Tracing.Error(TracingTypes.Util, ex)
            End Try

            If objVault IsNot Nothing Then
                Dim strFullFile As String = Path.Combine(objVault.SPFLocalPath, objSPFFile.SPFRemoteFileName)
                If File.Exists(strFullFile) Then
                    Dim fi As FileInfo
                    fi = New FileInfo(strFullFile)
                    ' The extension comes from the vault file, not from the object's name, so the
                    ' stored name keeps the vault copy's extension.
                    Dim strDest As String = Path.Combine(MMSCommonUtilities.GetPictureFolder(), CType(objSPFFile, IObject).UID & fi.Extension)
                    ' Any existing copy is deleted first so decompression writes to a fresh
                    ' target.
                    If File.Exists(strDest) Then
                        File.Delete(strDest)
                    End If

                    Tracing.Info(TracingTypes.Util, "DeCompress picture file from: " & strFullFile)
                    Tracing.Info(TracingTypes.Util, "DeCompress file to View Dir: " & strDest)
                    FileUtilities.DeCompressFile(strFullFile, strDest)

                    ' The parent's class definition decides which interface and property receive
                    ' the picture name. Any other class still gets the file copied, but no
                    ' property is set. Each write sits between BeginUpdate and FinishUpdate.
                    Dim objBusItem As IObject = objSPFFile.GetParentBusinessItem()
                    If objBusItem IsNot Nothing Then
                        If objBusItem.ClassDefinitionUID = "SPFPlant" Then
                            objBusItem.BeginUpdate()
                            objBusItem.Interfaces.Item("IMMSFactory").Properties.Item("MMSFactoryPictureFile").SetValue(CType(objSPFFile, IObject).UID & fi.Extension)
                            objBusItem.FinishUpdate()
                        ElseIf objBusItem.ClassDefinitionUID = "SPFLoginUser" Then
                            objBusItem.BeginUpdate()
                            objBusItem.Interfaces.Item("IMMSUser").Properties.Item("MMSUserPictureFile").SetValue(CType(objSPFFile, IObject).UID & fi.Extension)
                            objBusItem.FinishUpdate()
                        ElseIf objBusItem.ClassDefinitionUID = "MMSMachine" Then
                            objBusItem.BeginUpdate()
                            objBusItem.Interfaces.Item("IMMSMachine").Properties.Item("MMSMachinePictureFile").SetValue(CType(objSPFFile, IObject).UID & fi.Extension)
                            objBusItem.FinishUpdate()
                        ElseIf objBusItem.ClassDefinitionUID = "MMSProgram" Then
                            objBusItem.BeginUpdate()
                            objBusItem.Interfaces.Item("IMMSProgram").Properties.Item("MMSProgramPictureFile").SetValue(CType(objSPFFile, IObject).UID & fi.Extension)
                            objBusItem.FinishUpdate()
                        End If
                    End If
                Else
                    Tracing.Info(TracingTypes.Util, "***Picture file not found in valut: " & strFullFile)
                End If
            Else
                Tracing.Info(TracingTypes.Util, "***Valut not found for file: " & pobjMMSFile.Name)
            End If
        End Sub

        Public Sub RemoveMMSPictureFileFromMMSViewDir(ByVal pobjMMSFile As IObject)
            ' The name is rebuilt as the UID plus the extension of the object's Name, so a copy is
            ' found only when that extension matches the one used when it was added. If no such
            ' file exists, nothing happens.
            Dim strExt As String = System.IO.Path.GetExtension(pobjMMSFile.Name)
            Dim strDest As String = Path.Combine(MMSCommonUtilities.GetPictureFolder(), pobjMMSFile.UID & strExt)
            If File.Exists(strDest) Then
                File.Delete(strDest)
                Tracing.Info(TracingTypes.Util, "Removed file from View Dir: " & strDest)
            End If
        End Sub

        ''' <summary>
        ''' Takes a name in the form stored in a picture-file property, such as "F1.jpg", and looks
        ''' for it in the picture folder.
        ''' </summary>
        Public Sub RemoveMMSPictureFileFromMMSViewDir(ByVal pstrPictureFile As String)
            Dim strDest As String = Path.Combine(MMSCommonUtilities.GetPictureFolder(), pstrPictureFile)
            If File.Exists(strDest) Then
                File.Delete(strDest)
                Tracing.Info(TracingTypes.Util, "Removed file from View Dir: " & strDest)
            End If
        End Sub

        ''' <summary>
        ''' Here the copy is keyed by the parent item's UID, so a new file for the same parent and
        ''' extension replaces the older copy.
        ''' </summary>
        Public Sub AddMMSPictureFileToMMSViewDir2(ByVal pobjMMSFile As IObject)
            Dim objSPFFile As ISPFFile
            objSPFFile = pobjMMSFile.Interfaces.Item("ISPFFile")

            Dim objVault As ISPFVault = Nothing
            Try
                objVault = objSPFFile.GetVault
            Catch ex As Exception
                Tracing.Error(TracingTypes.Util, ex)
            End Try

            If objVault IsNot Nothing Then
                Dim strFullFile As String = Path.Combine(objVault.SPFLocalPath, objSPFFile.SPFRemoteFileName)
                If File.Exists(strFullFile) Then
                    Dim fi As FileInfo
                    fi = New FileInfo(strFullFile)
                    Dim objBusItem As IObject
                    objBusItem = objSPFFile.GetParentBusinessItem()
                    ' The destination name needs the parent, so without one the method stops
                    ' before touching the folder.
                    If objBusItem Is Nothing Then
                        Tracing.Info(TracingTypes.Util, "***Parent item not found for file: " & pobjMMSFile.Name)
                        Exit Sub
                    End If
                    Dim strDest As String = Path.Combine(MMSCommonUtilities.GetPictureFolder(), objBusItem.UID & fi.Extension)
                    If File.Exists(strDest) Then
                        File.Delete(strDest)
                    End If

                    Tracing.Info(TracingTypes.Util, "DeCompress picture file from: " & strFullFile)
                    Tracing.Info(TracingTypes.Util, "DeCompress file to View Dir: " & strDest)
                    FileUtilities.DeCompressFile(strFullFile, strDest)
                Else
                    Tracing.Info(TracingTypes.Util, "***Picture file not found in valut: " & strFullFile)
                End If
            Else
                Tracing.Info(TracingTypes.Util, "***Valut not found for file: " & pobjMMSFile.Name)
            End If
        End Sub

    End Class
End Namespace
