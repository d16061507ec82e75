' Stand-in for the engineering-data server: the base of a server module (a plug-in assembly's entry).
Namespace SPF.Server.Modules.Model

    Public MustInherit Class ModuleBase
    End Class

End Namespace
