' Stand-in for the engineering-data server: a tree of objects, as graph expansions return and
' serializers write. Each node holds an object, its children and extra values to write with it; the
' nodes of a fresh collection hang under a root node that holds no object.
Imports System.Collections.Specialized
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Schema.Model

    Public Class StructuredObject
        Private ReadOnly mobjObject As IObject
        Private ReadOnly mobjParent As StructuredObject
        Private ReadOnly mcolChildren As StructuredObjectCollection
        Private ReadOnly mcolProperties As New OrderedDictionary()

        Friend Sub New(ByVal pobjObject As IObject, ByVal pobjParent As StructuredObject)
            mobjObject = pobjObject
            mobjParent = pobjParent
            mcolChildren = New StructuredObjectCollection(Me)
        End Sub

        ''' <summary>The root node of a collection.</summary>
        Friend Sub New(ByVal pcolChildren As StructuredObjectCollection)
            mcolChildren = pcolChildren
        End Sub

        Public ReadOnly Property IObject As IObject
            Get
                Return mobjObject
            End Get
        End Property

        ''' <summary>The node above; the root node of a collection has none.</summary>
        Public ReadOnly Property Parent As StructuredObject
            Get
                Return mobjParent
            End Get
        End Property

        Public ReadOnly Property Children As StructuredObjectCollection
            Get
                Return mcolChildren
            End Get
        End Property

        ''' <summary>Extra values written with the object (name to text).</summary>
        Public ReadOnly Property Properties As OrderedDictionary
            Get
                Return mcolProperties
            End Get
        End Property

        ''' <summary>The relationship through which an expansion with relationships reached this node from its parent.</summary>
        Friend Property Relationship As IRel
    End Class

    Public Class StructuredObjectCollection
        Implements IEnumerable(Of StructuredObject)

        Private ReadOnly mobjOwner As StructuredObject
        Private ReadOnly mcolItems As New List(Of StructuredObject)

        Public Sub New()
            mobjOwner = New StructuredObject(Me)
        End Sub

        Friend Sub New(ByVal pobjOwner As StructuredObject)
            mobjOwner = pobjOwner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mcolItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal pintIndex As Integer) As StructuredObject
            Get
                Return mcolItems(pintIndex)
            End Get
        End Property

        ''' <summary>Adds the object (once) and returns its node.</summary>
        Public Function Add(ByVal pobjObject As IObject) As StructuredObject
            Dim lobjItem As StructuredObject = Find(pobjObject)
            If lobjItem Is Nothing Then
                lobjItem = New StructuredObject(pobjObject, mobjOwner)
                mcolItems.Add(lobjItem)
            End If
            Return lobjItem
        End Function

        ''' <summary>Adds a copy of the node (its object, extra values and subtree) under this collection's owner and returns it.</summary>
        Public Function Add(ByVal pobjNode As StructuredObject) As StructuredObject
            Dim lobjItem As New StructuredObject(pobjNode.IObject, mobjOwner)
            lobjItem.Relationship = pobjNode.Relationship
            For Each lobjEntry As DictionaryEntry In pobjNode.Properties
                lobjItem.Properties.Add(lobjEntry.Key, lobjEntry.Value)
            Next
            For Each lobjChild As StructuredObject In pobjNode.Children
                lobjItem.Children.Add(lobjChild)
            Next
            mcolItems.Add(lobjItem)
            Return lobjItem
        End Function

        Public Sub AddRange(ByVal pcolObjects As IObjectDictionary)
            If pcolObjects Is Nothing Then Return
            For Each lobjObject As IObject In pcolObjects
                Add(lobjObject)
            Next
        End Sub

        Public Function Contains(ByVal pobjObject As IObject) As Boolean
            Return Find(pobjObject) IsNot Nothing
        End Function

        Private Function Find(ByVal pobjObject As IObject) As StructuredObject
            For Each lobjItem As StructuredObject In mcolItems
                If lobjItem.IObject Is pobjObject OrElse (pobjObject IsNot Nothing AndAlso Not String.IsNullOrEmpty(pobjObject.UID) AndAlso lobjItem.IObject.UID = pobjObject.UID) Then Return lobjItem
            Next
            Return Nothing
        End Function

        Public Function GetEnumerator() As IEnumerator(Of StructuredObject) Implements IEnumerable(Of StructuredObject).GetEnumerator
            Return mcolItems.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>Values a serialization writer adds to an object as it writes it.</summary>
    Public Class DynamicCollection
        Inherits OrderedDictionary
    End Class

End Namespace
