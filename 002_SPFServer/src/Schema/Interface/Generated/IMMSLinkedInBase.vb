Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model

Namespace Schema.Interface.Generated

''' <summary>
''' Base for the IMMSLinkedIn interface. The linked-in record is End 1 of its machine, program
''' and user relationships. IObject members go on to the next layer.
''' </summary>
Public MustInherit Class IMMSLinkedInBase
    Inherits InterfaceBase
    Implements IMMSLinkedIn

    ''' <summary>
    ''' The Protected constructor of a MustInherit class means only subclasses create this base. It
    ''' passes "IMMSLinkedIn" as the interface name and forwards pblnInstantiateRequiredItems
    ''' unchanged.
    ''' </summary>
    Protected Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
        MyBase.New("IMMSLinkedIn", pblnInstantiateRequiredItems)
    End Sub

    ''' <summary>
    ''' Each property reads and writes one entry of the shared Properties lookup under a fixed key.
    ''' The getter and setter must keep the same key string, or reads and writes would go to
    ''' different properties.
    ''' </summary>
    Public Overridable Property MMSLinkedInClientIP As String Implements IMMSLinkedIn.MMSLinkedInClientIP
        Get
            ' The lookup with False is followed by a Nothing check, so a record without this
            ' property reads as Nothing instead of raising an error in this getter.
            Dim objProperty As IProperty = Properties("MMSLinkedInClientIP", False)
            If objProperty Is Nothing Then
                Return Nothing
            Else
                ' CType applies Visual Basic conversion rules, so a non-string Value is turned
                ' into text; for example, an Integer 42 would read as "42".
                Return CType(objProperty.Value, String)
            End If
        End Get
        Set(Value As String)
            ' The setter uses the one-argument lookup and sets Value with no Nothing check, so it
            ' relies on that lookup returning a property object.
            Properties("MMSLinkedInClientIP").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The client name follows the same read and write pattern as the client IP, with its own key.
    ''' </summary>
    Public Overridable Property MMSLinkedInClientName As String Implements IMMSLinkedIn.MMSLinkedInClientName
        Get
            ' As with the client IP, an absent property reads as Nothing.
            Dim objProperty As IProperty = Properties("MMSLinkedInClientName", False)
            If objProperty Is Nothing Then
                Return Nothing
            Else
                Return CType(objProperty.Value, String)
            End If
        End Get
        Set(Value As String)
            Properties("MMSLinkedInClientName").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The MP state is held as free text. This class checks no set of allowed values, so any string
    ''' written here is stored as given.
    ''' </summary>
    Public Overridable Property MMSLinkedInMPState As String Implements IMMSLinkedIn.MMSLinkedInMPState
        Get
            Dim objProperty As IProperty = Properties("MMSLinkedInMPState", False)
            If objProperty Is Nothing Then
                Return Nothing
            Else
                Return CType(objProperty.Value, String)
            End If
        End Get
        Set(Value As String)
            Properties("MMSLinkedInMPState").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' This is the only Boolean property here, and Nothing behaves differently for it. Return
    ''' Nothing from a Boolean property yields False, so an absent property reads as False and
    ''' cannot be told apart from a stored False.
    ''' </summary>
    Public Overridable Property MMSLinkedInIsOnline As Boolean Implements IMMSLinkedIn.MMSLinkedInIsOnline
        Get
            ' The same tolerant lookup as in the string properties is used here.
            Dim objProperty As IProperty = Properties("MMSLinkedInIsOnline", False)
            If objProperty Is Nothing Then
                Return Nothing
            Else
                ' CType(Nothing, Boolean) also gives False, so a property whose Value is Nothing
                ' reads as False too. A Value that cannot convert to Boolean throws
                ' InvalidCastException.
                Return CType(objProperty.Value, Boolean)
            End If
        End Get
        Set(Value As Boolean)
            ' Assigning False writes an explicit value. After that, the property exists and is no
            ' longer absent, even though reads look the same as before.
            Properties("MMSLinkedInIsOnline").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The work type is free text, stored and returned as given, like the MP state.
    ''' </summary>
    Public Overridable Property MMSLinkedInWorkType As String Implements IMMSLinkedIn.MMSLinkedInWorkType
        Get
            Dim objProperty As IProperty = Properties("MMSLinkedInWorkType", False)
            If objProperty Is Nothing Then
                Return Nothing
            Else
                Return CType(objProperty.Value, String)
            End If
        End Get
        Set(Value As String)
            Properties("MMSLinkedInWorkType").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The execute start time is a DateTimeType. An absent property reads as Nothing, which is the
    ''' default of that type.
    ''' </summary>
    Public Overridable Property MMSLinkedInExecuteStartTime As DateTimeType Implements IMMSLinkedIn.MMSLinkedInExecuteStartTime
        Get
            Dim objProperty As IProperty = Properties("MMSLinkedInExecuteStartTime", False)
            If objProperty Is Nothing Then
                Return Nothing
            Else
                ' A stored Value that cannot convert to DateTimeType makes CType throw
                ' InvalidCastException.
                Return CType(objProperty.Value, DateTimeType)
            End If
        End Get
        Set(Value As DateTimeType)
            ' The value is written through the one-argument lookup, as in the other setters.
            Properties("MMSLinkedInExecuteStartTime").Value = Value
        End Set
    End Property

    'Machines at End 2 of MMSLinkedInMachine
    Public Function GetMachine() As IObjectDictionary Implements IMMSLinkedIn.GetMachine
        ' This overload is not Overridable and always passes False, so overriding
        ' GetMachine(Boolean) changes both calls.
        Return GetMachine(False)
    End Function

    ''' <summary>
    ''' Here the linked-in record is End 1, so the method takes its End 1 relationships of
    ''' MMSLinkedInMachine and collects their End 2 objects. This is the reverse of the idle record,
    ''' which reads machines from End 1. The result is a dictionary, so several machines can come
    ''' back.
    ''' </summary>
    Public Overridable Function GetMachine(ByVal pblnCacheOnly As Boolean) As IObjectDictionary Implements IMMSLinkedIn.GetMachine
        ' pblnCacheOnly is passed straight to GetRels, and its effect is decided there.
        Return GetEnd1Relationships.GetRels("MMSLinkedInMachine", pblnCacheOnly).GetEnd2s()
    End Function

    'Programs at End 2 of MMSLinkedInProgram
    Public Function GetProgram() As IObjectDictionary Implements IMMSLinkedIn.GetProgram
        ' This calls the Boolean overload with False, as GetMachine does.
        Return GetProgram(False)
    End Function

    ''' <summary>
    ''' Programs use the same End 1 to End 2 path under the MMSLinkedInProgram definition and can
    ''' also return more than one object.
    ''' </summary>
    Public Overridable Function GetProgram(ByVal pblnCacheOnly As Boolean) As IObjectDictionary Implements IMMSLinkedIn.GetProgram
        Return GetEnd1Relationships.GetRels("MMSLinkedInProgram", pblnCacheOnly).GetEnd2s()
    End Function

    'Users at End 2 of MMSLinkedInUser
    Public Function GetUser() As IObjectDictionary Implements IMMSLinkedIn.GetUser
        ' The parameterless overload fixes pblnCacheOnly at False.
        Return GetUser(False)
    End Function

    ''' <summary>
    ''' Users follow the same path under MMSLinkedInUser. Unlike a single-relationship lookup, a
    ''' dictionary is returned even when only one user is expected.
    ''' </summary>
    Public Overridable Function GetUser(ByVal pblnCacheOnly As Boolean) As IObjectDictionary Implements IMMSLinkedIn.GetUser
        Return GetEnd1Relationships.GetRels("MMSLinkedInUser", pblnCacheOnly).GetEnd2s()
    End Function

#Region "IObject Methods"

    ''' <summary>
    ''' Each member passes the call on to the next IObject layer, MyNext("IObject").
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub Commit()
        ' Each member in this region repeats this call on every invocation: it asks MyNext for the
        ' "IObject" layer and casts with DirectCast. A result that does not implement IObject
        ' throws InvalidCastException, and a Nothing result throws NullReferenceException at the
        ' call.
        DirectCast(MyNext("IObject"), IObject).Commit()
    End Sub

    ''' <summary>
    ''' DebuggerStepThroughAttribute stops the debugger from pausing inside this wrapper. Validate
    ''' returns the next layer's Boolean as is.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function Validate() As Boolean
        Return DirectCast(MyNext("IObject"), IObject).Validate()
    End Function

    ''' <summary>
    ''' The ValidateEventArgs object goes on as received, and this layer adds no checks for the
    ''' linked-in properties.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnValidate(ByVal e As ValidateEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnValidate(e)
    End Sub

    ''' <summary>
    ''' Delete() and Delete(Boolean) reach separate overloads below, so the default for suppressing
    ''' events is set by the next layer.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub Delete()
        DirectCast(MyNext("IObject"), IObject).Delete()
    End Sub

    ''' <summary>
    ''' The deleting, delete and deleted hooks are forwarded separately. Their order and any
    ''' cancellation are decided below this layer.
    ''' </summary>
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

    ''' <summary>
    ''' The suppress flag is passed on untouched.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub Delete(ByVal pblnSuppressEvents As Boolean)
        DirectCast(MyNext("IObject"), IObject).Delete(pblnSuppressEvents)
    End Sub

    ''' <summary>
    ''' Terminate() and Terminate(Boolean) mirror the Delete pair, each going to its own
    ''' counterpart.
    ''' </summary>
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

    ''' <summary>
    ''' The terminating, terminate and terminated hooks are each forwarded unchanged.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnTerminating(ByVal e As CancelEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnTerminating(e)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub Terminate(ByVal pblnSuppressEvents As Boolean)
        DirectCast(MyNext("IObject"), IObject).Terminate(pblnSuppressEvents)
    End Sub

    ''' <summary>
    ''' DoDelete is forwarded by itself. Whether Delete calls it is up to the next layer.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub DoDelete()
        DirectCast(MyNext("IObject"), IObject).DoDelete()
    End Sub

    ''' <summary>
    ''' The three BeginUpdate overloads each go to their own counterpart, so claim validation and
    ''' event suppression defaults come from the next layer.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub BeginUpdate()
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

    ''' <summary>
    ''' OnUpdatingValidation and OnUpdating remain distinct hooks, and both pass through unchanged.
    ''' </summary>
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

    ''' <summary>
    ''' The method dictionary from the next layer is returned without filtering.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetMethodsForConfig(ByVal e As GetMethodsArgs) As IObjectDictionary
        Return DirectCast(MyNext("IObject"), IObject).GetMethodsForConfig(e)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnGetMethodsForConfig(ByVal e As GetMethodsArgs)
        DirectCast(MyNext("IObject"), IObject).OnGetMethodsForConfig(e)
    End Sub

    ''' <summary>
    ''' RollBack is forwarded without any local undo, since this class holds no state of its own to
    ''' restore.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub RollBack()
        DirectCast(MyNext("IObject"), IObject).RollBack()
    End Sub

    ''' <summary>
    ''' The three edge-definition queries keep their own signatures, so role and config filtering
    ''' happens only below.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetEdgeDefsForRealizedInterfacesForRole(ByVal pobjConfig As ISPFConfigurationItem) As IObjectDictionary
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

    ''' <summary>
    ''' There are four Copy overloads: no arguments, an object graph, a container, or all three plus
    ''' a suppress flag. Each goes to the matching overload of the next layer.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function Copy(ByVal pobjObjectGraph As IObjectDictionary) As IObject
        Return DirectCast(MyNext("IObject"), IObject).Copy(pobjObjectGraph)
    End Function

    ''' <summary>
    ''' FinishUpdate is forwarded separately from BeginUpdate, so pairing the two is left to the
    ''' caller and the next layer.
    ''' </summary>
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
        DirectCast(MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim)
    End Sub

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean, ByVal pblnSuppressEvents As Boolean)
        DirectCast(MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim, pblnSuppressEvents)
    End Sub

    ''' <summary>
    ''' Both copy-filter checks return the next layer's answer, so every linked-in property is
    ''' copied or skipped by the rules below.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function IsInterfaceToBeCopied(ByVal pstrInterfaceDefUID As String) As Boolean
        Return DirectCast(MyNext("IObject"), IObject).IsInterfaceToBeCopied(pstrInterfaceDefUID)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnCreate(ByVal e As CreateEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnCreate(e)
    End Sub

    ''' <summary>
    ''' GetRels answers for any edge definition UID via the next layer. GetMachine, GetProgram and
    ''' GetUser above use GetEnd1Relationships and do not pass through here.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetRels(ByVal pstrEdgeDefUID As String) As IRelDictionary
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

    ''' <summary>
    ''' pobjGRDDArgs is ByRef and is forwarded as the same variable, so if the next layer's
    ''' parameter is also ByRef, an object it assigns reaches the caller.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetRelDefsForDragDrop(ByVal pobjSourceObject As IObject, ByVal pobjUserAccessGroups As IObjectDictionary, ByRef pobjGRDDArgs As GetRelDefsForDragDropArgs) As StructuredObjectCollection
        Return DirectCast(MyNext("IObject"), IObject).GetRelDefsForDragDrop(pobjSourceObject, pobjUserAccessGroups, pobjGRDDArgs)
    End Function

    ''' <summary>
    ''' The relationship removal, add and update hooks are forwarded one by one without changing the
    ''' event arguments.
    ''' </summary>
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

    ''' <summary>
    ''' IsDeletedObj and IsTerminated report the next layer's state. No fields are declared in this
    ''' class.
    ''' </summary>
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

    ''' <summary>
    ''' The edge count for pstrDefUID is returned exactly as the next layer computes it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetEdgeCount(ByVal pstrDefUID As String) As Integer
        Return DirectCast(MyNext("IObject"), IObject).GetEdgeCount(pstrDefUID)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function Copy(ByVal pobjContainer As IContainer) As IObject
        Return DirectCast(MyNext("IObject"), IObject).Copy(pobjContainer)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function Copy(ByVal pobjObjectGraph As IObjectDictionary, ByVal pobjContainer As IContainer, ByVal pblnSuppressEvents As Boolean) As IObject
        Return DirectCast(MyNext("IObject"), IObject).Copy(pobjObjectGraph, pobjContainer, pblnSuppressEvents)
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub OnRelationshipUpdating(ByVal e As RelEventArgs)
        DirectCast(MyNext("IObject"), IObject).OnRelationshipUpdating(e)
    End Sub

    ''' <summary>
    ''' The icon name and its prefix and suffix come from the next layer unchanged.
    ''' </summary>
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

    ''' <summary>
    ''' ResolveConflicts returns the IObject produced below for the given CompareObjectsResult.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function ResolveConflicts(ByVal pobjChanges As CompareObjectsResult) As IObject
        Return DirectCast(MyNext("IObject"), IObject).ResolveConflicts(pobjChanges)
    End Function

    ''' <summary>
    ''' The config and domain are whatever the next layer reports for this object.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetConfig() As ISPFConfigurationItem
        Return DirectCast(MyNext("IObject"), IObject).GetConfig()
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetDomain() As ISPFDomain
        Return DirectCast(MyNext("IObject"), IObject).GetDomain()
    End Function

    ''' <summary>
    ''' The declared name uses "in" and the called one uses "In". Visual Basic ignores case in
    ''' names, so this is the same member.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function GetEquivalentUIDinParentConfig() As String
        Return DirectCast(MyNext("IObject"), IObject).GetEquivalentUIDInParentConfig()
    End Function

    ''' <summary>
    ''' The processed-objects table and the result are ByRef and forwarded as the same variables.
    ''' The mode is passed on unchanged.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub CompareObjectToParentConfig(ByVal pobjRefObj As IObject, ByVal pobjHighObj As IObject, ByRef phshprocessedObjects As System.Collections.Hashtable, ByRef pobjResult As CompareObjectsResult, ByVal pobjMode As APIs.ConfigManagement.CompareObjsToHigherConfig.Mode)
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

    ''' <summary>
    ''' The ByRef e is handed on as the same variable, so a replacement assigned below can reach the
    ''' caller.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Sub UniqueKeyValidation(ByRef e As CancelEventArgs)
        DirectCast(MyNext("IObject"), IObject).UniqueKeyValidation(e)
    End Sub

    ''' <summary>
    ''' Both unique-key checks return the next layer's Boolean, and this interface adds no key
    ''' rules.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function IsUniqueKeyUniqueInConfig() As Boolean
        Return DirectCast(MyNext("IObject"), IObject).IsUniqueKeyUniqueInConfig()
    End Function

    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function IsUniqueKeyUnique() As Boolean
        Return DirectCast(MyNext("IObject"), IObject).IsUniqueKeyUnique()
    End Function

    ''' <summary>
    ''' The differing case of "and" and "And" still names one member. parrOBIDs is the caller's list
    ''' instance, so any changes made below are visible to the caller.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function IsUniqueChecksOnOBIDandUpdateState(ByVal parrOBIDs As System.Collections.ArrayList) As Boolean
        Return DirectCast(MyNext("IObject"), IObject).IsUniqueChecksOnOBIDAndUpdateState(parrOBIDs)
    End Function

    ''' <summary>
    ''' The claim check forwards its ByRef e and returns the result unchanged.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As ValidateForClaimEventArgs) As Boolean
        Return DirectCast(MyNext("IObject"), IObject).IsObjectBeingClaimedOrPreviouslyClaimed(e)
    End Function

    ''' <summary>
    ''' The longer ChangeClassDefinition overload also passes the removed interface and property UID
    ''' lists to the next layer.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pstrRemovedInterfaceUIDs As IEnumerable(Of String), ByVal pstrRemovedPropertyUIDs As IEnumerable(Of String), ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject
        Return DirectCast(MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pstrRemovedInterfaceUIDs, pstrRemovedPropertyUIDs, pcolRelUidsToExclude)
    End Function

    ''' <summary>
    ''' The shorter overload reaches the next layer's shorter overload directly; it does not call
    ''' the longer one here with empty lists.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject
        Return DirectCast(MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pcolRelUidsToExclude)
    End Function

#End Region

End Class

End Namespace
