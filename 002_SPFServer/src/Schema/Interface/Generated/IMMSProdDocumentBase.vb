' Provides the IMMSProdDocument view of a schema object. It offers typed accessors for seven
' properties (five String, two DateTimeType), two relationship navigators, and a long run of
' IObject members that all forward elsewhere. Each getter looks up its property with a False
' second argument and a null-conditional read, so a property that is absent yields Nothing instead
' of throwing. Setters use the one-argument Properties indexer. GetProduct and GetFolder walk this
' object's End2 relationships by definition name and return the End1 side. Every member in the
' interface-methods region casts MyBase.MyNext("IObject") to IObject and calls the same-named
' member with the same arguments, so this class adds no lifecycle behaviour of its own.
Option Explicit On


Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Hierarchy
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.APIs.ConfigManagement


Namespace Schema.Interface.Generated

    ''' -----------------------------------------------------------------------------
    ''' Project	 : SPF.Server.Interfaces
    Public MustInherit Class IMMSProdDocumentBase

        Inherits InterfaceBase
        Implements IMMSProdDocument


#Region "Construction"


        ''' <summary>
        ''' The constructor is Protected on a MustInherit class, so only a derived class can build
        ''' this object. The Boolean flag is not inspected here; it goes straight to InterfaceBase
        ''' together with the interface name.
        ''' </summary>
        Protected Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            ' This literal is the only identity this class passes to InterfaceBase. It matches the
            ' IMMSProdDocument interface the class implements and should change only together with
            ' it.
            MyBase.New("IMMSProdDocument", pblnInstantiateRequiredItems)
        End Sub

#End Region

#Region "Properties"


        ' Property.Get
        Public Overridable Property MMSProdDocType() As String Implements IMMSProdDocument.MMSProdDocType
            Get
                ' get property object: this ensures instantiation on first usage
                Return CType(Properties("MMSProdDocType", False)?.Value, String)
            End Get

            Set(ByVal Value As String)
                ' get property object: this ensures instantiation on first usage
                Properties("MMSProdDocType").Value = Value
            End Set
        End Property

        ' Property.Get
        Public Overridable Property MMSProdDocRevision() As String Implements IMMSProdDocument.MMSProdDocRevision
            Get
                ' get property object: this ensures instantiation on first usage
                Return CType(Properties("MMSProdDocRevision", False)?.Value, String)
            End Get

            Set(ByVal Value As String)
                ' get property object: this ensures instantiation on first usage
                Properties("MMSProdDocRevision").Value = Value
            End Set
        End Property

        ' Property.Get
        Public Overridable Property MMSProdDocVersion() As String Implements IMMSProdDocument.MMSProdDocVersion
            Get
                ' get property object: this ensures instantiation on first usage
                Return CType(Properties("MMSProdDocVersion", False)?.Value, String)
            End Get

            Set(ByVal Value As String)
                ' get property object: this ensures instantiation on first usage
                Properties("MMSProdDocVersion").Value = Value
            End Set
        End Property

        ' Property.Get
        Public Overridable Property MMSProdDocSupersededDate() As DateTimeType Implements IMMSProdDocument.MMSProdDocSupersededDate
            Get
                ' get property object: this ensures instantiation on first usage
                Return CType(Properties("MMSProdDocSupersededDate", False)?.Value, DateTimeType)
            End Get

            Set(ByVal Value As DateTimeType)
                ' get property object: this ensures instantiation on first usage
                Properties("MMSProdDocSupersededDate").Value = Value
            End Set
        End Property

        ' Property.Get
        Public Overridable Property MMSProdDocCheckoutUser() As String Implements IMMSProdDocument.MMSProdDocCheckoutUser
            Get
                ' get property object: this ensures instantiation on first usage
                Return CType(Properties("MMSProdDocCheckoutUser", False)?.Value, String)
            End Get

            Set(ByVal Value As String)
                ' get property object: this ensures instantiation on first usage
                Properties("MMSProdDocCheckoutUser").Value = Value
            End Set
        End Property

        ' Property.Get
        Public Overridable Property MMSProdDocCheckoutDate() As DateTimeType Implements IMMSProdDocument.MMSProdDocCheckoutDate
            Get
                ' get property object: this ensures instantiation on first usage
                Return CType(Properties("MMSProdDocCheckoutDate", False)?.Value, DateTimeType)
            End Get

            Set(ByVal Value As DateTimeType)
                ' get property object: this ensures instantiation on first usage
                Properties("MMSProdDocCheckoutDate").Value = Value
            End Set
        End Property

        ' Property.Get
        Public Overridable Property MMSProdDocRevisionUID() As String Implements IMMSProdDocument.MMSProdDocRevisionUID
            Get
                ' get property object: this ensures instantiation on first usage
                Return CType(Properties("MMSProdDocRevisionUID", False)?.Value, String)
            End Get

            Set(ByVal Value As String)
                ' get property object: this ensures instantiation on first usage
                Properties("MMSProdDocRevisionUID").Value = Value
            End Set
        End Property


#End Region

#Region "Class Methods"

        ''' -----------------------------------------------------------------------------
        ''' 	<summary>
        ''' 		Gets the One Endpoint in SPFDocument for a given Relationship <see cref="RENVATECProductDocumentBase">(RENVATECProductDocument)</see>
        ''' 	</summary>
        ''' 	<remarks>
        ''' 	</remarks>
        Public Function GetProduct() As IObject Implements IMMSProdDocument.GetProduct
            ' This form always passes False for pblnCacheOnly. The called overload is Overridable
            ' and this one is not, so a derived class that overrides GetProduct(Boolean) changes
            ' the behaviour of both entry points.
            Return GetProduct(False)
        End Function

        ''' -----------------------------------------------------------------------------
        ''' -----------------------------------------------------------------------------
        ''' 	<summary>
        ''' 		Gets the One Endpoint in SPFDocument for a given Relationship <see cref="RENVATECProductDocumentBase">(RENVATECProductDocument)</see>
        ''' 	</summary>
        ''' 	<param name="pblnCacheOnly">This boolean determines if the method should be cache only, 
        ''' 	or end with a database hit</param>
        ''' 	<remarks>
        ''' 	</remarks>
        Public Overridable Function GetProduct(pblnCacheOnly As Boolean) As IObject Implements IMMSProdDocument.GetProduct
            ' The document is End2 of RENVATECProductDocument and the product is End1. GetRel
            ' yields one relationship, matching the "One Endpoint" contract above, and
            ' pblnCacheOnly is passed through to that lookup unchanged.
            Dim objRel As IRel = GetEnd2Relationships().GetRel("MMSProductDocument", pblnCacheOnly)
            ' Guarding on Nothing keeps GetEnd1 from being called on a relationship that was not
            ' found; this check is the sole difference between the two branches.
            If Not objRel Is Nothing Then
                ' End1 of the "MMSProductDocument" relationship is the product.
                ' ToInterface("IObject") hands it back typed as the general IObject view, so a
                ' caller that needs product-specific members must convert it again.
                Return objRel.GetEnd1.ToInterface("IObject")
            Else
                ' A document with no RENVATECProductDocument relationship gives Nothing rather
                ' than an error, so every caller must check before using the result.
                Return Nothing
            End If
        End Function

        ''' -----------------------------------------------------------------------------
        ''' 	<summary>
        ''' 		Gets One-or-More Endpoints in SPFFolder for a given Relationship <see cref="RENVATECFolderProdDocumentBase">(RENVATECFolderProdDocument)</see>
        ''' 	</summary>
        ''' 	<remarks>
        ''' 	</remarks>
        Public Function GetFolder() As SPF.Server.Schema.Collections.IObjectDictionary Implements IMMSProdDocument.GetFolder
            ' This follows the same pattern as GetProduct(): False is fixed here and the
            ' Overridable GetFolder(Boolean) does the work, so an override of that overload also
            ' governs this call.
            Return GetFolder(False)
        End Function

        ''' -----------------------------------------------------------------------------
        ''' -----------------------------------------------------------------------------
        ''' 	<summary>
        ''' 		Gets the One-or-More Endpoints in SPFFolder for a given Relationship <see cref="RENVATECFolderProdDocumentBase">(RENVATECFolderProdDocument)</see>
        ''' 	</summary>
        ''' 	<remarks>
        ''' 	</remarks>
        Public Overridable Function GetFolder(pblnCacheOnly As Boolean) As SPF.Server.Schema.Collections.IObjectDictionary Implements IMMSProdDocument.GetFolder
            ' Unlike GetProduct, this collects End1 of every RENVATECFolderProdDocument
            ' relationship where the document is End2. A document filed in several folders
            ' therefore yields several entries, and there is no single-result or Nothing branch
            ' here.
            Return GetEnd2Relationships().GetRels("MMSFolderProdDocument", pblnCacheOnly).GetEnd1s()
        End Function

#End Region

#Region "Interface Methods"


        ''' <summary>
        ''' The debugger steps through these forwarding members rather than into them, so stepping
        ''' into Commit lands in the next IObject implementation instead of stopping here.
        ''' </summary>
        <DebuggerStepThrough()> Public Overrides Sub Commit()
            ' MyNext("IObject") must yield something castable to IObject. CType throws
            ' InvalidCastException otherwise, and a Nothing result makes the member call fail with
            ' NullReferenceException; the same holds for every forwarding member below.
            CType(MyBase.MyNext("IObject"), IObject).Commit()
        End Sub

        <DebuggerStepThrough()> Public Overrides Function Validate() As Boolean
            ' The Boolean comes straight from the next implementation; this layer cannot turn a
            ' failed validation into success or add checks for the seven document properties.
            Return CType(MyBase.MyNext("IObject"), IObject).Validate()
        End Function

        <DebuggerStepThrough()> Public Overrides Sub OnValidate(ByVal e As ValidateEventArgs)
            ' e is passed on without being read or altered, so any validation findings for this
            ' document come only from the next handler.
            CType(MyBase.MyNext("IObject"), IObject).OnValidate(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub Delete()
            ' The parameterless Delete forwards to the parameterless Delete on the next object
            ' rather than calling Delete(False) here, so the default for event suppression is
            ' decided there.
            CType(MyBase.MyNext("IObject"), IObject).Delete()
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub OnDeleting(e As CancelEventArgs)
            ' Any cancellation of the delete is decided by the next handler; this override adds no
            ' veto of its own.
            CType(MyBase.MyNext("IObject"), IObject).OnDeleting(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub OnDeleted(e As SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnDeleted(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub OnDelete(e As SuppressibleEventArgs)
            ' OnDeleting, OnDelete and OnDeleted are forwarded one by one; the order they fire in
            ' is set by whoever raises them, not by this class.
            CType(MyBase.MyNext("IObject"), IObject).OnDelete(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub Delete(pblnSuppressEvents As Boolean)
            ' pblnSuppressEvents is passed through unchanged, so suppression behaves exactly as on
            ' the next implementation.
            CType(MyBase.MyNext("IObject"), IObject).Delete(pblnSuppressEvents)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub Terminate()
            ' Terminate mirrors Delete: two overloads, each forwarded to its own counterpart, plus
            ' three separately forwarded event hooks.
            CType(MyBase.MyNext("IObject"), IObject).Terminate()
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub OnTerminated(e As SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnTerminated(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub OnTerminate(e As SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnTerminate(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub OnTerminating(e As CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnTerminating(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub Terminate(pblnSuppressEvents As Boolean)
            CType(MyBase.MyNext("IObject"), IObject).Terminate(pblnSuppressEvents)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub DoDelete()
            ' DoDelete is forwarded directly and does not go through Delete or its event hooks in
            ' this class.
            CType(MyBase.MyNext("IObject"), IObject).DoDelete()
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub BeginUpdate()
            ' The three BeginUpdate overloads, here and further down, each map to the matching
            ' overload. This class supplies no defaults for pblnValidateClaim or
            ' pblnSuppressEvents.
            CType(MyBase.MyNext("IObject"), IObject).BeginUpdate()
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub OnUpdated(e As SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnUpdated(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub OnUpdating(e As CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnUpdating(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub OnUpdatingValidation(e As CancelEventArgs)
            ' The updating-validation hook gets no extra checks here, so a property such as
            ' MMSProdDocRevision is not validated by this layer during updates.
            CType(MyBase.MyNext("IObject"), IObject).OnUpdatingValidation(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub OnUpdate(e As UpdateEventArgs)
            ' OnUpdate receives the UpdateEventArgs unchanged; no document-specific update logic
            ' runs at this level.
            CType(MyBase.MyNext("IObject"), IObject).OnUpdate(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub OnCreated(e As SuppressibleEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCreated(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Function GetMethodsForConfig(e As GetMethodsArgs) As IObjectDictionary
            ' The returned dictionary is the next implementation's own result; this class
            ' contributes no IMMSProdDocument-specific methods to it.
            Return CType(MyBase.MyNext("IObject"), IObject).GetMethodsForConfig(e)
        End Function

        <DebuggerStepThrough()> Public Overrides Sub OnGetMethodsForConfig(e As GetMethodsArgs)
            ' The hook that feeds GetMethodsForConfig is forwarded separately, so overriding only
            ' one of the two in a derived class leaves the other still forwarding.
            CType(MyBase.MyNext("IObject"), IObject).OnGetMethodsForConfig(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub RollBack()
            ' RollBack forwards as is; this class holds no fields of its own that would need
            ' restoring.
            CType(MyBase.MyNext("IObject"), IObject).RollBack()
        End Sub

        <DebuggerStepThrough()> Public Overrides Function GetEdgeDefsForRealizedInterfacesForRole(pobjConfig As ISPFConfigurationItem) As SPF.Server.Schema.Collections.IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfacesForRole(pobjConfig)
        End Function

        <DebuggerStepThrough()> Public Overrides Function GetEdgeDefsForRealizedInterfaces() As SPF.Server.Schema.Collections.IObjectDictionary
            ' The parameterless form forwards to its own counterpart, not to the two-argument form
            ' with default values, so its defaults are those of the next implementation.
            Return CType(MyBase.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces()
        End Function

        <DebuggerStepThrough()> Public Overrides Function GetEdgeDefsForRealizedInterfaces(pblnForRole As Boolean, pobjConfig As ISPFConfigurationItem) As SPF.Server.Schema.Collections.IObjectDictionary
            ' pblnForRole and pobjConfig pass through untouched; the role-specific variant above
            ' is a separate forwarded call, not routed through this one.
            Return CType(MyBase.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces(pblnForRole, pobjConfig)
        End Function

        <DebuggerStepThrough()> Public Overrides Sub OnCreatingValidation(e As CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCreatingValidation(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub OnCreating(e As CancelEventArgs)
            ' Creation hooks (OnCreatingValidation, OnCreating, OnCreate, OnCreated) are each
            ' forwarded independently; none of the seven properties is initialised here on
            ' creation.
            CType(MyBase.MyNext("IObject"), IObject).OnCreating(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Function Copy(pobjObjectGraph As IObjectDictionary) As IObject
            ' Copy has four overloads in this class, and each maps one-to-one onto the next
            ' implementation's overload with the same parameters. Any defaults for the shorter
            ' forms come from there.
            Return CType(MyBase.MyNext("IObject"), IObject).Copy(pobjObjectGraph)
        End Function

        <DebuggerStepThrough()> Public Overrides Sub FinishUpdate()
            ' FinishUpdate pairs with the BeginUpdate overloads; because both sides only forward,
            ' the update bracket is managed entirely by the next implementation.
            CType(MyBase.MyNext("IObject"), IObject).FinishUpdate()
        End Sub

        <DebuggerStepThrough()> Public Overrides Function Copy() As IObject
            Return CType(MyBase.MyNext("IObject"), IObject).Copy()
        End Function

        <DebuggerStepThrough()> Public Overrides Sub OnCopying(e As CancelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCopying(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub OnCopied(e As CopyEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCopied(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub OnCopy(e As CopyEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCopy(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub BeginUpdate(pblnValidateClaim As Boolean)
            CType(MyBase.MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub BeginUpdate(pblnValidateClaim As Boolean, pblnSuppressEvents As Boolean)
            CType(MyBase.MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim, pblnSuppressEvents)
        End Sub

        <DebuggerStepThrough()> Public Overrides Function IsInterfaceToBeCopied(pstrInterfaceDefUID As String) As Boolean
            ' This class does not exclude any of its own interface or property data from copying;
            ' the answer for every UID comes from the next implementation.
            Return CType(MyBase.MyNext("IObject"), IObject).IsInterfaceToBeCopied(pstrInterfaceDefUID)
        End Function

        <DebuggerStepThrough()> Public Overrides Sub OnCreate(e As CreateEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnCreate(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Function GetRels(pstrEdgeDefUID As String) As SPF.Server.Schema.Collections.IRelDictionary
            ' Unlike GetProduct and GetFolder, which go through GetEnd2Relationships, this
            ' forwards a plain lookup by edge definition UID.
            Return CType(MyBase.MyNext("IObject"), IObject).GetRels(pstrEdgeDefUID)
        End Function

        <DebuggerStepThrough()> Public Overrides Function IsPropertyToBeCopied(pstrPropertyDefUID As String) As Boolean
            Return CType(MyBase.MyNext("IObject"), IObject).IsPropertyToBeCopied(pstrPropertyDefUID)
        End Function

        <DebuggerStepThrough()> Public Overrides Sub SetValueOnCopy(pobjNewProperty As IProperty, pobjProperty As IProperty)
            ' The new property's value on copy is set by the next implementation. Copying a
            ' document therefore carries over MMSProdDocCheckoutUser or MMSProdDocCheckoutDate
            ' only if that implementation does so.
            CType(MyBase.MyNext("IObject"), IObject).SetValueOnCopy(pobjNewProperty, pobjProperty)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub SetUIDOnCopy(pobjNewObject As IObject, pobjObject As IObject)
            ' UID assignment for the copy is likewise left entirely to the next implementation.
            CType(MyBase.MyNext("IObject"), IObject).SetUIDOnCopy(pobjNewObject, pobjObject)
        End Sub

        <DebuggerStepThrough()> Public Overrides Function GetRelDefsForDragDrop(pobjSourceObject As IObject, pobjUserAccessGroups As SPF.Server.Schema.Collections.IObjectDictionary, ByRef pobjGRDDArgs As GetRelDefsForDragDropArgs) As StructuredObjectCollection
            ' pobjGRDDArgs is ByRef here and is handed on as an argument. If the next
            ' implementation's parameter is also ByRef, an object it assigns reaches this method's
            ' caller.
            Return CType(MyBase.MyNext("IObject"), IObject).GetRelDefsForDragDrop(pobjSourceObject, pobjUserAccessGroups, pobjGRDDArgs)
        End Function

        <DebuggerStepThrough()> Public Overrides Sub OnRelationshipRemoved(e As RelEventArgs)
            ' Relationship add, remove and update hooks are forwarded one by one. Adding or
            ' removing an "MMSProductDocument" or "MMSFolderProdDocument" relationship gets no
            ' extra handling from this class.
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipRemoved(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub OnRelationshipRemoving(e As RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipRemoving(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub OnRelationshipAdded(e As RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipAdded(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Function GetMethodsForRHMConsideration(pobjValidRoles As SPF.Server.Schema.Collections.IObjectDictionary, e As GetMethodsArgs) As SPF.Server.Schema.Collections.IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetMethodsForRHMConsideration(pobjValidRoles, e)
        End Function

        <DebuggerStepThrough()> Public Overrides Function IsDeletedObj() As Boolean
            ' The deleted and terminated state is read from the next implementation, since this
            ' class keeps no lifecycle flags.
            Return CType(MyBase.MyNext("IObject"), IObject).IsDeletedObj()
        End Function

        <DebuggerStepThrough()> Public Overrides Function IsTerminated() As Boolean
            Return CType(MyBase.MyNext("IObject"), IObject).IsTerminated()
        End Function

        <DebuggerStepThrough()> Public Overrides Sub OnRelationshipAdd(e As RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipAdd(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Sub OnRelationshipAdding(e As RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipAdding(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Function GetEdgeCount(pstrDefUID As String) As Integer
            ' The count is the next implementation's answer for pstrDefUID; it is not derived from
            ' GetRels or GetEnd2Relationships here.
            Return CType(MyBase.MyNext("IObject"), IObject).GetEdgeCount(pstrDefUID)
        End Function

        <DebuggerStepThrough()> Public Overrides Function Copy(pobjContainer As IContainer) As IObject
            Return CType(MyBase.MyNext("IObject"), IObject).Copy(pobjContainer)
        End Function

        <DebuggerStepThrough()> Public Overrides Function Copy(pobjObjectGraph As IObjectDictionary, pobjContainer As IContainer, pblnSuppressEvents As Boolean) As IObject
            Return CType(MyBase.MyNext("IObject"), IObject).Copy(pobjObjectGraph, pobjContainer, pblnSuppressEvents)
        End Function

        <DebuggerStepThrough()> Public Overrides Sub OnRelationshipUpdating(e As RelEventArgs)
            CType(MyBase.MyNext("IObject"), IObject).OnRelationshipUpdating(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Function GetIconName() As String
            ' The icon name and its prefix and suffix hooks all come from the next implementation,
            ' so a product document gets no icon of its own from this layer.
            Return CType(MyBase.MyNext("IObject"), IObject).GetIconName()
        End Function

        <DebuggerStepThrough()> Public Overrides Function OnGetIconNamePrefix() As String
            Return CType(MyBase.MyNext("IObject"), IObject).OnGetIconNamePrefix()
        End Function

        <DebuggerStepThrough()> Public Overrides Function OnGetIconNameSuffix() As String
            Return CType(MyBase.MyNext("IObject"), IObject).OnGetIconNameSuffix()
        End Function

        <DebuggerStepThrough()> Public Overrides Function ResolveConflicts(pobjChanges As CompareObjectsResult) As IObject
            ' Conflict resolution returns whatever IObject the next implementation produces for
            ' pobjChanges.
            Return CType(MyBase.MyNext("IObject"), IObject).ResolveConflicts(pobjChanges)
        End Function

        <DebuggerStepThrough()> Public Overrides Function GetConfig() As ISPFConfigurationItem
            ' The configuration and domain are looked up on the next implementation; this class
            ' stores neither.
            Return CType(MyBase.MyNext("IObject"), IObject).GetConfig()
        End Function

        <DebuggerStepThrough()> Public Overrides Function GetDomain() As ISPFDomain
            Return CType(MyBase.MyNext("IObject"), IObject).GetDomain()
        End Function

        <DebuggerStepThrough()> Public Overrides Function GetEquivalentUIDinParentConfig() As String
            ' The override is spelled GetEquivalentUIDinParentConfig and the call
            ' GetEquivalentUIDInParentConfig. Visual Basic names are case-insensitive, so both
            ' refer to the same member.
            Return CType(MyBase.MyNext("IObject"), IObject).GetEquivalentUIDInParentConfig()
        End Function

        <DebuggerStepThrough()> Public Overrides Sub CompareObjectToParentConfig(pobjRefObj As IObject, pobjHighObj As IObject, ByRef phshprocessedObjects As System.Collections.Hashtable, ByRef pobjResult As CompareObjectsResult, pobjMode As CompareObjsToHigherConfig.Mode)
            ' phshprocessedObjects and pobjResult are ByRef and passed on as arguments. Whatever
            ' the next implementation assigns to them is returned to this method's caller if its
            ' own parameters are ByRef too.
            CType(MyBase.MyNext("IObject"), IObject).CompareObjectToParentConfig(pobjRefObj, pobjHighObj, phshprocessedObjects, pobjResult, pobjMode)
        End Sub

        <DebuggerStepThrough()> Public Overrides Function GetMostSpecializedViewDefs() As SPF.Server.Schema.Collections.IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetMostSpecializedViewDefs()
        End Function

        <DebuggerStepThrough()> Public Overrides Function GetIncludesObjects() As SPF.Server.Schema.Collections.IObjectDictionary
            Return CType(MyBase.MyNext("IObject"), IObject).GetIncludesObjects()
        End Function

        <DebuggerStepThrough()> Public Overrides Sub UniqueKeyValidation(ByRef e As CancelEventArgs)
            ' e is ByRef and is handed on as an argument, so an object assigned to it by the next
            ' implementation reaches the caller under the same ByRef condition.
            CType(MyBase.MyNext("IObject"), IObject).UniqueKeyValidation(e)
        End Sub

        <DebuggerStepThrough()> Public Overrides Function IsUniqueKeyUniqueInConfig() As Boolean
            ' Both uniqueness checks are answered by the next implementation; no document property
            ' takes part in a unique key at this level.
            Return CType(MyBase.MyNext("IObject"), IObject).IsUniqueKeyUniqueInConfig()
        End Function

        <DebuggerStepThrough()> Public Overrides Function IsUniqueKeyUnique() As Boolean
            Return CType(MyBase.MyNext("IObject"), IObject).IsUniqueKeyUnique()
        End Function

        <DebuggerStepThrough()> Public Overrides Function IsUniqueChecksOnOBIDandUpdateState(parrOBIDs As System.Collections.ArrayList) As Boolean
            ' The override ends in OBIDandUpdateState and the call in OBIDAndUpdateState; the case
            ' difference is irrelevant in Visual Basic, so this is the same member.
            Return CType(MyBase.MyNext("IObject"), IObject).IsUniqueChecksOnOBIDAndUpdateState(parrOBIDs)
        End Function

        <DebuggerStepThrough()> Public Overrides Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As ValidateForClaimEventArgs) As Boolean
            ' The claim check and its ByRef event args are passed through unchanged, so the result
            ' depends solely on the next implementation.
            Return CType(MyBase.MyNext("IObject"), IObject).IsObjectBeingClaimedOrPreviouslyClaimed(e)
        End Function

        <DebuggerStepThrough()> Public Overrides Function ChangeClassDefinition(pstrTargetClassDefName As String, pstrDomainUID As String, pstrRemovedInterfaceUIDs As IEnumerable(Of String), pstrRemovedPropertyUIDs As IEnumerable(Of String), pcolRelUidsToExclude As IEnumerable(Of String)) As IObject
            ' The five-argument form forwards the removed interface and property UIDs and the
            ' excluded relationship UIDs untouched.
            Return CType(MyBase.MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pstrRemovedInterfaceUIDs, pstrRemovedPropertyUIDs, pcolRelUidsToExclude)
        End Function

        <DebuggerStepThrough()> Public Overrides Function ChangeClassDefinition(pstrTargetClassDefName As String, pstrDomainUID As String, pcolRelUidsToExclude As IEnumerable(Of String)) As IObject
            ' The three-argument form forwards to its own counterpart rather than calling the
            ' five-argument form with empty lists, so the defaults for removed interfaces and
            ' properties are decided by the next implementation.
            Return CType(MyBase.MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pcolRelUidsToExclude)
        End Function

#End Region

    End Class

End Namespace
