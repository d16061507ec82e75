Imports SPF.Server.Components
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities
Imports System.Xml.XPath
Imports SPF.Server.Schema.Model

Namespace APIs
	''' <summary>
	''' Defines a server API whose deserialize, handler and serialize steps all have empty bodies,
	''' so a request to it reads nothing, changes nothing and returns nothing.
	''' </summary>
	Public Class MMSPulseGetData
		Inherits ServerAPI


#Region "Variables"

#End Region

#Region "Override Methods"
		Protected Overrides Sub OnDeSerialize()
		End Sub

		Protected Overrides Sub OnHandlerBody()
		End Sub

		Protected Overrides Sub OnSerialize()
		End Sub

#End Region

	End Class
End Namespace
