Imports SPF.Server.Components.Core
Imports SPF.Server.Utilities
Imports SPF.Server.Context
Imports SPF.Diagnostics
Imports System.IO
Imports System.Xml

Namespace APIs
    ''' <summary>
    ''' Server API that moves a file uploaded into this session's temp folder into a target folder
    ''' and replies with the file's final path. The target is either the value of an appSettings key
    ''' named by TargetFolder, or a subfolder of the folder from
    ''' MMSCommonUtilities.GetMMSViewDirFolder.
    ''' </summary>
    Public Class MMSMoveUploadedFileToFolder
        Inherits SPF.Server.Components.Core.APIs.ServerAPI
        Private mstrFileName As String = String.Empty
        Private mstrTargetFolder As String = String.Empty
        Private mstrTargetFile As String = String.Empty
        ''' <summary>
        ''' Both values are required, and a missing one fails the request during deserialization.
        ''' </summary>
        Protected Overrides Sub OnDeSerialize()
            Dim objXMLHelper As New XMLRequestHelper()
            mstrFileName = objXMLHelper.XMLSelectSingleNodeValue("FileName")
            If String.IsNullOrWhiteSpace(mstrFileName) Then
                Throw New Exception("File name is not provided in the server request for MMSMoveUploadedFileToFolder")
            End If
            mstrTargetFolder = objXMLHelper.XMLSelectSingleNodeValue("TargetFolder")
            If String.IsNullOrWhiteSpace(mstrTargetFolder) Then
                Throw New Exception("Target folder is not provided in the server request for MMSMoveUploadedFileToFolder")
            End If
        End Sub

        Protected Overrides Sub OnHandlerBody()
            Try
                ' The upload is expected at the temp path, then the session ID folder, then the
                ' file name. The containment check rejects names such as ..\x.txt that resolve
                ' outside that session folder.
                Dim strWCFTempFileLocator As String = Path.Combine(Path.GetTempPath().ToString(), SPFRequestContext.Instance.SessionID)
                Dim strWCFTempFile As String = Path.Combine(strWCFTempFileLocator, mstrFileName)
                If Not IsPathWithinFolder(strWCFTempFile, strWCFTempFileLocator) Then
                    Throw New Exception("Uploaded file name is not valid: " & mstrFileName)
                End If
                If Not File.Exists(strWCFTempFile) Then
                    Throw New Exception("Uploaded file doesn't exist: " & strWCFTempFile)
                End If
                Dim objFileInfo As New FileInfo(strWCFTempFile)
                Dim strTargetFolder As String = String.Empty

                ' TargetFolder is first tried as an appSettings key whose value is used directly
                ' as the folder. Only when no such key exists is it combined with the view-dir
                ' folder and checked for containment.
                If System.Configuration.ConfigurationManager.AppSettings(mstrTargetFolder) IsNot Nothing Then
                    strTargetFolder = System.Configuration.ConfigurationManager.AppSettings(mstrTargetFolder)
                Else
                    Dim strViewDirFolder As String = MMSCommonUtilities.GetMMSViewDirFolder()
                    strTargetFolder = Path.Combine(strViewDirFolder, mstrTargetFolder)
                    If Not IsPathWithinFolder(strTargetFolder, strViewDirFolder) Then
                        Throw New Exception("Target folder is not valid: " & mstrTargetFolder)
                    End If
                End If
                If Not Directory.Exists(strTargetFolder) Then
                    Directory.CreateDirectory(strTargetFolder)
                End If
                Dim objNewFileInfo As New FileInfo(Path.Combine(strTargetFolder, objFileInfo.Name))
                Dim iDupCount As Integer = 0
                ' An existing name gets a counter before the extension: report.pdf becomes
                ' report_1.pdf, then report_2.pdf, and so on until a free name is found.
                Do While objNewFileInfo.Exists
                    iDupCount += 1
                    objNewFileInfo = New FileInfo(Path.Combine(strTargetFolder, Path.GetFileNameWithoutExtension(strWCFTempFile) & "_" _
                                                           & iDupCount & objNewFileInfo.Extension))
                Loop
                ' The file is copied and then the source is deleted. If the copy is not found
                ' afterwards, mstrTargetFile stays empty and the reply carries an empty File
                ' element.
                File.Copy(strWCFTempFile, objNewFileInfo.FullName)
                File.Delete(strWCFTempFile)
                If File.Exists(objNewFileInfo.FullName) Then
                    'Set output file name
                    mstrTargetFile = objNewFileInfo.FullName
                End If
            Catch ex As Exception
                Tracing.Error(TracingTypes.SPFFramework, ex)
                Throw
            End Try

        End Sub


        Private Shared Function IsPathWithinFolder(ByVal pstrPath As String, ByVal pstrBaseFolder As String) As Boolean
            Dim strSeparator As String = Path.DirectorySeparatorChar.ToString()
            Dim strBase As String = Path.GetFullPath(If(String.IsNullOrEmpty(pstrBaseFolder), ".", pstrBaseFolder)).TrimEnd(Path.DirectorySeparatorChar)
            Dim strFull As String = Path.GetFullPath(pstrPath).TrimEnd(Path.DirectorySeparatorChar)
            If String.Equals(strFull, strBase, StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If
            Return strFull.StartsWith(strBase & strSeparator, StringComparison.OrdinalIgnoreCase)
        End Function

        Protected Overrides Sub OnSerialize()
            Dim objReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
            Dim objFileName As XmlNode = objReply.AppendChild(SPFRequestContext.Instance.Response.CreateElement("File"))
            objFileName.InnerText = mstrTargetFile
        End Sub
    End Class
End Namespace
