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

    Public Class MMSImportSchemas

#Region "  Methods  "

        Inherits ServerAPI

        Protected Overrides Sub OnDeSerialize()

        End Sub

        Protected Overrides Sub OnHandlerBody()

            ' The user name is lowered before the comparison, so any casing of "superuser" passes
            ' and every other user gets an exception.
            If SPFRequestContext.Instance.UserName.ToLower() <> "superuser" Then
                Throw New Exception("Schema update is only available to superuser.")
            End If

            ' All schema checking and updating takes place in MMSSchemaUtilities. Neither the
            ' request nor the reply carries any data.
            MMSSchemaUtilities.CheckAndUpdateSchema()

        End Sub

        Protected Overrides Sub OnSerialize()

        End Sub

#End Region ' Methods

    End Class

End Namespace
