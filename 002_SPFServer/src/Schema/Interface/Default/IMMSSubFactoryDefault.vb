' Declares only a constructor that forwards the required-items flag, leaving all sub-factory
' behaviour to the generated base class.
Namespace Schema.Interface.Default
    Public Class IMMSSubFactoryDefault
        Inherits Generated.IMMSSubFactoryBase

#Region "Constructors"

        Public Sub New(pblnInstantiateRequiredItems As Boolean)

            MyBase.New(pblnInstantiateRequiredItems)

        End Sub

#End Region

    End Class
End Namespace
