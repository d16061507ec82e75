' Stand-in for the engineering-data server: the IObject core, the last layer of every object. It
' holds the identity, the property values and the relationships of the object; every other layer
' reaches them through it.
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Model.PropertyTypes

Namespace SPF.Server.Schema.Interface.Default

    Public Class IObjectDefault
        Inherits InterfaceBase

        Private ReadOnly mstrClassDefUID As String
        Private ReadOnly mcolProperties As New PropertyDictionary()
        Private ReadOnly mcolInterfaces As InterfaceDictionary
        Private ReadOnly mcolEnd1Rels As New RelDictionary()
        Private ReadOnly mcolEnd2Rels As New RelDictionary()
        Private mblnDeleted As Boolean

        Public Sub New(ByVal pstrClassDefUID As String)
            MyBase.New("IObject", False)
            mstrClassDefUID = pstrClassDefUID
            mcolInterfaces = New InterfaceDictionary(Me)
        End Sub

#Region "Identity and content"

        Private Function GetText(ByVal pstrPropertyDefUID As String) As String
            Dim lobjProperty As IProperty = mcolProperties.Item(pstrPropertyDefUID, False)
            If lobjProperty Is Nothing OrElse lobjProperty.Value Is Nothing Then Return Nothing
            Return lobjProperty.Value.ToString()
        End Function

        ''' <summary>A date property: held as DateTimeType, or as server-date text.</summary>
        Private Function GetDate(ByVal pstrPropertyDefUID As String) As DateTimeType
            Dim lobjProperty As IProperty = mcolProperties.Item(pstrPropertyDefUID, False)
            If lobjProperty Is Nothing OrElse lobjProperty.Value Is Nothing Then Return Nothing
            If TypeOf lobjProperty.Value Is DateTimeType Then Return DirectCast(lobjProperty.Value, DateTimeType)
            Return New DateTimeType(lobjProperty.Value.ToString())
        End Function

        Public Overrides Property UID As String
            Get
                Return GetText("UID")
            End Get
            Set(value As String)
                mcolProperties.Item("UID").Value = value
            End Set
        End Property

        Public Overrides Property Name As String
            Get
                Return GetText("Name")
            End Get
            Set(value As String)
                mcolProperties.Item("Name").Value = value
            End Set
        End Property

        Public Overrides Property Description As String
            Get
                Return GetText("Description")
            End Get
            Set(value As String)
                mcolProperties.Item("Description").Value = value
            End Set
        End Property

        Public Overrides Property OBID As String
            Get
                Return GetText("OBID")
            End Get
            Set(value As String)
                mcolProperties.Item("OBID").Value = value
            End Set
        End Property

        Public Overrides ReadOnly Property ClassDefinitionUID As String
            Get
                Return mstrClassDefUID
            End Get
        End Property

        Public Overrides Property DomainUID As String
            Get
                Return GetText("DomainUID")
            End Get
            Set(value As String)
                mcolProperties.Item("DomainUID").Value = value
            End Set
        End Property

        Public Overrides Property Config As String
            Get
                Return GetText("Config")
            End Get
            Set(value As String)
                mcolProperties.Item("Config").Value = value
            End Set
        End Property

        Public Overrides Property CreationDate As DateTimeType
            Get
                Return GetDate("CreationDate")
            End Get
            Set(value As DateTimeType)
                mcolProperties.Item("CreationDate").Value = value
            End Set
        End Property

        Public Overrides Property CreationUser As String
            Get
                Return GetText("CreationUser")
            End Get
            Set(value As String)
                mcolProperties.Item("CreationUser").Value = value
            End Set
        End Property

        Public Overrides Property LastUpdatedDate As DateTimeType
            Get
                Return GetDate("LastUpdatedDate")
            End Get
            Set(value As DateTimeType)
                mcolProperties.Item("LastUpdatedDate").Value = value
            End Set
        End Property

        Public Overrides Property TerminationDate As String
            Get
                Return GetText("TerminationDate")
            End Get
            Set(value As String)
                mcolProperties.Item("TerminationDate").Value = value
            End Set
        End Property

        Public Overrides ReadOnly Property Properties As PropertyDictionary
            Get
                Return mcolProperties
            End Get
        End Property

        Public Overrides ReadOnly Property Interfaces As InterfaceDictionary
            Get
                Return mcolInterfaces
            End Get
        End Property

        ''' <summary>The class def of the object, from the schema.</summary>
        Public Overrides Function GetClassDefinition() As IClassDef
            Throw New NotImplementedException("IObject.GetClassDefinition: store (issue 5)")
        End Function

        Public Overrides Function GetEnd1Relationships() As IRelDictionary
            Return mcolEnd1Rels
        End Function

        Public Overrides Function GetEnd2Relationships() As IRelDictionary
            Return mcolEnd2Rels
        End Function

        ''' <summary>Records a relationship of which this object is End 1 or End 2.</summary>
        Friend Sub AttachRel(ByVal pobjRel As IRel, ByVal pblnAsEnd1 As Boolean)
            If pblnAsEnd1 Then mcolEnd1Rels.Add(pobjRel) Else mcolEnd2Rels.Add(pobjRel)
        End Sub

        ''' <summary>Forgets a relationship of this object.</summary>
        Friend Sub DetachRel(ByVal pobjRel As IRel)
            mcolEnd1Rels.Remove(pobjRel)
            mcolEnd2Rels.Remove(pobjRel)
        End Sub

        ''' <summary>Adds a layer for an interface the object gains, just before the core.</summary>
        Friend Function AddLayer(ByVal pobjLayer As InterfaceBase) As InterfaceBase
            Dim lcolLayers As New List(Of InterfaceBase)(Layers)
            lcolLayers.Insert(lcolLayers.Count - 1, pobjLayer)
            InterfaceBase.Link(lcolLayers)
            Return pobjLayer
        End Function

        Friend Sub MarkDeleted()
            mblnDeleted = True
        End Sub

#End Region

#Region "Chain members: the core ends each chain"

        Public Overrides Sub Commit()
            Throw New NotImplementedException("IObject.Commit: store (issue 5)")
        End Sub

        Public Overrides Function Validate() As Boolean
            Throw New NotImplementedException("IObject.Validate: store (issue 5)")
        End Function

        Public Overrides Sub OnValidate(ByVal e As ValidateEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub Delete()
            Throw New NotImplementedException("IObject.Delete: store (issue 5)")
        End Sub

        Public Overrides Sub OnDeleting(ByVal e As CancelEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub OnDeleted(ByVal e As SuppressibleEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub OnDelete(ByVal e As SuppressibleEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub Delete(ByVal pblnSuppressEvents As Boolean)
            Throw New NotImplementedException("IObject.Delete: store (issue 5)")
        End Sub

        Public Overrides Sub Terminate()
            Throw New NotImplementedException("IObject.Terminate: store (issue 5)")
        End Sub

        Public Overrides Sub OnTerminated(ByVal e As SuppressibleEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub OnTerminate(ByVal e As SuppressibleEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub OnTerminating(ByVal e As CancelEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub Terminate(ByVal pblnSuppressEvents As Boolean)
            Throw New NotImplementedException("IObject.Terminate: store (issue 5)")
        End Sub

        Public Overrides Sub DoDelete()
            Throw New NotImplementedException("IObject.DoDelete: store (issue 5)")
        End Sub

        Public Overrides Sub BeginUpdate()
            Throw New NotImplementedException("IObject.BeginUpdate: store (issue 5)")
        End Sub

        Public Overrides Sub OnUpdated(ByVal e As SuppressibleEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub OnUpdating(ByVal e As CancelEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub OnUpdatingValidation(ByVal e As CancelEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub OnUpdate(ByVal e As UpdateEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub OnCreated(ByVal e As SuppressibleEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Function GetMethodsForConfig(ByVal e As GetMethodsArgs) As IObjectDictionary
            Throw New NotImplementedException("IObject.GetMethodsForConfig: store (issue 5)")
        End Function

        Public Overrides Sub OnGetMethodsForConfig(ByVal e As GetMethodsArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub RollBack()
            Throw New NotImplementedException("IObject.RollBack: store (issue 5)")
        End Sub

        Public Overrides Function GetEdgeDefsForRealizedInterfacesForRole(ByVal pobjConfig As ISPFConfigurationItem) As IObjectDictionary
            Throw New NotImplementedException("IObject.GetEdgeDefsForRealizedInterfacesForRole: store (issue 5)")
        End Function

        Public Overrides Function GetEdgeDefsForRealizedInterfaces() As IObjectDictionary
            Throw New NotImplementedException("IObject.GetEdgeDefsForRealizedInterfaces: store (issue 5)")
        End Function

        Public Overrides Function GetEdgeDefsForRealizedInterfaces(ByVal pblnForRole As Boolean, ByVal pobjConfig As ISPFConfigurationItem) As IObjectDictionary
            Throw New NotImplementedException("IObject.GetEdgeDefsForRealizedInterfaces: store (issue 5)")
        End Function

        Public Overrides Sub OnCreatingValidation(ByVal e As CancelEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub OnCreating(ByVal e As CancelEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Function Copy(ByVal pobjObjectGraph As IObjectDictionary) As IObject
            Throw New NotImplementedException("IObject.Copy: store (issue 5)")
        End Function

        Public Overrides Sub FinishUpdate()
            Throw New NotImplementedException("IObject.FinishUpdate: store (issue 5)")
        End Sub

        Public Overrides Function Copy() As IObject
            Throw New NotImplementedException("IObject.Copy: store (issue 5)")
        End Function

        Public Overrides Sub OnCopying(ByVal e As CancelEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub OnCopied(ByVal e As CopyEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub OnCopy(ByVal e As CopyEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean)
            Throw New NotImplementedException("IObject.BeginUpdate: store (issue 5)")
        End Sub

        Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean, ByVal pblnSuppressEvents As Boolean)
            Throw New NotImplementedException("IObject.BeginUpdate: store (issue 5)")
        End Sub

        Public Overrides Function IsInterfaceToBeCopied(ByVal pstrInterfaceDefUID As String) As Boolean
            Return True
        End Function

        Public Overrides Sub OnCreate(ByVal e As CreateEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Function GetRels(ByVal pstrEdgeDefUID As String) As IRelDictionary
            Return GetEnd1Relationships().GetRels(pstrEdgeDefUID).Union(GetEnd2Relationships().GetRels(pstrEdgeDefUID))
        End Function

        Public Overrides Function IsPropertyToBeCopied(ByVal pstrPropertyDefUID As String) As Boolean
            Return True
        End Function

        Public Overrides Sub SetValueOnCopy(ByVal pobjNewProperty As IProperty, ByVal pobjProperty As IProperty)
            pobjNewProperty.Value = pobjProperty.Value
        End Sub

        Public Overrides Sub SetUIDOnCopy(ByVal pobjNewObject As IObject, ByVal pobjObject As IObject)
            Throw New NotImplementedException("IObject.SetUIDOnCopy: store (issue 5)")
        End Sub

        Public Overrides Function GetRelDefsForDragDrop(ByVal pobjSourceObject As IObject, ByVal pobjUserAccessGroups As IObjectDictionary, ByRef pobjGRDDArgs As GetRelDefsForDragDropArgs) As StructuredObjectCollection
            Throw New NotImplementedException("IObject.GetRelDefsForDragDrop: store (issue 5)")
        End Function

        Public Overrides Sub OnRelationshipRemoved(ByVal e As RelEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub OnRelationshipRemoving(ByVal e As RelEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub OnRelationshipAdded(ByVal e As RelEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Function GetMethodsForRHMConsideration(ByVal pobjValidRoles As IObjectDictionary, ByVal e As GetMethodsArgs) As IObjectDictionary
            Throw New NotImplementedException("IObject.GetMethodsForRHMConsideration: store (issue 5)")
        End Function

        Public Overrides Function IsDeletedObj() As Boolean
            Return mblnDeleted
        End Function

        Public Overrides Function IsTerminated() As Boolean
            Return Not String.IsNullOrEmpty(TerminationDate) AndAlso TerminationDate <> SPFDate.TerminationDateServerString
        End Function

        Public Overrides Sub OnRelationshipAdd(ByVal e As RelEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub OnRelationshipAdding(ByVal e As RelEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Function GetEdgeCount(ByVal pstrDefUID As String) As Integer
            Throw New NotImplementedException("IObject.GetEdgeCount: store (issue 5)")
        End Function

        Public Overrides Function Copy(ByVal pobjContainer As IContainer) As IObject
            Throw New NotImplementedException("IObject.Copy: store (issue 5)")
        End Function

        Public Overrides Function Copy(ByVal pobjObjectGraph As IObjectDictionary, ByVal pobjContainer As IContainer, ByVal pblnSuppressEvents As Boolean) As IObject
            Throw New NotImplementedException("IObject.Copy: store (issue 5)")
        End Function

        Public Overrides Sub OnRelationshipUpdating(ByVal e As RelEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Function GetIconName() As String
            Return OnGetIconNamePrefix() & ClassDefinitionUID & OnGetIconNameSuffix()
        End Function

        Public Overrides Function OnGetIconNamePrefix() As String
            Return String.Empty
        End Function

        Public Overrides Function OnGetIconNameSuffix() As String
            Return String.Empty
        End Function

        Public Overrides Function ResolveConflicts(ByVal pobjChanges As CompareObjectsResult) As IObject
            Throw New NotImplementedException("IObject.ResolveConflicts: store (issue 5)")
        End Function

        Public Overrides Function GetConfig() As ISPFConfigurationItem
            Throw New NotImplementedException("IObject.GetConfig: store (issue 5)")
        End Function

        Public Overrides Function GetDomain() As ISPFDomain
            Throw New NotImplementedException("IObject.GetDomain: store (issue 5)")
        End Function

        Public Overrides Function GetEquivalentUIDinParentConfig() As String
            Throw New NotImplementedException("IObject.GetEquivalentUIDinParentConfig: store (issue 5)")
        End Function

        Public Overrides Sub CompareObjectToParentConfig(ByVal pobjRefObj As IObject, ByVal pobjHighObj As IObject, ByRef phshprocessedObjects As System.Collections.Hashtable, ByRef pobjResult As CompareObjectsResult, ByVal pobjMode As SPF.Server.APIs.ConfigManagement.CompareObjsToHigherConfig.Mode)
            Throw New NotImplementedException("IObject.CompareObjectToParentConfig: store (issue 5)")
        End Sub

        Public Overrides Function GetMostSpecializedViewDefs() As IObjectDictionary
            Throw New NotImplementedException("IObject.GetMostSpecializedViewDefs: store (issue 5)")
        End Function

        Public Overrides Function GetIncludesObjects() As IObjectDictionary
            Throw New NotImplementedException("IObject.GetIncludesObjects: store (issue 5)")
        End Function

        Public Overrides Sub UniqueKeyValidation(ByRef e As CancelEventArgs)
            Throw New NotImplementedException("IObject.UniqueKeyValidation: store (issue 5)")
        End Sub

        Public Overrides Function IsUniqueKeyUniqueInConfig() As Boolean
            Throw New NotImplementedException("IObject.IsUniqueKeyUniqueInConfig: store (issue 5)")
        End Function

        Public Overrides Function IsUniqueKeyUnique() As Boolean
            Throw New NotImplementedException("IObject.IsUniqueKeyUnique: store (issue 5)")
        End Function

        Public Overrides Function IsUniqueChecksOnOBIDandUpdateState(ByVal parrOBIDs As System.Collections.ArrayList) As Boolean
            Throw New NotImplementedException("IObject.IsUniqueChecksOnOBIDandUpdateState: store (issue 5)")
        End Function

        Public Overrides Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As ValidateForClaimEventArgs) As Boolean
            Throw New NotImplementedException("IObject.IsObjectBeingClaimedOrPreviouslyClaimed: store (issue 5)")
        End Function

        Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pstrRemovedInterfaceUIDs As IEnumerable(Of String), ByVal pstrRemovedPropertyUIDs As IEnumerable(Of String), ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject
            Throw New NotImplementedException("IObject.ChangeClassDefinition: store (issue 5)")
        End Function

        Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject
            Throw New NotImplementedException("IObject.ChangeClassDefinition: store (issue 5)")
        End Function

#End Region

    End Class

End Namespace
