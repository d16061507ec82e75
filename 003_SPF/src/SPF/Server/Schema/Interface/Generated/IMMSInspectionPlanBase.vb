' Gives an inspection-plan object typed access to its string properties and its related objects,
' and hands every generic object operation on to another interface of the same object. Each
' property reads and writes an entry in the inherited Properties collection, keyed by the same
' text as the property's name. Relationship getters follow named edges: the plan is end 1 for
' features, datums and tolerances, and end 2 for product revisions. All lifecycle, copy,
' validation, relationship-event and configuration members get the interface registered as
' "IObject" through MyNext and call the same member there. The class declares no fields, so any
' state lives in the base class or in that IObject implementation.
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Collections
Imports SPF.Server.APIs.ConfigManagement

Namespace SPF.Server.Schema.[Interface].Generated

''' <summary>
''' Declared MustInherit, so only a subclass can be created. The properties and most methods are
''' Overridable or Overrides, so a subclass can replace one accessor or one lifecycle step and keep
''' the forwarding for the rest.
''' </summary>
Public MustInherit Class IMMSInspectionPlanBase
    Inherits SPF.Server.Schema.Model.InterfaceBase
    Implements SPF.Server.Schema.[Interface].Generated.IMMSInspectionPlan

    ''' <summary>
    ''' The interface name "IMMSInspectionPlan" and the caller's flag go straight to the
    ''' InterfaceBase constructor. This class never reads the flag, so its effect is decided
    ''' entirely by the base class.
    ''' </summary>
    Protected Sub New(ByVal pblnInstantiateRequiredItems As Boolean)

        MyBase.New("IMMSInspectionPlan", pblnInstantiateRequiredItems)

    End Sub

    ''' <summary>
    ''' The getter and setter use different lookups. The getter passes False as a second argument
    ''' and applies the null-conditional operator, so a lookup that returns Nothing makes the getter
    ''' return Nothing instead of throwing. The setter uses the one-argument lookup and assigns
    ''' Value directly. The same pattern repeats for every property below; only the key string
    ''' changes.
    ''' </summary>
    Public Overridable Property MMSPlannerRevision() As String Implements IMMSInspectionPlan.MMSPlannerRevision
        Get
            MMSPlannerRevision = CType(Properties("MMSPlannerRevision", False)?.Value, String)
        End Get
        Set(ByVal Value As String)
            Properties("MMSPlannerRevision").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The key "MMSPlannerUnits" must match the stored property name exactly, because the lookup is
    ''' by string. Renaming the VB property does not rename the key.
    ''' </summary>
    Public Overridable Property MMSPlannerUnits() As String Implements IMMSInspectionPlan.MMSPlannerUnits
        Get
            MMSPlannerUnits = CType(Properties("MMSPlannerUnits", False)?.Value, String)
        End Get
        Set(ByVal Value As String)
            Properties("MMSPlannerUnits").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The stored value is returned through CType to String. Whatever object sits in Value is
    ''' converted to text, with no validation in this class.
    ''' </summary>
    Public Overridable Property MMSPlannerPlanCreator() As String Implements IMMSInspectionPlan.MMSPlannerPlanCreator
        Get
            MMSPlannerPlanCreator = CType(Properties("MMSPlannerPlanCreator", False)?.Value, String)
        End Get
        Set(ByVal Value As String)
            Properties("MMSPlannerPlanCreator").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' This date and time is held as a String, not a DateTime, and this class enforces no format.
    ''' Writers must agree on a text format, and any ordering or equality test on this value is a
    ''' string test.
    ''' </summary>
    Public Overridable Property MMSPlannerPlanRevisedDateTime() As String Implements IMMSInspectionPlan.MMSPlannerPlanRevisedDateTime
        Get
            MMSPlannerPlanRevisedDateTime = CType(Properties("MMSPlannerPlanRevisedDateTime", False)?.Value, String)
        End Get
        Set(ByVal Value As String)
            Properties("MMSPlannerPlanRevisedDateTime").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the string exactly as given, including Nothing or an empty string, with no
    ''' trimming or length check here.
    ''' </summary>
    Public Overridable Property MMSPlannerPlanDocNotes() As String Implements IMMSInspectionPlan.MMSPlannerPlanDocNotes
        Get
            MMSPlannerPlanDocNotes = CType(Properties("MMSPlannerPlanDocNotes", False)?.Value, String)
        End Get
        Set(ByVal Value As String)
            Properties("MMSPlannerPlanDocNotes").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Same read and write pattern as the other properties, keyed by "MMSPlannerWorkinstructions",
    ''' with the lowercase "i" kept in both the key and the property name.
    ''' </summary>
    Public Overridable Property MMSPlannerWorkinstructions() As String Implements IMMSInspectionPlan.MMSPlannerWorkinstructions
        Get
            MMSPlannerWorkinstructions = CType(Properties("MMSPlannerWorkinstructions", False)?.Value, String)
        End Get
        Set(ByVal Value As String)
            Properties("MMSPlannerWorkinstructions").Value = Value
        End Set
    End Property

    Public Overridable Property MMSPlannerReportNotes() As String Implements IMMSInspectionPlan.MMSPlannerReportNotes
        Get
            MMSPlannerReportNotes = CType(Properties("MMSPlannerReportNotes", False)?.Value, String)
        End Get
        Set(ByVal Value As String)
            Properties("MMSPlannerReportNotes").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Like the revised date and time, this creation timestamp is plain text. Comparing it with
    ''' MMSPlannerPlanRevisedDateTime only works if both were written in the same format.
    ''' </summary>
    Public Overridable Property MMSPlannerCreationDateTime() As String Implements IMMSInspectionPlan.MMSPlannerCreationDateTime
        Get
            MMSPlannerCreationDateTime = CType(Properties("MMSPlannerCreationDateTime", False)?.Value, String)
        End Get
        Set(ByVal Value As String)
            Properties("MMSPlannerCreationDateTime").Value = Value
        End Set
    End Property

    Public Overridable Property MMSPlannerDocumentationNotes() As String Implements IMMSInspectionPlan.MMSPlannerDocumentationNotes
        Get
            MMSPlannerDocumentationNotes = CType(Properties("MMSPlannerDocumentationNotes", False)?.Value, String)
        End Get
        Set(ByVal Value As String)
            Properties("MMSPlannerDocumentationNotes").Value = Value
        End Set
    End Property

    Public Overridable Property MMSPlannerComments() As String Implements IMMSInspectionPlan.MMSPlannerComments
        Get
            MMSPlannerComments = CType(Properties("MMSPlannerComments", False)?.Value, String)
        End Get
        Set(ByVal Value As String)
            Properties("MMSPlannerComments").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The parameterless overload is not Overridable and always calls the Boolean overload with
    ''' pblnCacheOnly set to False. A subclass that overrides the Boolean overload therefore changes
    ''' both call forms at once.
    ''' </summary>
    Function GetFeature() As IObjectDictionary Implements IMMSInspectionPlan.GetFeature
        GetFeature = GetFeature(False)
    End Function

    ''' <summary>
    ''' Takes the relationships where this object is end 1, filters them to edges named
    ''' "MMSInspectionPlanFeature", and returns the end-2 objects. pblnCacheOnly is passed unchanged
    ''' to GetRels on that relationship collection, not to this class's GetRels override.
    ''' </summary>
    Overridable Function GetFeature(ByVal pblnCacheOnly As Boolean) As IObjectDictionary Implements IMMSInspectionPlan.GetFeature
        GetFeature = GetEnd1Relationships.GetRels("MMSInspectionPlanFeature", pblnCacheOnly).GetEnd2s
    End Function

    Function GetDatums() As IObjectDictionary Implements IMMSInspectionPlan.GetDatums
        GetDatums = GetDatums(False)
    End Function

    ''' <summary>
    ''' Same shape as GetFeature, but it follows the "MMSInspectionPlanDatums" edge.
    ''' </summary>
    Overridable Function GetDatums(ByVal pblnCacheOnly As Boolean) As IObjectDictionary Implements IMMSInspectionPlan.GetDatums
        GetDatums = GetEnd1Relationships.GetRels("MMSInspectionPlanDatums", pblnCacheOnly).GetEnd2s
    End Function

    Function GetDimensiontolerance() As IObjectDictionary Implements IMMSInspectionPlan.GetDimensiontolerance
        GetDimensiontolerance = GetDimensiontolerance(False)
    End Function

    ''' <summary>
    ''' The edge literal is "MMSInspectionPlanTolerance", which differs from the method name. Keep
    ''' the string in step with the edge's actual name, not with the method name.
    ''' </summary>
    Overridable Function GetDimensiontolerance(ByVal pblnCacheOnly As Boolean) As IObjectDictionary Implements IMMSInspectionPlan.GetDimensiontolerance
        GetDimensiontolerance = GetEnd1Relationships.GetRels("MMSInspectionPlanTolerance", pblnCacheOnly).GetEnd2s
    End Function

    Function GetProductrevision() As IObjectDictionary Implements IMMSInspectionPlan.GetProductrevision
        GetProductrevision = GetProductrevision(False)
    End Function

    ''' <summary>
    ''' Runs in the opposite direction: this plan is end 2 of "MMSProductRevisionInspectionPlan"
    ''' edges, and the end-1 objects are returned. A product revision linked to this plan by that
    ''' edge appears in the result; a feature linked by a plan edge never does.
    ''' </summary>
    Overridable Function GetProductrevision(ByVal pblnCacheOnly As Boolean) As IObjectDictionary Implements IMMSInspectionPlan.GetProductrevision
        GetProductrevision = GetEnd2Relationships.GetRels("MMSProductRevisionInspectionPlan", pblnCacheOnly).GetEnd1s
    End Function

    ''' <summary>
    ''' Every override from here on has the same body. It asks MyBase.MyNext for "IObject", casts
    ''' the result with CType, and calls the identically named member with the same arguments,
    ''' returning its result. If the object found is not an IObject, CType throws
    ''' InvalidCastException. DebuggerStepThrough makes the debugger step over these bodies, so set
    ''' breakpoints in the IObject implementation to trace a call. The property setters above only
    ''' change Properties, so what Commit saves is decided there.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Sub Commit()
        CType(MyBase.MyNext("IObject"), IObject).Commit()
    End Sub
    ''' <summary>
    ''' Returns the chain's Boolean unchanged. No rule about the inspection-plan properties above is
    ''' checked in this layer.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Function Validate() As Boolean
        Validate = CType(MyBase.MyNext("IObject"), IObject).Validate()
    End Function
    <DebuggerStepThrough()>
    Public Overrides Sub OnValidate(ByVal e As SPF.Server.Schema.Model.ValidateEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnValidate(e)
    End Sub
    ''' <summary>
    ''' Deletion consists of Delete, the cancellable OnDeleting, the suppressible OnDelete and
    ''' OnDeleted, a Delete overload taking pblnSuppressEvents, and DoDelete. Each forwards to its
    ''' own counterpart, so a subclass that overrides Delete(Boolean) does not change what Delete()
    ''' does through this class.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Sub Delete()
        CType(MyBase.MyNext("IObject"), IObject).Delete()
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Sub OnDeleting(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnDeleting(e)
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Sub OnDeleted(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnDeleted(e)
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Sub OnDelete(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnDelete(e)
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Sub Delete(ByVal pblnSuppressEvents As Boolean)
        CType(MyBase.MyNext("IObject"), IObject).Delete(pblnSuppressEvents)
    End Sub
    ''' <summary>
    ''' Termination mirrors deletion: the cancellable OnTerminating, the suppressible OnTerminate
    ''' and OnTerminated, and a Terminate overload taking pblnSuppressEvents. Each is forwarded
    ''' independently.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Sub Terminate()
        CType(MyBase.MyNext("IObject"), IObject).Terminate()
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Sub OnTerminated(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnTerminated(e)
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Sub OnTerminate(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnTerminate(e)
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Sub OnTerminating(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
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
    ''' <summary>
    ''' BeginUpdate has three overloads; the others, further down, add pblnValidateClaim and
    ''' pblnSuppressEvents. Together with OnUpdating, OnUpdatingValidation, OnUpdate, OnUpdated and
    ''' FinishUpdate, every update step is decided by the IObject implementation.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Sub BeginUpdate()
        CType(MyBase.MyNext("IObject"), IObject).BeginUpdate()
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Sub OnUpdated(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnUpdated(e)
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Sub OnUpdating(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnUpdating(e)
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Sub OnUpdatingValidation(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnUpdatingValidation(e)
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Sub OnUpdate(ByVal e As SPF.Server.Schema.Model.UpdateEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnUpdate(e)
    End Sub
    ''' <summary>
    ''' Creation hooks are split across the class: OnCreated here, and OnCreatingValidation,
    ''' OnCreating and OnCreate further down. All of them are plain pass-throughs.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Sub OnCreated(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnCreated(e)
    End Sub
    ''' <summary>
    ''' GetMethodsForConfig returns the chain's dictionary unchanged. OnGetMethodsForConfig receives
    ''' the same kind of GetMethodsArgs but returns nothing.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Function GetMethodsForConfig(ByVal e As SPF.Server.Schema.Model.GetMethodsArgs) As SPF.Server.Schema.Collections.IObjectDictionary
        GetMethodsForConfig = CType(MyBase.MyNext("IObject"), IObject).GetMethodsForConfig(e)
    End Function
    <DebuggerStepThrough()>
    Public Overrides Sub OnGetMethodsForConfig(ByVal e As SPF.Server.Schema.Model.GetMethodsArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnGetMethodsForConfig(e)
    End Sub
    ''' <summary>
    ''' RollBack does nothing in this class; it is forwarded like the rest.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Sub RollBack()
        CType(MyBase.MyNext("IObject"), IObject).RollBack()
    End Sub
    ''' <summary>
    ''' There are three edge-definition lookups: role-specific with a configuration item,
    ''' parameterless, and one taking pblnForRole plus a configuration item. Each maps to the
    ''' matching overload, so overload choice is preserved.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Function GetEdgeDefsForRealizedInterfacesForRole(ByVal pobjConfig As SPF.Server.Schema.[Interface].Generated.ISPFConfigurationItem) As SPF.Server.Schema.Collections.IObjectDictionary
        GetEdgeDefsForRealizedInterfacesForRole = CType(MyBase.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfacesForRole(pobjConfig)
    End Function
    <DebuggerStepThrough()>
    Public Overrides Function GetEdgeDefsForRealizedInterfaces() As SPF.Server.Schema.Collections.IObjectDictionary
        GetEdgeDefsForRealizedInterfaces = CType(MyBase.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces()
    End Function
    <DebuggerStepThrough()>
    Public Overrides Function GetEdgeDefsForRealizedInterfaces(ByVal pblnForRole As Boolean, ByVal pobjConfig As SPF.Server.Schema.[Interface].Generated.ISPFConfigurationItem) As SPF.Server.Schema.Collections.IObjectDictionary
        GetEdgeDefsForRealizedInterfaces = CType(MyBase.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces(pblnForRole, pobjConfig)
    End Function
    <DebuggerStepThrough()>
    Public Overrides Sub OnCreatingValidation(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnCreatingValidation(e)
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Sub OnCreating(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnCreating(e)
    End Sub
    ''' <summary>
    ''' Copy has four overloads: object graph; no arguments; container; and graph, container and
    ''' suppress flag. Each goes to its counterpart. The copy hooks IsInterfaceToBeCopied,
    ''' IsPropertyToBeCopied, SetValueOnCopy and SetUIDOnCopy are forwarded too, so this class gives
    ''' the inspection-plan properties no special treatment on copy.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Function Copy(ByVal pobjObjectGraph As SPF.Server.Schema.Collections.IObjectDictionary) As SPF.Server.Schema.[Interface].Generated.IObject
        Copy = CType(MyBase.MyNext("IObject"), IObject).Copy(pobjObjectGraph)
    End Function
    <DebuggerStepThrough()>
    Public Overrides Sub FinishUpdate()
        CType(MyBase.MyNext("IObject"), IObject).FinishUpdate()
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Function Copy() As SPF.Server.Schema.[Interface].Generated.IObject
        Copy = CType(MyBase.MyNext("IObject"), IObject).Copy()
    End Function
    ''' <summary>
    ''' OnCopying takes cancellable args, while OnCopied and OnCopy take CopyEventArgs.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Sub OnCopying(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnCopying(e)
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Sub OnCopied(ByVal e As SPF.Server.Schema.Model.CopyEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnCopied(e)
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Sub OnCopy(ByVal e As SPF.Server.Schema.Model.CopyEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnCopy(e)
    End Sub
    ''' <summary>
    ''' This overload forwards only pblnValidateClaim. The next one also forwards
    ''' pblnSuppressEvents.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean)
        CType(MyBase.MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim)
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean, ByVal pblnSuppressEvents As Boolean)
        CType(MyBase.MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim, pblnSuppressEvents)
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Function IsInterfaceToBeCopied(ByVal pstrInterfaceDefUID As String) As Boolean
        IsInterfaceToBeCopied = CType(MyBase.MyNext("IObject"), IObject).IsInterfaceToBeCopied(pstrInterfaceDefUID)
    End Function
    <DebuggerStepThrough()>
    Public Overrides Sub OnCreate(ByVal e As SPF.Server.Schema.Model.CreateEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnCreate(e)
    End Sub
    ''' <summary>
    ''' This GetRels takes only an edge definition UID. It is separate from the end-1 and end-2
    ''' relationship lookups that GetFeature and the other getters use.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Function GetRels(ByVal pstrEdgeDefUID As String) As SPF.Server.Schema.Collections.IRelDictionary
        GetRels = CType(MyBase.MyNext("IObject"), IObject).GetRels(pstrEdgeDefUID)
    End Function
    <DebuggerStepThrough()>
    Public Overrides Function IsPropertyToBeCopied(ByVal pstrPropertyDefUID As String) As Boolean
        IsPropertyToBeCopied = CType(MyBase.MyNext("IObject"), IObject).IsPropertyToBeCopied(pstrPropertyDefUID)
    End Function
    ''' <summary>
    ''' In SetValueOnCopy and SetUIDOnCopy, the new item comes first and the source item second.
    ''' Keep that order when overriding either method.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Sub SetValueOnCopy(ByVal pobjNewProperty As SPF.Server.Schema.Model.IProperty, ByVal pobjProperty As SPF.Server.Schema.Model.IProperty)
        CType(MyBase.MyNext("IObject"), IObject).SetValueOnCopy(pobjNewProperty, pobjProperty)
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Sub SetUIDOnCopy(ByVal pobjNewObject As SPF.Server.Schema.[Interface].Generated.IObject, ByVal pobjObject As SPF.Server.Schema.[Interface].Generated.IObject)
        CType(MyBase.MyNext("IObject"), IObject).SetUIDOnCopy(pobjNewObject, pobjObject)
    End Sub
    ''' <summary>
    ''' pobjGRDDArgs is declared ByRef and passed on as received; this layer neither reads nor
    ''' replaces it.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Function GetRelDefsForDragDrop(ByVal pobjSourceObject As SPF.Server.Schema.[Interface].Generated.IObject, ByVal pobjUserAccessGroups As SPF.Server.Schema.Collections.IObjectDictionary, ByRef pobjGRDDArgs As SPF.Server.Schema.Model.GetRelDefsForDragDropArgs) As SPF.Server.Schema.Model.StructuredObjectCollection
        GetRelDefsForDragDrop = CType(MyBase.MyNext("IObject"), IObject).GetRelDefsForDragDrop(pobjSourceObject, pobjUserAccessGroups, pobjGRDDArgs)
    End Function
    ''' <summary>
    ''' OnRelationshipRemoved, OnRelationshipRemoving, OnRelationshipAdded, OnRelationshipAdd,
    ''' OnRelationshipAdding and OnRelationshipUpdating all take RelEventArgs. Their order in the
    ''' class says nothing about the order in which they are raised.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Sub OnRelationshipRemoved(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnRelationshipRemoved(e)
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Sub OnRelationshipRemoving(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnRelationshipRemoving(e)
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Sub OnRelationshipAdded(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnRelationshipAdded(e)
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Function GetMethodsForRHMConsideration(ByVal pobjValidRoles As SPF.Server.Schema.Collections.IObjectDictionary, ByVal e As SPF.Server.Schema.Model.GetMethodsArgs) As SPF.Server.Schema.Collections.IObjectDictionary
        GetMethodsForRHMConsideration = CType(MyBase.MyNext("IObject"), IObject).GetMethodsForRHMConsideration(pobjValidRoles, e)
    End Function
    ''' <summary>
    ''' IsDeletedObj and IsTerminated report the chain's answer, because this class keeps no deleted
    ''' or terminated flag of its own.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Function IsDeletedObj() As Boolean
        IsDeletedObj = CType(MyBase.MyNext("IObject"), IObject).IsDeletedObj()
    End Function
    <DebuggerStepThrough()>
    Public Overrides Function IsTerminated() As Boolean
        IsTerminated = CType(MyBase.MyNext("IObject"), IObject).IsTerminated()
    End Function
    <DebuggerStepThrough()>
    Public Overrides Sub OnRelationshipAdd(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnRelationshipAdd(e)
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Sub OnRelationshipAdding(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnRelationshipAdding(e)
    End Sub
    ''' <summary>
    ''' GetEdgeCount takes a definition UID string and returns the chain's count unchanged.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Function GetEdgeCount(ByVal pstrDefUID As String) As Integer
        GetEdgeCount = CType(MyBase.MyNext("IObject"), IObject).GetEdgeCount(pstrDefUID)
    End Function
    <DebuggerStepThrough()>
    Public Overrides Function Copy(ByVal pobjContainer As SPF.Server.Schema.Collections.IContainer) As SPF.Server.Schema.[Interface].Generated.IObject
        Copy = CType(MyBase.MyNext("IObject"), IObject).Copy(pobjContainer)
    End Function
    <DebuggerStepThrough()>
    Public Overrides Function Copy(ByVal pobjObjectGraph As SPF.Server.Schema.Collections.IObjectDictionary, ByVal pobjContainer As SPF.Server.Schema.Collections.IContainer, ByVal pblnSuppressEvents As Boolean) As SPF.Server.Schema.[Interface].Generated.IObject
        Copy = CType(MyBase.MyNext("IObject"), IObject).Copy(pobjObjectGraph, pobjContainer, pblnSuppressEvents)
    End Function
    <DebuggerStepThrough()>
    Public Overrides Sub OnRelationshipUpdating(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).OnRelationshipUpdating(e)
    End Sub
    ''' <summary>
    ''' GetIconName, OnGetIconNamePrefix and OnGetIconNameSuffix are each forwarded to their own
    ''' counterpart.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Function GetIconName() As String
        GetIconName = CType(MyBase.MyNext("IObject"), IObject).GetIconName()
    End Function
    <DebuggerStepThrough()>
    Public Overrides Function OnGetIconNamePrefix() As String
        OnGetIconNamePrefix = CType(MyBase.MyNext("IObject"), IObject).OnGetIconNamePrefix()
    End Function
    <DebuggerStepThrough()>
    Public Overrides Function OnGetIconNameSuffix() As String
        OnGetIconNameSuffix = CType(MyBase.MyNext("IObject"), IObject).OnGetIconNameSuffix()
    End Function
    <DebuggerStepThrough()>
    Public Overrides Function ResolveConflicts(ByVal pobjChanges As SPF.Server.Schema.Model.CompareObjectsResult) As SPF.Server.Schema.[Interface].Generated.IObject
        ResolveConflicts = CType(MyBase.MyNext("IObject"), IObject).ResolveConflicts(pobjChanges)
    End Function
    ''' <summary>
    ''' GetConfig and GetDomain return the configuration item and domain that the IObject
    ''' implementation reports.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Function GetConfig() As SPF.Server.Schema.[Interface].Generated.ISPFConfigurationItem
        GetConfig = CType(MyBase.MyNext("IObject"), IObject).GetConfig()
    End Function
    <DebuggerStepThrough()>
    Public Overrides Function GetDomain() As SPF.Server.Schema.[Interface].Generated.ISPFDomain
        GetDomain = CType(MyBase.MyNext("IObject"), IObject).GetDomain()
    End Function
    ''' <summary>
    ''' The declared name ends in "UIDinParentConfig" but the call uses "UIDInParentConfig". VB
    ''' names are case-insensitive, so both refer to the same member.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Function GetEquivalentUIDinParentConfig() As String
        GetEquivalentUIDinParentConfig = CType(MyBase.MyNext("IObject"), IObject).GetEquivalentUIDInParentConfig()
    End Function
    ''' <summary>
    ''' The caller's Hashtable and result object are handed on as the ByRef arguments, so the chain
    ''' works with the caller's instances, along with the comparison mode.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Sub CompareObjectToParentConfig(ByVal pobjRefObj As SPF.Server.Schema.[Interface].Generated.IObject, ByVal pobjHighObj As SPF.Server.Schema.[Interface].Generated.IObject, ByRef phshprocessedObjects As System.Collections.Hashtable, ByRef pobjResult As SPF.Server.Schema.Model.CompareObjectsResult, ByVal pobjMode As SPF.Server.APIs.ConfigManagement.CompareObjsToHigherConfig.Mode)
        CType(MyBase.MyNext("IObject"), IObject).CompareObjectToParentConfig(pobjRefObj, pobjHighObj, phshprocessedObjects, pobjResult, pobjMode)
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Function GetMostSpecializedViewDefs() As SPF.Server.Schema.Collections.IObjectDictionary
        GetMostSpecializedViewDefs = CType(MyBase.MyNext("IObject"), IObject).GetMostSpecializedViewDefs()
    End Function
    <DebuggerStepThrough()>
    Public Overrides Function GetIncludesObjects() As SPF.Server.Schema.Collections.IObjectDictionary
        GetIncludesObjects = CType(MyBase.MyNext("IObject"), IObject).GetIncludesObjects()
    End Function
    ''' <summary>
    ''' UniqueKeyValidation receives its CancelEventArgs ByRef. IsUniqueKeyUniqueInConfig and
    ''' IsUniqueKeyUnique are separate checks, each forwarded to its own counterpart.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Sub UniqueKeyValidation(ByRef e As SPF.Server.Schema.Model.CancelEventArgs)
        CType(MyBase.MyNext("IObject"), IObject).UniqueKeyValidation(e)
    End Sub
    <DebuggerStepThrough()>
    Public Overrides Function IsUniqueKeyUniqueInConfig() As Boolean
        IsUniqueKeyUniqueInConfig = CType(MyBase.MyNext("IObject"), IObject).IsUniqueKeyUniqueInConfig()
    End Function
    <DebuggerStepThrough()>
    Public Overrides Function IsUniqueKeyUnique() As Boolean
        IsUniqueKeyUnique = CType(MyBase.MyNext("IObject"), IObject).IsUniqueKeyUnique()
    End Function
    ''' <summary>
    ''' The declared name has "OBIDand" but the call has "OBIDAnd". Case-insensitive binding makes
    ''' these the same member.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Function IsUniqueChecksOnOBIDandUpdateState(ByVal parrOBIDs As System.Collections.ArrayList) As Boolean
        IsUniqueChecksOnOBIDandUpdateState = CType(MyBase.MyNext("IObject"), IObject).IsUniqueChecksOnOBIDAndUpdateState(parrOBIDs)
    End Function
    ''' <summary>
    ''' ValidateForClaimEventArgs is passed ByRef, and the chain's Boolean is returned unchanged.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As SPF.Server.Schema.Model.ValidateForClaimEventArgs) As Boolean
        IsObjectBeingClaimedOrPreviouslyClaimed = CType(MyBase.MyNext("IObject"), IObject).IsObjectBeingClaimedOrPreviouslyClaimed(e)
    End Function
    ''' <summary>
    ''' The five-argument overload also passes the removed interface and property UID lists. The
    ''' three-argument overload, next, passes only the target class name, the domain UID and the
    ''' relationship UIDs to exclude.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pstrRemovedInterfaceUIDs As System.Collections.Generic.IEnumerable(Of String), ByVal pstrRemovedPropertyUIDs As System.Collections.Generic.IEnumerable(Of String), ByVal pcolRelUidsToExclude As System.Collections.Generic.IEnumerable(Of String)) As SPF.Server.Schema.[Interface].Generated.IObject
        ChangeClassDefinition = CType(MyBase.MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pstrRemovedInterfaceUIDs, pstrRemovedPropertyUIDs, pcolRelUidsToExclude)
    End Function
    <DebuggerStepThrough()>
    Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pcolRelUidsToExclude As System.Collections.Generic.IEnumerable(Of String)) As SPF.Server.Schema.[Interface].Generated.IObject
        ChangeClassDefinition = CType(MyBase.MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pcolRelUidsToExclude)
    End Function
End Class

End Namespace
