' An abstract base class implements IMMSFactory on top of InterfaceBase. It does three kinds of
' work. Four string properties are read from and written to the object's Properties collection by
' name. Two relationship getters follow a named relationship from this object's End1 side and
' return the End2 objects. Every IObject lifecycle, copy, validation and relationship override
' forwards its call to the object returned by MyNext("IObject"), so this layer adds no behaviour
' of its own to those operations. Concrete subclasses must call the protected constructor, and
' they can override the Overridable properties and getters to change the defaults.
Imports SPF.Server.Schema

Namespace Schema.Interface.Generated
''' <summary>
''' MustInherit means only a subclass can be created. The base InterfaceBase supplies the Properties
''' collection, the End1 relationships and MyNext, and every member below relies on them.
''' </summary>
Public MustInherit Class IMMSFactoryBase
  Inherits SPF.Server.Schema.Model.InterfaceBase
  Implements IMMSFactory

  ''' <summary>
  ''' The literal "IMMSFactory" is passed to the base constructor as this layer's interface name,
  ''' and the required-items flag is forwarded unchanged. This class never reads that flag itself.
  ''' </summary>
  Protected Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
    ' The name string must match the interface that the Implements clause names, or the base will
    ' register this layer under a different interface.
    MyBase.New("IMMSFactory", pblnInstantiateRequiredItems)
  End Sub

#Region "Properties"
  Public Overridable Property MMSFactoryAddress() As String Implements IMMSFactory.MMSFactoryAddress
    Get
      ' The getter passes False as the second argument and treats a Nothing result as "property
      ' not present". An absent property and a property whose value is Nothing both return Nothing
      ' to the caller.
      Dim objProperty As SPF.Server.Schema.Model.IProperty
      objProperty = Me.Properties("MMSFactoryAddress", False)
      If objProperty Is Nothing Then
        Return Nothing
      End If

      ' CType applies Visual Basic conversion to the stored Object. A string comes back as is, a
      ' number such as 42 comes back as "42", and a value that cannot be converted raises
      ' InvalidCastException.
      Return CType(objProperty.Value, String)
    End Get
    Set(ByVal Value As String)
      ' The setter uses the one-argument lookup and assigns .Value directly. The lookup must
      ' return a property object for this key, because a Nothing result would raise
      ' NullReferenceException here instead of being tolerated as it is in the getter.
      Me.Properties("MMSFactoryAddress").Value = Value
    End Set
  End Property

  ''' <summary>
  ''' The phone number uses the same lookup pattern under its own key. The getter and the setter
  ''' must keep using the identical key string, or a value written could never be read back.
  ''' </summary>
  Public Overridable Property MMSFactoryPhoneNumber() As String Implements IMMSFactory.MMSFactoryPhoneNumber
    Get
      Dim objProperty As SPF.Server.Schema.Model.IProperty
      objProperty = Me.Properties("MMSFactoryPhoneNumber", False)
      If objProperty Is Nothing Then
        Return Nothing
      End If

      Return CType(objProperty.Value, String)
    End Get
    Set(ByVal Value As String)
      ' The value is stored as given, with no trimming or format check in this layer.
      Me.Properties("MMSFactoryPhoneNumber").Value = Value
    End Set
  End Property

  ''' <summary>
  ''' The contact name follows the same pattern. An empty string written here is stored and read
  ''' back as an empty string, not as Nothing.
  ''' </summary>
  Public Overridable Property MMSFactoryContactName() As String Implements IMMSFactory.MMSFactoryContactName
    Get
      Dim objProperty As SPF.Server.Schema.Model.IProperty
      objProperty = Me.Properties("MMSFactoryContactName", False)
      If objProperty Is Nothing Then
        Return Nothing
      End If

      Return CType(objProperty.Value, String)
    End Get
    Set(ByVal Value As String)
      ' The key literal must stay the same as in the getter above.
      Me.Properties("MMSFactoryContactName").Value = Value
    End Set
  End Property

  ''' <summary>
  ''' The picture file property holds only a string. This layer does not open, resolve or check any
  ''' file.
  ''' </summary>
  Public Overridable Property MMSFactoryPictureFile() As String Implements IMMSFactory.MMSFactoryPictureFile
    Get
      Dim objProperty As SPF.Server.Schema.Model.IProperty
      objProperty = Me.Properties("MMSFactoryPictureFile", False)
      If objProperty Is Nothing Then
        Return Nothing
      End If

      Return CType(objProperty.Value, String)
    End Get
    Set(ByVal Value As String)
      ' The value is written as given, so any path or name rules must be enforced by an override
      ' or elsewhere.
      Me.Properties("MMSFactoryPictureFile").Value = Value
    End Set
  End Property

