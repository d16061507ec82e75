' Presents a stored object through the IMMSException interface by layering typed accessors over
' the name-keyed property and relationship lookups that InterfaceBase provides. Six property
' accessors read and write values by property name; a missing property reads as Nothing. Three
' navigators start from the relationships where this object sits at end 2 and return the objects
' at end 1. Every member in the IObject region passes its call and arguments to the object
' returned by MyNext("IObject") and returns that object's result. These members keep no state of
' their own.
Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Collections.Generated
Imports SPF.Server.Schema.Model

Namespace Schema.Interface.Generated

''' <summary>
''' Cannot be instantiated directly, so a derived class must supply construction; nearly every
''' member is Overridable so that class can replace individual accessors, navigators or IObject
''' hooks.
''' </summary>
Public MustInherit Class IMMSExceptionBase
    Inherits InterfaceBase
    Implements IMMSException

    ''' <summary>
    ''' Protected, so only derived classes can call it; the flag is handed to the base unchanged.
    ''' </summary>
    Protected Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
        ' The fixed name "IMMSException" matches the interface this class implements and is what
        ' the base receives for every instance of this type.
        MyBase.New("IMMSException", pblnInstantiateRequiredItems)
    End Sub

    Public Overridable Property MMSExceptionStartTime As DateTimeType Implements IMMSException.MMSExceptionStartTime
        Get
            ' Passing False as the second indexer argument lets the lookup yield Nothing for an
            ' absent property, which the next branch checks.
            Dim objProperty As IProperty = Properties("MMSExceptionStartTime", False)
            If objProperty Is Nothing Then
                ' An absent start time reads as Nothing, so callers must test for it before using
                ' the value.
                Return Nothing
            Else
                ' CType converts the stored Object by Visual Basic conversion rules; a value that
                ' cannot become a DateTimeType raises InvalidCastException here, not at write
                ' time.
                Return CType(objProperty.Value, DateTimeType)
            End If
        End Get
        Set(Value As DateTimeType)
            ' The setter uses the single-argument indexer rather than the False-flagged lookup the
            ' getter uses, and it assigns whatever value it is given.
            Properties("MMSExceptionStartTime").Value = Value
        End Set
    End Property

    Public Overridable Property MMSExceptionType As Integer Implements IMMSException.MMSExceptionType
        Get
            ' The same optional lookup as the start time, but the result feeds an Integer.
            Dim objProperty As IProperty = Properties("MMSExceptionType", False)
            If objProperty Is Nothing Then
                ' Returning Nothing from an Integer property yields 0, so an absent type reads
                ' exactly like a stored 0 and callers cannot tell them apart through this getter.
                Return Nothing
            Else
                ' A boxed Integer unboxes directly; a numeric string such as "3" also converts to
                ' 3 under CType, while a non-numeric value throws InvalidCastException.
                Return CType(objProperty.Value, Integer)
            End If
        End Get
        Set(Value As Integer)
            Properties("MMSExceptionType").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The [String] brackets name the System.String type; the accessor behaves like the others.
    ''' </summary>
    Public Overridable Property MMSExceptionContent As [String] Implements IMMSException.MMSExceptionContent
        Get
            Dim objProperty As IProperty = Properties("MMSExceptionContent", False)
            If objProperty Is Nothing Then
                ' For a String the Nothing return stays Nothing rather than becoming an empty
                ' string, so test with IsNothing or String.IsNullOrEmpty as needed.
                Return Nothing
            Else
                Return CType(objProperty.Value, [String])
            End If
        End Get
        Set(Value As [String])
            ' Assigning Nothing here passes Nothing to the property value; no check is made.
            Properties("MMSExceptionContent").Value = Value
        End Set
    End Property

    Public Overridable Property MMSExceptionErrorType As Integer Implements IMMSException.MMSExceptionErrorType
        Get
            ' Kept separate from MMSExceptionType, under its own property name.
            Dim objProperty As IProperty = Properties("MMSExceptionErrorType", False)
            If objProperty Is Nothing Then
                ' As with MMSExceptionType, an absent error type reads as 0.
                Return Nothing
            Else
                Return CType(objProperty.Value, Integer)
            End If
        End Get
        Set(Value As Integer)
            Properties("MMSExceptionErrorType").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing here relates the end time to the start time; an end before the start is accepted as
    ''' written.
    ''' </summary>
    Public Overridable Property MMSExceptionEndTime As DateTimeType Implements IMMSException.MMSExceptionEndTime
        Get
            Dim objProperty As IProperty = Properties("MMSExceptionEndTime", False)
            If objProperty Is Nothing Then
                Return Nothing
            Else
                Return CType(objProperty.Value, DateTimeType)
            End If
        End Get
        Set(Value As DateTimeType)
            ' Writes the end time independently of MMSExceptionStartTime.
            Properties("MMSExceptionEndTime").Value = Value
        End Set
    End Property

    Public Overridable Property MMSExceptionErrorCount As Integer Implements IMMSException.MMSExceptionErrorCount
        Get
            ' Reads the stored count with the same optional lookup.
            Dim objProperty As IProperty = Properties("MMSExceptionErrorCount", False)
            If objProperty Is Nothing Then
                ' An absent count reads as 0, which is also a plausible real count, so 0 does not
                ' prove the property was ever set.
                Return Nothing
            Else
                Return CType(objProperty.Value, Integer)
            End If
        End Get
        Set(Value As Integer)
            ' The count is stored as given; nothing here increments it or rejects negative values.
            Properties("MMSExceptionErrorCount").Value = Value
        End Set
    End Property

    'Returns the MMSExecute that this entity excepts
    Public Function GetExecuteRecord() As IObjectDictionary Implements IMMSException.GetExecuteRecord
        ' Fixes pblnCacheOnly to False; because this overload is not Overridable, a subclass that
        ' overrides the Boolean overload changes both entry points.
        Return GetExecuteRecord(False)
    End Function
    Public Overridable Function GetExecuteRecord(ByVal pblnCacheOnly As Boolean) As IObjectDictionary Implements IMMSException.GetExecuteRecord
        ' Uses GetRels (plural) and GetEnd1s, so every end-1 object on "MMSExecuteException" edges
        ' where this object is end 2 comes back in one dictionary, not one typed object as in
        ' GetMachine.
        Return GetEnd2Relationships.GetRels("MMSExecuteException", pblnCacheOnly).GetEnd1s()
    End Function

    'Returns the MMSMachine that this entity excepts
    Public Function GetMachine() As IMMSMachine Implements IMMSException.GetMachine
        ' Same False default as GetExecuteRecord; only the Boolean overload can be overridden.
        Return GetMachine(False)
    End Function

    Public Overridable Function GetMachine(ByVal pblnCacheOnly As Boolean) As IMMSMachine Implements IMMSException.GetMachine
        ' GetRel (singular) asks for one relationship of the named edge; a Nothing result means no
        ' machine is linked.
        Dim objRel As IRel = GetEnd2Relationships.GetRel("MMSMachineException", pblnCacheOnly)
        If Not objRel Is Nothing Then
            ' The end-1 object is asked for its IMMSMachine view by name, then cast; CType of a
            ' Nothing view yields Nothing, while a view of another type throws
            ' InvalidCastException.
            Return CType(objRel.GetEnd1.ToInterface("IMMSMachine"), IMMSMachine)
        Else
            ' With no relationship, callers receive Nothing rather than an exception.
            Return Nothing
        End If
    End Function


    'Returns the MMSLoginKindRecord that this entity excepts
    Public Function GetLoginRecord() As IMMSLoginKindRecord Implements IMMSException.GetLoginRecord
        ' Delegates with pblnCacheOnly set to False.
        Return GetLoginRecord(False)
    End Function

    Public Overridable Function GetLoginRecord(ByVal pblnCacheOnly As Boolean) As IMMSLoginKindRecord Implements IMMSException.GetLoginRecord
        ' Follows "MMSLoginRecordException" from end 2, exactly as GetMachine follows its own
        ' edge.
        Dim objRel As IRel = GetEnd2Relationships.GetRel("MMSLoginRecordException", pblnCacheOnly)
        If Not objRel Is Nothing Then
            ' The interface name passed to ToInterface matches the cast target, so the two must be
            ' changed together.
            Return CType(objRel.GetEnd1.ToInterface("IMMSLoginKindRecord"), IMMSLoginKindRecord)
        Else
            Return Nothing
        End If
    End Function

 #Region "IObject Methods"

    ''' <summary>
    ''' Every member below obtains MyNext("IObject") anew on each call and forwards unchanged
    ''' arguments; DebuggerStepThrough makes the debugger step over these one-line pass-throughs.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
     Public Overrides Sub Commit()
        ' DirectCast throws InvalidCastException if MyNext returns something that is not an
        ' IObject, and a Nothing result makes the call raise NullReferenceException.
        DirectCast(MyNext("IObject"), IObject).Commit()
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function Validate() As Boolean
        ' The Boolean result comes straight from the next object; this layer adds no checks of its
        ' own.
        Return DirectCast(MyNext("IObject"), IObject).Validate()
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnValidate(ByVal e As ValidateEventArgs)
        ' The same event argument instance is handed on, so anything the next handler records on
        ' it is visible to the caller.
        DirectCast(MyNext("IObject"), IObject).OnValidate(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub Delete()
        ' Each Delete overload forwards to the matching overload on the next object, not to the
        ' other overload here, so overriding one does not change the other.
        DirectCast(MyNext("IObject"), IObject).Delete()
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnDeleting(ByVal e As CancelEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnDeleting(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnDeleted(ByVal e As SuppressibleEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnDeleted(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnDelete(ByVal e As SuppressibleEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnDelete(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub Delete(ByVal pblnSuppressEvents As Boolean)
        ' The suppression flag is passed through as given.
        DirectCast(MyNext("IObject"), IObject).Delete(pblnSuppressEvents)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub Terminate()
        DirectCast(MyNext("IObject"), IObject).Terminate()
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnTerminated(ByVal e As SuppressibleEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnTerminated(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnTerminate(ByVal e As SuppressibleEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnTerminate(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnTerminating(ByVal e As CancelEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnTerminating(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub Terminate(ByVal pblnSuppressEvents As Boolean)
        ' Mirrors the Delete pair: both Terminate overloads forward separately.
        DirectCast(MyNext("IObject"), IObject).Terminate(pblnSuppressEvents)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub DoDelete()
        DirectCast(MyNext("IObject"), IObject).DoDelete()
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub BeginUpdate()
        ' BeginUpdate has three overloads in this class, each forwarding on its own; a subclass
        ' overriding only one leaves the other two going straight to the next object.
        DirectCast(MyNext("IObject"), IObject).BeginUpdate()
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnUpdated(ByVal e As SuppressibleEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnUpdated(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnUpdating(ByVal e As CancelEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnUpdating(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnUpdatingValidation(ByVal e As CancelEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnUpdatingValidation(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnUpdate(ByVal e As UpdateEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnUpdate(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnCreated(ByVal e As SuppressibleEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnCreated(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetMethodsForConfig(ByVal e As GetMethodsArgs) As IObjectDictionary
        ' The dictionary returned is the next object's, passed back as is.
        Return DirectCast(MyNext("IObject"), IObject).GetMethodsForConfig(e)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnGetMethodsForConfig(ByVal e As GetMethodsArgs)
        DirectCast(MyNext("IObject"), IObject).OnGetMethodsForConfig(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub RollBack()
        DirectCast(MyNext("IObject"), IObject).RollBack()
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetEdgeDefsForRealizedInterfacesForRole(ByVal pobjConfig As ISPFConfigurationItem) As IObjectDictionary
        ' The configuration item is passed through; no null check is made here.
        Return DirectCast(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfacesForRole(pobjConfig)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetEdgeDefsForRealizedInterfaces() As IObjectDictionary
        Return DirectCast(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces()
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetEdgeDefsForRealizedInterfaces(ByVal pblnForRole As Boolean, ByVal pobjConfig As ISPFConfigurationItem) As IObjectDictionary
        Return DirectCast(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces(pblnForRole, pobjConfig)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnCreatingValidation(ByVal e As CancelEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnCreatingValidation(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnCreating(ByVal e As CancelEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnCreating(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function Copy(ByVal pobjObjectGraph As IObjectDictionary) As IObject
        ' Copy has four overloads, each forwarding to its matching overload rather than funnelling
        ' into one.
        Return DirectCast(MyNext("IObject"), IObject).Copy(pobjObjectGraph)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub FinishUpdate()
        DirectCast(MyNext("IObject"), IObject).FinishUpdate()
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function Copy() As IObject
        Return DirectCast(MyNext("IObject"), IObject).Copy()
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnCopying(ByVal e As CancelEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnCopying(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnCopied(ByVal e As CopyEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnCopied(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnCopy(ByVal e As CopyEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnCopy(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean)
        ' The claim-validation flag goes through unchanged.
        DirectCast(MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean, ByVal pblnSuppressEvents As Boolean)
        ' Both flags reach the next object in the same order.
        DirectCast(MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim, pblnSuppressEvents)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function IsInterfaceToBeCopied(ByVal pstrInterfaceDefUID As String) As Boolean
        Return DirectCast(MyNext("IObject"), IObject).IsInterfaceToBeCopied(pstrInterfaceDefUID)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnCreate(ByVal e As CreateEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnCreate(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetRels(ByVal pstrEdgeDefUID As String) As IRelDictionary
        ' The edge definition UID is passed through as given, so any validation of it happens in
        ' the next object.
        Return DirectCast(MyNext("IObject"), IObject).GetRels(pstrEdgeDefUID)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function IsPropertyToBeCopied(ByVal pstrPropertyDefUID As String) As Boolean
        Return DirectCast(MyNext("IObject"), IObject).IsPropertyToBeCopied(pstrPropertyDefUID)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub SetValueOnCopy(ByVal pobjNewProperty As IProperty, ByVal pobjProperty As IProperty)
        DirectCast(MyNext("IObject"), IObject).SetValueOnCopy(pobjNewProperty, pobjProperty)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub SetUIDOnCopy(ByVal pobjNewObject As IObject, ByVal pobjObject As IObject)
        DirectCast(MyNext("IObject"), IObject).SetUIDOnCopy(pobjNewObject, pobjObject)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetRelDefsForDragDrop(ByVal pobjSourceObject As IObject, ByVal pobjUserAccessGroups As IObjectDictionary, ByRef pobjGRDDArgs As GetRelDefsForDragDropArgs) As StructuredObjectCollection
        ' pobjGRDDArgs is ByRef and is passed on ByRef, so if the next object replaces it the
        ' caller sees the new instance.
        Return DirectCast(MyNext("IObject"), IObject).GetRelDefsForDragDrop(pobjSourceObject, pobjUserAccessGroups, pobjGRDDArgs)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnRelationshipRemoved(ByVal e As RelEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnRelationshipRemoved(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnRelationshipRemoving(ByVal e As RelEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnRelationshipRemoving(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnRelationshipAdded(ByVal e As RelEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnRelationshipAdded(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetMethodsForRHMConsideration(ByVal pobjValidRoles As IObjectDictionary, ByVal e As GetMethodsArgs) As IObjectDictionary
        Return DirectCast(MyNext("IObject"), IObject).GetMethodsForRHMConsideration(pobjValidRoles, e)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function IsDeletedObj() As Boolean
        Return DirectCast(MyNext("IObject"), IObject).IsDeletedObj()
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function IsTerminated() As Boolean
        Return DirectCast(MyNext("IObject"), IObject).IsTerminated()
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnRelationshipAdd(ByVal e As RelEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnRelationshipAdd(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnRelationshipAdding(ByVal e As RelEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnRelationshipAdding(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetEdgeCount(ByVal pstrDefUID As String) As Integer
        Return DirectCast(MyNext("IObject"), IObject).GetEdgeCount(pstrDefUID)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function Copy(ByVal pobjContainer As IContainer) As IObject
        ' The container overload forwards alone; it does not route through Copy(pobjObjectGraph).
        Return DirectCast(MyNext("IObject"), IObject).Copy(pobjContainer)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function Copy(ByVal pobjObjectGraph As IObjectDictionary, ByVal pobjContainer As IContainer, ByVal pblnSuppressEvents As Boolean) As IObject
        ' All three arguments reach the next object in the order received.
        Return DirectCast(MyNext("IObject"), IObject).Copy(pobjObjectGraph, pobjContainer, pblnSuppressEvents)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnRelationshipUpdating(ByVal e As RelEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnRelationshipUpdating(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetIconName() As String
        Return DirectCast(MyNext("IObject"), IObject).GetIconName()
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function OnGetIconNamePrefix() As String
        Return DirectCast(MyNext("IObject"), IObject).OnGetIconNamePrefix()
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function OnGetIconNameSuffix() As String
        Return DirectCast(MyNext("IObject"), IObject).OnGetIconNameSuffix()
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function ResolveConflicts(ByVal pobjChanges As CompareObjectsResult) As IObject
        Return DirectCast(MyNext("IObject"), IObject).ResolveConflicts(pobjChanges)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetConfig() As ISPFConfigurationItem
        Return DirectCast(MyNext("IObject"), IObject).GetConfig()
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetDomain() As ISPFDomain
        Return DirectCast(MyNext("IObject"), IObject).GetDomain()
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetEquivalentUIDinParentConfig() As String
        ' Visual Basic binds names without regard to case, so the differing capitalisation still
        ' reaches the same GetEquivalentUIDInParentConfig member.
        Return DirectCast(MyNext("IObject"), IObject).GetEquivalentUIDInParentConfig()
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub CompareObjectToParentConfig(ByVal pobjRefObj As IObject, ByVal pobjHighObj As IObject, ByRef phshprocessedObjects As System.Collections.Hashtable, ByRef pobjResult As CompareObjectsResult, ByVal pobjMode As APIs.ConfigManagement.CompareObjsToHigherConfig.Mode)
        ' phshprocessedObjects and pobjResult are ByRef and forwarded ByRef, so replacements made
        ' by the next object flow back to the caller.
        DirectCast(MyNext("IObject"), IObject).CompareObjectToParentConfig(pobjRefObj, pobjHighObj, phshprocessedObjects, pobjResult, pobjMode)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetMostSpecializedViewDefs() As IObjectDictionary
        Return DirectCast(MyNext("IObject"), IObject).GetMostSpecializedViewDefs()
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetIncludesObjects() As IObjectDictionary
        Return DirectCast(MyNext("IObject"), IObject).GetIncludesObjects()
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub UniqueKeyValidation(ByRef e As CancelEventArgs)
        ' e is ByRef and passed ByRef, so a replacement argument object set by the next object
        ' reaches the caller.
        DirectCast(MyNext("IObject"), IObject).UniqueKeyValidation(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function IsUniqueKeyUniqueInConfig() As Boolean
        Return DirectCast(MyNext("IObject"), IObject).IsUniqueKeyUniqueInConfig()
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function IsUniqueKeyUnique() As Boolean
        Return DirectCast(MyNext("IObject"), IObject).IsUniqueKeyUnique()
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function IsUniqueChecksOnOBIDandUpdateState(ByVal parrOBIDs As System.Collections.ArrayList) As Boolean
        ' The OBID list is passed by reference value, so the next object works on the caller's
        ' ArrayList.
        Return DirectCast(MyNext("IObject"), IObject).IsUniqueChecksOnOBIDAndUpdateState(parrOBIDs)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As ValidateForClaimEventArgs) As Boolean
        ' Returns the next object's answer and carries its ByRef e back to the caller.
        Return DirectCast(MyNext("IObject"), IObject).IsObjectBeingClaimedOrPreviouslyClaimed(e)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pstrRemovedInterfaceUIDs As IEnumerable(Of String), ByVal pstrRemovedPropertyUIDs As IEnumerable(Of String), ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject
        ' The longer overload forwards all five arguments to its counterpart.
        Return DirectCast(MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pstrRemovedInterfaceUIDs, pstrRemovedPropertyUIDs, pcolRelUidsToExclude)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject
        ' The shorter overload forwards to the next object's three-argument overload, not to the
        ' five-argument one here.
        Return DirectCast(MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pcolRelUidsToExclude)
    End Function

#End Region

End Class

End Namespace
