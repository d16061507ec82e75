Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model

Namespace Schema.Interface.Generated
	''' <summary>
	''' Typed access to the IMMSFolder interface: the MMSFolderIsSystem flag, the folder's
	''' relationship lists, and a full set of IObject overrides. Each override forwards unchanged to
	''' the layer returned by MyNext("IObject"). The class is MustInherit, so it is used only
	''' through a derived class.
	''' </summary>
	Public MustInherit Class IMMSFolderBase
		Inherits InterfaceBase
		Implements IMMSFolder

#Region "Constructors"
		Protected Sub New( _
			 ByVal pblnInstantiateRequiredItems As Boolean)
			' The name passed here is the interface this layer stands for. It matches the name
			' GetParentfolder uses with ToInterface.
			MyBase.New("IMMSFolder", pblnInstantiateRequiredItems)

		End Sub
#End Region

#Region "Property 'MMSFolderIsSystem'"

		''' -------------------------------------------------------------------------
		''' <summary>
		'''     Property MMSFolderIsSystem
		''' </summary>
		''' <value>Type:System.Boolean</value>
		''' -------------------------------------------------------------------------
		Public Overridable Property MMSFolderIsSystem() As Boolean Implements IMMSFolder.MMSFolderIsSystem
			Get
				' The two-argument lookup with False may give Nothing, which the check below
				' handles. The setter uses the one-argument form instead.
				Dim objProperty As SPF.Server.Schema.Model.IProperty = Properties("MMSFolderIsSystem", False)

				' A missing property reads as False, so an unset flag and one explicitly set to
				' False cannot be told apart through this getter.
				If objProperty Is Nothing Then
					Return False
				Else
					Return CType(objProperty.Value, System.Boolean)
				End If
			End Get
			Set(ByVal Value As Boolean)
				' Writing goes through the one-argument lookup, not the guarded form the getter
				' uses.
				Properties("MMSFolderIsSystem").Value = Value
			End Set
		End Property

#End Region

#Region "Rel 'MMSFolderSubFolder'"

		''' <summary>
		''' Subfolders TO MMSFolder
		''' </summary>
		''' <returns></returns>
		Public Function GetSubfolders() As SPF.Server.Schema.Collections.IObjectDictionary Implements IMMSFolder.GetSubfolders
			' The parameterless overloads pass False, so by default the lookup is not limited to
			' the cache. These overloads are not Overridable. A subclass overrides the
			' one-argument form, and because these call it, the override applies to both entry
			' points.
			Return GetSubfolders(False)
		End Function

		''' <summary>
		''' Subfolders TO MMSFolder
		''' </summary>
		''' <returns></returns>
		Public Overridable Function GetSubfolders(pblnCacheOnly As Boolean) As SPF.Server.Schema.Collections.IObjectDictionary Implements IMMSFolder.GetSubfolders
			' This folder is End1 of MMSFolderSubFolder, and the subfolders are the End2 objects.
			Return Me.GetEnd1Relationships.GetRels("MMSFolderSubFolder", pblnCacheOnly).GetEnd2s()
		End Function
#End Region

#Region "Rel 'MMSFolderProduct'"

		''' <summary>
		''' Products TO MMSFolder
		''' </summary>
		''' <returns></returns>
		Public Function GetProducts() As SPF.Server.Schema.Collections.IObjectDictionary Implements IMMSFolder.GetProducts
			Return GetProducts(False)
		End Function

		''' <summary>
		''' Products TO MMSFolder
		''' </summary>
		''' <returns></returns>
		Public Overridable Function GetProducts(pblnCacheOnly As Boolean) As SPF.Server.Schema.Collections.IObjectDictionary Implements IMMSFolder.GetProducts
			' This folder is End1 of MMSFolderProduct, and the products are the End2 objects.
			Return Me.GetEnd1Relationships.GetRels("MMSFolderProduct", pblnCacheOnly).GetEnd2s()
		End Function
#End Region

