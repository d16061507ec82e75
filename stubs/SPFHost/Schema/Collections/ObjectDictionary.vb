' Stand-in for the engineering-data server: the object collections. An object dictionary keeps
' objects in the order they were added, once each (keyed by UID).
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Schema.Collections

    ''' <summary>Walks an object dictionary; Value is the current object, Key its UID.</summary>
    Public Interface IObjectEnumerator
        Inherits IDictionaryEnumerator
        Shadows ReadOnly Property Value As IObject
        Shadows ReadOnly Property Current As IObject
    End Interface

    Public Interface IObjectDictionary
        Inherits IEnumerable(Of IObject)
        ReadOnly Property Count As Integer
        Default ReadOnly Property Item(ByVal pstrKey As String) As IObject
        Default ReadOnly Property Item(ByVal pintIndex As Integer) As IObject
        Property Sorted As Boolean
        Sub Add(ByVal pobjObject As IObject)
        Sub AddRange(ByVal pcolObjects As IObjectDictionary)
        Sub Remove(ByVal pobjObject As IObject)
        Function Contains(ByVal pobjObject As IObject) As Boolean
        Function Contains(ByVal pstrKey As String) As Boolean
        Shadows Function GetEnumerator() As IObjectEnumerator
        Sub Sort()
        Sub Sort(ByVal pstrInterfaceDefUID As String, ByVal pstrPropertyDefUID As String)
        Sub Sort(ByVal pobjComparer As IComparer)
        Function GetEnd1Relationships() As IRelDictionary
        Function GetEnd2Relationships() As IRelDictionary
    End Interface

    Public Class ObjectDictionary
        Implements IObjectDictionary

        Private ReadOnly mcolKeys As New List(Of String)
        Private ReadOnly mcolObjects As New Dictionary(Of String, IObject)(StringComparer.Ordinal)

        Public Sub New()
        End Sub

        Public Sub New(ByVal pcolObjects As IEnumerable)
            For Each lobjObject As IObject In pcolObjects
                Add(lobjObject)
            Next
        End Sub

        Protected Overridable Function KeyOf(ByVal pobjObject As IObject) As String
            Dim lstrUID As String = pobjObject.UID
            If String.IsNullOrEmpty(lstrUID) Then lstrUID = "#" & Runtime.CompilerServices.RuntimeHelpers.GetHashCode(pobjObject)
            Return lstrUID
        End Function

        Public ReadOnly Property Count As Integer Implements IObjectDictionary.Count
            Get
                Return mcolKeys.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal pstrKey As String) As IObject Implements IObjectDictionary.Item
            Get
                Dim lobjObject As IObject = Nothing
                mcolObjects.TryGetValue(pstrKey, lobjObject)
                Return lobjObject
            End Get
        End Property

        ''' <summary>The object at the position given (in the dictionary's order).</summary>
        Default Public ReadOnly Property Item(ByVal pintIndex As Integer) As IObject Implements IObjectDictionary.Item
            Get
                Return mcolObjects(mcolKeys(pintIndex))
            End Get
        End Property

        ''' <summary>Whether the order is that of the last Sort.</summary>
        Public Property Sorted As Boolean Implements IObjectDictionary.Sorted

        ''' <summary>Orders the objects by key (UID).</summary>
        Public Sub Sort() Implements IObjectDictionary.Sort
            mcolKeys.Sort(StringComparer.Ordinal)
            Sorted = True
        End Sub

        ''' <summary>Orders the objects by a property value: dates by date, other values by their natural order; objects without the value go last.</summary>
        Public Sub Sort(ByVal pstrInterfaceDefUID As String, ByVal pstrPropertyDefUID As String) Implements IObjectDictionary.Sort
            Sort(New PropertyComparer(pstrInterfaceDefUID, pstrPropertyDefUID))
        End Sub

        ''' <summary>Orders the objects with the comparer given (it compares two IObjects).</summary>
        Public Sub Sort(ByVal pobjComparer As IComparer) Implements IObjectDictionary.Sort
            Dim lcolKeys As List(Of String) = mcolKeys.OrderBy(Function(k) mcolObjects(k), New ObjectComparer(pobjComparer)).ToList()
            mcolKeys.Clear()
            mcolKeys.AddRange(lcolKeys)
            Sorted = True
        End Sub

        ''' <summary>The relationships of which an object of this dictionary is End 1.</summary>
        Public Function GetEnd1Relationships() As IRelDictionary Implements IObjectDictionary.GetEnd1Relationships
            Dim lcolRels As New RelDictionary()
            For Each lobjObject As IObject In Me
                lcolRels.AddRange(lobjObject.GetEnd1Relationships())
            Next
            Return lcolRels
        End Function

        ''' <summary>The relationships of which an object of this dictionary is End 2.</summary>
        Public Function GetEnd2Relationships() As IRelDictionary Implements IObjectDictionary.GetEnd2Relationships
            Dim lcolRels As New RelDictionary()
            For Each lobjObject As IObject In Me
                lcolRels.AddRange(lobjObject.GetEnd2Relationships())
            Next
            Return lcolRels
        End Function

        Private Class ObjectComparer
            Implements IComparer(Of IObject)
            Private ReadOnly mobjComparer As IComparer
            Public Sub New(ByVal pobjComparer As IComparer)
                mobjComparer = pobjComparer
            End Sub
            Public Function Compare(x As IObject, y As IObject) As Integer Implements IComparer(Of IObject).Compare
                Return mobjComparer.Compare(x, y)
            End Function
        End Class

        Private Class PropertyComparer
            Implements IComparer
            Private ReadOnly mstrInterfaceDefUID As String
            Private ReadOnly mstrPropertyDefUID As String
            Public Sub New(ByVal pstrInterfaceDefUID As String, ByVal pstrPropertyDefUID As String)
                mstrInterfaceDefUID = pstrInterfaceDefUID
                mstrPropertyDefUID = pstrPropertyDefUID
            End Sub
            Private Function ValueOf(ByVal pobjObject As IObject) As Object
                Dim lobjInterface As Model.IInterface = pobjObject.Interfaces.Item(mstrInterfaceDefUID)
                If lobjInterface Is Nothing Then Return Nothing
                Dim lobjProperty As Model.IProperty = lobjInterface.Properties.Item(mstrPropertyDefUID, False)
                If lobjProperty Is Nothing Then Return Nothing
                Dim lobjValue As Object = lobjProperty.Value
                If TypeOf lobjValue Is Model.PropertyTypes.DateTimeType Then Return DirectCast(lobjValue, Model.PropertyTypes.DateTimeType).Date
                Return lobjValue
            End Function
            Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
                Dim lobjX As Object = ValueOf(DirectCast(x, IObject))
                Dim lobjY As Object = ValueOf(DirectCast(y, IObject))
                If lobjX Is Nothing Then Return If(lobjY Is Nothing, 0, 1)
                If lobjY Is Nothing Then Return -1
                Return Comparer.Default.Compare(lobjX, lobjY)
            End Function
        End Class

        Public Sub Add(ByVal pobjObject As IObject) Implements IObjectDictionary.Add
            If pobjObject Is Nothing Then Return
            Dim lstrKey As String = KeyOf(pobjObject)
            If mcolObjects.ContainsKey(lstrKey) Then Return
            mcolKeys.Add(lstrKey)
            mcolObjects.Add(lstrKey, pobjObject)
        End Sub

        Public Sub AddRange(ByVal pcolObjects As IObjectDictionary) Implements IObjectDictionary.AddRange
            If pcolObjects Is Nothing Then Return
            For Each lobjObject As IObject In pcolObjects
                Add(lobjObject)
            Next
        End Sub

        Public Sub Remove(ByVal pobjObject As IObject) Implements IObjectDictionary.Remove
            If pobjObject Is Nothing Then Return
            Dim lstrKey As String = KeyOf(pobjObject)
            If mcolObjects.Remove(lstrKey) Then mcolKeys.Remove(lstrKey)
        End Sub

        Public Function Contains(ByVal pobjObject As IObject) As Boolean Implements IObjectDictionary.Contains
            Return pobjObject IsNot Nothing AndAlso mcolObjects.ContainsKey(KeyOf(pobjObject))
        End Function

        Public Function Contains(ByVal pstrKey As String) As Boolean Implements IObjectDictionary.Contains
            Return pstrKey IsNot Nothing AndAlso mcolObjects.ContainsKey(pstrKey)
        End Function

        Public Function GetEnumerator() As IObjectEnumerator Implements IObjectDictionary.GetEnumerator
            Return New ObjectEnumerator(mcolKeys.Select(Function(k) New KeyValuePair(Of String, IObject)(k, mcolObjects(k))).ToList())
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        ''' <summary>The objects in their order, as the callers enumerate them (a List(Of IObject)'s AddRange).</summary>
        Private Function GetEnumerator2() As IEnumerator(Of IObject) Implements IEnumerable(Of IObject).GetEnumerator
            Return mcolKeys.Select(Function(k) mcolObjects(k)).ToList().GetEnumerator()
        End Function

        Private Class ObjectEnumerator
            Implements IObjectEnumerator

            Private ReadOnly mcolItems As List(Of KeyValuePair(Of String, IObject))
            Private mintIndex As Integer = -1

            Public Sub New(ByVal pcolItems As List(Of KeyValuePair(Of String, IObject)))
                mcolItems = pcolItems
            End Sub

            Public ReadOnly Property Value As IObject Implements IObjectEnumerator.Value
                Get
                    Return mcolItems(mintIndex).Value
                End Get
            End Property

            Public ReadOnly Property Current As IObject Implements IObjectEnumerator.Current
                Get
                    Return mcolItems(mintIndex).Value
                End Get
            End Property

            Private ReadOnly Property Key As Object Implements IDictionaryEnumerator.Key
                Get
                    Return mcolItems(mintIndex).Key
                End Get
            End Property

            Private ReadOnly Property Value1 As Object Implements IDictionaryEnumerator.Value
                Get
                    Return Value
                End Get
            End Property

            Private ReadOnly Property Entry As DictionaryEntry Implements IDictionaryEnumerator.Entry
                Get
                    Return New DictionaryEntry(Key, Value)
                End Get
            End Property

            Private ReadOnly Property Current1 As Object Implements IEnumerator.Current
                Get
                    Return Current
                End Get
            End Property

            Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
                mintIndex += 1
                Return mintIndex < mcolItems.Count
            End Function

            Public Sub Reset() Implements IEnumerator.Reset
                mintIndex = -1
            End Sub
        End Class

    End Class

End Namespace
