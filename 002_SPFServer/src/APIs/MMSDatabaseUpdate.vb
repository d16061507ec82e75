Imports System.ServiceModel
Imports SPF.Server.Components.Core
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities
Imports SPF.Diagnostics

Namespace APIs

    Public Class MMSDatabaseUpdate

#Region "  Methods  "

        Inherits ServerAPI

        ''' <summary>
        ''' Name of the function to run, filled from the request's ExecuteFunction node in
        ''' OnDeSerialize; OnHandlerBody reads it, so deserialization has to happen first.
        ''' </summary>
        Private mstrExecuteFunction As String = String.Empty

        Protected Overrides Sub OnDeSerialize()

            Dim objXMLHelper As XMLRequestHelper = New XMLRequestHelper
            mstrExecuteFunction = objXMLHelper.XMLSelectSingleNodeValue("ExecuteFunction")

        End Sub

        Protected Overrides Sub OnHandlerBody()

            Dim objDBUpdate As New MMSDatabaseUpdateUtils
            ' The value is passed to MMSDatabaseUpdateUtils.Update exactly as received, because
            ' this class does no checking of its own.
            objDBUpdate.Update(mstrExecuteFunction)

        End Sub

        Protected Overrides Sub OnSerialize()

            ' No reply content is written here; the only step is setting the base
            ' DisableSerializationOfModifiedItems flag.
            MyBase.DisableSerializationOfModifiedItems = True

        End Sub

#End Region ' Methods

    End Class

End Namespace