#Region "Rel 'MMSFolderProdDocument'"

		''' <summary>
		''' Product Documents TO MMSFolder
		''' </summary>
		''' <returns></returns>
		Public Function GetDocuments() As SPF.Server.Schema.Collections.IObjectDictionary Implements IMMSFolder.GetDocuments
			Return GetDocuments(False)
		End Function

		''' <summary>
		''' Product Documents TO MMSFolder
		''' </summary>
		''' <returns></returns>
		Public Overridable Function GetDocuments(pblnCacheOnly As Boolean) As SPF.Server.Schema.Collections.IObjectDictionary Implements IMMSFolder.GetDocuments
			' This folder is End1 of MMSFolderProdDocument, and the documents are the End2
			' objects.
			Return Me.GetEnd1Relationships.GetRels("MMSFolderProdDocument", pblnCacheOnly).GetEnd2s()
		End Function
#End Region

#Region "Rel 'MMSFolderSubFolder'"

		''' <summary>
		''' Parentfolder FROM MMSFolder
		''' </summary>
		''' <returns></returns>
		Public Function GetParentfolder() As IMMSFolder Implements IMMSFolder.GetParentfolder
			Return GetParentfolder(False)
		End Function

		''' <summary>
		''' Parentfolder FROM MMSFolder
		''' </summary>
		''' <returns></returns>
		Public Overridable Function GetParentfolder(pblnCacheOnly As Boolean) As IMMSFolder Implements IMMSFolder.GetParentfolder
			' The folder hierarchy uses one relationship definition read from both ends. Here this
			' folder is End2 and its parent is End1, while GetSubfolders reads the same definition
			' with this folder as End1. Swapping the ends would return children instead of the
			' parent.
			Dim objRel As SPF.Server.Schema.Interface.Generated.IRel = Me.GetEnd2Relationships.GetRel("MMSFolderSubFolder", pblnCacheOnly)
			If objRel IsNot Nothing Then
				' The End1 object is taken through its IMMSFolder interface before the cast, so
				' the caller gets the folder interface rather than the raw end object.
				Return CType(objRel.GetEnd1.ToInterface("IMMSFolder"), IMMSFolder)
			Else
				' A folder with no MMSFolderSubFolder relationship at its End2 side yields
				' Nothing, so callers must handle a missing parent.
				Return Nothing
			End If
		End Function
#End Region

#Region "Rel 'MMSProductRevisionFolder'"

		''' <summary>
		''' Productrevision FROM MMSFolder
		''' </summary>
		''' <returns></returns>
		Public Function GetProductrevision() As SPF.Server.Schema.Collections.IObjectDictionary Implements IMMSFolder.GetProductrevision
			Return GetProductrevision(False)
		End Function

		''' <summary>
		''' Productrevision FROM MMSFolder
		''' </summary>
		''' <returns></returns>
		Public Overridable Function GetProductrevision(pblnCacheOnly As Boolean) As SPF.Server.Schema.Collections.IObjectDictionary Implements IMMSFolder.GetProductrevision
			' Here the folder is End2 and the revisions are the End1 objects. Despite the singular
			' name, the result is a dictionary and may hold several revisions.
			Return Me.GetEnd2Relationships.GetRels("MMSProductRevisionFolder", pblnCacheOnly).GetEnd1s()
		End Function
#End Region

