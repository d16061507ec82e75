Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Schema.Model
Imports SPF.Diagnostics
Imports System.Xml
Imports System.Collections.Generic
Imports SPF.Server.Context
Imports SPF.Server.Utilities
Imports System.IO


Namespace APIs

	''' <summary>
	''' Copies up to four uploaded pictures from the session temp folder into Products under the
	''' MMSViewDir folder. Their relative paths are stored on the SPFDesignDocMaster's
	''' IMMSExternalProduct properties. File names after the fourth are checked but not stored.
	''' </summary>
	Public Class MMSUpdatePictureFile
		Inherits ServerAPI

		''' <summary>
		''' Compared case-insensitively with "TRUE". Any other value keeps the slots that no new
		''' file replaces.
		''' </summary>
		Private mstrRemoveExistings As String = String.Empty
		Private mstrPictureFiles As List(Of String) = Nothing
		Private mstrTargetPictureFiles As List(Of String) = Nothing
		Private mstrFilesToDelete As List(Of String) = Nothing

		Protected Overrides Sub OnDeSerialize()
			Dim lobjXMLHelper As New XMLRequestHelper

			'Deserialize Object
			DeSerializeObject(lobjXMLHelper.XMLSelectSingleNode("Object"))

			'Get the different parameters
			mstrRemoveExistings = lobjXMLHelper.XMLSelectSingleNodeValue("RemoveExistings")
			mstrPictureFiles = New List(Of String)

			If lobjXMLHelper.XMLSelectNodes("FileName").Count > 0 Then
				For Each lxmlNode As XmlNode In lobjXMLHelper.XMLSelectNodes("FileName")
					mstrPictureFiles.Add(lxmlNode.InnerText)
				Next
			End If

		End Sub

		Protected Overrides Sub OnHandlerBody()
			Try
				' Takes the first object returned for the UID; it must be an SPFDesignDocMaster.
				Dim lobjDesignObjects As Schema.[Interface].Generated.IObject = SPFRequestContext.Instance.QueryRequest.RunByUID(ObjectItem.GetObject.UID)(0)

				'Make sure the object is the right type
				If lobjDesignObjects.ClassDefinitionUID <> "SPFDesignDocMaster" Then
					Throw New Exception("The Object for this UID is not the expected type, expects object SPFDesignDocMaster.")
				End If

				'Get the Products directory in the MMSViewDir
				Dim lstrProductsPath As String = Path.Combine(MMSCommonUtilities.GetMMSViewDirFolder(), "Products")

				If Not Directory.Exists(lstrProductsPath) Then
					Directory.CreateDirectory(lstrProductsPath)
				End If

				'Determine the location of the temp directory on the server that the files are stored
				Dim lstrTempPath As String = Path.Combine(System.IO.Path.GetTempPath().ToString(), SPFRequestContext.Instance.SessionID)

				'Check to make sure the files exist in the directory
				For Each lstrFileName As String In mstrPictureFiles
					' Every file is checked before the transaction starts, so a bad name fails
					' before any property or file changes. Names that resolve outside the temp
					' folder are rejected, such as "..\x.png", or an absolute path, which
					' Path.Combine returns unchanged.
					Dim lstrPictureFilePath As String = Path.Combine(lstrTempPath, lstrFileName)
					If Not IsInsideFolder(lstrTempPath, lstrPictureFilePath) Then
						Throw New Exception("Picture file name is not valid: " & lstrFileName)
					End If
					If Not File.Exists(lstrPictureFilePath) Then
						Throw New Exception("Picture file doesn't exist in the server at: " & lstrPictureFilePath)
					End If
				Next

				'Start Transaction
				SPFRequestContext.Instance.Transaction.Begin()

				lobjDesignObjects.BeginUpdate()

				'Set the Picture Files
				mstrTargetPictureFiles = New List(Of String)
				mstrFilesToDelete = New List(Of String)
				' The n-th file name fills slot n: MMSProductPictureFile, then
				' MMSProductPictureFile2, 3 and 4.
				If mstrPictureFiles.Count > 0 Then
					'Set the image on set #1
					Dim lstrPictureFilePath As String = Path.Combine(lstrTempPath, mstrPictureFiles(0))
					SetPictureFile(lobjDesignObjects, "MMSProductPictureFile", lstrPictureFilePath, lstrProductsPath)
				End If

				If mstrPictureFiles.Count > 1 Then
					'Set the image on set #2
					Dim lstrPictureFilePath As String = Path.Combine(lstrTempPath, mstrPictureFiles(1))
					SetPictureFile(lobjDesignObjects, "MMSProductPictureFile2", lstrPictureFilePath, lstrProductsPath)
				End If

				If mstrPictureFiles.Count > 2 Then
					'Set the image on set #3
					Dim lstrPictureFilePath As String = Path.Combine(lstrTempPath, mstrPictureFiles(2))
					SetPictureFile(lobjDesignObjects, "MMSProductPictureFile3", lstrPictureFilePath, lstrProductsPath)
				End If

				If mstrPictureFiles.Count > 3 Then
					'Set the image on set #4
					Dim lstrPictureFilePath As String = Path.Combine(lstrTempPath, mstrPictureFiles(3))
					SetPictureFile(lobjDesignObjects, "MMSProductPictureFile4", lstrPictureFilePath, lstrProductsPath)
				End If

				' Only slots beyond the file count are cleared. For example, two files clear slots
				' 3 and 4 and keep slots 1 and 2, which were just replaced.
				If mstrRemoveExistings.ToUpper = "TRUE" Then
					'If file count is less reset propertydef value
					If mstrPictureFiles.Count < 4 Then
						ClearPictureFile(lobjDesignObjects, "MMSProductPictureFile4", lstrProductsPath)
					End If

					If mstrPictureFiles.Count < 3 Then
						ClearPictureFile(lobjDesignObjects, "MMSProductPictureFile3", lstrProductsPath)
					End If

					If mstrPictureFiles.Count < 2 Then
						ClearPictureFile(lobjDesignObjects, "MMSProductPictureFile2", lstrProductsPath)
					End If

					If mstrPictureFiles.Count < 1 Then
						ClearPictureFile(lobjDesignObjects, "MMSProductPictureFile", lstrProductsPath)
					End If
				End If

				lobjDesignObjects.FinishUpdate()

				SPFRequestContext.Instance.Transaction.Commit()

				'Remove the files of the cleared slots now that the change is committed
				For Each lstrFileToDelete As String In mstrFilesToDelete
					If File.Exists(lstrFileToDelete) Then
						File.Delete(lstrFileToDelete)
					End If
				Next

			Catch lobjEx As Exception
				'Rollback Transaction
				If SPFRequestContext.Instance.Transaction.InTransaction Then
					SPFRequestContext.Instance.Transaction.Rollback()
				End If
				' Every failure, including the type and file checks, is rethrown as SPFException
				' 1329 with the original as the inner exception.
				Throw New SPFException(1329L, "There was an error updating the database", lobjEx)
			End Try
		End Sub

		Protected Overrides Sub OnSerialize()
			Dim lxmlDataNode As XmlNode
			'Create a reply node, since the response element always contains at least 1 reply
			lxmlDataNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

			' Still Nothing when the handler failed before any picture was set, so no PictureFile
			' elements are written.
			If mstrTargetPictureFiles IsNot Nothing Then
				For Each lstrTargetPictureFile As String In mstrTargetPictureFiles
					Dim lxmlNode As XmlNode = lxmlDataNode.AppendChild(SPFRequestContext.Instance.Response.CreateElement("PictureFile"))
					lxmlNode.InnerText = lstrTargetPictureFile
				Next
			End If
		End Sub

		Private Shared Function IsInsideFolder(pstrBaseFolder As String, pstrPath As String) As Boolean
			' The trailing separator stops a sibling folder sharing the prefix, for example
			' "<session>abc", from counting as inside.
			Dim lstrBase As String = Path.GetFullPath(pstrBaseFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
			Return Path.GetFullPath(pstrPath).StartsWith(lstrBase, StringComparison.OrdinalIgnoreCase)
		End Function

		''' <summary>
		''' Empties the slot's property and marks the file it names for deletion after commit. Does nothing when the
		''' property is absent or already empty.
		''' </summary>
		Private Sub ClearPictureFile(pobjSPFObject As Schema.[Interface].Generated.IObject, pstrPropertyDef As String, pstrProductsPath As String)
			If pobjSPFObject.Interfaces("IMMSExternalProduct").Properties.Contains(pstrPropertyDef) Then
				Dim lstrTargetPath As String = pobjSPFObject.Interfaces("IMMSExternalProduct").Properties(pstrPropertyDef).ToDisplayValue

				If Not String.IsNullOrEmpty(lstrTargetPath) Then
					pobjSPFObject.Interfaces("IMMSExternalProduct").Properties(pstrPropertyDef).SetValue("")

					'Replace the / with \ for consistency
					lstrTargetPath = lstrTargetPath.Replace("/", "\")

					'Build the complete path
					Dim lstrPictureFilePath As String = Path.Combine(pstrProductsPath, lstrTargetPath)

					'Remove the existing file once the transaction commits
					mstrFilesToDelete.Add(lstrPictureFilePath)
				End If
			End If
		End Sub

		Private Function SetPictureFile(pobjSPFObject As Schema.[Interface].Generated.IObject, pstrPropertyDef As String, pstrUploadedFile As String, pstrProductsPath As String) As String
			'Get the current name of the picture file
			Dim lstrCurrentFilePath As String = String.Empty
			If pobjSPFObject.Interfaces("IMMSExternalProduct").Properties.Contains(pstrPropertyDef) Then
				lstrCurrentFilePath = pobjSPFObject.Interfaces("IMMSExternalProduct").Properties(pstrPropertyDef).ToDisplayValue
			End If

			' An existing path is reused, so the file is overwritten in place and the property
			' keeps its value. Only an empty slot gets a new GUID name that keeps the upload's
			' extension, such as "<guid>.png" or "<subfolder>/<guid>.png".
			If String.IsNullOrEmpty(lstrCurrentFilePath) Then
				'Create a new file
				lstrCurrentFilePath = Guid.NewGuid.ToString & Path.GetExtension(pstrUploadedFile)
				Dim lstrPicturesSubFolder As String = MMSCommonUtilities.DetermineSubFolder(pstrProductsPath, "D4", 300)
				' With no subfolder returned, the file goes directly into Products.
				If Not String.IsNullOrEmpty(lstrPicturesSubFolder) Then
					lstrCurrentFilePath = lstrPicturesSubFolder & "/" & lstrCurrentFilePath
				End If
				pobjSPFObject.Interfaces("IMMSExternalProduct").Properties(pstrPropertyDef).SetValue(lstrCurrentFilePath)
			End If

			'Replace the / with \ for consistency
			Dim lstrLocalFilePath As String = lstrCurrentFilePath.Replace("/", "\")

			'Build the complete path
			Dim lstrPictureFilePath As String = Path.Combine(pstrProductsPath, lstrLocalFilePath)

			'Remove the existing file
			If File.Exists(lstrPictureFilePath) Then
				' File.Copy here does not overwrite, so an existing target must be removed first.
				File.Delete(lstrPictureFilePath)
			End If

			'Copy the new file to the correct location
			File.Copy(pstrUploadedFile, lstrPictureFilePath)

			'Delete the original file
			File.Delete(pstrUploadedFile)

			' Reported back in the "/" form stored on the property, not the local path.
			mstrTargetPictureFiles.Add(lstrCurrentFilePath)
			Return lstrCurrentFilePath
		End Function

	End Class

End Namespace
