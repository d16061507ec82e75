' Stand-in for the engineering-data server: the server's layers for the schema's own items (class,
' interface, rel, graph and edge defs, which are objects of the store too), for configuration
' items and for vaults. The core schema file names them.
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Namespace SPF.Server.Schema.Interface.Default

    ''' <summary>The IClassDef layer of a class def: it makes and creates objects of the class.</summary>
    Public Class IClassDefDefault
        Inherits InterfaceBase
        Implements IClassDef

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("IClassDef", pblnInstantiateRequiredItems)
        End Sub

        ''' <summary>A new object of the class, in the current request's create configuration; FinishCreate creates it.</summary>
        Public Function BeginCreate() As IObject Implements IClassDef.BeginCreate
            Return IObjectDefault.NewInstance(UID, String.Empty, String.Empty, String.Empty, String.Empty, SPFRequestContext.Instance.CreateConfiguration()).Head
        End Function

        ''' <summary>Creates the object begun: its create events run through its layers and it is written to the store.</summary>
        Public Sub FinishCreate(ByVal pobjObject As IObject) Implements IClassDef.FinishCreate
            IObjectDefault.CoreOf(pobjObject).FinishCreate()
        End Sub

        ''' <summary>The domain the class's objects are made in (its schema's default domain).</summary>
        Public Function GetClassDomains() As IObjectDictionary Implements IClassDef.GetClassDomains
            Dim lcolDomains As New ObjectDictionary()
            Dim lobjDomain As IProperty = Properties.Item("ClassDefDomain", False)
            If lobjDomain IsNot Nothing Then lcolDomains.Add(SPFApplicationContext.Instance.Domains(lobjDomain.ToDisplayValue()))
            Return lcolDomains
        End Function
    End Class

    ''' <summary>The IInterfaceDef layer of an interface def.</summary>
    Public Class IInterfaceDefDefault
        Inherits InterfaceBase
        Implements IInterfaceDef

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("IInterfaceDef", pblnInstantiateRequiredItems)
        End Sub

        ''' <summary>The scheduler that runs tasks of this interface (SPFInterfaceDefScheduler); Nothing when none is named.</summary>
        Public Function GetHandledByScheduler() As ISPFScheduler Implements IInterfaceDef.GetHandledByScheduler
            For Each lobjScheduler As IObject In GetEnd1Relationships().GetRels("SPFInterfaceDefScheduler").GetEnd2s()
                Return TryCast(lobjScheduler.ToInterface("ISPFScheduler"), ISPFScheduler)
            Next
            Return Nothing
        End Function

        ''' <summary>The interface defs that imply this one.</summary>
        Public Function GetImpliedByInterfaceDefs() As IObjectDictionary Implements IInterfaceDef.GetImpliedByInterfaceDefs
            Return GetEnd2Relationships().GetRels("Implies").GetEnd1s()
        End Function
    End Class

    ''' <summary>The IRelDef layer of a rel def.</summary>
    Public Class IRelDefDefault
        Inherits InterfaceBase
        Implements IRelDef

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("IRelDef", pblnInstantiateRequiredItems)
        End Sub
    End Class

    ''' <summary>The IDirectedGraphDef layer of a graph def.</summary>
    Public Class IDirectedGraphDefDefault
        Inherits InterfaceBase
        Implements IDirectedGraphDef

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("IDirectedGraphDef", pblnInstantiateRequiredItems)
        End Sub
    End Class

    ''' <summary>The IEdgeDef layer of an edge def: a path of rel defs from an interface.</summary>
    Public Class IEdgeDefDefault
        Inherits InterfaceBase
        Implements IEdgeDef

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("IEdgeDef", pblnInstantiateRequiredItems)
        End Sub

        Public Property StartInterfaceName As String Implements IEdgeDef.StartInterfaceName
            Get
                Dim lobjProperty As IProperty = Properties.Item("StartInterfaceName", False)
                Return If(lobjProperty Is Nothing, Nothing, lobjProperty.ToDisplayValue())
            End Get
            Set(value As String)
                Properties.Item("StartInterfaceName").SetValue(value)
            End Set
        End Property

        ''' <summary>The edge defs given a path in this process, by UID: relationships are asked for by an edge def's UID (GetRels).</summary>
        Private Shared ReadOnly mcolEdgeDefs As New System.Collections.Concurrent.ConcurrentDictionary(Of String, IEdgeDefDefault)(StringComparer.Ordinal)

        ''' <summary>The rel defs walked, each after + or # (End 1 to End 2) or - (End 2 to End 1).</summary>
        Public Property PathDefn As String Implements IEdgeDef.PathDefn
            Get
                Dim lobjProperty As IProperty = Properties.Item("PathDefn", False)
                Return If(lobjProperty Is Nothing, Nothing, lobjProperty.ToDisplayValue())
            End Get
            Set(value As String)
                Properties.Item("PathDefn").SetValue(value)
                mcolEdgeDefs(UID) = Me
            End Set
        End Property

        ''' <summary>The edge def of the UID, when one was given a path.</summary>
        Friend Shared Function Find(ByVal pstrUID As String) As IEdgeDefDefault
            Dim lobjEdgeDef As IEdgeDefDefault = Nothing
            If pstrUID IsNot Nothing Then mcolEdgeDefs.TryGetValue(pstrUID, lobjEdgeDef)
            Return lobjEdgeDef
        End Function

        ''' <summary>
        ''' The relationships of the set (those of which its objects are End 1) along this edge: those of the
        ''' path's rel def whose End 2 meets the comparisons. Only a path of one step from End 1 to End 2 is walked.
        ''' </summary>
        Friend Function RelsAlong(ByVal pcolRels As IRelDictionary) As IRelDictionary
            Dim lobjStep As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(If(PathDefn, String.Empty), "^[+#]([^+#-]+)$")
            If Not lobjStep.Success Then Throw New NotImplementedException("IEdgeDef: path " & PathDefn & " (a path of more steps, or from End 2, is walked by no caller)")
            Dim lcolRels As New RelDictionary()
            For Each lobjRel As IRel In pcolRels
                If String.Equals(lobjRel.DefUID, lobjStep.Groups(1).Value, StringComparison.Ordinal) AndAlso Meets(lobjRel.GetEnd2()) Then lcolRels.Add(lobjRel)
            Next
            Return lcolRels
        End Function

        ''' <summary>Whether the object meets every comparison (Interface~Property~Operator~Value); text compares without case, as the store does.</summary>
        Private Function Meets(ByVal pobjObject As IObject) As Boolean
            Dim larrParts As String() = If(PropComparisons, String.Empty).Split("~"c)
            For lintIndex As Integer = 0 To larrParts.Length - 4 Step 4
                Dim lobjLayer As IInterface = If(pobjObject Is Nothing, Nothing, pobjObject.Interfaces(larrParts(lintIndex)))
                Dim lobjProperty As IProperty = If(lobjLayer Is Nothing, Nothing, lobjLayer.Properties.Item(larrParts(lintIndex + 1), False))
                If lobjProperty Is Nothing Then Return False
                Dim lintOrder As Integer = String.Compare(lobjProperty.ToDisplayValue(), larrParts(lintIndex + 3), StringComparison.OrdinalIgnoreCase)
                Dim lblnMet As Boolean
                Select Case larrParts(lintIndex + 2).Trim()
                    Case "=" : lblnMet = lintOrder = 0
                    Case "!=", "<>" : lblnMet = lintOrder <> 0
                    Case "<" : lblnMet = lintOrder < 0
                    Case "<=" : lblnMet = lintOrder <= 0
                    Case ">" : lblnMet = lintOrder > 0
                    Case ">=" : lblnMet = lintOrder >= 0
                    Case Else : Throw New NotImplementedException("IEdgeDef: operator " & larrParts(lintIndex + 2))
                End Select
                If Not lblnMet Then Return False
            Next
            Return True
        End Function

        ''' <summary>Conditions on the objects reached: Interface~Property~Operator~Value, joined by ~.</summary>
        Public Property PropComparisons As String Implements IEdgeDef.PropComparisons
            Get
                Dim lobjProperty As IProperty = Properties.Item("PropComparisons", False)
                Return If(lobjProperty Is Nothing, Nothing, lobjProperty.ToDisplayValue())
            End Get
            Set(value As String)
                Properties.Item("PropComparisons").SetValue(value)
            End Set
        End Property
    End Class

    ''' <summary>The ISPFConfigurationItem layer of a configuration item (a plant, the top configuration).</summary>
    Public Class ISPFConfigurationItemDefault
        Inherits InterfaceBase
        Implements ISPFConfigurationItem

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFConfigurationItem", pblnInstantiateRequiredItems)
        End Sub

        ''' <summary>The configuration item as a scheduler task's context names it (its UID).</summary>
        Public Function GetSchedulerString() As String Implements ISPFConfigurationItem.GetSchedulerString
            Return UID
        End Function
    End Class

    ''' <summary>The ISPFVault layer of a vault: the folder holding its files, and its host (SPFVaults).</summary>
    Public Class ISPFVaultDefault
        Inherits InterfaceBase
        Implements ISPFVault

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFVault", pblnInstantiateRequiredItems)
        End Sub

        Public ReadOnly Property SPFLocalPath As String Implements ISPFVault.SPFLocalPath
            Get
                Dim lobjProperty As IProperty = Properties.Item("SPFLocalPath", False)
                Return SPF.Server.Components.FileService.SPFVaults.FolderOf(Me, If(lobjProperty Is Nothing, Nothing, lobjProperty.ToDisplayValue()))
            End Get
        End Property

        Public Function GetHost() As ISPFHost Implements ISPFVault.GetHost
            Return SPF.Server.Components.FileService.SPFVaults.GetHost()
        End Function
    End Class

End Namespace
