' Exposes the IMMSExecuteRecord interface over a schema object by mapping each typed property onto
' a named entry in the inherited Properties collection, and each navigation method onto a named
' relationship definition. Property getters look the entry up with a second argument of False and
' return Nothing when no entry comes back; setters go straight through the one-argument Item
' lookup. Navigation methods read relationships where this object is end 1, except GetLoginRecord,
' which reads one where it is end 2. Every member in the IObject region casts MyNext("IObject") to
' IObject and passes the call and its arguments on unchanged, so that object determines the
' behaviour.
Imports System
Imports System.Collections.Generic
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Interface.Generated


Namespace Schema.Interface.Generated

	''' <summary>
	''' Abstract, so a derived class must be instantiated; every property and most navigation
	''' methods are Overridable, so a subclass can replace the mapping for a single member without
	''' touching the others.
	''' </summary>
	Public MustInherit Class IMMSExecuteRecordBase
        Inherits InterfaceBase
		Implements IMMSExecuteRecord


		''' <summary>
		''' Registers this object under the interface name "IMMSExecuteRecord" and passes the
		''' caller's flag on to InterfaceBase unchanged.
		''' </summary>
		Protected Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
			MyBase.New("IMMSExecuteRecord", pblnInstantiateRequiredItems)
		End Sub

		Public Overridable Property MMSExecuteRecordStartTime() As DateTimeType Implements IMMSExecuteRecord.MMSExecuteRecordStartTime
			Get
				' Because the lookup passes False and its result is checked for Nothing, an object
				' without this entry reads as Nothing rather than reaching .Value.
				Dim pobjProperty As IProperty = Properties.Item("MMSExecuteRecordStartTime", False)
				If pobjProperty Is Nothing Then
					Return Nothing
				Else
					Return pobjProperty.Value
				End If
			End Get
			Set
					' The setter uses the one-argument Item overload and has no Nothing check, so
					' what happens for a missing entry depends on that overload, not on the
					' getter's guard.
					Properties.Item("MMSExecuteRecordStartTime").Value = value
			End Set
		End Property

		Public Overridable Property MMSExecuteRecordEndTime() As DateTimeType Implements IMMSExecuteRecord.MMSExecuteRecordEndTime
			Get
				' Same lookup as the start time; an object with no end time entry yields Nothing,
				' so callers cannot treat a missing end time as a stored value.
				Dim pobjProperty As IProperty = Properties.Item("MMSExecuteRecordEndTime", False)
				If pobjProperty Is Nothing Then
					Return Nothing
				Else
					Return pobjProperty.Value
				End If
			End Get
			Set
					Properties.Item("MMSExecuteRecordEndTime").Value = value
			End Set
		End Property

		Public Overridable Property MMSExecuteRecordIsOnline() As Boolean Implements IMMSExecuteRecord.MMSExecuteRecordIsOnline
			Get
				Dim pobjProperty As IProperty = Properties.Item("MMSExecuteRecordIsOnline", False)
				If pobjProperty Is Nothing Then
					' Returning Nothing from a Boolean property gives False in Visual Basic, so a
					' record with no entry reads exactly like one that stores False.
					Return Nothing
				Else
					' Value is returned through the Boolean return type, so the stored value is
					' converted to Boolean at this point.
					Return pobjProperty.Value
				End If
			End Get
			Set
					' The Boolean is written to the entry's Value as-is; reading it back goes
					' through the conversion in the getter.
					Properties.Item("MMSExecuteRecordIsOnline").Value = value
			End Set
		End Property

		Public Overridable Property MMSExecuteRecordIsExternalProgram() As Boolean Implements IMMSExecuteRecord.MMSExecuteRecordIsExternalProgram
			Get
				Dim pobjProperty As IProperty = Properties.Item("MMSExecuteRecordIsExternalProgram", False)
				If pobjProperty Is Nothing Then
					' As with the online flag, a missing entry reads as False, so the getter
					' cannot tell an unset flag from a flag stored as False.
					Return Nothing
				Else
					Return pobjProperty.Value
				End If
			End Get
			Set
					Properties.Item("MMSExecuteRecordIsExternalProgram").Value = value
			End Set
		End Property

		Public Overridable Property MMSExecuteRecordOutDevation() As Boolean Implements IMMSExecuteRecord.MMSExecuteRecordOutDevation
			Get
				Dim pobjProperty As IProperty = Properties.Item("MMSExecuteRecordOutDevation", False)
				If pobjProperty Is Nothing Then
					' The absent case again becomes False; the property name is used exactly as
					' spelled, and it must match the key string used here and in the setter.
					Return Nothing
				Else
					Return pobjProperty.Value
				End If
			End Get
			Set
					' The key string must stay identical to the one in the getter, otherwise
					' writes and reads would address different entries.
					Properties.Item("MMSExecuteRecordOutDevation").Value = value
			End Set
		End Property

	    Public Overridable Property MMSExecuteRecordWorkType() As String _
            Implements IMMSExecuteRecord.MMSExecuteRecordWorkType
	        Get
	            Dim pobjProperty As IProperty = Properties.Item("MMSExecuteRecordWorkType", False)
	            If pobjProperty Is Nothing Then
	                ' For a String property, Nothing stays a null reference, not an empty string,
	                ' so callers must test for Nothing separately from "".
	                Return Nothing
	            Else
	                Return pobjProperty.Value
	            End If
	        End Get
	        Set(ByVal value As String)
	            ' Unlike the earlier properties, this setter declares its value parameter
	            ' explicitly; the write path is otherwise the same single-argument lookup.
	            Properties.Item("MMSExecuteRecordWorkType").Value = value
	        End Set
	    End Property
	    ''' <summary>
	    ''' This reads a stored property only; it is separate from IsDeletedObj further down, which
	    ''' asks the next object in the chain.
	    ''' </summary>
	    Public Overridable Property MMSExecuteRecordIsDeleted() As Boolean Implements IMMSExecuteRecord.MMSExecuteRecordIsDeleted
            Get
                Dim pobjProperty As IProperty = Properties.Item("MMSExecuteRecordIsDeleted", False)
                If pobjProperty Is Nothing Then
                    ' An absent deleted flag reads as False, so a record without the entry is
                    ' reported as not deleted.
                    Return Nothing
                Else
                    Return pobjProperty.Value
                End If
            End Get
            Set(ByVal value As Boolean)
                Properties.Item("MMSExecuteRecordIsDeleted").Value = value
            End Set
        End Property

		''' <summary>
		''' Each parameterless navigation method in this class delegates to its Boolean overload
		''' with False, so overriding only the Boolean overload changes both call forms.
		''' </summary>
		Public Function GetException() As IObjectDictionary Implements IMMSExecuteRecord.GetException
			Return GetException(False)
		End Function

		Public Overridable Function GetException(ByVal pblnCacheOnly As Boolean) As IObjectDictionary Implements IMMSExecuteRecord.GetException
			' This object is end 1 of "MMSExecuteException"; GetRels collects every such
			' relationship and GetEnd2s returns the objects at the far ends as one dictionary, not
			' a single object.
			Return GetEnd1Relationships().GetRels("MMSExecuteException", pblnCacheOnly).GetEnd2s()
		End Function

		Public Function GetUser() As IObjectDictionary Implements IMMSExecuteRecord.GetUser
			Return GetUser(False)
		End Function

		Public Overridable Function GetUser(ByVal pblnCacheOnly As Boolean) As IObjectDictionary Implements IMMSExecuteRecord.GetUser
			' Same pattern over "MMSExecuteUser". It returns a dictionary of end-2 objects, unlike
			' GetApplyUser and GetAcceptUser, which return at most one user.
			Return GetEnd1Relationships().GetRels("MMSExecuteUser", pblnCacheOnly).GetEnd2s()
		End Function

		Public Function GetProgram() As IObjectDictionary Implements IMMSExecuteRecord.GetProgram
			Return GetProgram(False)
		End Function

		Public Overridable Function GetProgram(ByVal pblnCacheOnly As Boolean) As IObjectDictionary Implements IMMSExecuteRecord.GetProgram
			' Follows "MMSExecuteProgram" from this object as end 1 and returns all end-2 objects.
			Return GetEnd1Relationships().GetRels("MMSExecuteProgram", pblnCacheOnly).GetEnd2s()
		End Function

		Public Function GetMachine() As IObjectDictionary Implements IMMSExecuteRecord.GetMachine
			Return GetMachine(False)
		End Function

		Public Overridable Function GetMachine(ByVal pblnCacheOnly As Boolean) As IObjectDictionary Implements IMMSExecuteRecord.GetMachine
			' Follows "MMSExecuteMachine" from this object as end 1 and returns all end-2 objects.
			Return GetEnd1Relationships().GetRels("MMSExecuteMachine", pblnCacheOnly).GetEnd2s()
		End Function

		Public Function GetReport() As IObjectDictionary Implements IMMSExecuteRecord.GetReport
			Return GetReport(False)
		End Function

		Public Overridable Function GetReport(ByVal pblnCacheOnly As Boolean) As IObjectDictionary Implements IMMSExecuteRecord.GetReport
			' Follows "MMSExecuteReport" from this object as end 1 and returns all end-2 objects.
			Return GetEnd1Relationships().GetRels("MMSExecuteReport", pblnCacheOnly).GetEnd2s()
		End Function

		Public Function GetApplyUser() As IMMSUser Implements IMMSExecuteRecord.GetApplyUser
			Return GetApplyUser(False)
		End Function

		Public Overridable Function GetApplyUser(ByVal pblnCacheOnly As Boolean) As IMMSUser Implements IMMSExecuteRecord.GetApplyUser
			' GetRel returns a single relationship. When it returns Nothing, the method returns
			' Nothing rather than an empty result, so callers must check before use.
			Dim pobjRel As IRel = GetEnd1Relationships().GetRel("MMSExecuteRecordApplyUser", pblnCacheOnly)
			If Not(pobjRel Is Nothing) Then
				' The end-2 object is converted with ToInterface("IMMSUser") and returned through
				' the IMMSUser return type.
				Return pobjRel.GetEnd2.ToInterface("IMMSUser")
			Else
				Return Nothing
			End If
		End Function

		Public Function GetAcceptUser() As IMMSUser Implements IMMSExecuteRecord.GetAcceptUser
			Return GetAcceptUser(False)
		End Function

		Public Overridable Function GetAcceptUser(ByVal pblnCacheOnly As Boolean) As IMMSUser Implements IMMSExecuteRecord.GetAcceptUser
			' Same single-user pattern as GetApplyUser but over the separate
			' "MMSExecuteRecordAcceptUser" definition, so the two users are read independently of
			' each other.
			Dim pobjRel As IRel = GetEnd1Relationships().GetRel("MMSExecuteRecordAcceptUser", pblnCacheOnly)
			If Not(pobjRel Is Nothing) Then
				Return pobjRel.GetEnd2.ToInterface("IMMSUser")
			Else
				Return Nothing
			End If
		End Function

		Public Function GetLoginRecord() As IMMSLoginKindRecord Implements IMMSExecuteRecord.GetLoginRecord
			Return GetLoginRecord(False)
		End Function

		Public Overridable Function GetLoginRecord(ByVal pblnCacheOnly As Boolean) As IMMSLoginKindRecord Implements IMMSExecuteRecord.GetLoginRecord
			' The direction is reversed here: this record is end 2 of
			' "MMSLoginRecordExecuteRecord", so the login record is read from end 1.
			Dim pobjRel As IRel = GetEnd2Relationships().GetRel("MMSLoginRecordExecuteRecord", pblnCacheOnly)
			If Not(pobjRel Is Nothing) Then
				' The end-1 object is viewed through "IMMSLoginKindRecord"; if no relationship is
				' found, the Else branch returns Nothing.
				Return pobjRel.GetEnd1.ToInterface("IMMSLoginKindRecord")
			Else
				Return Nothing
			End If
		End Function

#Region "IObject"
      ''' <summary>
      ''' Every member in this region casts MyNext("IObject") to IObject and forwards to it, and
      ''' DebuggerStepThrough makes the debugger step over these wrappers into the forwarded call.
      ''' </summary>
      <DebuggerStepThrough()> _
      Public Overrides Sub Commit() 
         ' Commit does nothing here beyond forwarding, so any commit logic for this interface must
         ' live in the object MyNext returns or in a subclass override.
         CType(MyNext("IObject"), IObject).Commit()
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Function Validate() As Boolean 
         ' The Boolean result comes straight from the next object's Validate, with no checks added
         ' by this class.
         Return CType(MyNext("IObject"), IObject).Validate
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Sub OnValidate(ByVal e As Model.ValidateEventArgs) 
         CType(MyNext("IObject"), IObject).OnValidate(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub Delete() 
         ' The parameterless Delete and the Delete(pblnSuppressEvents) overload further down are
         ' forwarded separately, so each reaches the matching overload on the next object.
         CType(MyNext("IObject"), IObject).Delete()
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub OnDeleting(ByVal e As Model.CancelEventArgs) 
         CType(MyNext("IObject"), IObject).OnDeleting(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub OnDeleted(ByVal e As Model.SuppressibleEventArgs) 
         CType(MyNext("IObject"), IObject).OnDeleted(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub OnDelete(ByVal e As Model.SuppressibleEventArgs) 
         CType(MyNext("IObject"), IObject).OnDelete(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub [Delete](ByVal pblnSuppressEvents As Boolean) 
         ' The member name is bracketed, and the suppress flag reaches the next object unchanged.
         CType(MyNext("IObject"), IObject).Delete(pblnSuppressEvents)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub Terminate() 
         ' Both Terminate overloads and their OnTerminating, OnTerminate and OnTerminated hooks
         ' are forwarded independently. Any ordering between them is decided by the next object.
         CType(MyNext("IObject"), IObject).Terminate()
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub OnTerminated(ByVal e As Model.SuppressibleEventArgs) 
         CType(MyNext("IObject"), IObject).OnTerminated(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub OnTerminate(ByVal e As Model.SuppressibleEventArgs) 
         CType(MyNext("IObject"), IObject).OnTerminate(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub OnTerminating(ByVal e As Model.CancelEventArgs) 
         CType(MyNext("IObject"), IObject).OnTerminating(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub Terminate(ByVal pblnSuppressEvents As Boolean) 
         CType(MyNext("IObject"), IObject).Terminate(pblnSuppressEvents)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub DoDelete() 
         CType(MyNext("IObject"), IObject).DoDelete()
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub BeginUpdate() 
         ' BeginUpdate and FinishUpdate are forwarded separately, so any required pairing between
         ' them is enforced by the next object, not here.
         CType(MyNext("IObject"), IObject).BeginUpdate()
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub OnUpdated(ByVal e As Model.SuppressibleEventArgs) 
         CType(MyNext("IObject"), IObject).OnUpdated(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub OnUpdating(ByVal e As Model.CancelEventArgs) 
         CType(MyNext("IObject"), IObject).OnUpdating(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub OnUpdatingValidation(ByVal e As Model.CancelEventArgs) 
         CType(MyNext("IObject"), IObject).OnUpdatingValidation(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub OnUpdate(ByVal e As Model.UpdateEventArgs) 
         CType(MyNext("IObject"), IObject).OnUpdate(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub OnCreated(ByVal e As Model.SuppressibleEventArgs) 
         CType(MyNext("IObject"), IObject).OnCreated(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Function GetMethodsForConfig(ByVal e As Model.GetMethodsArgs) As Collections.IObjectDictionary 
         ' The dictionary returned by the next object is passed back as-is.
         Return CType(MyNext("IObject"), IObject).GetMethodsForConfig(e)
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Sub OnGetMethodsForConfig(ByVal e As Model.GetMethodsArgs) 
         CType(MyNext("IObject"), IObject).OnGetMethodsForConfig(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub RollBack() 
         CType(MyNext("IObject"), IObject).RollBack()
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Function GetEdgeDefsForRealizedInterfacesForRole(ByVal pobjConfig As ISPFConfigurationItem) As Collections.IObjectDictionary 
         Return CType(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfacesForRole(pobjConfig)
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Function GetEdgeDefsForRealizedInterfaces() As Collections.IObjectDictionary 
         Return CType(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces()
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Function GetEdgeDefsForRealizedInterfaces(ByVal pblnForRole As Boolean, ByVal pobjConfig As ISPFConfigurationItem) As Collections.IObjectDictionary 
         Return CType(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces(pblnForRole, pobjConfig)
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Sub OnCreatingValidation(ByVal e As Model.CancelEventArgs) 
         CType(MyNext("IObject"), IObject).OnCreatingValidation(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub OnCreating(ByVal e As Model.CancelEventArgs) 
         CType(MyNext("IObject"), IObject).OnCreating(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Function Copy(ByVal pobjObjectGraph As Collections.IObjectDictionary) As IObject 
         ' Each Copy overload maps to the identical overload on the next object, so the object
         ' graph, container and suppress-events arguments are not altered here.
         Return CType(MyNext("IObject"), IObject).Copy(pobjObjectGraph)
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Sub FinishUpdate() 
         CType(MyNext("IObject"), IObject).FinishUpdate()
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Function Copy() As IObject 
         Return CType(MyNext("IObject"), IObject).Copy()
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Sub OnCopying(ByVal e As Model.CancelEventArgs) 
         CType(MyNext("IObject"), IObject).OnCopying(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub OnCopied(ByVal e As Model.CopyEventArgs) 
         CType(MyNext("IObject"), IObject).OnCopied(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub OnCopy(ByVal e As Model.CopyEventArgs) 
         CType(MyNext("IObject"), IObject).OnCopy(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean) 
         ' The claim-validation flag is forwarded unchanged; the two-flag overload below also
         ' forwards the suppress-events flag.
         CType(MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean, ByVal pblnSuppressEvents As Boolean) 
         CType(MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim, pblnSuppressEvents)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Function IsInterfaceToBeCopied(ByVal pstrInterfaceDefUID As String) As Boolean 
         Return CType(MyNext("IObject"), IObject).IsInterfaceToBeCopied(pstrInterfaceDefUID)
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Sub OnCreate(ByVal e As Model.CreateEventArgs) 
         CType(MyNext("IObject"), IObject).OnCreate(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Function GetRels(ByVal pstrEdgeDefUID As String) As Collections.IRelDictionary 
         ' This forwards IObject.GetRels by definition UID and differs from
         ' GetEnd1Relationships().GetRels used by the navigation methods, which also takes the
         ' cache flag.
         Return CType(MyNext("IObject"), IObject).GetRels(pstrEdgeDefUID)
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Function IsPropertyToBeCopied(ByVal pstrPropertyDefUID As String) As Boolean 
         Return CType(MyNext("IObject"), IObject).IsPropertyToBeCopied(pstrPropertyDefUID)
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Sub SetValueOnCopy(ByVal pobjNewProperty As Model.IProperty, ByVal pobjProperty As Model.IProperty) 
         CType(MyNext("IObject"), IObject).SetValueOnCopy(pobjNewProperty, pobjProperty)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub SetUIDOnCopy(ByVal pobjNewObject As IObject, ByVal pobjObject As IObject) 
         CType(MyNext("IObject"), IObject).SetUIDOnCopy(pobjNewObject, pobjObject)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Function GetRelDefsForDragDrop(ByVal pobjSourceObject As IObject, ByVal pobjUserAccessGroups As Collections.IObjectDictionary, ByRef pobjGRDDArgs As Model.GetRelDefsForDragDropArgs) As Model.StructuredObjectCollection 
         ' pobjGRDDArgs is ByRef and is passed straight through, so any change the next object
         ' makes to it is visible to the original caller.
         Return CType(MyNext("IObject"), IObject).GetRelDefsForDragDrop(pobjSourceObject, pobjUserAccessGroups, pobjGRDDArgs)
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Sub OnRelationshipRemoved(ByVal e As Model.RelEventArgs) 
         CType(MyNext("IObject"), IObject).OnRelationshipRemoved(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub OnRelationshipRemoving(ByVal e As Model.RelEventArgs) 
         CType(MyNext("IObject"), IObject).OnRelationshipRemoving(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub OnRelationshipAdded(ByVal e As Model.RelEventArgs) 
         CType(MyNext("IObject"), IObject).OnRelationshipAdded(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Function GetMethodsForRHMConsideration(ByVal pobjValidRoles As Collections.IObjectDictionary, ByVal e As Model.GetMethodsArgs) As Collections.IObjectDictionary 
         Return CType(MyNext("IObject"), IObject).GetMethodsForRHMConsideration(pobjValidRoles, e)
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Function IsDeletedObj() As Boolean 
         ' The answer comes from the next object, not from the MMSExecuteRecordIsDeleted property
         ' above, so the two can report different things.
         Return CType(MyNext("IObject"), IObject).IsDeletedObj()
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Function IsTerminated() As Boolean 
         Return CType(MyNext("IObject"), IObject).IsTerminated()
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Sub OnRelationshipAdd(ByVal e As Model.RelEventArgs) 
         CType(MyNext("IObject"), IObject).OnRelationshipAdd(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Sub OnRelationshipAdding(ByVal e As Model.RelEventArgs) 
         CType(MyNext("IObject"), IObject).OnRelationshipAdding(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Function GetEdgeCount(ByVal pstrDefUID As String) As Integer 
         ' The edge count for the given definition UID is whatever the next object reports.
         Return CType(MyNext("IObject"), IObject).GetEdgeCount(pstrDefUID)
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Function Copy(ByVal pobjContainer As Collections.IContainer) As IObject 
         Return CType(MyNext("IObject"), IObject).Copy(pobjContainer)
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Function Copy(ByVal pobjObjectGraph As Collections.IObjectDictionary, ByVal pobjContainer As Collections.IContainer, ByVal pblnSuppressEvents As Boolean) As IObject 
         ' The three-argument Copy forwards the graph, the container and the suppress flag
         ' together to the same overload.
         Return CType(MyNext("IObject"), IObject).Copy(pobjObjectGraph, pobjContainer, pblnSuppressEvents)
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Sub OnRelationshipUpdating(ByVal e As Model.RelEventArgs) 
         CType(MyNext("IObject"), IObject).OnRelationshipUpdating(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Function GetIconName() As String 
         ' GetIconName and its prefix and suffix hooks are forwarded independently, so any way
         ' they combine is decided by the next object.
         Return CType(MyNext("IObject"), IObject).GetIconName()
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Function OnGetIconNamePrefix() As String 
         Return CType(MyNext("IObject"), IObject).OnGetIconNamePrefix()
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Function OnGetIconNameSuffix() As String 
         Return CType(MyNext("IObject"), IObject).OnGetIconNameSuffix()
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Function ResolveConflicts(ByVal pobjChanges As Model.CompareObjectsResult) As IObject 
         Return CType(MyNext("IObject"), IObject).ResolveConflicts(pobjChanges)
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Function GetConfig() As ISPFConfigurationItem 
         Return CType(MyNext("IObject"), IObject).GetConfig()
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Function GetDomain() As ISPFDomain 
         Return CType(MyNext("IObject"), IObject).GetDomain()
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Function GetEquivalentUIDinParentConfig() As String 
         ' Visual Basic names are case-insensitive, so the differing capitalisation still calls
         ' GetEquivalentUIDinParentConfig on the next object.
         Return CType(MyNext("IObject"), IObject).GetEquivalentUIDInParentConfig()
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Sub CompareObjectToParentConfig(ByVal pobjRefObj As IObject, ByVal pobjHighObj As IObject, ByRef phshprocessedObjects As Hashtable, ByRef pobjResult As Model.CompareObjectsResult, ByVal pobjMode As APIs.ConfigManagement.CompareObjsToHigherConfig.Mode) 
         ' phshprocessedObjects and pobjResult are ByRef, so the next object can replace either
         ' and the caller sees the replacement.
         CType(MyNext("IObject"), IObject).CompareObjectToParentConfig(pobjRefObj, pobjHighObj, phshprocessedObjects, pobjResult, pobjMode)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Function GetMostSpecializedViewDefs() As Collections.IObjectDictionary 
         Return CType(MyNext("IObject"), IObject).GetMostSpecializedViewDefs()
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Function GetIncludesObjects() As Collections.IObjectDictionary 
         Return CType(MyNext("IObject"), IObject).GetIncludesObjects()
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Sub UniqueKeyValidation(ByRef e As Model.CancelEventArgs) 
         ' e is ByRef, so a cancellation or replacement made by the next object's unique-key check
         ' reaches the caller.
         CType(MyNext("IObject"), IObject).UniqueKeyValidation(e)
      End Sub

      <DebuggerStepThrough()> _
      Public Overrides Function IsUniqueKeyUniqueInConfig() As Boolean 
         Return CType(MyNext("IObject"), IObject).IsUniqueKeyUniqueInConfig()
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Function IsUniqueKeyUnique() As Boolean 
         Return CType(MyNext("IObject"), IObject).IsUniqueKeyUnique()
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Function IsUniqueChecksOnOBIDandUpdateState(ByVal parrOBIDs As System.Collections.ArrayList) As Boolean 
         ' The call differs from this method's name only in letter case, which Visual Basic
         ' ignores, so it reaches the same member on the next object.
         Return CType(MyNext("IObject"), IObject).IsUniqueChecksOnOBIDAndUpdateState(parrOBIDs)
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As Model.ValidateForClaimEventArgs) As Boolean 
         ' The ByRef event arguments are forwarded, so the next object can change them before the
         ' Boolean is returned.
         Return CType(MyNext("IObject"), IObject).IsObjectBeingClaimedOrPreviouslyClaimed(e)
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pstrRemovedInterfaceUIDs As IEnumerable(Of String), ByVal pstrRemovedPropertyUIDs As IEnumerable(Of String), ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject 
         ' The returned IObject comes from the next object; this class does not modify it.
         Return CType(MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pstrRemovedInterfaceUIDs, pstrRemovedPropertyUIDs, pcolRelUidsToExclude)
      End Function

      <DebuggerStepThrough()> _
      Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject  
         ' The shorter overload forwards only the target class, the domain UID and the excluded
         ' relationship UIDs, and calls the matching three-argument overload on the next object.
         Return CType(MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pcolRelUidsToExclude)
      End Function

#End Region
	End Class

End Namespace
