' Stand-in for the engineering-data server: one interface layer of an object. An object is a chain
' of such layers, one per interface of its class def; the last layer is the IObjectDefault core that
' holds UID, name, properties and relationships. Calls enter at the first layer and each layer passes
' them on with MyNext.
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Default
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model.PropertyTypes

Namespace SPF.Server.Schema.Model

    ''' <summary>
    ''' A layer as handed out by Interfaces(...) and ToInterface(...).
    ''' </summary>
    Public Interface IInterface
        Inherits IObject
        ReadOnly Property InterfaceDefinitionUID As String
    End Interface

    Public MustInherit Class InterfaceBase
        Implements IInterface

        Private ReadOnly mstrInterfaceDefUID As String
        Private mcolChain As List(Of InterfaceBase)

        Protected Sub New(ByVal pstrInterfaceDefUID As String, ByVal pblnInstantiateRequiredItems As Boolean)
            mstrInterfaceDefUID = pstrInterfaceDefUID
            mcolChain = New List(Of InterfaceBase) From {Me}
        End Sub

        Public ReadOnly Property InterfaceDefinitionUID As String Implements IInterface.InterfaceDefinitionUID
            Get
                Return mstrInterfaceDefUID
            End Get
        End Property

#Region "Chain"

        ''' <summary>
        ''' Joins the layers into one object, in the order given; the last one must be the core.
        ''' Returns the first layer, through which the object is used.
        ''' </summary>
        Public Shared Function Link(ByVal pcolLayers As IEnumerable(Of InterfaceBase)) As IObject
            Dim lcolChain As New List(Of InterfaceBase)(pcolLayers)
            If lcolChain.Count = 0 OrElse Not TypeOf lcolChain(lcolChain.Count - 1) Is IObjectDefault Then
                Throw New ArgumentException("The last layer of an object must be its IObject core.")
            End If
            For Each lobjLayer As InterfaceBase In lcolChain
                lobjLayer.mcolChain = lcolChain
            Next
            Return lcolChain(0)
        End Function

        ''' <summary>The layers of this object, first to last.</summary>
        Friend ReadOnly Property Layers As IList(Of InterfaceBase)
            Get
                Return mcolChain.AsReadOnly()
            End Get
        End Property

        ''' <summary>The core layer holding identity, properties and relationships.</summary>
        Protected ReadOnly Property Core As IObjectDefault
            Get
                Return DirectCast(mcolChain(mcolChain.Count - 1), IObjectDefault)
            End Get
        End Property

        Friend ReadOnly Property CoreLayer As IObjectDefault
            Get
                Return Core
            End Get
        End Property

        ''' <summary>
        ''' The next layer after this one that implements the interface named (a .NET interface of
        ''' that name); Nothing past the core.
        ''' </summary>
        Protected Function MyNext(ByVal pstrInterfaceName As String) As IInterface
            Dim lintIndex As Integer = mcolChain.IndexOf(Me)
            For lintNext As Integer = lintIndex + 1 To mcolChain.Count - 1
                If HasInterface(mcolChain(lintNext), pstrInterfaceName) Then Return mcolChain(lintNext)
            Next
            Return Nothing
        End Function

        Private Shared Function HasInterface(ByVal pobjLayer As InterfaceBase, ByVal pstrInterfaceName As String) As Boolean
            For Each lobjType As Type In pobjLayer.GetType().GetInterfaces()
                If lobjType.Name = pstrInterfaceName Then Return True
            Next
            Return False
        End Function

#End Region

#Region "Identity and content (kept by the core)"

        Public Overridable Property UID As String Implements IObject.UID
            Get
                Return Core.UID
            End Get
            Set(value As String)
                Core.UID = value
            End Set
        End Property

        Public Overridable Property Name As String Implements IObject.Name
            Get
                Return Core.Name
            End Get
            Set(value As String)
                Core.Name = value
            End Set
        End Property

        Public Overridable Property Description As String Implements IObject.Description
            Get
                Return Core.Description
            End Get
            Set(value As String)
                Core.Description = value
            End Set
        End Property

        Public Overridable Property OBID As String Implements IObject.OBID
            Get
                Return Core.OBID
            End Get
            Set(value As String)
                Core.OBID = value
            End Set
        End Property

        Public Overridable ReadOnly Property ClassDefinitionUID As String Implements IObject.ClassDefinitionUID
            Get
                Return Core.ClassDefinitionUID
            End Get
        End Property

        Public Overridable Property DomainUID As String Implements IObject.DomainUID
            Get
                Return Core.DomainUID
            End Get
            Set(value As String)
                Core.DomainUID = value
            End Set
        End Property

        Public Overridable Property Config As String Implements IObject.Config
            Get
                Return Core.Config
            End Get
            Set(value As String)
                Core.Config = value
            End Set
        End Property

        Public Overridable Property CreationDate As DateTimeType Implements IObject.CreationDate
            Get
                Return Core.CreationDate
            End Get
            Set(value As DateTimeType)
                Core.CreationDate = value
            End Set
        End Property

        Public Overridable Property CreationUser As String Implements IObject.CreationUser
            Get
                Return Core.CreationUser
            End Get
            Set(value As String)
                Core.CreationUser = value
            End Set
        End Property

        Public Overridable Property LastUpdatedDate As DateTimeType Implements IObject.LastUpdatedDate
            Get
                Return Core.LastUpdatedDate
            End Get
            Set(value As DateTimeType)
                Core.LastUpdatedDate = value
            End Set
        End Property

        Public Overridable Property TerminationDate As String Implements IObject.TerminationDate
            Get
                Return Core.TerminationDate
            End Get
            Set(value As String)
                Core.TerminationDate = value
            End Set
        End Property

        ''' <summary>The value of the property as text; Nothing when the property or its value is missing.</summary>
        Protected Function GetText(ByVal pstrPropertyDefUID As String) As String
            Dim lobjProperty As IProperty = Properties.Item(pstrPropertyDefUID, False)
            If lobjProperty Is Nothing OrElse lobjProperty.Value Is Nothing Then Return Nothing
            Return lobjProperty.Value.ToString()
        End Function

        Public Overridable ReadOnly Property Properties As PropertyDictionary Implements IObject.Properties
            Get
                Return Core.Properties
            End Get
        End Property

        Public Overridable ReadOnly Property Interfaces As InterfaceDictionary Implements IObject.Interfaces
            Get
                Return Core.Interfaces
            End Get
        End Property

        Public Overridable Function ToInterface(ByVal pstrInterfaceDefUID As String) As IInterface Implements IObject.ToInterface
            Return Interfaces.Item(pstrInterfaceDefUID, False)
        End Function

        Public Overridable Function GetEnd1Relationships() As IRelDictionary Implements IObject.GetEnd1Relationships
            Return Core.GetEnd1Relationships()
        End Function

        Public Overridable Function GetEnd2Relationships() As IRelDictionary Implements IObject.GetEnd2Relationships
            Return Core.GetEnd2Relationships()
        End Function

        Public Overridable Function GetClassDefinition() As IClassDef Implements IObject.GetClassDefinition
            Return Core.GetClassDefinition()
        End Function

