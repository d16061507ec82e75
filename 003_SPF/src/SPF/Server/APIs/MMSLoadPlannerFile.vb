Imports System
Imports Microsoft.VisualBasic
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Context
Imports SPF.Server.Utilities
Imports SPF.Server.Components.Core.BusinessLogicLayer
Imports SPF.Server.Schema.Interface.Generated
Imports System.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Metadata
Imports SPF.Server.Serializers

Namespace SPF.Server.APIs
	''' <summary>
	''' Loads planner file consisting of routine and inspection plans to the database
	''' Updated MMS relationships between revisionDocument and  objects representing routine and inspection plans.
	''' The file already exists in the file upload directory, file service handles them 
	''' </summary>
	Public Class MMSLoadPlannerFile
		Inherits ServerAPI

		Private mstrProductID As String = ""
		Private mstrProductRevision As String = ""
		Private mbSuccessfulStatus As Boolean = True '  Used to track if all files in loading were successful
		Private mstrStatus As String = "Successful"

		Protected Overrides Sub OnDeSerialize()
			Dim objXMLRequestHelper As New XMLRequestHelper
			mstrProductID = objXMLRequestHelper.XMLSelectSingleNodeValue("ProductID")
			If String.IsNullOrWhiteSpace(mstrProductID) Then
				Throw New Exception("Product ID is not provided in the server request for MMSLoadPlannerFile")
			End If

			mstrProductRevision = objXMLRequestHelper.XMLSelectSingleNodeValue("ProductRevision")
			If String.IsNullOrWhiteSpace(mstrProductRevision) Then
				Throw New Exception("ProductRevision is not provided in the server request for MMSLoadPlannerFile")
			End If

		End Sub

		Protected Overrides Sub OnHandlerBody()
			Try
				Dim objRevDoc As IObject = TCIntCommonUtilities.GetAssemblyByProductIDAndRevision(mstrProductID, mstrProductRevision)
				If Not (objRevDoc Is Nothing) Then

					' For each inspection plan related to the revision document, get file name
					' each inspection is file the file system, file service.
					' Parse the inspection plan and update the database
					Dim objInspectionPlans As Schema.Collections.IObjectDictionary = objRevDoc.GetEnd1Relationships().GetRels("MMSProductRevisionInspectionPlan").GetEnd2s()
					Dim objEnumerator As Schema.Collections.IObjectEnumerator = objInspectionPlans.GetEnumerator()
					' Plans load one at a time, and the first exception stops the loop before the
					' remaining plans.
					While objEnumerator.MoveNext()
						' A new parser for each plan keeps state from carrying over between files.
						Dim objParser As New MMSInspectionPlanUtilities()
						objParser.LoadInspectionPlanFile(objEnumerator.Value)
					End While
					objEnumerator = Nothing

				Else
					Throw New Exception("Failed to find product revision, Product ID = " & _
										mstrProductID & " Product Revision = " & _
										mstrProductRevision)
				End If

			Catch ex As Exception
				' On failure the status text becomes the error message. Otherwise it stays
				' "Successful".
				mstrStatus = ex.Message

				' Throw the exception to be caught by the Generic Service Request Handler
				Throw New SPFException(1329, "There was an error updating the database", ex)
			End Try
		End Sub

		Protected Overrides Sub OnSerialize()
			MyBase.DisableSerializationOfModifiedItems = True

			Dim fnodSimpleReply As Xml.XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
			fnodSimpleReply.InnerText = mstrStatus
		End Sub
	End Class
End Namespace
