' Stand-in for the engineering-data server: the layers of a load's instructions (IInstruction, IRefObject)
' with the members the project calls; the server's loader runs each instruction it loads (Execute).
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Namespace SPF.Server.Schema.Interface.Default

    ''' <summary>The IInstruction layer: the end of an instruction's Execute chain.</summary>
    Public Class IInstructionDefault
        Inherits InterfaceBase
        Implements IInstruction

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("IInstruction", pblnInstantiateRequiredItems)
        End Sub

        Public Property TransformRequired As Boolean Implements IInstruction.TransformRequired
            Get
                Dim lobjProperty As IProperty = Properties.Item("TransformRequired", False)
                Return lobjProperty IsNot Nothing AndAlso CBool(If(lobjProperty.Value, False))
            End Get
            Set(value As Boolean)
                Properties.Item("TransformRequired").SetValue(value)
            End Set
        End Property

        Public Overridable Sub Execute() Implements IInstruction.Execute
            ' The end of the chain: the server's layer adds nothing to the instruction's work.
        End Sub
    End Class

    ''' <summary>The IRefObject layer: the object an instruction names by class, UID and name.</summary>
    Public Class IRefObjectDefault
        Inherits InterfaceBase
        Implements IRefObject

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("IRefObject", pblnInstantiateRequiredItems)
        End Sub

        Public Property RefClass As String Implements IRefObject.RefClass
            Get
                Return GetText("RefClass")
            End Get
            Set(value As String)
                Properties.Item("RefClass").Value = value
            End Set
        End Property

        Public Property RefUID As String Implements IRefObject.RefUID
            Get
                Return GetText("RefUID")
            End Get
            Set(value As String)
                Properties.Item("RefUID").Value = value
            End Set
        End Property

        Public Property RefName As String Implements IRefObject.RefName
            Get
                Return GetText("RefName")
            End Get
            Set(value As String)
                Properties.Item("RefName").Value = value
            End Set
        End Property

        Public Property ContainerName As String Implements IRefObject.ContainerName
            Get
                Return GetText("ContainerName")
            End Get
            Set(value As String)
                Properties.Item("ContainerName").Value = value
            End Set
        End Property

        Public Function GetClassForReferenceObject() As IClassDef Implements IRefObject.GetClassForReferenceObject
            If String.IsNullOrEmpty(RefClass) Then Return Nothing
            Return TryCast(SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.GetObject(SPF.Server.DataAccess.GetObjType.ClassDef, RefClass)?.ToInterface("IClassDef"), IClassDef)
        End Function

        Public Function GetReferenceObject() As IObject Implements IRefObject.GetReferenceObject
            Return SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.GetObject(SPF.Server.DataAccess.GetObjType.Instance, RefUID)
        End Function
    End Class

End Namespace
