' Gives a schema object a typed IMMSReport view. The constructor passes the interface name to
' InterfaceBase, and each property wrapper reads or writes one named entry of the object's
' Properties collection. GetExecuteRecord follows the MMSExecuteReport relationship back to an
' IMMSExecuteRecord. When the Config compilation symbol is not defined, every member of the
' Overridden Methods region hands its arguments unchanged to the object returned by
' MyNext("IObject") and returns its result, so lifecycle, copy, relationship and validation
' behaviour all come from that next IObject implementation. The class is MustInherit, so instances
' always come from a derived type that calls the protected constructor.
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Model
Imports Common.DataAccessLayer.Constants

Namespace Schema.Interface.Generated

	''' <summary>
	''' Declares no fields of its own, so all report state lives in the Properties collection and
	''' relationships reached through InterfaceBase. A derived class can override any Overridable
	''' property or the Boolean GetExecuteRecord overload, and these wrappers then act only as the
	''' defaults.
	''' </summary>
	Public MustInherit Class IMMSReportBase
		Inherits InterfaceBase
		Implements IMMSReport

#Region "Constructors"
		''' <summary>
		''' The interface name is a fixed literal here rather than taken from the Implements clause,
		''' so renaming the interface means changing this string too; the Boolean is forwarded
		''' untouched and its effect is decided by InterfaceBase.
		''' </summary>
		Protected Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
			MyBase.New("IMMSReport", pblnInstantiateRequiredItems)

		End Sub

#End Region

#Region "Property Wrapper Methods"

		''' <summary>
		''' Every wrapper below follows one pattern: the getter calls Properties.Item with False as
		''' the second argument and returns Nothing when no entry comes back, while the setter uses
		''' the one-argument Item overload and assigns Value to whatever it returns.
		''' </summary>
		Public Overridable Property MMSReportType() As String Implements IMMSReport.MMSReportType
			Get
				Dim lprop As IProperty = Me.Properties.Item("MMSReportType", False)
				' For a String property this Nothing reaches the caller as a null reference, so
				' callers should test for Nothing before using string members.
				If lprop Is Nothing Then Return Nothing
				Return lprop.Value
			End Get
			Set(ByVal Value As String)
				' Unlike the getter there is no Nothing check here; the result of the one-argument
				' Item call is used directly.
				Me.Properties.Item("MMSReportType").Value = Value
			End Set
		End Property

		''' <summary>
		''' Same pattern as MMSReportType, keyed by the literal "MMSReportTypeID"; each key string
		''' must match the stored property name, because the wrapper has no other link to it.
		''' </summary>
		Public Overridable Property MMSReportTypeID() As String Implements IMMSReport.MMSReportTypeID
			Get
				Dim lprop As IProperty = Me.Properties.Item("MMSReportTypeID", False)
				If lprop Is Nothing Then Return Nothing
				Return lprop.Value
			End Get
			Set(ByVal Value As String)
				Me.Properties.Item("MMSReportTypeID").Value = Value
			End Set
		End Property

		''' <summary>
		''' The remark is stored and read as an ordinary string entry, with the same
		''' Nothing-on-missing rule as the other string wrappers.
		''' </summary>
		Public Overridable Property MMSReportRemark() As String Implements IMMSReport.MMSReportRemark
			Get
				Dim lprop As IProperty = Me.Properties.Item("MMSReportRemark", False)
				If lprop Is Nothing Then Return Nothing
				Return lprop.Value
			End Get
			Set(ByVal Value As String)
				Me.Properties.Item("MMSReportRemark").Value = Value
			End Set
		End Property

		''' <summary>
		''' The three MMSExecuteRecord...ID properties are plain string entries on this report;
		''' nothing in this class keeps them consistent with the record that GetExecuteRecord finds
		''' through the relationship.
		''' </summary>
		Public Overridable Property MMSExecuteRecordPartID() As String Implements IMMSReport.MMSExecuteRecordPartID
			Get
				Dim lprop As IProperty = Me.Properties.Item("MMSExecuteRecordPartID", False)
				If lprop Is Nothing Then Return Nothing
				Return lprop.Value
			End Get
			Set(ByVal Value As String)
				Me.Properties.Item("MMSExecuteRecordPartID").Value = Value
			End Set
		End Property

		Public Overridable Property MMSExecuteRecordBatchID() As String Implements IMMSReport.MMSExecuteRecordBatchID
			Get
				Dim lprop As IProperty = Me.Properties.Item("MMSExecuteRecordBatchID", False)
				If lprop Is Nothing Then Return Nothing
				Return lprop.Value
			End Get
			Set(ByVal Value As String)
				Me.Properties.Item("MMSExecuteRecordBatchID").Value = Value
			End Set
		End Property

		Public Overridable Property MMSExecuteRecordOtherID() As String Implements IMMSReport.MMSExecuteRecordOtherID
			Get
				Dim lprop As IProperty = Me.Properties.Item("MMSExecuteRecordOtherID", False)
				If lprop Is Nothing Then Return Nothing
				Return lprop.Value
			End Get
			Set(ByVal Value As String)
				Me.Properties.Item("MMSExecuteRecordOtherID").Value = Value
			End Set
		End Property

		''' <summary>
		''' The Integer wrappers use the same lookup, but the Integer return type changes what a
		''' missing entry looks like to callers.
		''' </summary>
		Public Overridable Property MMSReportDimensionCount() As Integer Implements IMMSReport.MMSReportDimensionCount
			Get
				Dim lprop As IProperty = Me.Properties.Item("MMSReportDimensionCount", False)
				' In VB, Nothing returned from an Integer function becomes 0, so when no
				' MMSReportDimensionCount entry exists the getter yields 0. That is the same value
				' as a stored count of zero, so callers cannot tell the two cases apart from this
				' property alone.
				If lprop Is Nothing Then Return Nothing
				Return lprop.Value
			End Get
			Set(ByVal Value As Integer)
				Me.Properties.Item("MMSReportDimensionCount").Value = Value
			End Set
		End Property

		''' <summary>
		''' The positive and negative tolerance counts are separate entries, and this class does not
		''' check either against MMSReportDimensionCount; for example, a dimension count of 5 with a
		''' positive tolerance count of 7 is written as given.
		''' </summary>
		Public Overridable Property MMSReportPositiveToleranceCount() As Integer Implements IMMSReport.MMSReportPositiveToleranceCount
			Get
				Dim lprop As IProperty = Me.Properties.Item("MMSReportPositiveToleranceCount", False)
				If lprop Is Nothing Then Return Nothing
				Return lprop.Value
			End Get
			Set(ByVal Value As Integer)
				Me.Properties.Item("MMSReportPositiveToleranceCount").Value = Value
			End Set
		End Property

		''' <summary>
		''' A missing entry reads as 0 here as well, through the same Nothing-to-Integer conversion
		''' as the dimension count.
		''' </summary>
		Public Overridable Property MMSReportNegativeToleranceCount() As Integer Implements IMMSReport.MMSReportNegativeToleranceCount
			Get
				Dim lprop As IProperty = Me.Properties.Item("MMSReportNegativeToleranceCount", False)
				If lprop Is Nothing Then Return Nothing
				Return lprop.Value
			End Get
			Set(ByVal Value As Integer)
				Me.Properties.Item("MMSReportNegativeToleranceCount").Value = Value
			End Set
		End Property

