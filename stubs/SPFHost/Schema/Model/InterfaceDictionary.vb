' Stand-in for the engineering-data server: the interface layers of one object, by interface def.
Imports SPF.Server.Schema.Interface.Default

Namespace SPF.Server.Schema.Model

    Public Class InterfaceDictionary
        Implements IEnumerable(Of IInterface)

        Private ReadOnly mobjCore As IObjectDefault

        Public Sub New(ByVal pobjCore As IObjectDefault)
            mobjCore = pobjCore
        End Sub

        ''' <summary>The layer of the interface named, Nothing when the object lacks it; a new object (IObjectDefault.IsNew) takes the layer of an interface its class def realizes as optional, as its creator composes it.</summary>
        Default Public ReadOnly Property Item(ByVal pstrInterfaceDefUID As String) As IInterface
            Get
                Dim lobjLayer As IInterface = Item(pstrInterfaceDefUID, False)
                If lobjLayer IsNot Nothing OrElse Not mobjCore.IsNew OrElse Not SPF.Server.Schema.SchemaDefinitions.IsOptionalInterface(mobjCore.ClassDefinitionUID, pstrInterfaceDefUID) Then Return lobjLayer
                Return Item(pstrInterfaceDefUID, True)
            End Get
        End Property

        ''' <summary>The layer of the interface named; when the object lacks it, added if pblnInstantiate (of the class the schema names).</summary>
        Default Public ReadOnly Property Item(ByVal pstrInterfaceDefUID As String, ByVal pblnInstantiate As Boolean) As IInterface
            Get
                For Each lobjLayer As InterfaceBase In mobjCore.Layers
                    If lobjLayer.InterfaceDefinitionUID = pstrInterfaceDefUID Then Return lobjLayer
                Next
                If pblnInstantiate Then Return mobjCore.AddLayer(SPF.Server.Schema.SchemaDefinitions.NewLayer(pstrInterfaceDefUID))
                Return Nothing
            End Get
        End Property

        Public Function Contains(ByVal pstrInterfaceDefUID As String) As Boolean
            Return Item(pstrInterfaceDefUID, False) IsNot Nothing
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return mobjCore.Layers.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of IInterface) Implements IEnumerable(Of IInterface).GetEnumerator
            Return mobjCore.Layers.Cast(Of IInterface)().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace
