' Gives a schema object typed access to three in-service values and to the machine and
' login-record objects linked to it, and passes every IObject lifecycle, copy, validation,
' relationship and configuration call on to another object. Property getters and setters go
' through the name-keyed Properties lookup inherited from InterfaceBase. The two navigation
' functions search this object's end-2 relationships by relationship name and convert the end-1
' object to the wanted interface. The IObject overrides hold no logic of their own: each asks
' MyBase.MyNext for the object that matches the name "IObject", casts it to IObject, and calls the
' same member with the same arguments.
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Collections

Namespace Schema.Interface.Generated

    ''' <summary>
    ''' MustInherit together with the Protected constructor means only a derived class can be
    ''' created, and that class may override any Overridable member below to add behaviour on top of
    ''' the defaults here.
    ''' </summary>
    Public MustInherit Class IMMSInServiceBase
        Inherits InterfaceBase

        Implements IMMSInService
        'Implements interface that are applicable to the object type

        Protected Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            ' The interface name "IMMSInService" is handed to InterfaceBase as a string, and the
            ' instantiate flag goes through unchanged, so any setup of required items happens in
            ' the base class.
            MyBase.New("IMMSInService", pblnInstantiateRequiredItems)
        End Sub

        ''' <summary>
        ''' The getter reads without requiring the property to exist, while the setter uses the
        ''' one-argument lookup and writes straight to its Value. The other two properties below
        ''' follow the same read and write pattern.
        ''' </summary>
        Public Overridable Property MMSInServiceStartTime() As PropertyTypes.DateTimeType Implements IMMSInService.MMSInServiceStartTime
            Get
                Dim pobjIProperty As IProperty
                ' The second argument False is passed only on reads, and a Nothing result is
                ' handled just below, so a missing property gives Nothing to the caller instead of
                ' an exception from dereferencing it.
                pobjIProperty = Properties("MMSInServiceStartTime", False)
                If (pobjIProperty Is Nothing) Then
                    Return Nothing
                Else
                    ' Value is returned as the property's declared type, so any conversion from
                    ' what the IProperty holds happens implicitly at this return.
                    Return pobjIProperty.Value
                End If
            End Get
            Set(ByVal value As PropertyTypes.DateTimeType)
                ' Unlike the getter, this does not check for Nothing, so the write depends on the
                ' one-argument Properties overload returning a property object for this name.
                Properties("MMSInServiceStartTime").Value = value
            End Set
        End Property

        ''' <summary>
        ''' Same read and write pattern as the start time, keyed by "MMSInServiceEndTime", so a
        ''' missing end time reads back as Nothing.
        ''' </summary>
        Public Overridable Property MMSInServiceEndTime() As PropertyTypes.DateTimeType Implements IMMSInService.MMSInServiceEndTime
            Get
                Dim pobjIProperty As IProperty
                pobjIProperty = Properties("MMSInServiceEndTime", False)
                If (pobjIProperty Is Nothing) Then
                    Return Nothing
                Else
                    Return pobjIProperty.Value
                End If
            End Get
            Set(ByVal value As PropertyTypes.DateTimeType)
                Properties("MMSInServiceEndTime").Value = value
            End Set
        End Property

        ''' <summary>
        ''' String counterpart of the two time properties, keyed by "MMSInServiceContent", and it
        ''' returns Nothing when the property is absent.
        ''' </summary>
        Public Overridable Property MMSInServiceContent() As String Implements IMMSInService.MMSInServiceContent
            Get
                Dim pobjIProperty As IProperty
                pobjIProperty = Properties("MMSInServiceContent", False)
                If (pobjIProperty Is Nothing) Then
                    Return Nothing
                Else
                    Return pobjIProperty.Value
                End If
            End Get
            Set(ByVal value As String)
                Properties("MMSInServiceContent").Value = value
            End Set
        End Property

        ''' <summary>
        ''' Convenience overload that always passes False for pblnCacheOnly, so callers who don't
        ''' say otherwise get the non-cache-only lookup.
        ''' </summary>
        Public Function GetMachine() As IMMSMachine Implements IMMSInService.GetMachine
            Return GetMachine(False)
        End Function

        ''' <summary>
        ''' Looks among relationships where this object is end 2 for one named
        ''' "MMSMachineInService". The object at end 1 of that relationship is returned as an
        ''' IMMSMachine, and Nothing is returned when no such relationship is found.
        ''' </summary>
        Public Overridable Function GetMachine(ByVal pblnCacheOnly As Boolean) As IMMSMachine Implements IMMSInService.GetMachine
            Dim pobjIRel As IRel
            ' pblnCacheOnly is forwarded unchanged to GetRel, so this method adds no caching rule
            ' of its own.
            pobjIRel = GetEnd2Relationships().GetRel("MMSMachineInService", pblnCacheOnly)
            If pobjIRel IsNot Nothing Then
                ' ToInterface is asked for "IMMSMachine" by name, and CType then casts the result.
                ' A Nothing result passes through as Nothing, but an object that does not
                ' implement IMMSMachine raises InvalidCastException.
                Return CType(pobjIRel.GetEnd1().ToInterface("IMMSMachine"), IMMSMachine)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Like GetMachine(), this always forwards False as the cache-only flag.
        ''' </summary>
        Public Function GetLoginRecord() As IMMSLoginKindRecord Implements IMMSInService.GetLoginRecord
            Return GetLoginRecord(False)
        End Function

        ''' <summary>
        ''' Same navigation as GetMachine, but it follows the relationship named
        ''' "MMSLoginRecordService" and returns its end-1 object as an IMMSLoginKindRecord.
        ''' </summary>
        Public Overridable Function GetLoginRecord(ByVal pblnCacheOnly As Boolean) As IMMSLoginKindRecord Implements IMMSInService.GetLoginRecord
            Dim pobjIRel As IRel
            pobjIRel = GetEnd2Relationships().GetRel("MMSLoginRecordService", pblnCacheOnly)
            If pobjIRel IsNot Nothing Then
                ' As with the machine lookup, a Nothing result from ToInterface comes back as
                ' Nothing, while an object of another type makes the cast throw.
                Return CType(pobjIRel.GetEnd1().ToInterface("IMMSLoginKindRecord"), IMMSLoginKindRecord)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' DebuggerStepThrough makes the debugger step over this wrapper and into the forwarded
        ''' call. That attribute and the body shape are repeated on every IObject override to the
        ''' end of the class.
        ''' </summary>
        <DebuggerStepThrough()> _
        Public Overrides Sub Commit()
            ' MyNext("IObject") is looked up again on every call and nothing is kept between
            ' calls, so the forwarding target is whatever the base class returns at the moment of
            ' the call.
            CType(MyBase.MyNext("IObject"), IObject).Commit()
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Function Validate() As Boolean
            ' The Boolean result comes entirely from the forwarded Validate, so this class adds no
            ' validation rules of its own.
            Return CType(MyBase.MyNext("IObject"), IObject).Validate()
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Sub OnValidate(ByVal e As ValidateEventArgs)
            ' The same event-args instance is passed on, so anything the forwarded handler sets on
            ' it is visible to the caller afterwards.
            CType(MyBase.MyNext("IObject"), IObject).OnValidate(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub Delete()
            ' Both Delete overloads here and the related event hooks forward separately.
            ' Overriding one of them in a derived class does not change what the others do.
            CType(MyBase.MyNext("IObject"), IObject).Delete()
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub OnDeleting(ByVal e As CancelEventArgs)
            ' CancelEventArgs goes to the forwarded handler as is, so any cancellation it sets
            ' reaches the caller through the same object.
            CType(MyBase.MyNext("IObject"), IObject).OnDeleting(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub OnDeleted(ByVal e As SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnDeleted(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub OnDelete(ByVal e As SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnDelete(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub Delete(ByVal pblnSuppressEvents As Boolean)
            ' The pblnSuppressEvents flag is forwarded unchanged, so whether delete events are
            ' raised is decided by the forwarded implementation.
            CType(MyBase.MyNext("IObject"), IObject).Delete(pblnSuppressEvents)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub Terminate()
            ' The parameterless Terminate forwards directly. It is not routed through the
            ' Terminate(Boolean) overload of this class.
            CType(MyBase.MyNext("IObject"), IObject).Terminate()
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub OnTerminated(ByVal e As SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnTerminated(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub OnTerminate(ByVal e As SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnTerminate(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub OnTerminating(ByVal e As CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnTerminating(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub Terminate(ByVal pblnSuppressEvents As Boolean)
            ' As with Delete(Boolean), the suppress flag is passed straight through to the
            ' forwarded Terminate.
            CType(MyBase.MyNext("IObject"), IObject).Terminate(pblnSuppressEvents)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub DoDelete()
            CType(MyBase.MyNext("IObject"), IObject).DoDelete()
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub BeginUpdate()
            ' Each of the three BeginUpdate overloads calls the same-shaped overload on the target
            ' rather than one another, so their defaults are whatever the target applies.
            CType(MyBase.MyNext("IObject"), IObject).BeginUpdate()
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub OnUpdated(ByVal e As SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnUpdated(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub OnUpdating(ByVal e As CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnUpdating(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub OnUpdatingValidation(ByVal e As CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnUpdatingValidation(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub OnUpdate(ByVal e As UpdateEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnUpdate(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub OnCreated(ByVal e As SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCreated(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Function GetMethodsForConfig(ByVal e As GetMethodsArgs) As IObjectDictionary
            ' The dictionary returned is the one produced by the forwarded call, and it is handed
            ' back to the caller unchanged.
            Return CType(MyBase.MyNext("IObject"), IObject).GetMethodsForConfig(e)
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Sub OnGetMethodsForConfig(ByVal e As GetMethodsArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnGetMethodsForConfig(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub RollBack()
            CType(MyBase.MyNext("IObject"), IObject).RollBack()
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Function GetEdgeDefsForRealizedInterfacesForRole(ByVal pobjConfig As ISPFConfigurationItem) As IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfacesForRole(pobjConfig)
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Function GetEdgeDefsForRealizedInterfaces() As IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces()
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Function GetEdgeDefsForRealizedInterfaces(ByVal pblnForRole As Boolean, ByVal pobjConfig As ISPFConfigurationItem) As IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces(pblnForRole, pobjConfig)
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Sub OnCreatingValidation(ByVal e As CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCreatingValidation(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub OnCreating(ByVal e As CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCreating(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Function Copy(ByVal pobjObjectGraph As IObjectDictionary) As IObject
            ' Each Copy overload forwards to the overload with the same parameters, so the graph,
            ' container and suppress arguments reach the target exactly as the caller gave them.
            Return CType(MyBase.MyNext("IObject"), IObject).Copy(pobjObjectGraph)
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Sub FinishUpdate()
            CType(MyBase.MyNext("IObject"), IObject).FinishUpdate()
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Function Copy() As IObject
            Return CType(MyBase.MyNext("IObject"), IObject).Copy()
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Sub OnCopying(ByVal e As CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCopying(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub OnCopied(ByVal e As CopyEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCopied(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub OnCopy(ByVal e As CopyEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCopy(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean)
            ' pblnValidateClaim is passed through as given. This class never checks it.
            CType(MyBase.MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean, ByVal pblnSuppressEvents As Boolean)
            ' Both flags keep their positions when forwarded: the validate-claim flag first, then
            ' the suppress flag.
            CType(MyBase.MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim, pblnSuppressEvents)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Function IsInterfaceToBeCopied(ByVal pstrInterfaceDefUID As String) As Boolean
            Return CType(MyBase.MyNext("IObject"), IObject).IsInterfaceToBeCopied(pstrInterfaceDefUID)
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Sub OnCreate(ByVal e As CreateEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCreate(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Function GetRels(ByVal pstrEdgeDefUID As String) As IRelDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetRels(pstrEdgeDefUID)
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Function IsPropertyToBeCopied(ByVal pstrPropertyDefUID As String) As Boolean
            Return CType(MyBase.MyNext("IObject"), IObject).IsPropertyToBeCopied(pstrPropertyDefUID)
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Sub SetValueOnCopy(ByVal pobjNewProperty As IProperty, ByVal pobjProperty As IProperty)
            CType(MyBase.MyNext("IObject"), IObject).SetValueOnCopy(pobjNewProperty, pobjProperty)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub SetUIDOnCopy(ByVal pobjNewObject As IObject, ByVal pobjObject As IObject)
            CType(MyBase.MyNext("IObject"), IObject).SetUIDOnCopy(pobjNewObject, pobjObject)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Function GetRelDefsForDragDrop(ByVal pobjSourceObject As IObject, ByVal pobjUserAccessGroups As IObjectDictionary, ByRef pobjGRDDArgs As GetRelDefsForDragDropArgs) As StructuredObjectCollection
            ' pobjGRDDArgs is ByRef here and is passed ByRef on, so if the forwarded call assigns
            ' a new args object, the caller's variable receives it.
            Return CType(MyBase.MyNext("IObject"), IObject).GetRelDefsForDragDrop(pobjSourceObject, pobjUserAccessGroups, pobjGRDDArgs)
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Sub OnRelationshipRemoved(ByVal e As RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipRemoved(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub OnRelationshipRemoving(ByVal e As RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipRemoving(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub OnRelationshipAdded(ByVal e As RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipAdded(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Function GetMethodsForRHMConsideration(ByVal pobjValidRoles As IObjectDictionary, ByVal e As GetMethodsArgs) As IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetMethodsForRHMConsideration(pobjValidRoles, e)
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Function IsDeletedObj() As Boolean
            Return CType(MyBase.MyNext("IObject"), IObject).IsDeletedObj()
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Function IsTerminated() As Boolean
            Return CType(MyBase.MyNext("IObject"), IObject).IsTerminated()
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Sub OnRelationshipAdd(ByVal e As RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipAdd(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Sub OnRelationshipAdding(ByVal e As RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipAdding(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Function GetEdgeCount(ByVal pstrDefUID As String) As Integer
            ' The edge count for pstrDefUID comes entirely from the forwarded call, and no
            ' counting happens in this class.
            Return CType(MyBase.MyNext("IObject"), IObject).GetEdgeCount(pstrDefUID)
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Function Copy(ByVal pobjContainer As IContainer) As IObject
            Return CType(MyBase.MyNext("IObject"), IObject).Copy(pobjContainer)
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Function Copy(ByVal pobjObjectGraph As IObjectDictionary, ByVal pobjContainer As IContainer, ByVal pblnSuppressEvents As Boolean) As IObject
            ' This is the widest Copy overload, and all three arguments pass through unchanged.
            Return CType(MyBase.MyNext("IObject"), IObject).Copy(pobjObjectGraph, pobjContainer, pblnSuppressEvents)
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Sub OnRelationshipUpdating(ByVal e As RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipUpdating(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Function GetIconName() As String
            Return CType(MyBase.MyNext("IObject"), IObject).GetIconName()
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Function OnGetIconNamePrefix() As String
            Return CType(MyBase.MyNext("IObject"), IObject).OnGetIconNamePrefix()
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Function OnGetIconNameSuffix() As String
            Return CType(MyBase.MyNext("IObject"), IObject).OnGetIconNameSuffix()
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Function ResolveConflicts(ByVal pobjChanges As CompareObjectsResult) As IObject
            ' The object returned after conflict resolution is the one from the forwarded call,
            ' and it may be a different instance from this one.
            Return CType(MyBase.MyNext("IObject"), IObject).ResolveConflicts(pobjChanges)
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Function GetConfig() As ISPFConfigurationItem
            Return CType(MyBase.MyNext("IObject"), IObject).GetConfig()
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Function GetDomain() As ISPFDomain
            Return CType(MyBase.MyNext("IObject"), IObject).GetDomain()
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Function GetEquivalentUIDinParentConfig() As String
            ' The callee's name differs from this override only in letter case, which Visual Basic
            ' ignores, so it binds to the same IObject member.
            Return CType(MyBase.MyNext("IObject"), IObject).GetEquivalentUIDInParentConfig()
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Sub CompareObjectToParentConfig(ByVal pobjRefObj As IObject, ByVal pobjHighObj As IObject, ByRef phshprocessedObjects As Hashtable, ByRef pobjResult As CompareObjectsResult, ByVal pobjMode As SPF.Server.APIs.ConfigManagement.CompareObjsToHigherConfig.Mode)
            ' phshprocessedObjects and pobjResult are ByRef and forwarded ByRef, so a new
            ' hashtable or result the target assigns replaces the caller's reference.
            CType(MyBase.MyNext("IObject"), IObject).CompareObjectToParentConfig(pobjRefObj, pobjHighObj, phshprocessedObjects, pobjResult, pobjMode)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Function GetMostSpecializedViewDefs() As IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetMostSpecializedViewDefs()
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Function GetIncludesObjects() As IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetIncludesObjects()
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Sub UniqueKeyValidation(ByRef e As CancelEventArgs)
            ' e is ByRef, so a replacement CancelEventArgs assigned by the forwarded validation is
            ' what the caller sees afterwards.
            CType(MyBase.MyNext("IObject"), IObject).UniqueKeyValidation(e)
        End Sub

        <DebuggerStepThrough()> _
        Public Overrides Function IsUniqueKeyUniqueInConfig() As Boolean
            Return CType(MyBase.MyNext("IObject"), IObject).IsUniqueKeyUniqueInConfig()
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Function IsUniqueKeyUnique() As Boolean
            Return CType(MyBase.MyNext("IObject"), IObject).IsUniqueKeyUnique()
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Function IsUniqueChecksOnOBIDandUpdateState(ByVal parrOBIDs As ArrayList) As Boolean
            ' The callee's name is spelled with a different case than this override, and it
            ' resolves to the same member because names in Visual Basic are case-insensitive.
            Return CType(MyBase.MyNext("IObject"), IObject).IsUniqueChecksOnOBIDAndUpdateState(parrOBIDs)
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As ValidateForClaimEventArgs) As Boolean
            ' The ByRef claim args are forwarded ByRef, so both the Boolean result and any
            ' reassigned args come from the target.
            Return CType(MyBase.MyNext("IObject"), IObject).IsObjectBeingClaimedOrPreviouslyClaimed(e)
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pstrRemovedInterfaceUIDs As IEnumerable(Of String), ByVal pstrRemovedPropertyUIDs As IEnumerable(Of String), ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject
            ' The five-argument overload forwards all removal lists as the same IEnumerable
            ' references, so a lazily evaluated sequence is first enumerated inside the target, if
            ' at all.
            Return CType(MyBase.MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pstrRemovedInterfaceUIDs, pstrRemovedPropertyUIDs, pcolRelUidsToExclude)
        End Function

        <DebuggerStepThrough()> _
        Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject
            ' The three-argument overload calls the target's three-argument form directly, without
            ' supplying empty removal lists of its own.
            Return CType(MyBase.MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pcolRelUidsToExclude)
        End Function

    End Class

End Namespace