#End Region 'Property Wrapper Methods 

#Region "Role Player Methods"
		''' <summary>
		''' Convenience overload that always passes False for pblnCacheOnly. It is not Overridable,
		''' so a derived class changes its behaviour by overriding the Boolean overload it delegates
		''' to.
		''' </summary>
		Public Function GetExecuteRecord() As IMMSExecuteRecord Implements IMMSReport.GetExecuteRecord
			Return Me.GetExecuteRecord(False)
		End Function

		''' <summary>
		''' Treats this object as end 2 of an MMSExecuteReport relationship and returns the object
		''' at end 1, viewed through IMMSExecuteRecord. pblnCacheOnly goes straight to GetRel, which
		''' decides what it restricts.
		''' </summary>
		Public Overridable Function GetExecuteRecord(ByVal pblnCacheOnly As Boolean) As IMMSExecuteRecord Implements IMMSReport.GetExecuteRecord
			' GetRel returns a single IRel, so at most one execute record is ever returned, even
			' though it is looked up among this object's end-2 relationships.
			Dim lrelExecuteReport As IRel = Me.GetEnd2Relationships().GetRel("MMSExecuteReport", pblnCacheOnly)
			If Not lrelExecuteReport Is Nothing Then
				' DirectCast passes a Nothing result from ToInterface through as Nothing, but
				' raises InvalidCastException if the returned object does not implement
				' IMMSExecuteRecord.
				Return DirectCast(lrelExecuteReport.GetEnd1().ToInterface("IMMSExecuteRecord"), IMMSExecuteRecord)
			End If
			' Reached when no MMSExecuteReport relationship is found, so callers must treat
			' Nothing as having no linked execute record.
			Return Nothing
		End Function