#End Region

#Region "Rels"
  ''' <summary>
  ''' The parameterless overload fixes pblnCacheOnly to False. A caller gets the same result as
  ''' GetMachine(False), and an override of the Boolean overload also changes this one.
  ''' </summary>
  Public Function GetMachine() As SPF.Server.Schema.Collections.IObjectDictionary Implements IMMSFactory.GetMachine
    Return Me.GetMachine(False)
  End Function

  Public Overridable Function GetMachine(ByVal pblnCacheOnly As Boolean) As SPF.Server.Schema.Collections.IObjectDictionary Implements IMMSFactory.GetMachine
    ' The getter takes the relationships where this object is End1, keeps those of the
    ' relationship definition "MMSFactoryMachines", and collects their End2 objects into a
    ' dictionary. pblnCacheOnly is passed straight to GetRels, which decides what cache-only
    ' means.
    Return Me.GetEnd1Relationships.GetRels("MMSFactoryMachines", pblnCacheOnly).GetEnd2s()
  End Function

  Public Function GetPrograms() As SPF.Server.Schema.Collections.IObjectDictionary Implements IMMSFactory.GetPrograms
    ' This overload mirrors GetMachine() and delegates with False, so overriding the Boolean
    ' overload covers both entry points.
    Return Me.GetPrograms(False)
  End Function

  Public Overridable Function GetPrograms(ByVal pblnCacheOnly As Boolean) As SPF.Server.Schema.Collections.IObjectDictionary Implements IMMSFactory.GetPrograms
    ' This is the same End1-to-End2 walk as GetMachine, but for the "MMSFactoryPrograms"
    ' definition. The two getters share no state, and each call performs its own lookup.
    Return Me.GetEnd1Relationships.GetRels("MMSFactoryPrograms", pblnCacheOnly).GetEnd2s()
  End Function

#End Region

