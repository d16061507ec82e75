Namespace SPF.Server.Schema.[Interface].Generated
    ''' <summary>
    ''' Base for the IMMSAssemblyChild interface: the parent assemblies at End 1 of
    ''' MMSAssemblyAssemblyChild. IObject members go on to the next layer.
    ''' </summary>
    Public MustInherit Class IMMSAssemblyChildBase
        Inherits SPF.Server.Schema.Model.InterfaceBase
        Implements IMMSAssemblyChild

        ''' <summary>
        ''' The constructor is Protected on a MustInherit class, so only a derived class can build
        ''' this layer. It hands InterfaceBase the interface name "IMMSAssemblyChild" and passes the
        ''' instantiate flag on unchanged, which leaves InterfaceBase to decide whether required
        ''' items are created.
        ''' </summary>
        Protected Sub New(pblnInstantiateRequiredItems As Boolean)
            MyBase.New("IMMSAssemblyChild", pblnInstantiateRequiredItems)
        End Sub

        'Parents at End 1 of MMSAssemblyAssemblyChild
        Public Function GetAssemblyparent() As SPF.Server.Schema.Collections.IObjectDictionary Implements IMMSAssemblyChild.GetAssemblyparent
            ' This form fixes pblnCacheOnly to False and calls the Overridable overload. A
            ' subclass that overrides GetAssemblyparent(Boolean) therefore changes this form too,
            ' through virtual dispatch.
            Return GetAssemblyparent(False)
        End Function

        ''' <summary>
        ''' Both overloads implement IMMSAssemblyChild.GetAssemblyparent, but only this one is
        ''' Overridable, so any change to how parents are found belongs here.
        ''' </summary>
        Public Overridable Function GetAssemblyparent(pblnCacheOnly As Boolean) As SPF.Server.Schema.Collections.IObjectDictionary Implements IMMSAssemblyChild.GetAssemblyparent
            ' This object is the End 2 side of each MMSAssemblyAssemblyChild relationship. The
            ' code takes its End 2 relationships, narrows them to that def name, and GetEnd1s
            ' yields the objects at the opposite end. pblnCacheOnly goes to GetRels as given.
            ' Unlike the members below, the read goes through this layer's own
            ' GetEnd2Relationships, not through MyNext("IObject").
            Return GetEnd2Relationships().GetRels("MMSAssemblyAssemblyChild", pblnCacheOnly).GetEnd1s()
        End Function

        ''' <summary>
        ''' Each member from here on passes the call on to the next IObject layer, MyNext("IObject").
        ''' </summary>
        <DebuggerStepThrough>
        Public Overrides Sub Commit()
            ' MyNext("IObject") is fetched again on every call, since this class has no fields to
            ' hold it. If the result does not implement IObject, CType throws
            ' InvalidCastException. If it is Nothing, the cast yields Nothing and the call throws
            ' NullReferenceException. An IObject layer must therefore be reachable before any
            ' forwarder runs.
            CType(MyBase.MyNext("IObject"), IObject).Commit()
        End Sub

        ''' <summary>
        ''' DebuggerStepThrough makes the debugger step over this thin method, so stepping into
        ''' Validate goes on into the next layer's code.
        ''' </summary>
        <DebuggerStepThrough>
        Public Overrides Function Validate() As Boolean
            ' The Boolean is the next layer's answer as it stands. This layer adds no check of its
            ' own, so IMMSAssemblyChild contributes nothing to validation here.
            Return CType(MyBase.MyNext("IObject"), IObject).Validate()
        End Function

        <DebuggerStepThrough>
        Public Overrides Sub OnValidate(e As SPF.Server.Schema.Model.ValidateEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnValidate(e)
        End Sub

        ''' <summary>
        ''' Delete() and Delete(pblnSuppressEvents) each go to the overload with the same
        ''' parameters. Whatever the parameterless form assumes about suppressing events is decided
        ''' in the next layer, not here.
        ''' </summary>
        <DebuggerStepThrough>
        Public Overrides Sub Delete()
            CType(MyBase.MyNext("IObject"), IObject).Delete()
        End Sub

        ''' <summary>
        ''' OnDeleting takes CancelEventArgs, while OnDelete and OnDeleted take
        ''' SuppressibleEventArgs. This layer forwards each one and neither raises nor reorders them
        ''' itself.
        ''' </summary>
        <DebuggerStepThrough>
        Public Overrides Sub OnDeleting(e As SPF.Server.Schema.Model.CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnDeleting(e)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Sub OnDeleted(e As SPF.Server.Schema.Model.SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnDeleted(e)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Sub OnDelete(e As SPF.Server.Schema.Model.SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnDelete(e)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Sub Delete(pblnSuppressEvents As Boolean)
            CType(MyBase.MyNext("IObject"), IObject).Delete(pblnSuppressEvents)
        End Sub

        ''' <summary>
        ''' Terminate is split the same way as Delete: the parameterless and flagged overloads
        ''' forward separately, so their defaults live in the next layer.
        ''' </summary>
        <DebuggerStepThrough>
        Public Overrides Sub Terminate()
            CType(MyBase.MyNext("IObject"), IObject).Terminate()
        End Sub

        <DebuggerStepThrough>
        Public Overrides Sub OnTerminated(e As SPF.Server.Schema.Model.SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnTerminated(e)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Sub OnTerminate(e As SPF.Server.Schema.Model.SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnTerminate(e)
        End Sub

        ''' <summary>
        ''' OnTerminating is the one Terminate hook that takes CancelEventArgs; OnTerminate and
        ''' OnTerminated take SuppressibleEventArgs. All three are passed on untouched.
        ''' </summary>
        <DebuggerStepThrough>
        Public Overrides Sub OnTerminating(e As SPF.Server.Schema.Model.CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnTerminating(e)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Sub Terminate(pblnSuppressEvents As Boolean)
            CType(MyBase.MyNext("IObject"), IObject).Terminate(pblnSuppressEvents)
        End Sub

        ''' <summary>
        ''' DoDelete forwards on its own. A subclass of this class that overrides Delete does not
        ''' change calls to DoDelete that come through this layer, and the reverse is also true.
        ''' </summary>
        <DebuggerStepThrough>
        Public Overrides Sub DoDelete()
            CType(MyBase.MyNext("IObject"), IObject).DoDelete()
        End Sub

        ''' <summary>
        ''' There are three BeginUpdate overloads, with zero, one and two flags. Each maps to the
        ''' overload of the same arity on the next layer, so pblnValidateClaim and
        ''' pblnSuppressEvents take their defaults there.
        ''' </summary>
        <DebuggerStepThrough>
        Public Overrides Sub BeginUpdate()
            CType(MyBase.MyNext("IObject"), IObject).BeginUpdate()
        End Sub

        <DebuggerStepThrough>
        Public Overrides Sub OnUpdated(e As SPF.Server.Schema.Model.SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnUpdated(e)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Sub OnUpdating(e As SPF.Server.Schema.Model.CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnUpdating(e)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Sub OnUpdatingValidation(e As SPF.Server.Schema.Model.CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnUpdatingValidation(e)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Sub OnUpdate(e As SPF.Server.Schema.Model.UpdateEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnUpdate(e)
        End Sub

        ''' <summary>
        ''' OnCreated, OnCreating, OnCreatingValidation and OnCreate are forwarded one by one.
        ''' OnCreate takes CreateEventArgs, while the others take Cancel or Suppressible args.
        ''' </summary>
        <DebuggerStepThrough>
        Public Overrides Sub OnCreated(e As SPF.Server.Schema.Model.SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCreated(e)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Function GetMethodsForConfig(e As SPF.Server.Schema.Model.GetMethodsArgs) As SPF.Server.Schema.Collections.IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetMethodsForConfig(e)
        End Function

        <DebuggerStepThrough>
        Public Overrides Sub OnGetMethodsForConfig(e As SPF.Server.Schema.Model.GetMethodsArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnGetMethodsForConfig(e)
        End Sub

        ''' <summary>
        ''' RollBack undoes nothing in this layer, since this class holds no state to roll back.
        ''' </summary>
        <DebuggerStepThrough>
        Public Overrides Sub RollBack()
            CType(MyBase.MyNext("IObject"), IObject).RollBack()
        End Sub

        <DebuggerStepThrough>
        Public Overrides Function GetEdgeDefsForRealizedInterfacesForRole(pobjConfig As ISPFConfigurationItem) As SPF.Server.Schema.Collections.IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfacesForRole(pobjConfig)
        End Function

        <DebuggerStepThrough>
        Public Overrides Function GetEdgeDefsForRealizedInterfaces() As SPF.Server.Schema.Collections.IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces()
        End Function

        <DebuggerStepThrough>
        Public Overrides Function GetEdgeDefsForRealizedInterfaces(pblnForRole As Boolean, pobjConfig As ISPFConfigurationItem) As SPF.Server.Schema.Collections.IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces(pblnForRole, pobjConfig)
        End Function

        <DebuggerStepThrough>
        Public Overrides Sub OnCreatingValidation(e As SPF.Server.Schema.Model.CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCreatingValidation(e)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Sub OnCreating(e As SPF.Server.Schema.Model.CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCreating(e)
        End Sub

        ''' <summary>
        ''' Copy has four overloads here (none, graph, container, and graph plus container plus
        ''' flag). Each is sent to its exact match, and the IObject that comes back is returned
        ''' unwrapped.
        ''' </summary>
        <DebuggerStepThrough>
        Public Overrides Function Copy(pobjObjectGraph As SPF.Server.Schema.Collections.IObjectDictionary) As IObject
            Return CType(MyBase.MyNext("IObject"), IObject).Copy(pobjObjectGraph)
        End Function

        ''' <summary>
        ''' This class has no fields, so any state kept between BeginUpdate and FinishUpdate lives
        ''' in the next layer.
        ''' </summary>
        <DebuggerStepThrough>
        Public Overrides Sub FinishUpdate()
            CType(MyBase.MyNext("IObject"), IObject).FinishUpdate()
        End Sub

        <DebuggerStepThrough>
        Public Overrides Function Copy() As IObject
            Return CType(MyBase.MyNext("IObject"), IObject).Copy()
        End Function

        <DebuggerStepThrough>
        Public Overrides Sub OnCopying(e As SPF.Server.Schema.Model.CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCopying(e)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Sub OnCopied(e As SPF.Server.Schema.Model.CopyEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCopied(e)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Sub OnCopy(e As SPF.Server.Schema.Model.CopyEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCopy(e)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Sub BeginUpdate(pblnValidateClaim As Boolean)
            CType(MyBase.MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Sub BeginUpdate(pblnValidateClaim As Boolean, pblnSuppressEvents As Boolean)
            CType(MyBase.MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim, pblnSuppressEvents)
        End Sub

        ''' <summary>
        ''' The per-UID copy decisions are answered entirely by the next layer. IMMSAssemblyChild
        ''' declares no properties here that would need a rule of their own.
        ''' </summary>
        <DebuggerStepThrough>
        Public Overrides Function IsInterfaceToBeCopied(pstrInterfaceDefUID As String) As Boolean
            Return CType(MyBase.MyNext("IObject"), IObject).IsInterfaceToBeCopied(pstrInterfaceDefUID)
        End Function

        <DebuggerStepThrough>
        Public Overrides Sub OnCreate(e As SPF.Server.Schema.Model.CreateEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCreate(e)
        End Sub

        ''' <summary>
        ''' GetRels forwards to the next layer, whereas GetAssemblyparent above reads relationships
        ''' through this layer's GetEnd2Relationships.
        ''' </summary>
        <DebuggerStepThrough>
        Public Overrides Function GetRels(pstrEdgeDefUID As String) As SPF.Server.Schema.Collections.IRelDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetRels(pstrEdgeDefUID)
        End Function

        <DebuggerStepThrough>
        Public Overrides Function IsPropertyToBeCopied(pstrPropertyDefUID As String) As Boolean
            Return CType(MyBase.MyNext("IObject"), IObject).IsPropertyToBeCopied(pstrPropertyDefUID)
        End Function

        <DebuggerStepThrough>
        Public Overrides Sub SetValueOnCopy(pobjNewProperty As SPF.Server.Schema.Model.IProperty, pobjProperty As SPF.Server.Schema.Model.IProperty)
            CType(MyBase.MyNext("IObject"), IObject).SetValueOnCopy(pobjNewProperty, pobjProperty)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Sub SetUIDOnCopy(pobjNewObject As IObject, pobjObject As IObject)
            CType(MyBase.MyNext("IObject"), IObject).SetUIDOnCopy(pobjNewObject, pobjObject)
        End Sub

        ''' <summary>
        ''' pobjGRDDArgs is ByRef here and in the forwarded call. If the next layer assigns a new
        ''' object to it, the caller's variable receives that object.
        ''' </summary>
        <DebuggerStepThrough>
        Public Overrides Function GetRelDefsForDragDrop(pobjSourceObject As IObject, pobjUserAccessGroups As SPF.Server.Schema.Collections.IObjectDictionary, ByRef pobjGRDDArgs As SPF.Server.Schema.Model.GetRelDefsForDragDropArgs) As SPF.Server.Schema.Model.StructuredObjectCollection
            Return CType(MyBase.MyNext("IObject"), IObject).GetRelDefsForDragDrop(pobjSourceObject, pobjUserAccessGroups, pobjGRDDArgs)
        End Function

        <DebuggerStepThrough>
        Public Overrides Sub OnRelationshipRemoved(e As SPF.Server.Schema.Model.RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipRemoved(e)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Sub OnRelationshipRemoving(e As SPF.Server.Schema.Model.RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipRemoving(e)
        End Sub

        ''' <summary>
        ''' OnRelationshipAdding, OnRelationshipAdd and OnRelationshipAdded are all forwarded, but
        ''' this class does not react to a new MMSAssemblyAssemblyChild link in any of them.
        ''' </summary>
        <DebuggerStepThrough>
        Public Overrides Sub OnRelationshipAdded(e As SPF.Server.Schema.Model.RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipAdded(e)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Function GetMethodsForRHMConsideration(pobjValidRoles As SPF.Server.Schema.Collections.IObjectDictionary, e As SPF.Server.Schema.Model.GetMethodsArgs) As SPF.Server.Schema.Collections.IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetMethodsForRHMConsideration(pobjValidRoles, e)
        End Function

        ''' <summary>
        ''' IsDeletedObj and IsTerminated report the next layer's state, because this layer keeps no
        ''' flags of its own.
        ''' </summary>
        <DebuggerStepThrough>
        Public Overrides Function IsDeletedObj() As Boolean
            Return CType(MyBase.MyNext("IObject"), IObject).IsDeletedObj()
        End Function

        <DebuggerStepThrough>
        Public Overrides Function IsTerminated() As Boolean
            Return CType(MyBase.MyNext("IObject"), IObject).IsTerminated()
        End Function

        <DebuggerStepThrough>
        Public Overrides Sub OnRelationshipAdd(e As SPF.Server.Schema.Model.RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipAdd(e)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Sub OnRelationshipAdding(e As SPF.Server.Schema.Model.RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipAdding(e)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Function GetEdgeCount(pstrDefUID As String) As Integer
            Return CType(MyBase.MyNext("IObject"), IObject).GetEdgeCount(pstrDefUID)
        End Function

        <DebuggerStepThrough>
        Public Overrides Function Copy(pobjContainer As SPF.Server.Schema.Collections.IContainer) As IObject
            Return CType(MyBase.MyNext("IObject"), IObject).Copy(pobjContainer)
        End Function

        <DebuggerStepThrough>
        Public Overrides Function Copy(pobjObjectGraph As SPF.Server.Schema.Collections.IObjectDictionary, pobjContainer As SPF.Server.Schema.Collections.IContainer, pblnSuppressEvents As Boolean) As IObject
            Return CType(MyBase.MyNext("IObject"), IObject).Copy(pobjObjectGraph, pobjContainer, pblnSuppressEvents)
        End Function

        <DebuggerStepThrough>
        Public Overrides Sub OnRelationshipUpdating(e As SPF.Server.Schema.Model.RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipUpdating(e)
        End Sub

        ''' <summary>
        ''' GetIconName, OnGetIconNamePrefix and OnGetIconNameSuffix each forward separately, and
        ''' this layer adds no prefix or suffix.
        ''' </summary>
        <DebuggerStepThrough>
        Public Overrides Function GetIconName() As String
            Return CType(MyBase.MyNext("IObject"), IObject).GetIconName()
        End Function

        <DebuggerStepThrough>
        Public Overrides Function OnGetIconNamePrefix() As String
            Return CType(MyBase.MyNext("IObject"), IObject).OnGetIconNamePrefix()
        End Function

        <DebuggerStepThrough>
        Public Overrides Function OnGetIconNameSuffix() As String
            Return CType(MyBase.MyNext("IObject"), IObject).OnGetIconNameSuffix()
        End Function

        <DebuggerStepThrough>
        Public Overrides Function ResolveConflicts(pobjChanges As SPF.Server.Schema.Model.CompareObjectsResult) As IObject
            Return CType(MyBase.MyNext("IObject"), IObject).ResolveConflicts(pobjChanges)
        End Function

        <DebuggerStepThrough>
        Public Overrides Function GetConfig() As ISPFConfigurationItem
            Return CType(MyBase.MyNext("IObject"), IObject).GetConfig()
        End Function

        <DebuggerStepThrough>
        Public Overrides Function GetDomain() As ISPFDomain
            Return CType(MyBase.MyNext("IObject"), IObject).GetDomain()
        End Function

        <DebuggerStepThrough>
        Public Overrides Function GetEquivalentUIDinParentConfig() As String
            ' The member is declared as GetEquivalentUIDinParentConfig but calls
            ' GetEquivalentUIDInParentConfig. Visual Basic names are case-insensitive, so both
            ' spellings bind to the same member.
            Return CType(MyBase.MyNext("IObject"), IObject).GetEquivalentUIDInParentConfig()
        End Function

        <DebuggerStepThrough>
        Public Overrides Sub CompareObjectToParentConfig(pobjRefObj As IObject, pobjHighObj As IObject, ByRef phshprocessedObjects As System.Collections.Hashtable, ByRef pobjResult As SPF.Server.Schema.Model.CompareObjectsResult, pobjMode As SPF.Server.APIs.ConfigManagement.CompareObjsToHigherConfig.Mode)
            ' phshprocessedObjects and pobjResult are ByRef and passed on ByRef. A Hashtable or
            ' result object that the next layer creates or replaces therefore reaches the caller's
            ' variables.
            CType(MyBase.MyNext("IObject"), IObject).CompareObjectToParentConfig(pobjRefObj, pobjHighObj, phshprocessedObjects, pobjResult, pobjMode)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Function GetMostSpecializedViewDefs() As SPF.Server.Schema.Collections.IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetMostSpecializedViewDefs()
        End Function

        <DebuggerStepThrough>
        Public Overrides Function GetIncludesObjects() As SPF.Server.Schema.Collections.IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetIncludesObjects()
        End Function

        <DebuggerStepThrough>
        Public Overrides Sub UniqueKeyValidation(ByRef e As SPF.Server.Schema.Model.CancelEventArgs)
            ' e is ByRef, so a replacement CancelEventArgs assigned by the next layer comes back
            ' to the caller.
            CType(MyBase.MyNext("IObject"), IObject).UniqueKeyValidation(e)
        End Sub

        <DebuggerStepThrough>
        Public Overrides Function IsUniqueKeyUniqueInConfig() As Boolean
            Return CType(MyBase.MyNext("IObject"), IObject).IsUniqueKeyUniqueInConfig()
        End Function

        <DebuggerStepThrough>
        Public Overrides Function IsUniqueKeyUnique() As Boolean
            Return CType(MyBase.MyNext("IObject"), IObject).IsUniqueKeyUnique()
        End Function

        <DebuggerStepThrough>
        Public Overrides Function IsUniqueChecksOnOBIDandUpdateState(parrOBIDs As System.Collections.ArrayList) As Boolean
            ' The declaration says OBIDand and the call says OBIDAnd. Because Visual Basic ignores
            ' case, this is the same member.
            Return CType(MyBase.MyNext("IObject"), IObject).IsUniqueChecksOnOBIDAndUpdateState(parrOBIDs)
        End Function

        <DebuggerStepThrough>
        Public Overrides Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As SPF.Server.Schema.Model.ValidateForClaimEventArgs) As Boolean
            ' The caller gets back two things: the Boolean, and e itself, since e is ByRef and may
            ' have been reassigned by the next layer.
            Return CType(MyBase.MyNext("IObject"), IObject).IsObjectBeingClaimedOrPreviouslyClaimed(e)
        End Function

        <DebuggerStepThrough>
        Public Overrides Function ChangeClassDefinition(pstrTargetClassDefName As String, pstrDomainUID As String, pstrRemovedInterfaceUIDs As IEnumerable(Of String), pstrRemovedPropertyUIDs As IEnumerable(Of String), pcolRelUidsToExclude As IEnumerable(Of String)) As IObject
            ' The five-argument ChangeClassDefinition sends the removed interface and property
            ' UIDs on unchanged. The IObject it returns comes straight from the next layer.
            Return CType(MyBase.MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pstrRemovedInterfaceUIDs, pstrRemovedPropertyUIDs, pcolRelUidsToExclude)
        End Function

        <DebuggerStepThrough>
        Public Overrides Function ChangeClassDefinition(pstrTargetClassDefName As String, pstrDomainUID As String, pcolRelUidsToExclude As IEnumerable(Of String)) As IObject
            ' The three-argument overload goes to the next layer's three-argument overload, not to
            ' the five-argument one, so both paths are decided there.
            Return CType(MyBase.MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pcolRelUidsToExclude)
        End Function
    End Class
End Namespace