#End Region 'Role Player Methods

#Region "Interface Dependency Methods"



#End Region 'Interface Dependency Methods 

#Region "Overridden Methods"
#If Not Config Then

		''' <summary>
		''' From here to #End If, members compile only when the Config symbol is not defined. Each
		''' one gets the next implementation with MyNext("IObject"), converts it with CType and
		''' calls the same member with the same arguments; CType raises InvalidCastException if
		''' MyNext returns something that is not an IObject. DebuggerStepThrough keeps the debugger
		''' from stopping inside these pass-throughs.
		''' </summary>
		<DebuggerStepThrough()>
		Public Overrides Sub Commit()
			CType(MyBase.MyNext("IObject"), IObject).Commit()
		End Sub

		<DebuggerStepThrough()>
		Public Overrides Function Validate() As Boolean
			Return CType(MyBase.MyNext("IObject"), IObject).Validate()
		End Function

		<DebuggerStepThrough()>
		Public Overrides Sub OnValidate(ByVal e As ValidateEventArgs)
			CType(MyBase.MyNext("IObject"), IObject).OnValidate(e)
		End Sub

		<DebuggerStepThrough()>
		Public Overrides Sub Delete()
			CType(MyBase.MyNext("IObject"), IObject).Delete()
		End Sub

		<DebuggerStepThrough()>
		Public Overrides Sub OnDeleting(ByVal e As CancelEventArgs)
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

		''' <summary>
		''' Overloads are forwarded one for one, so Delete() and Delete(pblnSuppressEvents) reach
		''' their own counterparts on the next IObject rather than one calling the other here.
		''' </summary>
		<DebuggerStepThrough()>
		Public Overrides Sub Delete(ByVal pblnSuppressEvents As Boolean)
			CType(MyBase.MyNext("IObject"), IObject).Delete(pblnSuppressEvents)
		End Sub

		<DebuggerStepThrough()>
		Public Overrides Sub Terminate()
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

		''' <summary>
		''' As with Delete, the two Terminate overloads stay separate, and this class supplies no
		''' default for pblnSuppressEvents.
		''' </summary>
		<DebuggerStepThrough()>
		Public Overrides Sub Terminate(ByVal pblnSuppressEvents As Boolean)
			CType(MyBase.MyNext("IObject"), IObject).Terminate(pblnSuppressEvents)
		End Sub

		<DebuggerStepThrough()>
		Public Overrides Sub DoDelete()
			CType(MyBase.MyNext("IObject"), IObject).DoDelete()
		End Sub

		''' <summary>
		''' Each of the three BeginUpdate overloads forwards to its own counterpart; none supplies
		''' default values for pblnValidateClaim or pblnSuppressEvents at this level.
		''' </summary>
		<DebuggerStepThrough()>
		Public Overrides Sub BeginUpdate()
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

		''' <summary>
		''' The creation hooks (OnCreating, OnCreatingValidation, OnCreate, OnCreated) all pass
		''' their event arguments on unchanged; this class adds no creation logic of its own.
		''' </summary>
		<DebuggerStepThrough()>
		Public Overrides Sub OnCreated(ByVal e As SuppressibleEventArgs)
			CType(MyBase.MyNext("IObject"), IObject).OnCreated(e)
		End Sub

		<DebuggerStepThrough()>
		Public Overrides Function GetMethodsForConfig(ByVal e As GetMethodsArgs) As SPF.Server.Schema.Collections.IObjectDictionary
			Return CType(MyBase.MyNext("IObject"), IObject).GetMethodsForConfig(e)
		End Function

		<DebuggerStepThrough()>
		Public Overrides Sub OnGetMethodsForConfig(ByVal e As GetMethodsArgs)
			CType(MyBase.MyNext("IObject"), IObject).OnGetMethodsForConfig(e)
		End Sub

		<DebuggerStepThrough()>
		Public Overrides Sub RollBack()
			CType(MyBase.MyNext("IObject"), IObject).RollBack()
		End Sub

		''' <summary>
		''' All three GetEdgeDefsForRealizedInterfaces variants return the next implementation's
		''' dictionary as is, without filtering it for IMMSReport.
		''' </summary>
		<DebuggerStepThrough()>
		Public Overrides Function GetEdgeDefsForRealizedInterfacesForRole(ByVal pobjConfig As ISPFConfigurationItem) As SPF.Server.Schema.Collections.IObjectDictionary
			Return CType(MyBase.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfacesForRole(pobjConfig)
		End Function

		<DebuggerStepThrough()>
		Public Overrides Function GetEdgeDefsForRealizedInterfaces() As SPF.Server.Schema.Collections.IObjectDictionary
			Return CType(MyBase.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces()
		End Function

		<DebuggerStepThrough()>
		Public Overrides Function GetEdgeDefsForRealizedInterfaces(ByVal pblnForRole As Boolean, ByVal pobjConfig As ISPFConfigurationItem) As SPF.Server.Schema.Collections.IObjectDictionary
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

		''' <summary>
		''' Copy has four overloads in this region, each forwarded with only its own arguments; the
		''' IObject that the next implementation returns is handed back as the copy.
		''' </summary>
		<DebuggerStepThrough()>
		Public Overrides Function Copy(ByVal pobjObjectGraph As SPF.Server.Schema.Collections.IObjectDictionary) As IObject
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
			CType(MyBase.MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim, pblnSuppressEvents)
		End Sub

		''' <summary>
		''' IsInterfaceToBeCopied and IsPropertyToBeCopied below both return the next
		''' implementation's answer, so no IMMSReport property is treated specially during a copy
		''' here.
		''' </summary>
		<DebuggerStepThrough()>
		Public Overrides Function IsInterfaceToBeCopied(ByVal pstrInterfaceDefUID As String) As Boolean
			Return CType(MyBase.MyNext("IObject"), IObject).IsInterfaceToBeCopied(pstrInterfaceDefUID)
		End Function

		<DebuggerStepThrough()>
		Public Overrides Sub OnCreate(ByVal e As CreateEventArgs)
			CType(MyBase.MyNext("IObject"), IObject).OnCreate(e)
		End Sub

		<DebuggerStepThrough()>
		Public Overrides Function GetRels(ByVal pstrEdgeDefUID As String) As SPF.Server.Schema.Collections.IRelDictionary
			Return CType(MyBase.MyNext("IObject"), IObject).GetRels(pstrEdgeDefUID)
		End Function

		<DebuggerStepThrough()>
		Public Overrides Function IsPropertyToBeCopied(ByVal pstrPropertyDefUID As String) As Boolean
			Return CType(MyBase.MyNext("IObject"), IObject).IsPropertyToBeCopied(pstrPropertyDefUID)
		End Function

		<DebuggerStepThrough()>
		Public Overrides Sub SetValueOnCopy(ByVal pobjNewProperty As IProperty, ByVal pobjProperty As IProperty)
			CType(MyBase.MyNext("IObject"), IObject).SetValueOnCopy(pobjNewProperty, pobjProperty)
		End Sub

		<DebuggerStepThrough()>
		Public Overrides Sub SetUIDOnCopy(ByVal pobjNewObject As IObject, ByVal pobjObject As IObject)
			CType(MyBase.MyNext("IObject"), IObject).SetUIDOnCopy(pobjNewObject, pobjObject)
		End Sub

		''' <summary>
		''' pobjGRDDArgs is ByRef and is passed on ByRef, so if the next implementation replaces it,
		''' the caller's variable receives the new instance.
		''' </summary>
		<DebuggerStepThrough()>
		Public Overrides Function GetRelDefsForDragDrop(ByVal pobjSourceObject As IObject, ByVal pobjUserAccessGroups As SPF.Server.Schema.Collections.IObjectDictionary, ByRef pobjGRDDArgs As GetRelDefsForDragDropArgs) As StructuredObjectCollection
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

		''' <summary>
		''' The role and method lookups return the next implementation's dictionary without adding
		''' or removing entries for this interface.
		''' </summary>
		<DebuggerStepThrough()>
		Public Overrides Function GetMethodsForRHMConsideration(ByVal pobjValidRoles As SPF.Server.Schema.Collections.IObjectDictionary, ByVal e As GetMethodsArgs) As SPF.Server.Schema.Collections.IObjectDictionary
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
			Return CType(MyBase.MyNext("IObject"), IObject).GetEdgeCount(pstrDefUID)
		End Function

		<DebuggerStepThrough()>
		Public Overrides Function Copy(ByVal pobjContainer As SPF.Server.Schema.Collections.IContainer) As IObject
			Return CType(MyBase.MyNext("IObject"), IObject).Copy(pobjContainer)
		End Function

		<DebuggerStepThrough()>
		Public Overrides Function Copy(ByVal pobjObjectGraph As SPF.Server.Schema.Collections.IObjectDictionary, ByVal pobjContainer As SPF.Server.Schema.Collections.IContainer, ByVal pblnSuppressEvents As Boolean) As IObject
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

		''' <summary>
		''' Conflict resolution is left entirely to the next implementation, and its returned
		''' IObject is passed back unchanged.
		''' </summary>
		<DebuggerStepThrough()>
		Public Overrides Function ResolveConflicts(ByVal pobjChanges As CompareObjectsResult) As IObject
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
			' VB member names are case-insensitive, so the different capitalisation in the called
			' name still binds to the same IObject member; the same holds for the unique-check
			' call further down.
			Return CType(MyBase.MyNext("IObject"), IObject).GetEquivalentUIDInParentConfig()
		End Function

		<DebuggerStepThrough()>
		Public Overrides Sub CompareObjectToParentConfig(ByVal pobjRefObj As IObject, ByVal pobjHighObj As IObject, ByRef phshprocessedObjects As System.Collections.Hashtable, ByRef pobjResult As CompareObjectsResult, ByVal pobjMode As SPF.Server.APIs.ConfigManagement.CompareObjsToHigherConfig.Mode)
			' phshprocessedObjects and pobjResult are ByRef and forwarded ByRef, so a replacement
			' Hashtable or result object set by the next implementation is visible to the caller.
			CType(MyBase.MyNext("IObject"), IObject).CompareObjectToParentConfig(pobjRefObj, pobjHighObj, phshprocessedObjects, pobjResult, pobjMode)
		End Sub

		<DebuggerStepThrough()>
		Public Overrides Function GetMostSpecializedViewDefs() As SPF.Server.Schema.Collections.IObjectDictionary
			Return CType(MyBase.MyNext("IObject"), IObject).GetMostSpecializedViewDefs()
		End Function

		<DebuggerStepThrough()>
		Public Overrides Function GetIncludesObjects() As SPF.Server.Schema.Collections.IObjectDictionary
			Return CType(MyBase.MyNext("IObject"), IObject).GetIncludesObjects()
		End Function

		<DebuggerStepThrough()>
		Public Overrides Sub UniqueKeyValidation(ByRef e As CancelEventArgs)
			' e is ByRef, so if the next implementation assigns a new CancelEventArgs to it, the
			' caller's variable receives that new instance.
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
		Public Overrides Function IsUniqueChecksOnOBIDandUpdateState(ByVal parrOBIDs As System.Collections.ArrayList) As Boolean
			Return CType(MyBase.MyNext("IObject"), IObject).IsUniqueChecksOnOBIDAndUpdateState(parrOBIDs)
		End Function

		<DebuggerStepThrough()>
		Public Overrides Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As ValidateForClaimEventArgs) As Boolean
			' The ByRef ValidateForClaimEventArgs works the same way: a replacement made
			' downstream reaches the caller along with the Boolean result.
			Return CType(MyBase.MyNext("IObject"), IObject).IsObjectBeingClaimedOrPreviouslyClaimed(e)
		End Function

		<DebuggerStepThrough()>
		Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pstrRemovedInterfaceUIDs As IEnumerable(Of String), ByVal pstrRemovedPropertyUIDs As IEnumerable(Of String), ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject
			' The five-argument and three-argument ChangeClassDefinition overloads are forwarded
			' separately; this class does not map one onto the other, and it returns whatever
			' IObject the next implementation produces.
			Return CType(MyBase.MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pstrRemovedInterfaceUIDs, pstrRemovedPropertyUIDs, pcolRelUidsToExclude)
		End Function

		<DebuggerStepThrough()>
		Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject
			Return CType(MyBase.MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pcolRelUidsToExclude)
		End Function

#End If

#End Region 'Overridden Methods 

	End Class
End Namespace
