' Stand-in for the engineering-data server: the serializer that writes objects and object trees as
' the XML of a reply, and the writers that decide what is written. The project's writers derive from
' EFXmlSerializationWriter and write through its WriteStartElement/WriteAttribute/WriteEndElement.
'
' What is written (the collection element is "Container" unless the writer names another):
'   <Container>
'     <ClassDefUID>                               one element per object, named by its class def
'       <IObject UID=".." OBID=".." Name=".." .../>   the identity, then one element per interface
'       <IInterfaceDef Property="value" .../>         with its properties (and dynamic values)
'     </ClassDefUID>
'     <Rel> <IObject .../> <IRel DefUID=".." UID1=".." UID2=".." .../> </Rel>   a relationship
'     <Structure> <obj obid=".."> <obj obid=".."/> </obj> </Structure>           a tree's shape
'   </Container>
' A tree (StructuredObjectCollection) is written by WriteStructureLevel as nested obj elements; the
' container then holds the objects whose obid the writer wrote, and, when the tree was expanded with
' its relationships, the relationship between each written object and its written parent. A flat
' collection, or a single object, is written as the objects alone (and, with pblnIncludeRels, the
' relationships among them).
Imports System.Xml
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Namespace SPF.Server.Components.Core.Serialization

    Public Class Serializer
        ''' <summary>Writes the objects, the object or the object tree with the writer and returns the element written.</summary>
        Public Function Serialize(ByVal pobjItems As Object, ByVal pobjWriter As EFXmlSerializationWriter) As XmlElement
            Return pobjWriter.WriteItems(pobjItems)
        End Function
    End Class

    ''' <summary>What a writer is writing when it writes dynamic values: the object and its layer.</summary>
    Public Class EFSerializerEventArgs
        Inherits EventArgs

        Public Sub New(ByVal pobjObject As IObject, ByVal pobjInterface As IInterface)
            [Object] = pobjObject
            [Interface] = pobjInterface
        End Sub

        Public ReadOnly Property [Object] As IObject
        Public ReadOnly Property [Interface] As IInterface
    End Class

    Public Class EFXmlSerializationWriter
        Friend Const DefaultCollectionName As String = "Container"
        Friend Const StructureElementName As String = "Structure"
        Friend Const RelElementName As String = "Rel"

        Private ReadOnly mobjDocument As New XmlDocument()
        Private ReadOnly mcolOpen As New Stack(Of XmlNode)
        Private ReadOnly mstrCollectionName As String = DefaultCollectionName
        Private ReadOnly mblnIncludeRels As Boolean
        Private ReadOnly mblnIncludeProperties As Boolean = True
        Private ReadOnly mcolWrittenOBIDs As New HashSet(Of String)(StringComparer.Ordinal)

        Public Sub New()
            mcolOpen.Push(mobjDocument)
        End Sub

        ''' <summary>A writer of the column set named (the stand-in writes every property).</summary>
        Public Sub New(ByVal pstrColumnSetName As String)
            Me.New()
        End Sub

        Public Sub New(ByVal pstrCollectionName As String, ByVal pstrColumnSetName As String, ByVal pblnIncludeRels As Boolean)
            Me.New()
            If Not String.IsNullOrEmpty(pstrCollectionName) Then mstrCollectionName = pstrCollectionName
            mblnIncludeRels = pblnIncludeRels
        End Sub

        ''' <summary>pblnIncludeRels: write the relationships among the objects; pblnIncludeProperties: write the interfaces' properties besides the identity.</summary>
        Public Sub New(ByVal pblnIncludeRels As Boolean, ByVal pblnIncludeProperties As Boolean)
            Me.New()
            mblnIncludeRels = pblnIncludeRels
            mblnIncludeProperties = pblnIncludeProperties
        End Sub

        Public Sub New(ByVal pblnIncludeRels As Boolean, ByVal pblnIncludeProperties As Boolean, ByVal pstrCollectionName As String)
            Me.New(pblnIncludeRels, pblnIncludeProperties)
            If Not String.IsNullOrEmpty(pstrCollectionName) Then mstrCollectionName = pstrCollectionName
        End Sub

        ''' <summary>The name of each object's element (Nothing: its class def, or Rel for a relationship).</summary>
        Friend Property ObjectElementName As String

        ''' <summary>What has been written so far.</summary>
        Friend ReadOnly Property Document As XmlDocument
            Get
                Return mobjDocument
            End Get
        End Property

