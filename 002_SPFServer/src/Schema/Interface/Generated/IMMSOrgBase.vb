' Defines an abstract base for objects exposing IMMSOrg. Its constructor registers the interface
' name "IMMSOrg" with InterfaceBase, and it carries one string property, MMSOrgID, kept in the
' inherited Properties collection. Every other member is an override that calls MyNext("IObject"),
' casts the result to IObject and passes its arguments through unchanged, returning whatever that
' object returns. The lookup is repeated on each call, so nothing about the next object is cached
' here. A derived class can override these members again; one that does not simply delegates.
Option Explicit On
Option Strict On

Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model

Namespace Schema.Interface.Generated
''' <summary>
''' Base interface, should contain no methods except those needed for instantiation and initialization.  No further Methods or Properties should be added in this file.
''' </summary>
''' <remarks></remarks>
    Public MustInherit Class IMMSOrgBase
        Inherits SPF.Server.Schema.Model.InterfaceBase
        Implements IMMSOrg

        ''' <summary>
        ''' The constructor is Protected because the class is MustInherit. The flag goes to
        ''' InterfaceBase together with the interface name, so the base constructor's handling of
        ''' required items finishes before any derived constructor body runs.
        ''' </summary>
        Protected Sub New(pblnInstantiateRequiredItems As Boolean)
            MyBase.New("IMMSOrg", pblnInstantiateRequiredItems)
        End Sub
        ''' <summary>
        ''' The value is not held in a field. It lives in the inherited Properties collection under
        ''' the key "MMSOrgID", so anything that reads or writes that entry directly sees the same
        ''' value.
        ''' </summary>
        Public Overridable Property MMSOrgID As String Implements IMMSOrg.MMSOrgID
            Get
                ' The getter passes False as the second lookup argument and then checks for
                ' Nothing, so an object with no such entry reads as unset instead of failing here.
                Dim MyProp As IProperty = Properties.Item("MMSOrgID", False)
                If MyProp Is Nothing Then
                    ' CType(Nothing, String) is just Nothing, so callers get Nothing when the
                    ' property entry is absent.
                    Return CType(Nothing, String)
                Else
                    ' Value is an Object, and Option Strict On requires this explicit conversion.
                    ' CType converts at run time and raises InvalidCastException if the stored
                    ' value has no conversion to String.
                    Return CType(MyProp.Value, String)
                End If
            End Get
            Set(ByVal Value As String)
                ' Unlike the getter, the setter uses the one-argument lookup and writes straight
                ' to Value. The CType here is an identity conversion, because Value is already a
                ' String.
                Properties.Item("MMSOrgID").Value = CType(Value, String)
            End Set
        End Property

        ''' <summary>
        ''' DebuggerStepThrough makes the debugger step over each of these one-line forwarders and
        ''' into the target's code. A breakpoint set inside one of them is still honoured.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Sub Commit()
            ' This is the pattern used by every override below. If MyNext returns Nothing, CType
            ' yields Nothing and the member call raises NullReferenceException. If it returns an
            ' object that is not an IObject, CType raises InvalidCastException.
            CType(MyNext("IObject"), IObject).Commit()
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function Validate() As Boolean
            ' Validate is written without parentheses, but VB still invokes it, and its Boolean
            ' result is returned unchanged.
            Return CType(MyNext("IObject"), IObject).Validate
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnValidate(ByVal e As SPF.Server.Schema.Model.ValidateEventArgs)
            ' The validation event argument is handed on as-is. This class adds no checks of its
            ' own before or after the next object handles it.
            CType(MyNext("IObject"), IObject).OnValidate(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub Delete()
            ' The parameterless Delete forwards to the parameterless Delete of the next object. It
            ' is not routed through the Boolean overload further down, so any difference between
            ' the two overloads is decided by the target.
            CType(MyNext("IObject"), IObject).Delete()
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnDeleting(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
            ' The cancellable "ing" handlers, the suppressible past-tense handlers and the plain
            ' handlers for deleting each forward separately. Their relative order is therefore
            ' fixed by whoever raises them, not by this class.
            CType(MyNext("IObject"), IObject).OnDeleting(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnDeleted(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
            CType(MyNext("IObject"), IObject).OnDeleted(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnDelete(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
            CType(MyNext("IObject"), IObject).OnDelete(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub Delete(ByVal pblnSuppressEvents As Boolean)
            ' Overload resolution selects the IObject Delete that takes a Boolean, and the
            ' suppression flag passes through unchanged. No default value is supplied here.
            CType(MyNext("IObject"), IObject).Delete(pblnSuppressEvents)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub Terminate()
            ' Terminate mirrors Delete, with a parameterless form and a Boolean form, each
            ' forwarded to its own counterpart.
            CType(MyNext("IObject"), IObject).Terminate()
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnTerminated(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
            CType(MyNext("IObject"), IObject).OnTerminated(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnTerminate(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
            CType(MyNext("IObject"), IObject).OnTerminate(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnTerminating(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
            CType(MyNext("IObject"), IObject).OnTerminating(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub Terminate(ByVal pblnSuppressEvents As Boolean)
            ' Terminate(Boolean) passes the suppression flag unchanged to the matching overload of
            ' the next object.
            CType(MyNext("IObject"), IObject).Terminate(pblnSuppressEvents)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub DoDelete()
            ' DoDelete is forwarded separately from Delete. Calling one here does not call the
            ' other.
            CType(MyNext("IObject"), IObject).DoDelete()
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub BeginUpdate()
            ' BeginUpdate has three overloads in this class. Each forwards to the IObject overload
            ' with the same parameter list and does not chain to the others locally. FinishUpdate
            ' and RollBack are likewise separate pass-throughs.
            CType(MyNext("IObject"), IObject).BeginUpdate()
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnUpdated(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
            CType(MyNext("IObject"), IObject).OnUpdated(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnUpdating(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
            CType(MyNext("IObject"), IObject).OnUpdating(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnUpdatingValidation(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
            CType(MyNext("IObject"), IObject).OnUpdatingValidation(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnUpdate(ByVal e As SPF.Server.Schema.Model.UpdateEventArgs)
            ' The update event handlers, from OnUpdating through OnUpdate, follow the same pattern
            ' as the delete handlers, with one forwarder per handler.
            CType(MyNext("IObject"), IObject).OnUpdate(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnCreated(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
            CType(MyNext("IObject"), IObject).OnCreated(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetMethodsForConfig(ByVal e As SPF.Server.Schema.Model.GetMethodsArgs) As SPF.Server.Schema.Collections.IObjectDictionary
            ' The dictionary returned comes straight from the next object. This class neither
            ' filters nor copies it.
            Return CType(MyNext("IObject"), IObject).GetMethodsForConfig(e)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnGetMethodsForConfig(ByVal e As SPF.Server.Schema.Model.GetMethodsArgs)
            CType(MyNext("IObject"), IObject).OnGetMethodsForConfig(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub RollBack()
            CType(MyNext("IObject"), IObject).RollBack()
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetEdgeDefsForRealizedInterfacesForRole(ByVal pobjConfig As SPF.Server.Schema.Interface.Generated.ISPFConfigurationItem) As SPF.Server.Schema.Collections.IObjectDictionary
            ' The three GetEdgeDefsForRealizedInterfaces-style overloads each forward
            ' independently. The role-specific one is not expressed here as a call to the
            ' two-argument form.
            Return CType(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfacesForRole(pobjConfig)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function GetEdgeDefsForRealizedInterfaces() As SPF.Server.Schema.Collections.IObjectDictionary
            Return CType(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function GetEdgeDefsForRealizedInterfaces(ByVal pblnForRole As Boolean, ByVal pobjConfig As SPF.Server.Schema.Interface.Generated.ISPFConfigurationItem) As SPF.Server.Schema.Collections.IObjectDictionary
            Return CType(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces(pblnForRole, pobjConfig)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnCreatingValidation(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
            CType(MyNext("IObject"), IObject).OnCreatingValidation(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnCreating(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
            CType(MyNext("IObject"), IObject).OnCreating(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function Copy(ByVal pobjObjectGraph As SPF.Server.Schema.Collections.IObjectDictionary) As IObject
            ' Copy has four overloads here, taking nothing, a graph, a container, or all three
            ' with a suppression flag. Each maps one-to-one onto the same signature on the next
            ' object, and the new IObject is returned without being wrapped.
            Return CType(MyNext("IObject"), IObject).Copy(pobjObjectGraph)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub FinishUpdate()
            CType(MyNext("IObject"), IObject).FinishUpdate()
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function Copy() As IObject
            Return CType(MyNext("IObject"), IObject).Copy()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnCopying(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
            CType(MyNext("IObject"), IObject).OnCopying(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnCopied(ByVal e As SPF.Server.Schema.Model.CopyEventArgs)
            CType(MyNext("IObject"), IObject).OnCopied(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnCopy(ByVal e As SPF.Server.Schema.Model.CopyEventArgs)
            CType(MyNext("IObject"), IObject).OnCopy(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean)
            ' Passing only the claim-validation flag reaches the one-argument BeginUpdate of the
            ' next object. It does not supply a suppression value itself.
            CType(MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean, ByVal pblnSuppressEvents As Boolean)
            CType(MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim, pblnSuppressEvents)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function IsInterfaceToBeCopied(ByVal pstrInterfaceDefUID As String) As Boolean
            ' Copy-related decisions are answered entirely by the next object. These include
            ' whether an interface or property is copied and how values and UIDs are set on the
            ' copy.
            Return CType(MyNext("IObject"), IObject).IsInterfaceToBeCopied(pstrInterfaceDefUID)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnCreate(ByVal e As SPF.Server.Schema.Model.CreateEventArgs)
            CType(MyNext("IObject"), IObject).OnCreate(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetRels(ByVal pstrEdgeDefUID As String) As SPF.Server.Schema.Collections.IRelDictionary
            Return CType(MyNext("IObject"), IObject).GetRels(pstrEdgeDefUID)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsPropertyToBeCopied(ByVal pstrPropertyDefUID As String) As Boolean
            Return CType(MyNext("IObject"), IObject).IsPropertyToBeCopied(pstrPropertyDefUID)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub SetValueOnCopy(ByVal pobjNewProperty As SPF.Server.Schema.Model.IProperty, ByVal pobjProperty As SPF.Server.Schema.Model.IProperty)
            CType(MyNext("IObject"), IObject).SetValueOnCopy(pobjNewProperty, pobjProperty)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub SetUIDOnCopy(ByVal pobjNewObject As IObject, ByVal pobjObject As IObject)
            CType(MyNext("IObject"), IObject).SetUIDOnCopy(pobjNewObject, pobjObject)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetRelDefsForDragDrop(ByVal pobjSourceObject As IObject, ByVal pobjUserAccessGroups As SPF.Server.Schema.Collections.IObjectDictionary, ByRef pobjGRDDArgs As SPF.Server.Schema.Model.GetRelDefsForDragDropArgs) As SPF.Server.Schema.Model.StructuredObjectCollection
            ' pobjGRDDArgs is ByRef here. A replacement assigned by the next implementation
            ' reaches this method's caller only if that implementation's parameter is also ByRef.
            Return CType(MyNext("IObject"), IObject).GetRelDefsForDragDrop(pobjSourceObject, pobjUserAccessGroups, pobjGRDDArgs)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnRelationshipRemoved(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
            ' The relationship notifications each forward one-to-one with the same RelEventArgs.
            ' These include the adding, add, added, removing, removed and updating variants.
            CType(MyNext("IObject"), IObject).OnRelationshipRemoved(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnRelationshipRemoving(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
            CType(MyNext("IObject"), IObject).OnRelationshipRemoving(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnRelationshipAdded(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
            CType(MyNext("IObject"), IObject).OnRelationshipAdded(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetMethodsForRHMConsideration(ByVal pobjValidRoles As SPF.Server.Schema.Collections.IObjectDictionary, ByVal e As SPF.Server.Schema.Model.GetMethodsArgs) As SPF.Server.Schema.Collections.IObjectDictionary
            Return CType(MyNext("IObject"), IObject).GetMethodsForRHMConsideration(pobjValidRoles, e)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsDeletedObj() As Boolean
            ' State queries such as IsDeletedObj and IsTerminated keep no local state. Each call
            ' asks the next object afresh.
            Return CType(MyNext("IObject"), IObject).IsDeletedObj()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsTerminated() As Boolean
            Return CType(MyNext("IObject"), IObject).IsTerminated()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnRelationshipAdd(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
            CType(MyNext("IObject"), IObject).OnRelationshipAdd(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnRelationshipAdding(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
            CType(MyNext("IObject"), IObject).OnRelationshipAdding(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetEdgeCount(ByVal pstrDefUID As String) As Integer
            ' The edge count for the given definition UID is whatever the next object reports.
            ' This class does no counting of its own.
            Return CType(MyNext("IObject"), IObject).GetEdgeCount(pstrDefUID)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function Copy(ByVal pobjContainer As SPF.Server.Schema.Collections.IContainer) As IObject
            Return CType(MyNext("IObject"), IObject).Copy(pobjContainer)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function Copy(ByVal pobjObjectGraph As SPF.Server.Schema.Collections.IObjectDictionary, ByVal pobjContainer As SPF.Server.Schema.Collections.IContainer, ByVal pblnSuppressEvents As Boolean) As IObject
            Return CType(MyNext("IObject"), IObject).Copy(pobjObjectGraph, pobjContainer, pblnSuppressEvents)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnRelationshipUpdating(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
            CType(MyNext("IObject"), IObject).OnRelationshipUpdating(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetIconName() As String
            ' The icon name and its prefix and suffix hooks are separate forwarders. Overriding
            ' GetIconName in a derived class therefore does not by itself change what the prefix
            ' and suffix hooks return.
            Return CType(MyNext("IObject"), IObject).GetIconName()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function OnGetIconNamePrefix() As String
            Return CType(MyNext("IObject"), IObject).OnGetIconNamePrefix()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function OnGetIconNameSuffix() As String
            Return CType(MyNext("IObject"), IObject).OnGetIconNameSuffix()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function ResolveConflicts(ByVal pobjChanges As SPF.Server.Schema.Model.CompareObjectsResult) As IObject
            ' Conflict resolution returns the IObject produced by the next object for the given
            ' comparison result, unchanged.
            Return CType(MyNext("IObject"), IObject).ResolveConflicts(pobjChanges)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function GetConfig() As SPF.Server.Schema.Interface.Generated.ISPFConfigurationItem
            Return CType(MyNext("IObject"), IObject).GetConfig()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function GetDomain() As SPF.Server.Schema.Interface.Generated.ISPFDomain
            Return CType(MyNext("IObject"), IObject).GetDomain()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function GetEquivalentUIDinParentConfig() As String
            ' The target is spelled GetEquivalentUIDInParentConfig while the override ends in
            ' "inParentConfig". VB identifiers are case-insensitive, so both names denote the same
            ' member.
            Return CType(MyNext("IObject"), IObject).GetEquivalentUIDInParentConfig()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub CompareObjectToParentConfig(ByVal pobjRefObj As IObject, ByVal pobjHighObj As IObject, ByRef phshprocessedObjects As System.Collections.Hashtable, ByRef pobjResult As SPF.Server.Schema.Model.CompareObjectsResult, ByVal pobjMode As SPF.Server.APIs.ConfigManagement.CompareObjsToHigherConfig.Mode)
            ' The hashtable of processed objects and the result are ByRef. Whether a reassignment
            ' made by the next object reaches the caller depends on the target's parameters also
            ' being ByRef. Changes made to the same instances are seen either way.
            CType(MyNext("IObject"), IObject).CompareObjectToParentConfig(pobjRefObj, pobjHighObj, phshprocessedObjects, pobjResult, pobjMode)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetMostSpecializedViewDefs() As SPF.Server.Schema.Collections.IObjectDictionary
            Return CType(MyNext("IObject"), IObject).GetMostSpecializedViewDefs()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function GetIncludesObjects() As SPF.Server.Schema.Collections.IObjectDictionary
            Return CType(MyNext("IObject"), IObject).GetIncludesObjects()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub UniqueKeyValidation(ByRef e As SPF.Server.Schema.Model.CancelEventArgs)
            ' The event argument is ByRef on this override and is passed to the next object's
            ' UniqueKeyValidation as it is.
            CType(MyNext("IObject"), IObject).UniqueKeyValidation(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function IsUniqueKeyUniqueInConfig() As Boolean
            ' The two uniqueness checks, within the configuration and in general, forward
            ' separately. Neither is implemented here in terms of the other.
            Return CType(MyNext("IObject"), IObject).IsUniqueKeyUniqueInConfig()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsUniqueKeyUnique() As Boolean
            Return CType(MyNext("IObject"), IObject).IsUniqueKeyUnique()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsUniqueChecksOnOBIDandUpdateState(ByVal parrOBIDs As System.Collections.ArrayList) As Boolean
            ' The capitalisation differs from the override name (OBIDAnd versus OBIDand), but
            ' case-insensitivity makes this the same member. The ArrayList of OBIDs is passed
            ' through unchanged.
            Return CType(MyNext("IObject"), IObject).IsUniqueChecksOnOBIDAndUpdateState(parrOBIDs)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As SPF.Server.Schema.Model.ValidateForClaimEventArgs) As Boolean
            ' The claim-validation argument is ByRef here. The Boolean answer comes entirely from
            ' the next object.
            Return CType(MyNext("IObject"), IObject).IsObjectBeingClaimedOrPreviouslyClaimed(e)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pstrRemovedInterfaceUIDs As System.Collections.Generic.IEnumerable(Of String), ByVal pstrRemovedPropertyUIDs As System.Collections.Generic.IEnumerable(Of String), ByVal pcolRelUidsToExclude As System.Collections.Generic.IEnumerable(Of String)) As IObject
            ' This longer overload also passes the removed interface and property UIDs. All five
            ' arguments go through in the same order, and the IObject that comes back is returned
            ' without inspection.
            Return CType(MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pstrRemovedInterfaceUIDs, pstrRemovedPropertyUIDs, pcolRelUidsToExclude)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pcolRelUidsToExclude As System.Collections.Generic.IEnumerable(Of String)) As IObject
            ' The shorter overload forwards to the three-argument form on the next object. It does
            ' not call the five-argument overload above with empty removal lists.
            Return CType(MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pcolRelUidsToExclude)
        End Function

    End Class

End Namespace
