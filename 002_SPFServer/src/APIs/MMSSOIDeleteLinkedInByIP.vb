' Forces a machine offline when an MMSLinkedIn record exists for the client IP given in the
' request. The IP is required during deserialization. The handler first checks for a matching
' record, then looks up the machine by IP and passes it to the machine status utility with a
' forced-logout expiration. The reply is an empty Reply node, with serialization of modified items
' turned off.
Imports SPF.Server.Components.Core.APIs
Imports SPF.Diagnostics
Imports System.Xml
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Context
Imports SPF.Server.Utilities


Namespace APIs

	Public Class MMSSOIDeleteLinkedInByIP
		Inherits ServerAPI

		Private mstrMMSLinkedInClientIP As String = ""

		Protected Overrides Sub OnDeSerialize()
			Dim lobjXMLHelper As New XMLRequestHelper
			mstrMMSLinkedInClientIP = lobjXMLHelper.XMLSelectSingleNodeValue("MMSLinkedInClientIP")
			If mstrMMSLinkedInClientIP = "" Then
				Throw New Exception("Client IP is not provided in the request")
			End If
		End Sub

		Protected Overrides Sub OnHandlerBody()
			Try
				SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSLinkedIn")
				SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLinkedIn", "MMSLinkedInClientIP", mstrMMSLinkedInClientIP)

				Dim lobjDictionary As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
				' Nothing happens when no record matches. When a record exists but no machine is
				' found for the IP, nothing happens either.
				If lobjDictionary.Count > 0 Then
					Dim lobjMachine As Schema.[Interface].Generated.IObject = MMSCommonUtilities.GetMachineByIP(mstrMMSLinkedInClientIP)
					If lobjMachine IsNot Nothing Then
						Dim lobjMachineStatusUtility As New MMSMachineStatusUtilities
						lobjMachineStatusUtility.OnMachineOffline(lobjMachine, ExpirationType.ForcedLogout)
					End If
				End If
			Catch ex As Exception
				Tracing.[Error](TracingTypes.Server, ex)
				Throw ex
			End Try
		End Sub

		Protected Overrides Sub OnSerialize()
			'Ignore the object serialization
			MyBase.DisableSerializationOfModifiedItems = True
			Dim lxmlReply As XmlNode
			'Create a reply node, since the response element always contains at least 1 reply
			lxmlReply = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

		End Sub
	End Class

End Namespace
