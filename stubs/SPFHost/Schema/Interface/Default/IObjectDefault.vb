' Stand-in for the engineering-data server: the IObject core, the last layer of every object. It
' holds the identity and the property values of the object and reaches its relationships in the
' store; every other layer reaches them through it. It also runs the object's changes: each event
' starts at the first layer and runs down the chain (each layer passes it on with MyBase), and the
' core, at the end of the chain, writes the change to the store:
'   create     OnCreatingValidation, [ends: OnRelationshipAdding], OnCreating, OnCreate (store),
'              [ends: OnRelationshipAdd], OnCreated, [ends: OnRelationshipAdded]
'   update     BeginUpdate ... FinishUpdate: OnUpdatingValidation, OnUpdating, OnUpdate (store), OnUpdated
'   delete     OnDeleting, [ends: OnRelationshipRemoving], OnDelete (its relationships go first,
'              then its rows), [ends: OnRelationshipRemoved], OnDeleted (ObjectUpdateState Deleting)
'   terminate  as delete, with OnTerminating, OnTerminate and OnTerminated (the rows stay, ended;
'              ObjectUpdateState Terminating)
' The bracketed steps are those of a relationship, run on its two ends. A cancelled ...ing step
' stops the change with the layer's exception (or its message).
Imports SPF.Server.Context
Imports SPF.Server.DataAccess
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Model.PropertyTypes

Namespace SPF.Server.Schema.Interface.Default

    Partial Public Class IObjectDefault
        Inherits InterfaceBase

        ''' <summary>The class def of relationships.</summary>
        Friend Const RelClassDef As String = "Rel"

        ''' <summary>Where the object is: made in memory only, being created, in the store, or deleted.</summary>
        Private Enum ObjectState
            Free
            Creating
            Stored
            Deleted
        End Enum

        Private ReadOnly mstrClassDefUID As String
        Private ReadOnly mcolProperties As New PropertyDictionary()
        Private ReadOnly mcolInterfaces As InterfaceDictionary
        Private ReadOnly mcolPendingEnd1Rels As New List(Of IObject)
        Private ReadOnly mcolPendingEnd2Rels As New List(Of IObject)
        Private ReadOnly mcolInterfaceRows As New Dictionary(Of String, String)(StringComparer.Ordinal)
        Private menuState As ObjectState = ObjectState.Free
        Private mstrTablePrefix As String
        Private mblnUpdating As Boolean
        Private mblnSuppressUpdateEvents As Boolean

        Public Sub New(ByVal pstrClassDefUID As String)
            MyBase.New("IObject", False)
            mstrClassDefUID = pstrClassDefUID
            mcolInterfaces = New InterfaceDictionary(Me)
        End Sub