#Region "Create Delegation Methods"

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub Commit()
			' Every override from here on forwards to the object from MyNext("IObject"). The
			' DirectCast throws InvalidCastException if that object is not an IObject, and a
			' Nothing result fails on the call. DebuggerStepThrough lets the debugger pass through
			' these one-line wrappers into the next layer. A derived class that overrides one of
			' them must call MyBase, or the next layer is never reached.
			DirectCast(MyNext("IObject"), IObject).Commit()
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function Validate() As Boolean
			Return DirectCast(MyNext("IObject"), IObject).Validate()
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnValidate(ByVal e As SPF.Server.Schema.Model.ValidateEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnValidate(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub Delete()
			DirectCast(MyNext("IObject"), IObject).Delete()
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnDeleting(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
			' The same args object goes to the next layer, so whatever that layer records on it is
			' visible to the caller after return.
			DirectCast(MyNext("IObject"), IObject).OnDeleting(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnDeleted(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnDeleted(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnDelete(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnDelete(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub Delete(ByVal pblnSuppressEvents As Boolean)
			' Each overload is forwarded on its own rather than routed through another overload
			' here. The next layer therefore receives exactly the overload and flags the caller
			' chose.
			DirectCast(MyNext("IObject"), IObject).Delete(pblnSuppressEvents)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub Terminate()
			DirectCast(MyNext("IObject"), IObject).Terminate()
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnTerminated(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnTerminated(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnTerminate(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnTerminate(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnTerminating(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnTerminating(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub Terminate(ByVal pblnSuppressEvents As Boolean)
			DirectCast(MyNext("IObject"), IObject).Terminate(pblnSuppressEvents)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub DoDelete()
			DirectCast(MyNext("IObject"), IObject).DoDelete()
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub BeginUpdate()
			' The three BeginUpdate overloads each forward separately. This layer supplies no
			' defaults for pblnValidateClaim or pblnSuppressEvents.
			DirectCast(MyNext("IObject"), IObject).BeginUpdate()
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnUpdated(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnUpdated(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnUpdating(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnUpdating(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnUpdatingValidation(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnUpdatingValidation(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnUpdate(ByVal e As SPF.Server.Schema.Model.UpdateEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnUpdate(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnCreated(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnCreated(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function GetMethodsForConfig(ByVal e As SPF.Server.Schema.Model.GetMethodsArgs) As SPF.Server.Schema.Collections.IObjectDictionary
			' The dictionary comes unchanged from the next layer, and this layer adds no methods
			' to it.
			Return DirectCast(MyNext("IObject"), IObject).GetMethodsForConfig(e)
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnGetMethodsForConfig(ByVal e As SPF.Server.Schema.Model.GetMethodsArgs)
			DirectCast(MyNext("IObject"), IObject).OnGetMethodsForConfig(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub RollBack()
			DirectCast(MyNext("IObject"), IObject).RollBack()
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function GetEdgeDefsForRealizedInterfacesForRole(ByVal pobjConfig As SPF.Server.Schema.Interface.Generated.ISPFConfigurationItem) As SPF.Server.Schema.Collections.IObjectDictionary
			' The configuration item is passed through as given, including Nothing, and any
			' handling of it belongs to the next layer.
			Return DirectCast(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfacesForRole(pobjConfig)
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function GetEdgeDefsForRealizedInterfaces() As SPF.Server.Schema.Collections.IObjectDictionary
			Return DirectCast(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces()
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function GetEdgeDefsForRealizedInterfaces(ByVal pblnForRole As Boolean, ByVal pobjConfig As SPF.Server.Schema.Interface.Generated.ISPFConfigurationItem) As SPF.Server.Schema.Collections.IObjectDictionary
			Return DirectCast(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces(pblnForRole, pobjConfig)
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnCreatingValidation(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnCreatingValidation(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnCreating(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnCreating(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function Copy(ByVal pobjObjectGraph As SPF.Server.Schema.Collections.IObjectDictionary) As SPF.Server.Schema.Interface.Generated.IObject
			' The four Copy overloads are independent forwards. None of them calls another Copy
			' overload in this class.
			Return DirectCast(MyNext("IObject"), IObject).Copy(pobjObjectGraph)
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub FinishUpdate()
			DirectCast(MyNext("IObject"), IObject).FinishUpdate()
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function Copy() As SPF.Server.Schema.Interface.Generated.IObject
			Return DirectCast(MyNext("IObject"), IObject).Copy()
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnCopying(ByVal e As SPF.Server.Schema.Model.CancelEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnCopying(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnCopied(ByVal e As SPF.Server.Schema.Model.CopyEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnCopied(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnCopy(ByVal e As SPF.Server.Schema.Model.CopyEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnCopy(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean)
			' The flag is passed on unchanged. Claim validation, if any, happens in the next
			' layer.
			DirectCast(MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean, ByVal pblnSuppressEvents As Boolean)
			DirectCast(MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim, pblnSuppressEvents)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function IsInterfaceToBeCopied(ByVal pstrInterfaceDefUID As String) As Boolean
			Return DirectCast(MyNext("IObject"), IObject).IsInterfaceToBeCopied(pstrInterfaceDefUID)
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnCreate(ByVal e As SPF.Server.Schema.Model.CreateEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnCreate(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function GetRels(ByVal pstrEdgeDefUID As String) As SPF.Server.Schema.Collections.IRelDictionary
			Return DirectCast(MyNext("IObject"), IObject).GetRels(pstrEdgeDefUID)
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function IsPropertyToBeCopied(ByVal pstrPropertyDefUID As String) As Boolean
			Return DirectCast(MyNext("IObject"), IObject).IsPropertyToBeCopied(pstrPropertyDefUID)
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub SetValueOnCopy(ByVal pobjNewProperty As SPF.Server.Schema.Model.IProperty, ByVal pobjProperty As SPF.Server.Schema.Model.IProperty)
			DirectCast(MyNext("IObject"), IObject).SetValueOnCopy(pobjNewProperty, pobjProperty)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub SetUIDOnCopy(ByVal pobjNewObject As SPF.Server.Schema.Interface.Generated.IObject, ByVal pobjObject As SPF.Server.Schema.Interface.Generated.IObject)
			DirectCast(MyNext("IObject"), IObject).SetUIDOnCopy(pobjNewObject, pobjObject)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function GetRelDefsForDragDrop(ByVal pobjSourceObject As SPF.Server.Schema.Interface.Generated.IObject, ByVal pobjUserAccessGroups As SPF.Server.Schema.Collections.IObjectDictionary, ByRef pobjGRDDArgs As SPF.Server.Schema.Model.GetRelDefsForDragDropArgs) As SPF.Server.Schema.Model.StructuredObjectCollection
			' pobjGRDDArgs keeps ByRef to match the overridden signature, and it is handed on as
			' received.
			Return DirectCast(MyNext("IObject"), IObject).GetRelDefsForDragDrop(pobjSourceObject, pobjUserAccessGroups, pobjGRDDArgs)
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnRelationshipRemoved(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnRelationshipRemoved(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnRelationshipRemoving(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnRelationshipRemoving(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnRelationshipAdded(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnRelationshipAdded(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function GetMethodsForRHMConsideration(ByVal pobjValidRoles As SPF.Server.Schema.Collections.IObjectDictionary, ByVal e As SPF.Server.Schema.Model.GetMethodsArgs) As SPF.Server.Schema.Collections.IObjectDictionary
			Return DirectCast(MyNext("IObject"), IObject).GetMethodsForRHMConsideration(pobjValidRoles, e)
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function IsDeletedObj() As Boolean
			Return DirectCast(MyNext("IObject"), IObject).IsDeletedObj()
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function IsTerminated() As Boolean
			Return DirectCast(MyNext("IObject"), IObject).IsTerminated()
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnRelationshipAdd(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnRelationshipAdd(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnRelationshipAdding(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnRelationshipAdding(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function GetEdgeCount(ByVal pstrDefUID As String) As Integer
			Return DirectCast(MyNext("IObject"), IObject).GetEdgeCount(pstrDefUID)
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function Copy(ByVal pobjContainer As SPF.Server.Schema.Collections.IContainer) As SPF.Server.Schema.Interface.Generated.IObject
			Return DirectCast(MyNext("IObject"), IObject).Copy(pobjContainer)
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function Copy(ByVal pobjObjectGraph As SPF.Server.Schema.Collections.IObjectDictionary, ByVal pobjContainer As SPF.Server.Schema.Collections.IContainer, ByVal pblnSuppressEvents As Boolean) As SPF.Server.Schema.Interface.Generated.IObject
			' pblnSuppressEvents is passed on unchanged, and this layer raises no events of its
			' own during a copy.
			Return DirectCast(MyNext("IObject"), IObject).Copy(pobjObjectGraph, pobjContainer, pblnSuppressEvents)
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub OnRelationshipUpdating(ByVal e As SPF.Server.Schema.Model.RelEventArgs)
			DirectCast(MyNext("IObject"), IObject).OnRelationshipUpdating(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function GetIconName() As String
			Return DirectCast(MyNext("IObject"), IObject).GetIconName()
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function OnGetIconNamePrefix() As String
			Return DirectCast(MyNext("IObject"), IObject).OnGetIconNamePrefix()
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function OnGetIconNameSuffix() As String
			Return DirectCast(MyNext("IObject"), IObject).OnGetIconNameSuffix()
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function ResolveConflicts(ByVal pobjChanges As SPF.Server.Schema.Model.CompareObjectsResult) As SPF.Server.Schema.Interface.Generated.IObject
			Return DirectCast(MyNext("IObject"), IObject).ResolveConflicts(pobjChanges)
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function GetConfig() As SPF.Server.Schema.Interface.Generated.ISPFConfigurationItem
			Return DirectCast(MyNext("IObject"), IObject).GetConfig()
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function GetDomain() As SPF.Server.Schema.Interface.Generated.ISPFDomain
			Return DirectCast(MyNext("IObject"), IObject).GetDomain()
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function GetEquivalentUIDinParentConfig() As String
			' The called name differs from the override only in letter case. Visual Basic resolves
			' member names case-insensitively, so this is the same method on the next layer.
			Return DirectCast(MyNext("IObject"), IObject).GetEquivalentUIDInParentConfig()
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub CompareObjectToParentConfig(ByVal pobjRefObj As SPF.Server.Schema.Interface.Generated.IObject, ByVal pobjHighObj As SPF.Server.Schema.Interface.Generated.IObject, ByRef phshprocessedObjects As System.Collections.Hashtable, ByRef pobjResult As SPF.Server.Schema.Model.CompareObjectsResult, ByVal pobjMode As SPF.Server.APIs.ConfigManagement.CompareObjsToHigherConfig.Mode)
			' Both ByRef parameters must keep ByRef to match the overridden signature. This layer
			' passes them on without reading or changing them.
			DirectCast(MyNext("IObject"), IObject).CompareObjectToParentConfig(pobjRefObj, pobjHighObj, phshprocessedObjects, pobjResult, pobjMode)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function GetMostSpecializedViewDefs() As SPF.Server.Schema.Collections.IObjectDictionary
			Return DirectCast(MyNext("IObject"), IObject).GetMostSpecializedViewDefs()
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function GetIncludesObjects() As SPF.Server.Schema.Collections.IObjectDictionary
			Return DirectCast(MyNext("IObject"), IObject).GetIncludesObjects()
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Sub UniqueKeyValidation(ByRef e As SPF.Server.Schema.Model.CancelEventArgs)
			' ByRef must stay on this parameter so the override matches the overridden member's
			' signature.
			DirectCast(MyNext("IObject"), IObject).UniqueKeyValidation(e)
		End Sub

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function IsUniqueKeyUniqueInConfig() As Boolean
			Return DirectCast(MyNext("IObject"), IObject).IsUniqueKeyUniqueInConfig()
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function IsUniqueKeyUnique() As Boolean
			Return DirectCast(MyNext("IObject"), IObject).IsUniqueKeyUnique()
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function IsUniqueChecksOnOBIDandUpdateState(ByVal parrOBIDs As System.Collections.ArrayList) As Boolean
			' As with GetEquivalentUIDinParentConfig, the called name differs only in case and
			' resolves to the same member.
			Return DirectCast(MyNext("IObject"), IObject).IsUniqueChecksOnOBIDAndUpdateState(parrOBIDs)
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As SPF.Server.Schema.Model.ValidateForClaimEventArgs) As Boolean
			' ByRef is kept for signature compatibility, and the Boolean result comes straight
			' from the next layer.
			Return DirectCast(MyNext("IObject"), IObject).IsObjectBeingClaimedOrPreviouslyClaimed(e)
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pstrRemovedInterfaceUIDs As System.Collections.Generic.IEnumerable(Of String), ByVal pstrRemovedPropertyUIDs As System.Collections.Generic.IEnumerable(Of String), ByVal pcolRelUidsToExclude As System.Collections.Generic.IEnumerable(Of String)) As SPF.Server.Schema.Interface.Generated.IObject
			Return DirectCast(MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pstrRemovedInterfaceUIDs, pstrRemovedPropertyUIDs, pcolRelUidsToExclude)
		End Function

		''' <summary>This method is overridden to delegate it's implementation to the next inherited dynamic class.</summary>
		<DebuggerStepThrough()> _
		Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pcolRelUidsToExclude As System.Collections.Generic.IEnumerable(Of String)) As SPF.Server.Schema.Interface.Generated.IObject
			' The shorter ChangeClassDefinition does not call the longer one here. Both go
			' straight to the next layer, which decides how the omitted removal lists are treated.
			Return DirectCast(MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pcolRelUidsToExclude)
		End Function

#End Region


	End Class
End Namespace
