' Stand-in for the engineering-data server: the IObject interface that every object and every
' interface layer of an object implements (see Schema/Model/InterfaceBase.vb).
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Model.PropertyTypes

Namespace SPF.Server.Schema.Interface.Generated

    ''' <summary>
    ''' An object of the store, seen through any of its interface layers.
    ''' </summary>
    Public Interface IObject

#Region "Identity and content (held by the core layer)"
        Property UID As String
        Property Name As String
        Property Description As String
        Property OBID As String
        ReadOnly Property ClassDefinitionUID As String
        Property DomainUID As String
        Property Config As String
        Property CreationDate As DateTimeType
        Property CreationUser As String
        Property LastUpdatedDate As DateTimeType
        Property TerminationDate As String
        ReadOnly Property Properties As PropertyDictionary
        ReadOnly Property Interfaces As InterfaceDictionary
        Function ToInterface(ByVal pstrInterfaceDefUID As String) As IInterface
        Function GetEnd1Relationships() As IRelDictionary
        Function GetEnd2Relationships() As IRelDictionary
        Function GetClassDefinition() As IClassDef
#End Region

#Region "Chain members (every layer overrides or forwards them)"
        Sub Commit()
        Function Validate() As Boolean
        Sub OnValidate(ByVal e As ValidateEventArgs)
        Sub Delete()
        Sub OnDeleting(ByVal e As CancelEventArgs)
        Sub OnDeleted(ByVal e As SuppressibleEventArgs)
        Sub OnDelete(ByVal e As SuppressibleEventArgs)
        Sub Delete(ByVal pblnSuppressEvents As Boolean)
        Sub Terminate()
        Sub OnTerminated(ByVal e As SuppressibleEventArgs)
        Sub OnTerminate(ByVal e As SuppressibleEventArgs)
        Sub OnTerminating(ByVal e As CancelEventArgs)
        Sub Terminate(ByVal pblnSuppressEvents As Boolean)
        Sub DoDelete()
        Sub BeginUpdate()
        Sub OnUpdated(ByVal e As SuppressibleEventArgs)
        Sub OnUpdating(ByVal e As CancelEventArgs)
        Sub OnUpdatingValidation(ByVal e As CancelEventArgs)
        Sub OnUpdate(ByVal e As UpdateEventArgs)
        Sub OnCreated(ByVal e As SuppressibleEventArgs)
        Function GetMethodsForConfig(ByVal e As GetMethodsArgs) As IObjectDictionary
        Sub OnGetMethodsForConfig(ByVal e As GetMethodsArgs)
        Sub RollBack()
        Function GetEdgeDefsForRealizedInterfacesForRole(ByVal pobjConfig As ISPFConfigurationItem) As IObjectDictionary
        Function GetEdgeDefsForRealizedInterfaces() As IObjectDictionary
        Function GetEdgeDefsForRealizedInterfaces(ByVal pblnForRole As Boolean, ByVal pobjConfig As ISPFConfigurationItem) As IObjectDictionary
        Sub OnCreatingValidation(ByVal e As CancelEventArgs)
        Sub OnCreating(ByVal e As CancelEventArgs)
        Function Copy(ByVal pobjObjectGraph As IObjectDictionary) As IObject
        Sub FinishUpdate()
        Function Copy() As IObject
        Sub OnCopying(ByVal e As CancelEventArgs)
        Sub OnCopied(ByVal e As CopyEventArgs)
        Sub OnCopy(ByVal e As CopyEventArgs)
        Sub BeginUpdate(ByVal pblnValidateClaim As Boolean)
        Sub BeginUpdate(ByVal pblnValidateClaim As Boolean, ByVal pblnSuppressEvents As Boolean)
        Function IsInterfaceToBeCopied(ByVal pstrInterfaceDefUID As String) As Boolean
        Sub OnCreate(ByVal e As CreateEventArgs)
        Function GetRels(ByVal pstrEdgeDefUID As String) As IRelDictionary
        Function IsPropertyToBeCopied(ByVal pstrPropertyDefUID As String) As Boolean
        Sub SetValueOnCopy(ByVal pobjNewProperty As IProperty, ByVal pobjProperty As IProperty)
        Sub SetUIDOnCopy(ByVal pobjNewObject As IObject, ByVal pobjObject As IObject)
        Function GetRelDefsForDragDrop(ByVal pobjSourceObject As IObject, ByVal pobjUserAccessGroups As IObjectDictionary, ByRef pobjGRDDArgs As GetRelDefsForDragDropArgs) As StructuredObjectCollection
        Sub OnRelationshipRemoved(ByVal e As RelEventArgs)
        Sub OnRelationshipRemoving(ByVal e As RelEventArgs)
        Sub OnRelationshipAdded(ByVal e As RelEventArgs)
        Function GetMethodsForRHMConsideration(ByVal pobjValidRoles As IObjectDictionary, ByVal e As GetMethodsArgs) As IObjectDictionary
        Function IsDeletedObj() As Boolean
        Function IsTerminated() As Boolean
        Sub OnRelationshipAdd(ByVal e As RelEventArgs)
        Sub OnRelationshipAdding(ByVal e As RelEventArgs)
        Function GetEdgeCount(ByVal pstrDefUID As String) As Integer
        Function Copy(ByVal pobjContainer As IContainer) As IObject
        Function Copy(ByVal pobjObjectGraph As IObjectDictionary, ByVal pobjContainer As IContainer, ByVal pblnSuppressEvents As Boolean) As IObject
        Sub OnRelationshipUpdating(ByVal e As RelEventArgs)
        Function GetIconName() As String
        Function OnGetIconNamePrefix() As String
        Function OnGetIconNameSuffix() As String
        Function ResolveConflicts(ByVal pobjChanges As CompareObjectsResult) As IObject
        Function GetConfig() As ISPFConfigurationItem
        Function GetDomain() As ISPFDomain
        Function GetEquivalentUIDinParentConfig() As String
        Sub CompareObjectToParentConfig(ByVal pobjRefObj As IObject, ByVal pobjHighObj As IObject, ByRef phshprocessedObjects As System.Collections.Hashtable, ByRef pobjResult As CompareObjectsResult, ByVal pobjMode As SPF.Server.APIs.ConfigManagement.CompareObjsToHigherConfig.Mode)
        Function GetMostSpecializedViewDefs() As IObjectDictionary
        Function GetIncludesObjects() As IObjectDictionary
        Sub UniqueKeyValidation(ByRef e As CancelEventArgs)
        Function IsUniqueKeyUniqueInConfig() As Boolean
        Function IsUniqueKeyUnique() As Boolean
        Function IsUniqueChecksOnOBIDandUpdateState(ByVal parrOBIDs As System.Collections.ArrayList) As Boolean
        Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As ValidateForClaimEventArgs) As Boolean
        Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pstrRemovedInterfaceUIDs As IEnumerable(Of String), ByVal pstrRemovedPropertyUIDs As IEnumerable(Of String), ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject
        Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject
#End Region

    End Interface

End Namespace