#Region "Identity and content"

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

        ''' <summary>The class def of the object (an object of the schema, in the store).</summary>
        Public Overrides Function GetClassDefinition() As IClassDef
            Dim lobjClassDef As IObject = SPFStore.Current.GetSchemaItem(mstrClassDefUID)
            If lobjClassDef Is Nothing Then Throw New InvalidOperationException("The schema has no class def " & mstrClassDefUID & ".")
            Return DirectCast(lobjClassDef.ToInterface("IClassDef"), IClassDef)
        End Function

        Public Overrides Function GetEnd1Relationships() As IRelDictionary
            Return RelsOf(True)
        End Function

        Public Overrides Function GetEnd2Relationships() As IRelDictionary
            Return RelsOf(False)
        End Function

        ''' <summary>The live relationships of the object in the store, and those made with it and not yet created.</summary>
        Private Function RelsOf(ByVal pblnAsEnd1 As Boolean) As IRelDictionary
            Dim lcolRels As New RelDictionary()
            If menuState = ObjectState.Stored AndAlso Not IsRel AndAlso SPFStore.IsOpen Then
                For Each lobjRel As IObject In SPFStore.Current.GetRels(UID, pblnAsEnd1)
                    lcolRels.Add(lobjRel)
                Next
            End If
            For Each lobjRel As IObject In If(pblnAsEnd1, mcolPendingEnd1Rels, mcolPendingEnd2Rels)
                lcolRels.Add(lobjRel)
            Next
            Return lcolRels
        End Function

        ''' <summary>Adds a layer for an interface the object gains, first in the chain (events start at it and it passes them on).</summary>
        Friend Function AddLayer(ByVal pobjLayer As InterfaceBase) As InterfaceBase
            Dim lcolLayers As New List(Of InterfaceBase)(Layers)
            lcolLayers.Insert(0, pobjLayer)
            InterfaceBase.Link(lcolLayers)
            Return pobjLayer
        End Function

#End Region

#Region "What the stand-in keeps of the object"

        ''' <summary>The core of an object (the object seen through any of its layers).</summary>
        Friend Shared Function CoreOf(ByVal pobjObject As IObject) As IObjectDefault
            Return DirectCast(pobjObject, InterfaceBase).CoreLayer
        End Function

        ''' <summary>The first layer, where every call and event on the object starts.</summary>
        Friend ReadOnly Property Head As IObject
            Get
                Return Layers(0)
            End Get
        End Property

        Friend ReadOnly Property IsRel As Boolean
            Get
                Return mstrClassDefUID = RelClassDef
            End Get
        End Property

        ''' <summary>The table group (DATA or SCHEMA) holding the object's rows.</summary>
        Friend ReadOnly Property TablePrefix As String
            Get
                Return mstrTablePrefix
            End Get
        End Property

        ''' <summary>The OBJIF row (OBID) of each interface the store holds for the object.</summary>
        Friend ReadOnly Property InterfaceRows As Dictionary(Of String, String)
            Get
                Return mcolInterfaceRows
            End Get
        End Property

        ''' <summary>Sets a value as read from the store (pblnOlder: an older value, after those set).</summary>
        Friend Sub LoadValue(ByVal pstrPropertyDefUID As String, ByVal pobjValue As Object, Optional ByVal pblnOlder As Boolean = False)
            Dim lobjProperty As PropertyItem = DirectCast(mcolProperties.Item(pstrPropertyDefUID, False), PropertyItem)
            If lobjProperty Is Nothing Then
                lobjProperty = New PropertyItem(pstrPropertyDefUID, False)
                mcolProperties.Add(lobjProperty)
                lobjProperty.AddHistoryValue(pobjValue)
            ElseIf pblnOlder Then
                lobjProperty.AddHistoryValue(pobjValue)
            Else
                lobjProperty.SetLoaded(pobjValue)
            End If
        End Sub

        ''' <summary>Marks every value as stored: the next change of each is an update.</summary>
        Friend Sub AcceptChanges()
            For Each lobjProperty As IProperty In mcolProperties
                DirectCast(lobjProperty, PropertyItem).AcceptChanges()
            Next
        End Sub

        Friend Sub MarkStored(ByVal pstrTablePrefix As String)
            mstrTablePrefix = pstrTablePrefix
            menuState = ObjectState.Stored
        End Sub

        ''' <summary>Whether the object is new: made in memory or being created, or created by the request in the transaction still open (its commit writes it).</summary>
        Friend ReadOnly Property IsNew As Boolean
            Get
                If menuState = ObjectState.Free OrElse menuState = ObjectState.Creating Then Return True
                Return menuState = ObjectState.Stored AndAlso SPFRequestContext.Instance.Transaction.InTransaction AndAlso SPFRequestContext.Instance.NewItemsToSerialize.Contains(Head)
            End Get
        End Property

        ''' <summary>Marks a new object: FinishCreate (or Commit) writes it.</summary>
        Friend Sub MarkCreating()
            menuState = ObjectState.Creating
        End Sub

        ''' <summary>
        ''' A new object of the class def, to be created: the UID given (else a new one), the domain
        ''' given (else the class def's), created in the configuration's current item (none at the top).
        ''' </summary>
        Friend Shared Function NewInstance(ByVal pstrClassDefUID As String, ByVal pstrName As String, ByVal pstrDescription As String, ByVal pstrDomainUID As String, ByVal pstrUID As String, ByVal pobjCreateConfiguration As SPFConfiguration) As IObjectDefault
            Dim lobjCore As IObjectDefault = SPF.Server.Schema.SchemaDefinitions.NewObject(pstrClassDefUID)
            lobjCore.Name = If(pstrName, String.Empty)
            If Not String.IsNullOrEmpty(pstrDescription) Then lobjCore.Description = pstrDescription
            lobjCore.UID = If(String.IsNullOrEmpty(pstrUID), Guid.NewGuid().ToString(), pstrUID)
            If String.IsNullOrEmpty(pstrDomainUID) Then
                Dim lobjClassDef As SPF.Server.Schema.ClassDefInfo = SPF.Server.Schema.SchemaDefinitions.ClassDef(pstrClassDefUID)
                pstrDomainUID = If(lobjClassDef Is Nothing OrElse String.IsNullOrEmpty(lobjClassDef.DomainUID), "DATA", lobjClassDef.DomainUID)
            End If
            lobjCore.DomainUID = pstrDomainUID
            lobjCore.Config = ConfigUIDOf(pobjCreateConfiguration)
            lobjCore.MarkCreating()
            Return lobjCore
        End Function

        Private Shared Function ConfigUIDOf(ByVal pobjConfiguration As SPFConfiguration) As String
            If pobjConfiguration Is Nothing OrElse pobjConfiguration.GetCurrentConfig() Is Nothing Then Return String.Empty
            Return pobjConfiguration.GetCurrentConfig().UID
        End Function

        ''' <summary>A new relationship of the rel def from End 1 to End 2, known to both ends until it is created.</summary>
        Friend Shared Function NewRel(ByVal pstrRelDefUID As String, ByVal pobjEnd1 As IObject, ByVal pobjEnd2 As IObject, Optional ByVal pobjCreateConfiguration As SPFConfiguration = Nothing) As IObjectDefault
            Dim lobjCore As IObjectDefault = SPF.Server.Schema.SchemaDefinitions.NewObject(RelClassDef)
            Dim lobjRel As IRelDefault = DirectCast(lobjCore.Interfaces.Item("IRel"), IRelDefault)
            lobjRel.DefUID = pstrRelDefUID
            lobjRel.SetEnds(pobjEnd1, pobjEnd2)
            lobjCore.UID = Guid.NewGuid().ToString()
            lobjCore.DomainUID = RelDomainUID(pobjEnd1, pobjEnd2)
            lobjCore.Config = ConfigUIDOf(pobjCreateConfiguration)
            lobjCore.MarkCreating()
            CoreOf(pobjEnd1).mcolPendingEnd1Rels.Add(lobjCore.Head)
            CoreOf(pobjEnd2).mcolPendingEnd2Rels.Add(lobjCore.Head)
            Return lobjCore
        End Function

        ''' <summary>A relationship lies with its data end: in End 1's domain, unless End 1 is in the schema group and End 2 is not.</summary>
        Friend Shared Function RelDomainUID(ByVal pobjEnd1 As IObject, ByVal pobjEnd2 As IObject) As String
            Return If(SPF.Server.Schema.SchemaDefinitions.TablePrefixOf(pobjEnd1.DomainUID) = "DATA" OrElse SPF.Server.Schema.SchemaDefinitions.TablePrefixOf(pobjEnd2.DomainUID) <> "DATA", pobjEnd1.DomainUID, pobjEnd2.DomainUID)
        End Function

        ''' <summary>Forgets the relationship as one made and not yet created (on both ends).</summary>
        Private Sub ForgetPendingRel()
            If Not IsRel Then Return
            For Each lobjEnd As IObject In RelEnds()
                CoreOf(lobjEnd).mcolPendingEnd1Rels.Remove(Head)
                CoreOf(lobjEnd).mcolPendingEnd2Rels.Remove(Head)
            Next
        End Sub

        ''' <summary>The ends of a relationship that exist (none for an object).</summary>
        Private Function RelEnds() As List(Of IObject)
            Dim lcolEnds As New List(Of IObject)
            Dim lobjRel As IRel = TryCast(mcolInterfaces.Item("IRel"), IRel)
            If lobjRel Is Nothing Then Return lcolEnds
            For Each lobjEnd As IObject In {lobjRel.GetEnd1(), lobjRel.GetEnd2()}
                If lobjEnd IsNot Nothing Then lcolEnds.Add(lobjEnd)
            Next
            Return lcolEnds
        End Function

        ''' <summary>Runs a relationship event on both ends; a cancelling end stops the change.</summary>
        Private Sub RaiseOnEnds(ByVal pobjEvent As Action(Of IObject, RelEventArgs), ByVal pstrChange As String)
            If Not IsRel Then Return
            For Each lobjEnd As IObject In RelEnds()
                Dim lobjArgs As New RelEventArgs With {.Rel = DirectCast(mcolInterfaces.Item("IRel"), IRel)}
                pobjEvent(lobjEnd, lobjArgs)
                ThrowIfCancelled(lobjArgs, pstrChange)
            Next
        End Sub

        Private Sub ThrowIfCancelled(ByVal e As CancelEventArgs, ByVal pstrChange As String)
            If e Is Nothing OrElse Not e.Cancel Then Return
            If e.CancelException IsNot Nothing Then Throw e.CancelException
            If Not String.IsNullOrEmpty(e.CancelMessage) Then Throw New SPFException(0, e.CancelMessage)
            Throw New SPFException(0, "The " & pstrChange & " of " & mstrClassDefUID & " '" & Name & "' was cancelled.")
        End Sub

        ''' <summary>Creates the object made by a container (or BeginCreate): its create events run and it is written.</summary>
        Friend Sub FinishCreate()
            If menuState <> ObjectState.Creating Then Throw New InvalidOperationException(mstrClassDefUID & " '" & Name & "' is not being created.")
            Try
                Dim lobjCancel As New CancelEventArgs()
                Head.OnCreatingValidation(lobjCancel)
                ThrowIfCancelled(lobjCancel, "create")
                RaiseOnEnds(Sub(o, e) o.OnRelationshipAdding(e), "create")
                lobjCancel = New CancelEventArgs()
                Head.OnCreating(lobjCancel)
                ThrowIfCancelled(lobjCancel, "create")
            Catch
                ' A refused relationship is no longer one of its ends'.
                ForgetPendingRel()
                Throw
            End Try
            Head.OnCreate(New CreateEventArgs())
            RaiseOnEnds(Sub(o, e) o.OnRelationshipAdd(e), "create")
            Head.OnCreated(New SuppressibleEventArgs())
            RaiseOnEnds(Sub(o, e) o.OnRelationshipAdded(e), "create")
            SPFRequestContext.Instance.NewItemsToSerialize.Add(Head)
        End Sub

#End Region

#Region "Chain members: the core ends each chain"

        ''' <summary>Finishes what was begun: the create of a new object, or the update begun.</summary>
        Public Overrides Sub Commit()
            If menuState = ObjectState.Creating Then
                FinishCreate()
            ElseIf mblnUpdating Then
                FinishUpdate()
            End If
        End Sub

        Public Overrides Function Validate() As Boolean
            Dim lobjArgs As New ValidateEventArgs()
            Head.OnValidate(lobjArgs)
            Return Not lobjArgs.Cancel
        End Function

        Public Overrides Sub OnValidate(ByVal e As ValidateEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub Delete()
            Delete(False)
        End Sub

        ''' <summary>Deletes the object (a new one is only dropped); pblnSuppressEvents skips the events.</summary>
        Public Overrides Sub Delete(ByVal pblnSuppressEvents As Boolean)
            If menuState = ObjectState.Deleted Then Return
            UpdateState = ObjectUpdateStates.Deleting
            Try
                If Not pblnSuppressEvents Then
                    Dim lobjCancel As New CancelEventArgs()
                    Head.OnDeleting(lobjCancel)
                    ThrowIfCancelled(lobjCancel, "delete")
                    RaiseOnEnds(Sub(o, e) o.OnRelationshipRemoving(e), "delete")
                    Head.OnDelete(New SuppressibleEventArgs())
                    RaiseOnEnds(Sub(o, e) o.OnRelationshipRemoved(e), "delete")
                    Head.OnDeleted(New SuppressibleEventArgs())
                Else
                    RemoveRels(False, True)
                    DoDelete()
                End If
            Finally
                UpdateState = ObjectUpdateStates.None
            End Try
        End Sub

        Public Overrides Sub OnDeleting(ByVal e As CancelEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub OnDeleted(ByVal e As SuppressibleEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        ''' <summary>The end of the delete: the object's relationships are deleted, then its rows.</summary>
        Public Overrides Sub OnDelete(ByVal e As SuppressibleEventArgs)
            RemoveRels(False, False)
            Head.DoDelete()
        End Sub

        ''' <summary>Removes the object's rows from the store (no events).</summary>
        Public Overrides Sub DoDelete()
            If menuState = ObjectState.Stored Then SPFStore.Current.Delete(Me)
            ForgetPendingRel()
            menuState = ObjectState.Deleted
        End Sub

        ''' <summary>Deletes (or terminates) the relationships of which the object is an end.</summary>
        Private Sub RemoveRels(ByVal pblnTerminate As Boolean, ByVal pblnSuppressEvents As Boolean)
            If IsRel Then Return
            For Each lobjRel As IObject In GetEnd1Relationships().Union(GetEnd2Relationships())
                If pblnTerminate Then lobjRel.Terminate(pblnSuppressEvents) Else lobjRel.Delete(pblnSuppressEvents)
            Next
        End Sub

        Public Overrides Sub Terminate()
            Terminate(False)
        End Sub

        ''' <summary>Terminates the object: its rows stay in the store, ended today; pblnSuppressEvents skips the events.</summary>
        Public Overrides Sub Terminate(ByVal pblnSuppressEvents As Boolean)
            If menuState <> ObjectState.Stored OrElse IsTerminated() Then Return
            UpdateState = ObjectUpdateStates.Terminating
            Try
                If Not pblnSuppressEvents Then
                    Dim lobjCancel As New CancelEventArgs()
                    Head.OnTerminating(lobjCancel)
                    ThrowIfCancelled(lobjCancel, "terminate")
                    RaiseOnEnds(Sub(o, e) o.OnRelationshipRemoving(e), "terminate")
                    Head.OnTerminate(New SuppressibleEventArgs())
                    RaiseOnEnds(Sub(o, e) o.OnRelationshipRemoved(e), "terminate")
                    Head.OnTerminated(New SuppressibleEventArgs())
                Else
                    RemoveRels(True, True)
                    SPFStore.Current.Terminate(Me)
                End If
            Finally
                UpdateState = ObjectUpdateStates.None
            End Try
        End Sub

        Public Overrides Sub OnTerminated(ByVal e As SuppressibleEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        ''' <summary>The end of the terminate: the object's relationships are terminated, then its rows.</summary>
        Public Overrides Sub OnTerminate(ByVal e As SuppressibleEventArgs)
            RemoveRels(True, False)
            SPFStore.Current.Terminate(Me)
        End Sub

        Public Overrides Sub OnTerminating(ByVal e As CancelEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub BeginUpdate()
            BeginUpdate(False, False)
        End Sub

        Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean)
            BeginUpdate(pblnValidateClaim, False)
        End Sub

        ''' <summary>Begins an update: the values set until FinishUpdate are written then.</summary>
        Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean, ByVal pblnSuppressEvents As Boolean)
            If menuState = ObjectState.Deleted Then Throw New InvalidOperationException(mstrClassDefUID & " '" & Name & "' is deleted.")
            mblnUpdating = True
            mblnSuppressUpdateEvents = pblnSuppressEvents
        End Sub

        ''' <summary>
        ''' Finishes an update: its events run and the changed values are written (an object being
        ''' created is written when it is created; a deleted or terminated one is not). An update begun
        ''' with its events suppressed runs OnUpdate alone, marked SuppressEvents.
        ''' </summary>
        Public Overrides Sub FinishUpdate()
            Dim lblnEvents As Boolean = Not mblnSuppressUpdateEvents
            mblnUpdating = False
            mblnSuppressUpdateEvents = False
            If menuState = ObjectState.Creating OrElse menuState = ObjectState.Deleted OrElse IsTerminated() Then Return
            If lblnEvents Then
                Dim lobjCancel As New CancelEventArgs()
                Head.OnUpdatingValidation(lobjCancel)
                ThrowIfCancelled(lobjCancel, "update")
                Head.OnUpdating(lobjCancel)
                ThrowIfCancelled(lobjCancel, "update")
                Head.OnUpdate(New UpdateEventArgs())
                Head.OnUpdated(New SuppressibleEventArgs())
            Else
                Head.OnUpdate(New UpdateEventArgs() With {.SuppressEvents = True})
            End If
            ' A replaced value stays behind the new one (PropertyValues) through the update's events.
            AcceptChanges()
            If menuState = ObjectState.Stored Then SPFRequestContext.Instance.RefreshItemsToSerialize.Add(Head)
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

        ''' <summary>The end of the update: the changed values are written.</summary>
        Public Overrides Sub OnUpdate(ByVal e As UpdateEventArgs)
            If menuState = ObjectState.Stored Then SPFStore.Current.Update(Me)
        End Sub

        Public Overrides Sub OnCreated(ByVal e As SuppressibleEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Function GetMethodsForConfig(ByVal e As GetMethodsArgs) As IObjectDictionary
            Throw New NotImplementedException("IObject.GetMethodsForConfig: the project calls none")
        End Function

        Public Overrides Sub OnGetMethodsForConfig(ByVal e As GetMethodsArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        ''' <summary>Drops what was begun: a new object is not created; an update's values are read again from the store.</summary>
        Public Overrides Sub RollBack()
            If menuState = ObjectState.Creating Then
                ForgetPendingRel()
                menuState = ObjectState.Deleted
            ElseIf mblnUpdating AndAlso menuState = ObjectState.Stored Then
                mblnUpdating = False
                Dim lobjStored As IObject = SPFStore.Current.GetHistoryByOBID(OBID)
                If lobjStored IsNot Nothing Then
                    For Each lobjProperty As IProperty In CoreOf(lobjStored).Properties
                        LoadValue(lobjProperty.PropertyDefinitionUID, lobjProperty.Value)
                    Next
                    AcceptChanges()
                End If
            End If
        End Sub

        Public Overrides Function GetEdgeDefsForRealizedInterfacesForRole(ByVal pobjConfig As ISPFConfigurationItem) As IObjectDictionary
            Throw New NotImplementedException("IObject.GetEdgeDefsForRealizedInterfacesForRole: the project calls none")
        End Function

        Public Overrides Function GetEdgeDefsForRealizedInterfaces() As IObjectDictionary
            Throw New NotImplementedException("IObject.GetEdgeDefsForRealizedInterfaces: the project calls none")
        End Function

        Public Overrides Function GetEdgeDefsForRealizedInterfaces(ByVal pblnForRole As Boolean, ByVal pobjConfig As ISPFConfigurationItem) As IObjectDictionary
            Throw New NotImplementedException("IObject.GetEdgeDefsForRealizedInterfaces: the project calls none")
        End Function

        Public Overrides Sub OnCreatingValidation(ByVal e As CancelEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Sub OnCreating(ByVal e As CancelEventArgs)
            ' The end of the chain: the core adds nothing to this event.
        End Sub

        Public Overrides Function Copy(ByVal pobjObjectGraph As IObjectDictionary) As IObject
            Throw New NotImplementedException("IObject.Copy: the project calls none")
        End Function

        Public Overrides Function Copy() As IObject
            Throw New NotImplementedException("IObject.Copy: the project calls none")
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

        Public Overrides Function IsInterfaceToBeCopied(ByVal pstrInterfaceDefUID As String) As Boolean
            Return True
        End Function

        ''' <summary>The end of the create: the new object (or relationship) is written.</summary>
        Public Overrides Sub OnCreate(ByVal e As CreateEventArgs)
            If menuState <> ObjectState.Creating Then Return
            SPFStore.Current.Insert(Me)
            ForgetPendingRel()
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
            Throw New NotImplementedException("IObject.SetUIDOnCopy: the project calls none")
        End Sub

        Public Overrides Function GetRelDefsForDragDrop(ByVal pobjSourceObject As IObject, ByVal pobjUserAccessGroups As IObjectDictionary, ByRef pobjGRDDArgs As GetRelDefsForDragDropArgs) As StructuredObjectCollection
            Throw New NotImplementedException("IObject.GetRelDefsForDragDrop: the project calls none")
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
            Throw New NotImplementedException("IObject.GetMethodsForRHMConsideration: the project calls none")
        End Function

        Public Overrides Function IsDeletedObj() As Boolean
            Return menuState = ObjectState.Deleted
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
            Throw New NotImplementedException("IObject.GetEdgeCount: the project calls none")
        End Function

        Public Overrides Function Copy(ByVal pobjContainer As IContainer) As IObject
            Throw New NotImplementedException("IObject.Copy: the project calls none")
        End Function

        Public Overrides Function Copy(ByVal pobjObjectGraph As IObjectDictionary, ByVal pobjContainer As IContainer, ByVal pblnSuppressEvents As Boolean) As IObject
            Throw New NotImplementedException("IObject.Copy: the project calls none")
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
            Throw New NotImplementedException("IObject.ResolveConflicts: the project calls none")
        End Function

        ''' <summary>The configuration item the object was created in (its Config), Nothing at the top.</summary>
        Public Overrides Function GetConfig() As ISPFConfigurationItem
            If String.IsNullOrEmpty(Config) Then Return Nothing
            Dim lobjConfig As IObject = SPFStore.Current.GetByUID(Config).FirstOrDefault()
            If lobjConfig Is Nothing Then Return Nothing
            Return TryCast(lobjConfig.ToInterface("ISPFConfigurationItem"), ISPFConfigurationItem)
        End Function

        Public Overrides Function GetDomain() As ISPFDomain
            Throw New NotImplementedException("IObject.GetDomain: the project calls none")
        End Function

        Public Overrides Function GetEquivalentUIDinParentConfig() As String
            Throw New NotImplementedException("IObject.GetEquivalentUIDinParentConfig: the project calls none")
        End Function

        Public Overrides Sub CompareObjectToParentConfig(ByVal pobjRefObj As IObject, ByVal pobjHighObj As IObject, ByRef phshprocessedObjects As System.Collections.Hashtable, ByRef pobjResult As CompareObjectsResult, ByVal pobjMode As SPF.Server.APIs.ConfigManagement.CompareObjsToHigherConfig.Mode)
            Throw New NotImplementedException("IObject.CompareObjectToParentConfig: the project calls none")
        End Sub

        Public Overrides Function GetMostSpecializedViewDefs() As IObjectDictionary
            Throw New NotImplementedException("IObject.GetMostSpecializedViewDefs: the project calls none")
        End Function

        Public Overrides Function GetIncludesObjects() As IObjectDictionary
            Throw New NotImplementedException("IObject.GetIncludesObjects: the project calls none")
        End Function

        Public Overrides Sub UniqueKeyValidation(ByRef e As CancelEventArgs)
            Throw New NotImplementedException("IObject.UniqueKeyValidation: the project calls none")
        End Sub

        Public Overrides Function IsUniqueKeyUniqueInConfig() As Boolean
            Throw New NotImplementedException("IObject.IsUniqueKeyUniqueInConfig: the project calls none")
        End Function

        Public Overrides Function IsUniqueKeyUnique() As Boolean
            Throw New NotImplementedException("IObject.IsUniqueKeyUnique: the project calls none")
        End Function

        Public Overrides Function IsUniqueChecksOnOBIDandUpdateState(ByVal parrOBIDs As System.Collections.ArrayList) As Boolean
            Throw New NotImplementedException("IObject.IsUniqueChecksOnOBIDandUpdateState: the project calls none")
        End Function

        Public Overrides Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As ValidateForClaimEventArgs) As Boolean
            Throw New NotImplementedException("IObject.IsObjectBeingClaimedOrPreviouslyClaimed: the project calls none")
        End Function

        Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pstrRemovedInterfaceUIDs As IEnumerable(Of String), ByVal pstrRemovedPropertyUIDs As IEnumerable(Of String), ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject
            Throw New NotImplementedException("IObject.ChangeClassDefinition: the project calls none")
        End Function

        Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject
            Throw New NotImplementedException("IObject.ChangeClassDefinition: the project calls none")
        End Function

#End Region

    End Class

End Namespace
