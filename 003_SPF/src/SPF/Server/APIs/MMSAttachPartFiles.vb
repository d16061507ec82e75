Imports System
Imports Microsoft.VisualBasic
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.BusinessLogicLayer
Imports SPF.Server.Context
Imports SPF.Server.Schema.Model
Imports SPF.Server.Serializers
Imports SPF.Server.Utilities
Imports SPF.Server.Schema.Interface.Generated
Imports System.IO
Imports SPF.Server.Schema.Collections

Namespace SPF.Server.APIs
	''' <summary>
	''' Attaches uploaded inspection-plan and routine files to one product revision inside a single
	''' transaction. OnSerialize adds nothing to the response.
	''' </summary>
	Public Class MMSAttachPartFiles
		Inherits ServerAPI

		Private mstrProductID As String = ""
		Private mstrProductRevision As String = ""
		Private mnodListInspectionPlanFile As Xml.XmlNodeList
		Private mnodListRoutineFile As Xml.XmlNodeList

		''' <summary>
		''' Deserialize the request from client
		''' </summary>
		Protected Overrides Sub OnDeSerialize()
			Dim objXMLRequestHelper As New XMLRequestHelper
			mstrProductID = objXMLRequestHelper.XMLSelectSingleNodeValue("ProductID")
			If String.IsNullOrWhiteSpace(mstrProductID) Then
				Throw New Exception("Product ID is not provided in the server request for MMSAttachPartFiles")
			End If

			mstrProductRevision = objXMLRequestHelper.XMLSelectSingleNodeValue("ProductRevision")
			If String.IsNullOrWhiteSpace(mstrProductRevision) Then
				Throw New Exception("Product Revision is not provided in the server request for MMSAttachPartFiles")
			End If

			mnodListInspectionPlanFile = objXMLRequestHelper.XMLSelectNodes("InspectionPlanFile")
			mnodListRoutineFile = objXMLRequestHelper.XMLSelectNodes("RoutineFile")

		End Sub

		''' <summary>
		''' Processing the request from client
		''' </summary>
		Protected Overrides Sub OnHandlerBody()
			Try
				SPFRequestContext.Instance.Transaction.Begin()


				' The revision lookup runs inside the transaction, so a missing revision also ends
				' in rollback.
				Dim objRevDoc As IObject = TCIntCommonUtilities.GetAssemblyByProductIDAndRevision(mstrProductID, mstrProductRevision)

				' 1. Validate & Process Inspection Plan files
				If Not (objRevDoc Is Nothing) Then


					' All inspection-plan files are handled before any routine file, and a failure
					' on any file rolls back the whole request.
					For Each nodFile As Xml.XmlNode In mnodListInspectionPlanFile
						CreateInspectionPlanForPart(objRevDoc, nodFile.InnerText)
					Next

					For Each nodFile As Xml.XmlNode In mnodListRoutineFile
						CreateMeasurementRoutineForPart(objRevDoc, nodFile.InnerText)
					Next
				Else
					Throw New Exception("Failed to find product revision, Product ID = " & _
										mstrProductID & " Product Revision = " & _
										mstrProductRevision)
				End If

				SPFRequestContext.Instance.Transaction.Commit()

			Catch ex As Exception
				' Rollback is called only if a transaction is open, because Begin itself may be
				' what threw.
				If SPFRequestContext.Instance.Transaction.InTransaction Then
					SPFRequestContext.Instance.Transaction.Rollback()
				End If

				' Throw the exception to be caught by the Generic Service Request Handler
				Throw New SPFException(1329, "There was an error updating the database", ex)
			End Try
		End Sub

		''' <summary>
		''' Serialize the response for the client
		''' </summary>
		Protected Overrides Sub OnSerialize()
		End Sub

		''' <summary>
		''' For each inspection plan specified in the server request, creates inspection plan object 
		''' </summary>
		''' <param name="pobjRevDoc"></param>
		''' <param name="pstrFileName"></param>
		Private Sub CreateInspectionPlanForPart(pobjRevDoc As IObject, _
												pstrFileName As String)

			Dim fstrFullPathFileName As String = GetUploadedFile(pstrFileName)

			CreateItemOfRevisionWithFile(pobjRevDoc, "MMSInspectionPlan", "IMMSInspectionPlan", "MMSPlanProdRevUID", "MMSProductRevisionInspectionPlan", fstrFullPathFileName)
		End Sub

		''' <summary>
		''' Create the inspection plan on the assembly line
		''' </summary>
		''' <param name="pobjRevDoc"></param>
		''' <param name="pstrFileName"></param>
		Private Sub CreateMeasurementRoutineForPart(pobjRevDoc As IObject, _
													pstrFileName As String)
			Dim fstrFullPathFileName As String = GetUploadedFile(pstrFileName)

			CreateItemOfRevisionWithFile(pobjRevDoc, "MMSProgram", "IMMSProgram", "MMSProgramProdRevUID", "MMSProductRevisionPartProgram", fstrFullPathFileName)
		End Sub

		''' <summary>
		''' Creates an object of the class, named for the uploaded file, under the product revision (its
		''' revision UID property set and the rel def to the revision), and attaches the file to it
		''' </summary>
		Private Sub CreateItemOfRevisionWithFile(pobjRevDoc As IObject, pstrClassDefUID As String, pstrInterfaceDefUID As String, _
												 pstrRevUIDPropertyDefUID As String, pstrRelDefUID As String, pstrFullPathFileName As String)
			Dim objItem As IObject = GeneralUtilities.InstantiateObject(pstrClassDefUID, Path.GetFileNameWithoutExtension(pstrFullPathFileName), "", "", False)
			objItem.Interfaces(pstrInterfaceDefUID).Properties(pstrRevUIDPropertyDefUID).SetValue(pobjRevDoc.UID)
			objItem.GetClassDefinition.FinishCreate(objItem)
			Dim objRel As IObject = GeneralUtilities.InstantiateRelation(pstrRelDefUID, pobjRevDoc, objItem, False)
			objRel.GetClassDefinition.FinishCreate(objRel)
			MMSCommonUtilities.CreateNewFileAndAttach(objItem, "MMSFile", pstrFullPathFileName, Nothing, True)
		End Sub

		''' <summary>
		''' Returns full path file name for the uploaded file
		''' </summary>
		''' <param name="pstrFileName"></param>
		''' <returns></returns>
		Private Function GetUploadedFile(ByVal pstrFileName As String) As String
			' Uploaded files are looked up per session under %TEMP%\SPFFileService\<SessionID>.
			Dim fstrFolder As String = Path.Combine(Environment.GetEnvironmentVariable("TEMP"), "SPFFileService")
			fstrFolder = Path.Combine(fstrFolder, SPFRequestContext.Instance.SessionID)
			' The base is normalised and ends in exactly one separator, so a sibling folder whose
			' name only starts with the session ID fails the prefix test. For example, base
			' "...\abc\" rejects "...\abcd\x.txt".
			Dim fstrBaseFolder As String = Path.GetFullPath(fstrFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
			' GetFullPath resolves ".." segments, and Path.Combine returns a rooted file name
			' unchanged. Either result must still fall under the base folder to be accepted.
			Dim fstrFullPath As String = Path.GetFullPath(Path.Combine(fstrFolder, pstrFileName))
			' Case is ignored because Windows file paths are case-insensitive.
			If Not fstrFullPath.StartsWith(fstrBaseFolder, StringComparison.OrdinalIgnoreCase) Then
				Throw New Exception("Uploaded file name is not valid: " & pstrFileName)
			End If
			Return fstrFullPath
		End Function
	End Class
End Namespace
