' Extends the generated IMMSAssemblyBase with no behaviour of its own; the constructor just passes
' the required-items flag to the base.
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Interface

Namespace SPF.Server.Schema.Interface.Default

    Public Class IMMSAssemblyDefault
        Inherits SPF.Server.Schema.Interface.Generated.IMMSAssemblyBase

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub

    End Class


End Namespace
