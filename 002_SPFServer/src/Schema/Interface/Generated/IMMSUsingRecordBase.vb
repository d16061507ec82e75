' Gives a usage record typed access to its start time, end time and purpose, and lets it reach the
' login record and machine it is related to. All object lifecycle, copy, validation and
' configuration behaviour is handed to the IObject in the chain. Property getters look the value
' up by name in the Properties collection and tolerate its absence, while setters write through
' the same collection. The relationship getters search the relationships where this object is End2
' and return the End1 object viewed as IObject. Each member of the Methods region forwards its
' arguments unchanged to the object returned by MyBase.MyNext("IObject"), so behaviour comes from
' that object, not from this class.
Imports System.Collections.Generic
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.APIs.ConfigManagement.CompareObjsToHigherConfig
Imports SPF.Server.Schema.Model.PropertyTypes

Namespace Schema.Interface.Generated

    ''' <summary>
    ''' Declared MustInherit, so it is only used through subclasses; it gets its property and
    ''' relationship plumbing from InterfaceBase and its public contract from IMMSUsingRecord, which
    ''' every member here implements or overrides.
    ''' </summary>
    Public MustInherit Class IMMSUsingRecordBase : Inherits InterfaceBase : Implements IMMSUsingRecord

#Region "Constructors"

        ''' <summary>
        ''' Protected, so only subclasses can construct it; the flag is not interpreted here and is
        ''' only handed on to the base constructor.
        ''' </summary>
        Protected Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            ' Passes the fixed interface name "IMMSUsingRecord" with the caller's flag, so each
            ' subclass instance is registered under this interface name whatever the subclass is
            ' called.
            MyBase.new("IMMSUsingRecord", pblnInstantiateRequiredItems)
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Start of the usage period; the same lookup, cast and write pattern is repeated for the
        ''' end time and the purpose below.
        ''' </summary>
        Public Overridable Property MMSUsingStartTime() As DateTimeType Implements IMMSUsingRecord.MMSUsingStartTime
            Get
                ' The second argument False is passed on this lookup, and the result is then
                ' tested for Nothing, so a missing property is treated as a normal case rather
                ' than an error.
                Dim e As IProperty = Properties("MMSUsingStartTime", False)
                If e Is Nothing Then
                    ' An absent property and a property whose value is Nothing both reach the
                    ' caller as Nothing, so callers cannot tell the two apart from this getter.
                    Return Nothing
                Else
                    ' CType performs a checked conversion, so a stored value that is not a
                    ' DateTimeType raises InvalidCastException instead of returning Nothing.
                    Return CType(e.Value, DateTimeType)
                End If
            End Get
            Set(ByVal Value As DateTimeType)
                ' The setter uses the single-argument indexer and assigns straight to Value with
                ' no Nothing check, unlike the getter; what happens for a missing property depends
                ' entirely on that indexer.
                Properties("MMSUsingStartTime").Value = Value
            End Set
        End Property

        Public Overridable Property MMSUsingEndTime() As DateTimeType Implements IMMSUsingRecord.MMSUsingEndTime
            Get
                ' No ordering rule is enforced here or in the setter: an end time earlier than the
                ' start time is stored as given.
                Dim e As IProperty = Properties("MMSUsingEndTime", False)
                If e Is Nothing Then
                    Return Nothing
                Else
                    Return CType(e.Value, DateTimeType)
                End If
            End Get
            Set(ByVal Value As DateTimeType)
                Properties("MMSUsingEndTime").Value = Value
            End Set
        End Property

        Public Overridable Property MMSUsingPurpose() As String Implements IMMSUsingRecord.MMSUsingPurpose
            Get
                ' Same guarded lookup as the time properties, so a missing purpose yields Nothing
                ' rather than an exception.
                Dim e As IProperty = Properties("MMSUsingPurpose", False)
                If e Is Nothing Then
                    Return Nothing
                Else
                    ' CStr converts the stored value to String; a value that cannot be converted
                    ' raises InvalidCastException.
                    Return CStr(e.Value)
                End If
            End Get
            Set(ByVal Value As String)
                Properties("MMSUsingPurpose").Value = Value
            End Set
        End Property

        ''' <summary>
        ''' Convenience overload that always passes False for the cache-only flag, so it behaves
        ''' exactly as GetLoginrecord(False).
        ''' </summary>
        Public Function GetLoginrecord() As IObject Implements IMMSUsingRecord.GetLoginrecord
            Return GetLoginrecord(False)
        End Function

        ''' <summary>
        ''' Overridable, and the parameterless overload routes through it, so a subclass that
        ''' overrides this one changes both overloads.
        ''' </summary>
        Public Overridable Function GetLoginrecord(ByVal pblnCacheOnly As Boolean) As IObject Implements IMMSUsingRecord.GetLoginrecord
            ' Only relationships where this object is End2 are searched, by the relationship
            ' definition name "MMSLoginUsingRecord"; pblnCacheOnly is passed through untouched to
            ' GetRel.
            Dim e As IRel = GetEnd2Relationships().GetRel("MMSLoginUsingRecord", pblnCacheOnly)
            If e IsNot Nothing Then
                ' The login record is the opposite end, End1, and is returned through its IObject
                ' interface rather than as the raw End1 object.
                Return e.GetEnd1().ToInterface("IObject")
            Else
                ' Nothing means no matching relationship was found, for example when the
                ' cache-only lookup finds nothing cached.
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Convenience overload fixed to pblnCacheOnly = False; it calls the overridable overload
        ''' below, so overriding that one covers both.
        ''' </summary>
        Public Function GetMachine() As IObject Implements IMMSUsingRecord.GetMachine
            Return GetMachine(False)
        End Function

        Public Overridable Function GetMachine(ByVal pblnCacheOnly As Boolean) As IObject Implements IMMSUsingRecord.GetMachine
            ' Same End2 search as GetLoginrecord, but by the relationship definition name
            ' "MMSMachineUsingRecord", so the machine is the End1 of that relationship.
            Dim e As IRel = GetEnd2Relationships().GetRel("MMSMachineUsingRecord", pblnCacheOnly)
            If e IsNot Nothing Then
                ' Returned through ToInterface("IObject"); if several matching relationships
                ' exist, which one GetRel picks is decided inside GetRel.
                Return e.GetEnd1().ToInterface("IObject")
            Else
                Return Nothing
            End If
        End Function

#End Region

#Region "Methods"

        ''' <summary>
        ''' DebuggerStepThrough makes the debugger step over this forwarding body, so stepping into
        ''' Commit lands directly in the next object's implementation.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Sub Commit()
            ' The result of MyNext is cast with CType: if it returns Nothing the call raises
            ' NullReferenceException, and if it is not an IObject the cast raises
            ' InvalidCastException; the same holds for every forwarding member below.
            CType(MyBase.MyNext("IObject"), IObject).Commit()
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function Validate() As Boolean
            ' The validation result is whatever the next object returns; this class adds no checks
            ' of its own, even on start and end times.
            Return CType(MyBase.MyNext("IObject"), IObject).Validate()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnValidate(ByVal e As ValidateEventArgs)
            ' The event arguments object is passed on as is, so anything the next object records
            ' on it is visible to the caller.
            CType(MyBase.MyNext("IObject"), IObject).OnValidate(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub Delete()
            ' Delete and its overloads and event hooks below all defer to the next object, so the
            ' order of deleting, delete and deleted notifications is decided there.
            CType(MyBase.MyNext("IObject"), IObject).Delete()
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnDeleting(ByVal e As CancelEventArgs)
            ' Passing the same CancelEventArgs instance lets a cancellation set by the next object
            ' reach whoever raised this event.
            CType(MyBase.MyNext("IObject"), IObject).OnDeleting(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnDeleted(ByVal e As SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnDeleted(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnDelete(ByVal e As SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnDelete(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub Delete(ByVal pblnSuppressEvents As Boolean)
            ' The suppress-events flag is forwarded unchanged, so this overload and the
            ' parameterless Delete may behave differently only through the next object.
            CType(MyBase.MyNext("IObject"), IObject).Delete(pblnSuppressEvents)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub Terminate()
            ' Terminate and its overloads below mirror the Delete group: no state is touched here
            ' and the flag is forwarded unchanged.
            CType(MyBase.MyNext("IObject"), IObject).Terminate()
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnTerminated(ByVal e As SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnTerminated(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnTerminate(ByVal e As SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnTerminate(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnTerminating(ByVal e As CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnTerminating(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub Terminate(ByVal pblnSuppressEvents As Boolean)
            CType(MyBase.MyNext("IObject"), IObject).Terminate(pblnSuppressEvents)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub DoDelete()
            CType(MyBase.MyNext("IObject"), IObject).DoDelete()
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub BeginUpdate()
            ' BeginUpdate overloads here and further down all forward to their matching overload
            ' on the next object, keeping the caller's choice of claim validation and event
            ' suppression.
            CType(MyBase.MyNext("IObject"), IObject).BeginUpdate()
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnUpdated(ByVal e As SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnUpdated(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnUpdating(ByVal e As CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnUpdating(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnUpdatingValidation(ByVal e As CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnUpdatingValidation(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnUpdate(ByVal e As UpdateEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnUpdate(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnCreated(ByVal e As SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCreated(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetMethodsForConfig(ByVal e As GetMethodsArgs) As IObjectDictionary
            ' The dictionary of methods is produced entirely by the next object; this override
            ' neither filters nor adds entries.
            Return CType(MyBase.MyNext("IObject"), IObject).GetMethodsForConfig(e)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnGetMethodsForConfig(ByVal e As GetMethodsArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnGetMethodsForConfig(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub RollBack()
            ' RollBack is forwarded like Commit, so whatever undo the next object performs covers
            ' this interface's properties too.
            CType(MyBase.MyNext("IObject"), IObject).RollBack()
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetEdgeDefsForRealizedInterfacesForRole(ByVal pobjConfig As ISPFConfigurationItem) As IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfacesForRole(pobjConfig)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function GetEdgeDefsForRealizedInterfaces() As IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function GetEdgeDefsForRealizedInterfaces(ByVal pblnForRole As Boolean, ByVal pobjConfig As ISPFConfigurationItem) As IObjectDictionary
            ' Both the role flag and the configuration item are forwarded, so this overload and
            ' the two shorter ones above reach separate overloads on the next object.
            Return CType(MyBase.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces(pblnForRole, pobjConfig)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnCreatingValidation(ByVal e As CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCreatingValidation(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnCreating(ByVal e As CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCreating(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function Copy(ByVal pobjObjectGraph As IObjectDictionary) As IObject
            ' Each Copy overload here and below forwards to the matching overload, so the object
            ' graph, container and suppress flag reach the next object unchanged.
            Return CType(MyBase.MyNext("IObject"), IObject).Copy(pobjObjectGraph)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub FinishUpdate()
            CType(MyBase.MyNext("IObject"), IObject).FinishUpdate()
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function Copy() As IObject
            Return CType(MyBase.MyNext("IObject"), IObject).Copy()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnCopying(ByVal e As CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCopying(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnCopied(ByVal e As CopyEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCopied(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnCopy(ByVal e As CopyEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCopy(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean)
            CType(MyBase.MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean, ByVal pblnSuppressEvents As Boolean)
            ' Two-flag form of BeginUpdate; the argument order is preserved exactly, so swapping
            ' the booleans in a caller would silently change behaviour.
            CType(MyBase.MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim, pblnSuppressEvents)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function IsInterfaceToBeCopied(ByVal pstrInterfaceDefUID As String) As Boolean
            ' Whether an interface is copied is decided by the next object; this class has no copy
            ' rules of its own.
            Return CType(MyBase.MyNext("IObject"), IObject).IsInterfaceToBeCopied(pstrInterfaceDefUID)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnCreate(ByVal e As CreateEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCreate(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetRels(ByVal pstrEdgeDefUID As String) As IRelDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetRels(pstrEdgeDefUID)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsPropertyToBeCopied(ByVal pstrPropertyDefUID As String) As Boolean
            Return CType(MyBase.MyNext("IObject"), IObject).IsPropertyToBeCopied(pstrPropertyDefUID)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub SetValueOnCopy(ByVal pobjNewProperty As IProperty, ByVal pobjProperty As IProperty)
            ' New property first, source property second, matching the order the next object's
            ' SetValueOnCopy expects.
            CType(MyBase.MyNext("IObject"), IObject).SetValueOnCopy(pobjNewProperty, pobjProperty)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub SetUIDOnCopy(ByVal pobjNewObject As IObject, ByVal pobjObject As IObject)
            CType(MyBase.MyNext("IObject"), IObject).SetUIDOnCopy(pobjNewObject, pobjObject)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetRelDefsForDragDrop(ByVal pobjSourceObject As IObject, ByVal pobjUserAccessGroups As IObjectDictionary, ByRef pobjGRDDArgs As GetRelDefsForDragDropArgs) As StructuredObjectCollection
            ' pobjGRDDArgs is ByRef and is forwarded ByRef, so if the next object replaces the
            ' args instance the caller sees the replacement.
            Return CType(MyBase.MyNext("IObject"), IObject).GetRelDefsForDragDrop(pobjSourceObject, pobjUserAccessGroups, pobjGRDDArgs)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnRelationshipRemoved(ByVal e As RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipRemoved(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnRelationshipRemoving(ByVal e As RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipRemoving(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnRelationshipAdded(ByVal e As RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipAdded(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetMethodsForRHMConsideration(ByVal pobjValidRoles As IObjectDictionary, ByVal e As GetMethodsArgs) As IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetMethodsForRHMConsideration(pobjValidRoles, e)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsDeletedObj() As Boolean
            Return CType(MyBase.MyNext("IObject"), IObject).IsDeletedObj()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsTerminated() As Boolean
            Return CType(MyBase.MyNext("IObject"), IObject).IsTerminated()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnRelationshipAdd(ByVal e As RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipAdd(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnRelationshipAdding(ByVal e As RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipAdding(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetEdgeCount(ByVal pstrDefUID As String) As Integer
            ' The count for the given definition UID comes straight from the next object; no
            ' relationship lookup happens here.
            Return CType(MyBase.MyNext("IObject"), IObject).GetEdgeCount(pstrDefUID)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function Copy(ByVal pobjContainer As IContainer) As IObject
            Return CType(MyBase.MyNext("IObject"), IObject).Copy(pobjContainer)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function Copy(ByVal pobjObjectGraph As IObjectDictionary, ByVal pobjContainer As IContainer, ByVal pblnSuppressEvents As Boolean) As IObject
            ' Three-argument copy used when the graph, target container and event suppression are
            ' all supplied together.
            Return CType(MyBase.MyNext("IObject"), IObject).Copy(pobjObjectGraph, pobjContainer, pblnSuppressEvents)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnRelationshipUpdating(ByVal e As RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipUpdating(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetIconName() As String
            Return CType(MyBase.MyNext("IObject"), IObject).GetIconName()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function OnGetIconNamePrefix() As String
            Return CType(MyBase.MyNext("IObject"), IObject).OnGetIconNamePrefix()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function OnGetIconNameSuffix() As String
            Return CType(MyBase.MyNext("IObject"), IObject).OnGetIconNameSuffix()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function ResolveConflicts(ByVal pobjChanges As CompareObjectsResult) As IObject
            ' The comparison result is handed over unchanged and the returned object is whatever
            ' the next object produces.
            Return CType(MyBase.MyNext("IObject"), IObject).ResolveConflicts(pobjChanges)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function GetConfig() As ISPFConfigurationItem
            Return CType(MyBase.MyNext("IObject"), IObject).GetConfig()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function GetDomain() As ISPFDomain
            Return CType(MyBase.MyNext("IObject"), IObject).GetDomain()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function GetEquivalentUIDinParentConfig() As String
            ' Visual Basic names are case-insensitive, so the different capitalisation here still
            ' calls the same GetEquivalentUIDinParentConfig member on the next object.
            Return CType(MyBase.MyNext("IObject"), IObject).GetEquivalentUIDInParentConfig()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub CompareObjectToParentConfig(ByVal pobjRefObj As IObject, ByVal pobjHighObj As IObject, ByRef phshprocessedObjects As Hashtable, ByRef pobjResult As CompareObjectsResult, ByVal pobjMode As Mode)
            ' The hashtable of processed objects and the result are ByRef and forwarded ByRef, so
            ' objects marked or results gathered by the next object accumulate in the caller's
            ' variables.
            CType(MyBase.MyNext("IObject"), IObject).CompareObjectToParentConfig(pobjRefObj, pobjHighObj, phshprocessedObjects, pobjResult, pobjMode)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetMostSpecializedViewDefs() As IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetMostSpecializedViewDefs()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function GetIncludesObjects() As IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetIncludesObjects()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub UniqueKeyValidation(ByRef e As CancelEventArgs)
            ' The CancelEventArgs is ByRef and forwarded ByRef, so both changes to it and a
            ' replacement instance propagate back to the caller.
            CType(MyBase.MyNext("IObject"), IObject).UniqueKeyValidation(e)
        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function IsUniqueKeyUniqueInConfig() As Boolean
            Return CType(MyBase.MyNext("IObject"), IObject).IsUniqueKeyUniqueInConfig()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsUniqueKeyUnique() As Boolean
            Return CType(MyBase.MyNext("IObject"), IObject).IsUniqueKeyUnique()
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsUniqueChecksOnOBIDandUpdateState(ByVal parrOBIDs As ArrayList) As Boolean
            ' Case differs from the declared name but resolves to the same member, because Visual
            ' Basic ignores case in identifiers.
            Return CType(MyBase.MyNext("IObject"), IObject).IsUniqueChecksOnOBIDAndUpdateState(parrOBIDs)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As ValidateForClaimEventArgs) As Boolean
            ' ByRef event args are forwarded ByRef, so any claim details the next object fills in
            ' reach the caller.
            Return CType(MyBase.MyNext("IObject"), IObject).IsObjectBeingClaimedOrPreviouslyClaimed(e)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pstrRemovedInterfaceUIDs As IEnumerable(Of String), ByVal pstrRemovedPropertyUIDs As IEnumerable(Of String), ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject
            ' The fuller overload also passes the removed interface and property UIDs; all five
            ' arguments are forwarded in declaration order.
            Return CType(MyBase.MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pstrRemovedInterfaceUIDs, pstrRemovedPropertyUIDs, pcolRelUidsToExclude)
        End Function

        <DebuggerStepThrough()>
        Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject
            ' The shorter overload forwards only the target class, domain and excluded
            ' relationship UIDs, reaching the matching three-argument overload on the next object.
            Return CType(MyBase.MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pcolRelUidsToExclude)
        End Function

#End Region

    End Class

End Namespace
