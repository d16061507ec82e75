Imports SPF.Common
Imports SPF.Diagnostics
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities

Namespace SPF.Server.Schema.Interface.Default
	''' <summary>
	'''     The MMSmyVRView Interface is a user selectable object type which can be created as SPFObject.
	''' </summary>
	''' <remarks>
	''' </remarks>
	Public Class IMMSmyVRViewDefault
		Inherits IMMSmyVRViewBase

#Region "Constructor"

		''' <summary>
		''' Creates a new instance of IMMSmyVRView.
		''' </summary>
		'''
		''' <param name="pblnInstantiateRequiredItems">
		'''     <para>
		'''         Indicates whether associated classes and interfaces that are marked as required
		'''         should automatically be instantiated.
		'''     </para>
		''' </param>
		'''
		''' <remarks>
		'''     <para>
		'''         Classes with cardinality <c>Single</c> and interfaces that are marked as required
		'''         are instantiated when an object of this type is created no matter what the value of
		'''         pblnInstantiateRequiredItems is. However, this flag controls whether items marked
		'''         <c>Multiple</c> or optional are automatically instantiated.
		'''     </para>
		''' </remarks>

		Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
			MyBase.New(pblnInstantiateRequiredItems)
		End Sub

#End Region

#Region "Event Handlers"


		''' <summary>
		'''     Method invoked immediately after an object is deleted.
		''' </summary>
		''' <param name="e">Event arguments</param>

		Public Overrides Sub OnDeleted(ByVal e As SuppressibleEventArgs)
			MyBase.OnDeleted(e)
			' The file is removed only when a file name is set, so the view folder itself is never
			' combined with an empty name.
			If Not String.IsNullOrEmpty(MMSmyVRViewRemoteFileName) Then
				RemovemyVRFileFromMMSViewDir()
			End If
		End Sub

		''' <summary>
		'''     Method invoked immediately after an object is terminated.
		''' </summary>
		''' <param name="e">Event arguments</param>

		Public Overrides Sub OnTerminated(ByVal e As SuppressibleEventArgs)
			MyBase.OnTerminated(e)
			If Not String.IsNullOrEmpty(MMSmyVRViewRemoteFileName) Then
				RemovemyVRFileFromMMSViewDir()
			End If
		End Sub
		''' <summary>
		'''     Method invoked immediately after an object is initially created.
		''' </summary>
		''' <param name="e">Event arguments</param>

		Public Overrides Sub OnCreate(ByVal e As CreateEventArgs)
			MyBase.OnCreate(e)

			' Any name not ending in .zip (compared in lowercase) is compressed. On success the
			' stored name is switched to the zip file.
			If Not MMSmyVRViewRemoteFileName.ToLower.EndsWith(".zip") Then
				'The default setting for myVR view is OBJ.
				'If CAD file is attached, and we have a zip utilities, zip the file
				OnGernerateZipFile()
			End If
		End Sub

#End Region

#Region "Private Functions"
		''' <summary>
		''' This returns True only when the zip file exists after the tool has run. A missing source
		''' file, a missing tool, an existing zip, or a path outside the myVR folder all give False
		''' and leave the name unchanged.
		''' </summary>
		Private Function OnGernerateZipFile() As Boolean
			Dim strFolder As String = TCIntCommonUtilities.GetMMSViewDirFolder()
			Dim strViewFolder As String = IO.Path.Combine(strFolder, "myVR")
			Dim strOBJFileName As String = IO.Path.Combine(strViewFolder, MMSmyVRViewRemoteFileName)
			' The stored name is rejected if it resolves outside the myVR folder, for example
			' "..\x.obj".
			If IsInFolder(strViewFolder, strOBJFileName) AndAlso IO.File.Exists(strOBJFileName) Then
				Dim strZipFileName As String = IO.Path.ChangeExtension(strOBJFileName, ".zip")

				' An existing zip is never overwritten.
				If IsInFolder(strViewFolder, strZipFileName) AndAlso Not IO.File.Exists(strZipFileName) Then
					Dim strCompressFile As String = MMSCommonUtilities.GetCADCompressTool()
					Tracing.Info(TracingTypes.Infrastructure, "Compressing tool: " & strCompressFile)
					If IO.File.Exists(strCompressFile) Then
						Dim objFileInfo As New IO.FileInfo(strCompressFile)
						' Each path is quoted, so paths containing spaces stay single arguments to
						' the tool.
						Dim strArguments As String = "a " & """" & strZipFileName & """" & " " & """" & strOBJFileName & """"

						Tracing.Info(TracingTypes.Infrastructure, "Executing CAD view file compression with arguments: " & strArguments)
						Dim intReturnValue As Integer = MMSCommonUtilities.ExecuteCommand(objFileInfo.FullName, objFileInfo.DirectoryName, strArguments)
						' This message is logged before the zip file is checked. Success is
						' decided by the zip file existing afterwards.
						Tracing.Info(TracingTypes.Infrastructure, "Sucessfully Compressed OBJ file: " & strOBJFileName)

						Dim objFileInfor As New IO.FileInfo(strZipFileName)
						If objFileInfor.Exists Then
							MMSmyVRViewRemoteFileName = objFileInfor.Name
							Return True
						End If

					End If
				End If
			End If

			Return False
		End Function

		Private Sub RemovemyVRFileFromMMSViewDir()
			Dim strFolder As String = TCIntCommonUtilities.GetMMSViewDirFolder()
			'Remove file from the OBJ folder
			Dim strViewFolder As String = IO.Path.Combine(strFolder, "myVR")
			Dim strRemoteFileName As String = IO.Path.Combine(strViewFolder, MMSmyVRViewRemoteFileName)
			If IsInFolder(strViewFolder, strRemoteFileName) AndAlso IO.File.Exists(strRemoteFileName) Then
				IO.File.Delete(strRemoteFileName)
			End If

			' For a zip view, the matching .obj file is also removed. The lowercased name turns
			' "Part.ZIP" into "part.obj".
			strRemoteFileName = MMSmyVRViewRemoteFileName.ToLower()
			If strRemoteFileName.EndsWith(".zip") Then
				strRemoteFileName = strRemoteFileName.Replace(".zip", ".obj")
				strRemoteFileName = IO.Path.Combine(strViewFolder, strRemoteFileName)
				If IsInFolder(strViewFolder, strRemoteFileName) AndAlso IO.File.Exists(strRemoteFileName) Then
					IO.File.Delete(strRemoteFileName)
				End If
			End If

		End Sub

		''' <summary>
		''' Both paths are normalised by GetFullPath, so ".." segments are resolved before
		''' comparing. The trailing separator stops a sibling folder such as "myVR2" from counting
		''' as inside "myVR".
		''' </summary>
		Private Shared Function IsInFolder(ByVal pstrFolder As String, ByVal pstrPath As String) As Boolean
			Dim strBase As String = IO.Path.GetFullPath(pstrFolder)
			If Not strBase.EndsWith(IO.Path.DirectorySeparatorChar.ToString()) Then
				strBase &= IO.Path.DirectorySeparatorChar
			End If
			Return IO.Path.GetFullPath(pstrPath).StartsWith(strBase, StringComparison.OrdinalIgnoreCase)
		End Function
#End Region

	End Class
End Namespace