#Region "Writing primitives (the project's writers call these)"

        Protected Sub WriteStartElement(ByVal pstrName As String)
            Dim lobjElement As XmlElement = mobjDocument.CreateElement(pstrName)
            mcolOpen.Peek().AppendChild(lobjElement)
            mcolOpen.Push(lobjElement)
        End Sub

        ''' <summary>Sets an attribute of the open element; an obid marks its object as written.</summary>
        Protected Sub WriteAttribute(ByVal pstrName As String, ByVal pstrValue As String)
            DirectCast(mcolOpen.Peek(), XmlElement).SetAttribute(pstrName, If(pstrValue, String.Empty))
            If pstrName = "obid" AndAlso Not String.IsNullOrEmpty(pstrValue) Then mcolWrittenOBIDs.Add(pstrValue)
        End Sub

        Protected Sub WriteEndElement()
            mcolOpen.Pop()
        End Sub

#End Region

#Region "What a writer may change"

        ''' <summary>Writes one level of an object tree: an obj element per node (its obid and extra values), its children inside.</summary>
        Protected Overridable Sub WriteStructureLevel(ByVal pobjStructure As StructuredObjectCollection)
            For Each lobjNode As StructuredObject In pobjStructure
                WriteStartElement("obj")
                WriteAttribute("obid", lobjNode.IObject.OBID)
                Dim lobjEnumerator As IDictionaryEnumerator = lobjNode.Properties.GetEnumerator()
                While lobjEnumerator.MoveNext()
                    WriteAttribute(CStr(lobjEnumerator.Key), If(lobjEnumerator.Value Is Nothing, String.Empty, lobjEnumerator.Value.ToString()))
                End While
                If lobjNode.Children.Count > 0 Then WriteStructureLevel(lobjNode.Children)
                WriteEndElement()
            Next
        End Sub

        ''' <summary>Writes the dynamic values of the layer being written, as attributes of its element.</summary>
        Protected Overridable Sub WriteDynProperties(ByRef pobjProperties As DynamicCollection, ByVal e As EFSerializerEventArgs)
            Dim lobjEnumerator As IDictionaryEnumerator = pobjProperties.GetEnumerator()
            While lobjEnumerator.MoveNext()
                Dim lobjProperty As DynamicProperty = DirectCast(lobjEnumerator.Value, DynamicProperty)
                WriteAttribute(lobjProperty.Name, If(lobjProperty.Value Is Nothing, String.Empty, lobjProperty.Value.ToString()))
            End While
        End Sub

#End Region

#Region "Serializer's entry"

        ''' <summary>Writes the items (an object, objects, or a tree; Nothing writes an empty collection) and returns the collection element.</summary>
        Friend Function WriteItems(ByVal pobjItems As Object) As XmlElement
            WriteStartElement(mstrCollectionName)
            Dim lobjCollection As XmlElement = DirectCast(mcolOpen.Peek(), XmlElement)
            Dim lcolObjects As New ObjectDictionary()
            If TypeOf pobjItems Is StructuredObjectCollection Then
                Dim lcolTree As StructuredObjectCollection = DirectCast(pobjItems, StructuredObjectCollection)
                WriteStartElement(StructureElementName)
                WriteStructureLevel(lcolTree)
                WriteEndElement()
                Dim lobjStructure As XmlNode = lobjCollection.LastChild
                CollectWritten(lcolTree, lcolObjects)
                lobjCollection.RemoveChild(lobjStructure)
                WriteObjects(lcolObjects)
                lobjCollection.AppendChild(lobjStructure)
            Else
                If TypeOf pobjItems Is IObject Then
                    lcolObjects.Add(DirectCast(pobjItems, IObject))
                ElseIf pobjItems IsNot Nothing Then
                    lcolObjects.AddRange(DirectCast(pobjItems, IObjectDictionary))
                End If
                If mblnIncludeRels Then AddRelsAmong(lcolObjects)
                WriteObjects(lcolObjects)
            End If
            WriteEndElement()
            Return lobjCollection
        End Function

        ''' <summary>The objects of the tree whose obid was written, and the relationships that joined them to written parents.</summary>
        Private Sub CollectWritten(ByVal pcolTree As StructuredObjectCollection, ByVal pcolObjects As ObjectDictionary)
            For Each lobjNode As StructuredObject In pcolTree
                If lobjNode.IObject IsNot Nothing AndAlso mcolWrittenOBIDs.Contains(If(lobjNode.IObject.OBID, String.Empty)) Then
                    pcolObjects.Add(lobjNode.IObject)
                    If lobjNode.Relationship IsNot Nothing AndAlso lobjNode.Parent IsNot Nothing AndAlso lobjNode.Parent.IObject IsNot Nothing _
                        AndAlso mcolWrittenOBIDs.Contains(If(lobjNode.Parent.IObject.OBID, String.Empty)) Then
                        pcolObjects.Add(lobjNode.Relationship)
                    End If
                End If
                CollectWritten(lobjNode.Children, pcolObjects)
            Next
        End Sub

        ''' <summary>Adds the relationships whose two ends are among the objects.</summary>
        Private Shared Sub AddRelsAmong(ByVal pcolObjects As ObjectDictionary)
            Dim lcolRels As New List(Of IObject)
            For Each lobjObject As IObject In pcolObjects
                If TypeOf lobjObject Is IRel Then Continue For
                For Each lobjRel As IRel In lobjObject.GetEnd1Relationships()
                    If pcolObjects.Contains(lobjRel.UID2) Then lcolRels.Add(lobjRel)
                Next
            Next
            For Each lobjRel As IObject In lcolRels
                pcolObjects.Add(lobjRel)
            Next
        End Sub

        Private Sub WriteObjects(ByVal pcolObjects As IObjectDictionary)
            For Each lobjObject As IObject In pcolObjects
                WriteObject(lobjObject)
            Next
        End Sub

        ''' <summary>Writes one object: its class element, the identity, then each interface with its properties.</summary>
        Private Sub WriteObject(ByVal pobjObject As IObject)
            Dim lblnRel As Boolean = pobjObject.Interfaces.Contains("IRel")
            WriteStartElement(If(ObjectElementName, If(lblnRel, RelElementName, pobjObject.ClassDefinitionUID)))
            Dim lcolValues As Dictionary(Of String, List(Of IProperty)) = PropertiesByInterface(pobjObject)
            Dim lcolLayers As New List(Of IInterface)
            Dim lobjCore As IInterface = Nothing
            For Each lobjLayer As IInterface In pobjObject.Interfaces
                If lobjLayer.InterfaceDefinitionUID = "IObject" Then lobjCore = lobjLayer Else lcolLayers.Add(lobjLayer)
            Next
            If lobjCore IsNot Nothing Then lcolLayers.Insert(0, lobjCore)
            For Each lobjLayer As IInterface In lcolLayers
                Dim lstrInterface As String = lobjLayer.InterfaceDefinitionUID
                WriteStartElement(lstrInterface)
                Dim lcolProperties As List(Of IProperty) = Nothing
                If lcolValues.TryGetValue(lstrInterface, lcolProperties) AndAlso (mblnIncludeProperties OrElse lstrInterface = "IObject" OrElse lstrInterface = "IRel") Then
                    For Each lobjProperty As IProperty In lcolProperties
                        If lobjProperty.Value IsNot Nothing Then WriteAttribute(lobjProperty.PropertyDefinitionUID, SPF.Server.Schema.SchemaDefinitions.ToText(lobjProperty.Value))
                    Next
                End If
                If lobjLayer.DynamicProperties.Count > 0 Then
                    Dim lcolDynamic As DynamicCollection = lobjLayer.DynamicProperties
                    WriteDynProperties(lcolDynamic, New EFSerializerEventArgs(pobjObject, lobjLayer))
                End If
                WriteEndElement()
            Next
            WriteEndElement()
        End Sub

        ''' <summary>The properties a relationship's IRel layer shows.</summary>
        Private Shared ReadOnly mcolRelProperties As String() = {"DefUID", "UID1", "UID2", "OBID1", "OBID2", "DomainUID1", "DomainUID2"}

        ''' <summary>
        ''' The object's properties grouped by the interface the schema gives them; a relationship's
        ''' ends and rel def go with IRel, the identity and what the object's layers don't show with IObject.
        ''' </summary>
        Private Shared Function PropertiesByInterface(ByVal pobjObject As IObject) As Dictionary(Of String, List(Of IProperty))
            Dim lcolValues As New Dictionary(Of String, List(Of IProperty))(StringComparer.Ordinal)
            Dim lblnRel As Boolean = pobjObject.Interfaces.Contains("IRel")
            For Each lobjProperty As IProperty In pobjObject.Properties
                Dim lobjPropertyDef As SPF.Server.Schema.PropertyDefInfo = SPF.Server.Schema.SchemaDefinitions.PropertyDef(lobjProperty.PropertyDefinitionUID)
                Dim lstrInterface As String = If(lobjPropertyDef Is Nothing, Nothing, lobjPropertyDef.InterfaceDefUID)
                If lstrInterface Is Nothing AndAlso lblnRel AndAlso mcolRelProperties.Contains(lobjProperty.PropertyDefinitionUID) Then lstrInterface = "IRel"
                If lstrInterface Is Nothing OrElse Not pobjObject.Interfaces.Contains(lstrInterface) Then lstrInterface = "IObject"
                If Not lcolValues.ContainsKey(lstrInterface) Then lcolValues.Add(lstrInterface, New List(Of IProperty))
                lcolValues(lstrInterface).Add(lobjProperty)
            Next
            Return lcolValues
        End Function

#End Region

    End Class

    ''' <summary>Writes the object trees of a graph expansion.</summary>
    Public Class ExpandGraphSerializationWriter
        Inherits EFXmlSerializationWriter
    End Class

End Namespace
