' Answers with a single Reply element holding a ViewURL, built from the FileServiceDirectory
' application setting. There is no input to read and nothing happens in the handler body, so all
' the output is produced during serialization.
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Schema.Model
Imports SPF.Server.Context
Imports SPF.Diagnostics
Imports System.Xml
Imports SPF.Server.Components.Core.Serialization
Imports System.Configuration

Namespace APIs
	Public Class MMSGetMMSViewURL
		Inherits ServerAPI

		Private Const FILESERVICEDIRECTORY As String = "FileServiceDirectory"

		Protected Overrides Sub OnDeSerialize()
			'do nothing
		End Sub

		Protected Overrides Sub OnHandlerBody()
			'Do nothing
		End Sub

		Protected Overrides Sub OnSerialize()
			Dim lxmlDataNode As XmlNode
			'Create a reply node, since the response element always contains at least 1 reply
			lxmlDataNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
			Dim lxmlViewURLNode As XmlNode = lxmlDataNode.AppendChild(SPFRequestContext.Instance.Response.CreateElement("ViewURL"))
			Dim lstrMMSViewDirSubFolder As String = ""
			If ConfigurationManager.AppSettings(FILESERVICEDIRECTORY) IsNot Nothing Then
				lstrMMSViewDirSubFolder = ConfigurationManager.AppSettings(FILESERVICEDIRECTORY)
			End If
			' With the setting "Files" the text becomes /MMSViewDir/Files/; with no setting it
			' becomes /MMSViewDir//, with an empty segment between the slashes.
			lxmlViewURLNode.InnerText = "/MMSViewDir/" & lstrMMSViewDirSubFolder & "/"

		End Sub
	End Class
End Namespace