#End Region

#Region "Chain members: a layer that does not override one passes it on"

        Public Overridable Sub Commit() Implements IObject.Commit
            DirectCast(MyNext("IObject"), IObject).Commit()
        End Sub

        Public Overridable Function Validate() As Boolean Implements IObject.Validate
            Return DirectCast(MyNext("IObject"), IObject).Validate()
        End Function

        Public Overridable Sub OnValidate(ByVal e As ValidateEventArgs) Implements IObject.OnValidate
            DirectCast(MyNext("IObject"), IObject).OnValidate(e)
        End Sub

        Public Overridable Sub Delete() Implements IObject.Delete
            DirectCast(MyNext("IObject"), IObject).Delete()
        End Sub

        Public Overridable Sub OnDeleting(ByVal e As CancelEventArgs) Implements IObject.OnDeleting
            DirectCast(MyNext("IObject"), IObject).OnDeleting(e)
        End Sub

        Public Overridable Sub OnDeleted(ByVal e As SuppressibleEventArgs) Implements IObject.OnDeleted
            DirectCast(MyNext("IObject"), IObject).OnDeleted(e)
        End Sub

        Public Overridable Sub OnDelete(ByVal e As SuppressibleEventArgs) Implements IObject.OnDelete
            DirectCast(MyNext("IObject"), IObject).OnDelete(e)
        End Sub

        Public Overridable Sub Delete(ByVal pblnSuppressEvents As Boolean) Implements IObject.Delete
            DirectCast(MyNext("IObject"), IObject).Delete(pblnSuppressEvents)
        End Sub

        Public Overridable Sub Terminate() Implements IObject.Terminate
            DirectCast(MyNext("IObject"), IObject).Terminate()
        End Sub

        Public Overridable Sub OnTerminated(ByVal e As SuppressibleEventArgs) Implements IObject.OnTerminated
            DirectCast(MyNext("IObject"), IObject).OnTerminated(e)
        End Sub

        Public Overridable Sub OnTerminate(ByVal e As SuppressibleEventArgs) Implements IObject.OnTerminate
            DirectCast(MyNext("IObject"), IObject).OnTerminate(e)
        End Sub

        Public Overridable Sub OnTerminating(ByVal e As CancelEventArgs) Implements IObject.OnTerminating
            DirectCast(MyNext("IObject"), IObject).OnTerminating(e)
        End Sub

        Public Overridable Sub Terminate(ByVal pblnSuppressEvents As Boolean) Implements IObject.Terminate
            DirectCast(MyNext("IObject"), IObject).Terminate(pblnSuppressEvents)
        End Sub

        Public Overridable Sub DoDelete() Implements IObject.DoDelete
            DirectCast(MyNext("IObject"), IObject).DoDelete()
        End Sub

        Public Overridable Sub BeginUpdate() Implements IObject.BeginUpdate
            DirectCast(MyNext("IObject"), IObject).BeginUpdate()
        End Sub

        Public Overridable Sub OnUpdated(ByVal e As SuppressibleEventArgs) Implements IObject.OnUpdated
            DirectCast(MyNext("IObject"), IObject).OnUpdated(e)
        End Sub

        Public Overridable Sub OnUpdating(ByVal e As CancelEventArgs) Implements IObject.OnUpdating
            DirectCast(MyNext("IObject"), IObject).OnUpdating(e)
        End Sub

        Public Overridable Sub OnUpdatingValidation(ByVal e As CancelEventArgs) Implements IObject.OnUpdatingValidation
            DirectCast(MyNext("IObject"), IObject).OnUpdatingValidation(e)
        End Sub

        Public Overridable Sub OnUpdate(ByVal e As UpdateEventArgs) Implements IObject.OnUpdate
            DirectCast(MyNext("IObject"), IObject).OnUpdate(e)
        End Sub

        Public Overridable Sub OnCreated(ByVal e As SuppressibleEventArgs) Implements IObject.OnCreated
            DirectCast(MyNext("IObject"), IObject).OnCreated(e)
        End Sub

        Public Overridable Function GetMethodsForConfig(ByVal e As GetMethodsArgs) As IObjectDictionary Implements IObject.GetMethodsForConfig
            Return DirectCast(MyNext("IObject"), IObject).GetMethodsForConfig(e)
        End Function

        Public Overridable Sub OnGetMethodsForConfig(ByVal e As GetMethodsArgs) Implements IObject.OnGetMethodsForConfig
            DirectCast(MyNext("IObject"), IObject).OnGetMethodsForConfig(e)
        End Sub

        Public Overridable Sub RollBack() Implements IObject.RollBack
            DirectCast(MyNext("IObject"), IObject).RollBack()
        End Sub

        Public Overridable Function GetEdgeDefsForRealizedInterfacesForRole(ByVal pobjConfig As ISPFConfigurationItem) As IObjectDictionary Implements IObject.GetEdgeDefsForRealizedInterfacesForRole
            Return DirectCast(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfacesForRole(pobjConfig)
        End Function

        Public Overridable Function GetEdgeDefsForRealizedInterfaces() As IObjectDictionary Implements IObject.GetEdgeDefsForRealizedInterfaces
            Return DirectCast(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces()
        End Function

        Public Overridable Function GetEdgeDefsForRealizedInterfaces(ByVal pblnForRole As Boolean, ByVal pobjConfig As ISPFConfigurationItem) As IObjectDictionary Implements IObject.GetEdgeDefsForRealizedInterfaces
            Return DirectCast(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces(pblnForRole, pobjConfig)
        End Function

        Public Overridable Sub OnCreatingValidation(ByVal e As CancelEventArgs) Implements IObject.OnCreatingValidation
            DirectCast(MyNext("IObject"), IObject).OnCreatingValidation(e)
        End Sub

        Public Overridable Sub OnCreating(ByVal e As CancelEventArgs) Implements IObject.OnCreating
            DirectCast(MyNext("IObject"), IObject).OnCreating(e)
        End Sub

        Public Overridable Function Copy(ByVal pobjObjectGraph As IObjectDictionary) As IObject Implements IObject.Copy
            Return DirectCast(MyNext("IObject"), IObject).Copy(pobjObjectGraph)
        End Function

        Public Overridable Sub FinishUpdate() Implements IObject.FinishUpdate
            DirectCast(MyNext("IObject"), IObject).FinishUpdate()
        End Sub

        Public Overridable Function Copy() As IObject Implements IObject.Copy
            Return DirectCast(MyNext("IObject"), IObject).Copy()
        End Function

        Public Overridable Sub OnCopying(ByVal e As CancelEventArgs) Implements IObject.OnCopying
            DirectCast(MyNext("IObject"), IObject).OnCopying(e)
        End Sub

        Public Overridable Sub OnCopied(ByVal e As CopyEventArgs) Implements IObject.OnCopied
            DirectCast(MyNext("IObject"), IObject).OnCopied(e)
        End Sub

        Public Overridable Sub OnCopy(ByVal e As CopyEventArgs) Implements IObject.OnCopy
            DirectCast(MyNext("IObject"), IObject).OnCopy(e)
        End Sub

        Public Overridable Sub BeginUpdate(ByVal pblnValidateClaim As Boolean) Implements IObject.BeginUpdate
            DirectCast(MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim)
        End Sub

        Public Overridable Sub BeginUpdate(ByVal pblnValidateClaim As Boolean, ByVal pblnSuppressEvents As Boolean) Implements IObject.BeginUpdate
            DirectCast(MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim, pblnSuppressEvents)
        End Sub

        Public Overridable Function IsInterfaceToBeCopied(ByVal pstrInterfaceDefUID As String) As Boolean Implements IObject.IsInterfaceToBeCopied
            Return DirectCast(MyNext("IObject"), IObject).IsInterfaceToBeCopied(pstrInterfaceDefUID)
        End Function

        Public Overridable Sub OnCreate(ByVal e As CreateEventArgs) Implements IObject.OnCreate
            DirectCast(MyNext("IObject"), IObject).OnCreate(e)
        End Sub

        Public Overridable Function GetRels(ByVal pstrEdgeDefUID As String) As IRelDictionary Implements IObject.GetRels
            Return DirectCast(MyNext("IObject"), IObject).GetRels(pstrEdgeDefUID)
        End Function

        Public Overridable Function IsPropertyToBeCopied(ByVal pstrPropertyDefUID As String) As Boolean Implements IObject.IsPropertyToBeCopied
            Return DirectCast(MyNext("IObject"), IObject).IsPropertyToBeCopied(pstrPropertyDefUID)
        End Function

        Public Overridable Sub SetValueOnCopy(ByVal pobjNewProperty As IProperty, ByVal pobjProperty As IProperty) Implements IObject.SetValueOnCopy
            DirectCast(MyNext("IObject"), IObject).SetValueOnCopy(pobjNewProperty, pobjProperty)
        End Sub

        Public Overridable Sub SetUIDOnCopy(ByVal pobjNewObject As IObject, ByVal pobjObject As IObject) Implements IObject.SetUIDOnCopy
            DirectCast(MyNext("IObject"), IObject).SetUIDOnCopy(pobjNewObject, pobjObject)
        End Sub

        Public Overridable Function GetRelDefsForDragDrop(ByVal pobjSourceObject As IObject, ByVal pobjUserAccessGroups As IObjectDictionary, ByRef pobjGRDDArgs As GetRelDefsForDragDropArgs) As StructuredObjectCollection Implements IObject.GetRelDefsForDragDrop
            Return DirectCast(MyNext("IObject"), IObject).GetRelDefsForDragDrop(pobjSourceObject, pobjUserAccessGroups, pobjGRDDArgs)
        End Function

        Public Overridable Sub OnRelationshipRemoved(ByVal e As RelEventArgs) Implements IObject.OnRelationshipRemoved
            DirectCast(MyNext("IObject"), IObject).OnRelationshipRemoved(e)
        End Sub

        Public Overridable Sub OnRelationshipRemoving(ByVal e As RelEventArgs) Implements IObject.OnRelationshipRemoving
            DirectCast(MyNext("IObject"), IObject).OnRelationshipRemoving(e)
        End Sub

        Public Overridable Sub OnRelationshipAdded(ByVal e As RelEventArgs) Implements IObject.OnRelationshipAdded
            DirectCast(MyNext("IObject"), IObject).OnRelationshipAdded(e)
        End Sub

        Public Overridable Function GetMethodsForRHMConsideration(ByVal pobjValidRoles As IObjectDictionary, ByVal e As GetMethodsArgs) As IObjectDictionary Implements IObject.GetMethodsForRHMConsideration
            Return DirectCast(MyNext("IObject"), IObject).GetMethodsForRHMConsideration(pobjValidRoles, e)
        End Function

        Public Overridable Function IsDeletedObj() As Boolean Implements IObject.IsDeletedObj
            Return DirectCast(MyNext("IObject"), IObject).IsDeletedObj()
        End Function

        Public Overridable Function IsTerminated() As Boolean Implements IObject.IsTerminated
            Return DirectCast(MyNext("IObject"), IObject).IsTerminated()
        End Function

        Public Overridable Sub OnRelationshipAdd(ByVal e As RelEventArgs) Implements IObject.OnRelationshipAdd
            DirectCast(MyNext("IObject"), IObject).OnRelationshipAdd(e)
        End Sub

        Public Overridable Sub OnRelationshipAdding(ByVal e As RelEventArgs) Implements IObject.OnRelationshipAdding
            DirectCast(MyNext("IObject"), IObject).OnRelationshipAdding(e)
        End Sub

        Public Overridable Function GetEdgeCount(ByVal pstrDefUID As String) As Integer Implements IObject.GetEdgeCount
            Return DirectCast(MyNext("IObject"), IObject).GetEdgeCount(pstrDefUID)
        End Function

        Public Overridable Function Copy(ByVal pobjContainer As IContainer) As IObject Implements IObject.Copy
            Return DirectCast(MyNext("IObject"), IObject).Copy(pobjContainer)
        End Function

        Public Overridable Function Copy(ByVal pobjObjectGraph As IObjectDictionary, ByVal pobjContainer As IContainer, ByVal pblnSuppressEvents As Boolean) As IObject Implements IObject.Copy
            Return DirectCast(MyNext("IObject"), IObject).Copy(pobjObjectGraph, pobjContainer, pblnSuppressEvents)
        End Function

        Public Overridable Sub OnRelationshipUpdating(ByVal e As RelEventArgs) Implements IObject.OnRelationshipUpdating
            DirectCast(MyNext("IObject"), IObject).OnRelationshipUpdating(e)
        End Sub

        Public Overridable Function GetIconName() As String Implements IObject.GetIconName
            Return DirectCast(MyNext("IObject"), IObject).GetIconName()
        End Function

        Public Overridable Function OnGetIconNamePrefix() As String Implements IObject.OnGetIconNamePrefix
            Return DirectCast(MyNext("IObject"), IObject).OnGetIconNamePrefix()
        End Function

        Public Overridable Function OnGetIconNameSuffix() As String Implements IObject.OnGetIconNameSuffix
            Return DirectCast(MyNext("IObject"), IObject).OnGetIconNameSuffix()
        End Function

        Public Overridable Function ResolveConflicts(ByVal pobjChanges As CompareObjectsResult) As IObject Implements IObject.ResolveConflicts
            Return DirectCast(MyNext("IObject"), IObject).ResolveConflicts(pobjChanges)
        End Function

        Public Overridable Function GetConfig() As ISPFConfigurationItem Implements IObject.GetConfig
            Return DirectCast(MyNext("IObject"), IObject).GetConfig()
        End Function

        Public Overridable Function GetDomain() As ISPFDomain Implements IObject.GetDomain
            Return DirectCast(MyNext("IObject"), IObject).GetDomain()
        End Function

        Public Overridable Function GetEquivalentUIDinParentConfig() As String Implements IObject.GetEquivalentUIDinParentConfig
            Return DirectCast(MyNext("IObject"), IObject).GetEquivalentUIDinParentConfig()
        End Function

        Public Overridable Sub CompareObjectToParentConfig(ByVal pobjRefObj As IObject, ByVal pobjHighObj As IObject, ByRef phshprocessedObjects As System.Collections.Hashtable, ByRef pobjResult As CompareObjectsResult, ByVal pobjMode As SPF.Server.APIs.ConfigManagement.CompareObjsToHigherConfig.Mode) Implements IObject.CompareObjectToParentConfig
            DirectCast(MyNext("IObject"), IObject).CompareObjectToParentConfig(pobjRefObj, pobjHighObj, phshprocessedObjects, pobjResult, pobjMode)
        End Sub

        Public Overridable Function GetMostSpecializedViewDefs() As IObjectDictionary Implements IObject.GetMostSpecializedViewDefs
            Return DirectCast(MyNext("IObject"), IObject).GetMostSpecializedViewDefs()
        End Function

        Public Overridable Function GetIncludesObjects() As IObjectDictionary Implements IObject.GetIncludesObjects
            Return DirectCast(MyNext("IObject"), IObject).GetIncludesObjects()
        End Function

        Public Overridable Sub UniqueKeyValidation(ByRef e As CancelEventArgs) Implements IObject.UniqueKeyValidation
            DirectCast(MyNext("IObject"), IObject).UniqueKeyValidation(e)
        End Sub

        Public Overridable Function IsUniqueKeyUniqueInConfig() As Boolean Implements IObject.IsUniqueKeyUniqueInConfig
            Return DirectCast(MyNext("IObject"), IObject).IsUniqueKeyUniqueInConfig()
        End Function

        Public Overridable Function IsUniqueKeyUnique() As Boolean Implements IObject.IsUniqueKeyUnique
            Return DirectCast(MyNext("IObject"), IObject).IsUniqueKeyUnique()
        End Function

        Public Overridable Function IsUniqueChecksOnOBIDandUpdateState(ByVal parrOBIDs As System.Collections.ArrayList) As Boolean Implements IObject.IsUniqueChecksOnOBIDandUpdateState
            Return DirectCast(MyNext("IObject"), IObject).IsUniqueChecksOnOBIDandUpdateState(parrOBIDs)
        End Function

        Public Overridable Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As ValidateForClaimEventArgs) As Boolean Implements IObject.IsObjectBeingClaimedOrPreviouslyClaimed
            Return DirectCast(MyNext("IObject"), IObject).IsObjectBeingClaimedOrPreviouslyClaimed(e)
        End Function

        Public Overridable Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pstrRemovedInterfaceUIDs As IEnumerable(Of String), ByVal pstrRemovedPropertyUIDs As IEnumerable(Of String), ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject Implements IObject.ChangeClassDefinition
            Return DirectCast(MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pstrRemovedInterfaceUIDs, pstrRemovedPropertyUIDs, pcolRelUidsToExclude)
        End Function

        Public Overridable Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject Implements IObject.ChangeClassDefinition
            Return DirectCast(MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pcolRelUidsToExclude)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' The layer of an interface for which no class is named: it adds nothing and passes every call on.
    ''' </summary>
    Public Class PlainInterface
        Inherits InterfaceBase

        Public Sub New(ByVal pstrInterfaceDefUID As String)
            MyBase.New(pstrInterfaceDefUID, False)
        End Sub

    End Class

End Namespace
