' Module class derived from ModuleBase whose AddRequiredSchemaItems step adds nothing.
Namespace SPF.Server.Modules

    Public Class TCIntModule
        Inherits SPF.Server.Modules.Model.ModuleBase

#Region " Protected Methods "

        Protected Sub AddRequiredSchemaItems()

        End Sub

#End Region

    End Class

End Namespace
