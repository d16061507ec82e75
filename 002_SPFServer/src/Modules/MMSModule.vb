' Declares a module class on Model.ModuleBase whose AddRequiredSchemaItems method body is empty.
Imports SPF.Server.Modules.Interfaces
Imports SPF.Common
Imports SPF.Server.Schema

Namespace Modules
    Public Class MMSModule
        Inherits Model.ModuleBase

#Region "Protected Methods"

        Protected Sub AddRequiredSchemaItems()

        End Sub

#End Region

    End Class

End Namespace