#Region "Methods"
  ''' <summary>
  ''' Each override in this region has the same shape. It asks MyNext("IObject") for the next layer,
  ''' casts it with DirectCast and calls the same member with the same arguments. DirectCast raises
  ''' InvalidCastException when that layer is not an IObject, and a Nothing result raises
  ''' NullReferenceException on the call. DebuggerStepThrough makes the debugger step over these
  ''' forwarders.
  ''' </summary>
  <DebuggerStepThrough()> _
  Public Overrides Sub Commit()
    DirectCast(Me.MyNext("IObject"), IObject).Commit()
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Function Validate() As Boolean
    ' The validation result comes wholly from the next layer. Nothing here can turn a False into
    ' True or a True into False.
    Return DirectCast(Me.MyNext("IObject"), IObject).Validate()
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Sub OnValidate(ByVal e As SPF.Server.Schema.Model.ValidateEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnValidate(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub Delete()
    ' Delete and Delete(pblnSuppressEvents) are forwarded separately, and neither fills in a
    ' default for the other. An override that must catch every delete has to override both, and
    ' DoDelete as well.
    DirectCast(Me.MyNext("IObject"), IObject).Delete()
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub OnDeleting(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
    ' The event arguments object is passed by reference to the next layer. Any cancel or suppress
    ' setting it makes is visible to the caller that raised the event.
    DirectCast(Me.MyNext("IObject"), IObject).OnDeleting(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub OnDeleted(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnDeleted(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub OnDelete(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnDelete(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub Delete(ByVal pblnSuppressEvents As Boolean)
    DirectCast(Me.MyNext("IObject"), IObject).Delete(pblnSuppressEvents)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub Terminate()
    ' Terminate has the same split as Delete. The plain overload and the overload taking
    ' pblnSuppressEvents reach the next layer independently.
    DirectCast(Me.MyNext("IObject"), IObject).Terminate()
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub OnTerminated(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnTerminated(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub OnTerminate(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnTerminate(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub OnTerminating(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnTerminating(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub Terminate(ByVal pblnSuppressEvents As Boolean)
    DirectCast(Me.MyNext("IObject"), IObject).Terminate(pblnSuppressEvents)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub DoDelete()
    DirectCast(Me.MyNext("IObject"), IObject).DoDelete()
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub BeginUpdate()
    ' BeginUpdate has three overloads (at this line and further down), and each forwards its own
    ' argument list as received. This layer supplies no default for pblnValidateClaim or
    ' pblnSuppressEvents.
    DirectCast(Me.MyNext("IObject"), IObject).BeginUpdate()
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub OnUpdated(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnUpdated(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub OnUpdating(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnUpdating(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub OnUpdatingValidation(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnUpdatingValidation(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub OnUpdate(ByVal e As SPF.Server.Schema.Model.UpdateEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnUpdate(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub OnCreated(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnCreated(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Function GetMethodsForConfig(ByVal e As SPF.Server.Schema.Model.GetMethodsArgs) As SPF.Server.Schema.Collections.IObjectDictionary
    ' A dictionary returned by the next layer is handed back as is, without filtering or adding
    ' methods for this interface.
    Return DirectCast(Me.MyNext("IObject"), IObject).GetMethodsForConfig(e)
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Sub OnGetMethodsForConfig(ByVal e As SPF.Server.Schema.Model.GetMethodsArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnGetMethodsForConfig(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub RollBack()
    DirectCast(Me.MyNext("IObject"), IObject).RollBack()
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Function GetEdgeDefsForRealizedInterfacesForRole(ByVal pobjConfig As ISPFConfigurationItem) As SPF.Server.Schema.Collections.IObjectDictionary
    ' The configuration item is passed on without a check, so a Nothing value reaches the next
    ' layer unchanged.
    Return DirectCast(Me.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfacesForRole(pobjConfig)
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Function GetEdgeDefsForRealizedInterfaces() As SPF.Server.Schema.Collections.IObjectDictionary
    Return DirectCast(Me.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces()
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Function GetEdgeDefsForRealizedInterfaces(ByVal pblnForRole As Boolean, ByVal pobjConfig As ISPFConfigurationItem) As SPF.Server.Schema.Collections.IObjectDictionary
    Return DirectCast(Me.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces(pblnForRole, pobjConfig)
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Sub OnCreatingValidation(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnCreatingValidation(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub OnCreating(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnCreating(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Function Copy(ByVal pobjObjectGraph As SPF.Server.Schema.Collections.IObjectDictionary) As IObject
    ' Copy has four overloads in this region, and each is forwarded separately with its own
    ' arguments. A subclass that changes copy behaviour must override every overload it needs.
    Return DirectCast(Me.MyNext("IObject"), IObject).Copy(pobjObjectGraph)
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Sub FinishUpdate()
    DirectCast(Me.MyNext("IObject"), IObject).FinishUpdate()
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Function Copy() As IObject
    Return DirectCast(Me.MyNext("IObject"), IObject).Copy()
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Sub OnCopying(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnCopying(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub OnCopied(ByVal e As SPF.Server.Schema.Model.CopyEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnCopied(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub OnCopy(ByVal e As SPF.Server.Schema.Model.CopyEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnCopy(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean)
    DirectCast(Me.MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean, ByVal pblnSuppressEvents As Boolean)
    DirectCast(Me.MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim, pblnSuppressEvents)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Function IsInterfaceToBeCopied(ByVal pstrInterfaceDefUID As String) As Boolean
    ' The decision on whether to copy an interface is made entirely downstream, with the UID
    ' passed on as received.
    Return DirectCast(Me.MyNext("IObject"), IObject).IsInterfaceToBeCopied(pstrInterfaceDefUID)
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Sub OnCreate(ByVal e As SPF.Server.Schema.Model.CreateEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnCreate(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Function GetRels(ByVal pstrEdgeDefUID As String) As SPF.Server.Schema.Collections.IRelDictionary
    Return DirectCast(Me.MyNext("IObject"), IObject).GetRels(pstrEdgeDefUID)
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Function IsPropertyToBeCopied(ByVal pstrPropertyDefUID As String) As Boolean
    Return DirectCast(Me.MyNext("IObject"), IObject).IsPropertyToBeCopied(pstrPropertyDefUID)
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Sub SetValueOnCopy(ByVal pobjNewProperty As SPF.Server.Schema.Model.IProperty, ByVal pobjProperty As SPF.Server.Schema.Model.IProperty)
    ' The new property comes first and the source property second, in the same order the next
    ' layer receives them.
    DirectCast(Me.MyNext("IObject"), IObject).SetValueOnCopy(pobjNewProperty, pobjProperty)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub SetUIDOnCopy(ByVal pobjNewObject As IObject, ByVal pobjObject As IObject)
    DirectCast(Me.MyNext("IObject"), IObject).SetUIDOnCopy(pobjNewObject, pobjObject)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Function GetRelDefsForDragDrop(ByVal pobjSourceObject As IObject, ByVal pobjUserAccessGroups As SPF.Server.Schema.Collections.IObjectDictionary, ByRef pobjGRDDArgs As SPF.Server.Schema.Model.GetRelDefsForDragDropArgs) As SPF.Server.Schema.Model.StructuredObjectCollection
    ' pobjGRDDArgs is ByRef here and is passed on to the next layer's ByRef parameter. If the next
    ' layer replaces the argument object, the caller's variable points to the replacement.
    Return DirectCast(Me.MyNext("IObject"), IObject).GetRelDefsForDragDrop(pobjSourceObject, pobjUserAccessGroups, pobjGRDDArgs)
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Sub OnRelationshipRemoved(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnRelationshipRemoved(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub OnRelationshipRemoving(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnRelationshipRemoving(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub OnRelationshipAdded(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnRelationshipAdded(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Function GetMethodsForRHMConsideration(ByVal pobjValidRoles As SPF.Server.Schema.Collections.IObjectDictionary, ByVal e As SPF.Server.Schema.Model.GetMethodsArgs) As SPF.Server.Schema.Collections.IObjectDictionary
    Return DirectCast(Me.MyNext("IObject"), IObject).GetMethodsForRHMConsideration(pobjValidRoles, e)
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Function IsDeletedObj() As Boolean
    ' Both deletion and termination state come from the next layer. This class keeps no flag of
    ' its own, so these answers always reflect the downstream object.
    Return DirectCast(Me.MyNext("IObject"), IObject).IsDeletedObj()
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Function IsTerminated() As Boolean
    Return DirectCast(Me.MyNext("IObject"), IObject).IsTerminated()
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Sub OnRelationshipAdd(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnRelationshipAdd(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Sub OnRelationshipAdding(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnRelationshipAdding(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Function GetEdgeCount(ByVal pstrDefUID As String) As Integer
    ' The edge count is returned exactly as the next layer computes it for the given definition
    ' UID.
    Return DirectCast(Me.MyNext("IObject"), IObject).GetEdgeCount(pstrDefUID)
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Function Copy(ByVal pobjContainer As SPF.Server.Schema.Collections.IContainer) As IObject
    Return DirectCast(Me.MyNext("IObject"), IObject).Copy(pobjContainer)
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Function Copy(ByVal pobjObjectGraph As SPF.Server.Schema.Collections.IObjectDictionary, ByVal pobjContainer As SPF.Server.Schema.Collections.IContainer, ByVal pblnSuppressEvents As Boolean) As IObject
    ' This overload forwards the object graph, the container and the suppress flag together in
    ' their declared order.
    Return DirectCast(Me.MyNext("IObject"), IObject).Copy(pobjObjectGraph, pobjContainer, pblnSuppressEvents)
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Sub OnRelationshipUpdating(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
    DirectCast(Me.MyNext("IObject"), IObject).OnRelationshipUpdating(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Function GetIconName() As String
    ' The icon name and its prefix and suffix hooks are all answered downstream, so an override of
    ' the hooks in a subclass does not change what GetIconName forwards here.
    Return DirectCast(Me.MyNext("IObject"), IObject).GetIconName()
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Function OnGetIconNamePrefix() As String
    Return DirectCast(Me.MyNext("IObject"), IObject).OnGetIconNamePrefix()
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Function OnGetIconNameSuffix() As String
    Return DirectCast(Me.MyNext("IObject"), IObject).OnGetIconNameSuffix()
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Function ResolveConflicts(ByVal pobjChanges As SPF.Server.Schema.Model.CompareObjectsResult) As IObject
    ' The object the next layer produces from the change set is returned. It may be a different
    ' object from Me.
    Return DirectCast(Me.MyNext("IObject"), IObject).ResolveConflicts(pobjChanges)
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Function GetConfig() As ISPFConfigurationItem
    Return DirectCast(Me.MyNext("IObject"), IObject).GetConfig()
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Function GetDomain() As ISPFDomain
    Return DirectCast(Me.MyNext("IObject"), IObject).GetDomain()
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Function GetEquivalentUIDinParentConfig() As String
    ' The call spells the member GetEquivalentUIDInParentConfig with a different capital letter
    ' than the override. Visual Basic names are case-insensitive, so both refer to the same
    ' member.
    Return DirectCast(Me.MyNext("IObject"), IObject).GetEquivalentUIDInParentConfig()
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Sub CompareObjectToParentConfig(ByVal pobjRefObj As IObject, ByVal pobjHighObj As IObject, ByRef phshprocessedObjects As System.Collections.Hashtable, ByRef pobjResult As SPF.Server.Schema.Model.CompareObjectsResult, ByVal pobjMode As SPF.Server.APIs.ConfigManagement.CompareObjsToHigherConfig.Mode)
    ' phshprocessedObjects and pobjResult are ByRef, and they pass by reference through to the
    ' next layer. Entries added to the hashtable and a replaced result object both reach the
    ' caller.
    DirectCast(Me.MyNext("IObject"), IObject).CompareObjectToParentConfig(pobjRefObj, pobjHighObj, phshprocessedObjects, pobjResult, pobjMode)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Function GetMostSpecializedViewDefs() As SPF.Server.Schema.Collections.IObjectDictionary
    Return DirectCast(Me.MyNext("IObject"), IObject).GetMostSpecializedViewDefs()
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Function GetIncludesObjects() As SPF.Server.Schema.Collections.IObjectDictionary
    Return DirectCast(Me.MyNext("IObject"), IObject).GetIncludesObjects()
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Sub UniqueKeyValidation(ByRef e As SPF.Server.Schema.Model.CancelEventArgs)
    ' The ByRef event arguments pass straight through, so a cancel set downstream is seen by the
    ' caller.
    DirectCast(Me.MyNext("IObject"), IObject).UniqueKeyValidation(e)
  End Sub

  <DebuggerStepThrough()> _
  Public Overrides Function IsUniqueKeyUniqueInConfig() As Boolean
    Return DirectCast(Me.MyNext("IObject"), IObject).IsUniqueKeyUniqueInConfig()
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Function IsUniqueKeyUnique() As Boolean
    Return DirectCast(Me.MyNext("IObject"), IObject).IsUniqueKeyUnique()
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Function IsUniqueChecksOnOBIDandUpdateState(ByVal parrOBIDs As System.Collections.ArrayList) As Boolean
    ' The member name again differs only in capitalisation, which Visual Basic treats as the same
    ' member. The OBID list is passed by reference, so changes made to it downstream are visible
    ' to the caller.
    Return DirectCast(Me.MyNext("IObject"), IObject).IsUniqueChecksOnOBIDAndUpdateState(parrOBIDs)
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As SPF.Server.Schema.Model.ValidateForClaimEventArgs) As Boolean
    ' The ByRef claim arguments reach the next layer by reference, and any replacement made there
    ' flows back to the caller.
    Return DirectCast(Me.MyNext("IObject"), IObject).IsObjectBeingClaimedOrPreviouslyClaimed(e)
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pstrRemovedInterfaceUIDs As System.Collections.Generic.IEnumerable(Of String), ByVal pstrRemovedPropertyUIDs As System.Collections.Generic.IEnumerable(Of String), ByVal pcolRelUidsToExclude As System.Collections.Generic.IEnumerable(Of String)) As IObject
    ' This overload passes the removed interface UIDs and removed property UIDs as given. Nothing
    ' or empty sequences are not replaced here.
    Return DirectCast(Me.MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pstrRemovedInterfaceUIDs, pstrRemovedPropertyUIDs, pcolRelUidsToExclude)
  End Function

  <DebuggerStepThrough()> _
  Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pcolRelUidsToExclude As System.Collections.Generic.IEnumerable(Of String)) As IObject
    ' The shorter overload forwards only the target class name, the domain UID and the excluded
    ' relationship UIDs. It does not route through the five-argument overload above, so overriding
    ' one does not affect the other.
    Return DirectCast(Me.MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pcolRelUidsToExclude)
  End Function

#End Region

End Class
End Namespace
