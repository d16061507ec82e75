' Stand-in for the engineering-data server: the ISPFBusinessFile layer of a file, with the member the
' project sets (the CAD file 003 converts is made a view file, TCIntFileUtilities.SaveCADFile).
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Namespace SPF.Server.Schema.Interface.Default

    ''' <summary>The ISPFBusinessFile layer of a file: whether it is a file to view.</summary>
    Public Class ISPFBusinessFileDefault
        Inherits InterfaceBase
        Implements ISPFBusinessFile

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFBusinessFile", pblnInstantiateRequiredItems)
        End Sub

        Public Property SPFViewInd As Boolean Implements ISPFBusinessFile.SPFViewInd
            Get
                Dim lobjProperty As IProperty = Properties.Item("SPFViewInd", False)
                Return lobjProperty IsNot Nothing AndAlso CBool(If(lobjProperty.Value, False))
            End Get
            Set(value As Boolean)
                Properties.Item("SPFViewInd").SetValue(value)
            End Set
        End Property
    End Class

End Namespace
