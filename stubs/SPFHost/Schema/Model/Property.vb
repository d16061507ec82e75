' Stand-in for the engineering-data server: property values of an object. A property keeps its
' values newest first (a history read gives more than one); the first is the current value. A value
' set is held as the property's schema type gives (text "2024/03/05-14:30:00:000" set on a date
' property is held as a DateTimeType, "0" on a Double property as 0.0).
Namespace SPF.Server.Schema.Model

    ''' <summary>What the current request did to a property value.</summary>
    Public Enum PropertyValueUpdateStates
        ''' <summary>As read from the store, untouched.</summary>
        Unchanged = 0
        ''' <summary>The property was added to the object with this value.</summary>
        Inserted = 1
        ''' <summary>The property existed without a value and got one.</summary>
        [Set] = 2
        ''' <summary>The property's value was replaced.</summary>
        Updated = 3
    End Enum

    Public Class PropertyValue
        Public Property Value As Object
        Public Property UpdateState As PropertyValueUpdateStates

        Public Sub New(ByVal pobjValue As Object, ByVal penuState As PropertyValueUpdateStates)
            Value = pobjValue
            UpdateState = penuState
        End Sub
    End Class

    Public Interface IProperty
        ReadOnly Property PropertyDefinitionUID As String
        Property Value As Object
        ReadOnly Property CurrentValue As PropertyValue
        ReadOnly Property PropertyValues As List(Of PropertyValue)
        Sub SetValue(ByVal pobjValue As Object)
        Function ToDisplayValue() As String
    End Interface

    Public Class PropertyItem
        Implements IProperty

        Private ReadOnly mstrPropertyDefUID As String
        Private ReadOnly mcolValues As New List(Of PropertyValue)
        Private mblnNew As Boolean

        ''' <summary>A property; pblnNew marks one the request adds to the object.</summary>
        Public Sub New(ByVal pstrPropertyDefUID As String, ByVal pblnNew As Boolean)
            mstrPropertyDefUID = pstrPropertyDefUID
            mblnNew = pblnNew
        End Sub

        Public ReadOnly Property PropertyDefinitionUID As String Implements IProperty.PropertyDefinitionUID
            Get
                Return mstrPropertyDefUID
            End Get
        End Property

        Public ReadOnly Property PropertyValues As List(Of PropertyValue) Implements IProperty.PropertyValues
            Get
                Return mcolValues
            End Get
        End Property

        Public ReadOnly Property CurrentValue As PropertyValue Implements IProperty.CurrentValue
            Get
                If mcolValues.Count = 0 Then mcolValues.Add(New PropertyValue(Nothing, PropertyValueUpdateStates.Unchanged))
                Return mcolValues(0)
            End Get
        End Property

        Public Property Value As Object Implements IProperty.Value
            Get
                If mcolValues.Count = 0 Then Return Nothing
                Return mcolValues(0).Value
            End Get
            Set(value As Object)
                SetValue(value)
            End Set
        End Property

        ''' <summary>
        ''' Sets the current value. A stored value that is replaced stays behind it (as the second
        ''' value) until the change is written, so a layer can see what it was.
        ''' </summary>
        Public Sub SetValue(ByVal pobjValue As Object) Implements IProperty.SetValue
            Dim lobjValue As Object = SPF.Server.Schema.SchemaDefinitions.Coerce(mstrPropertyDefUID, pobjValue)
            Dim lobjCurrent As PropertyValue = CurrentValue
            If mblnNew Then
                lobjCurrent.UpdateState = PropertyValueUpdateStates.Inserted
            ElseIf lobjCurrent.UpdateState <> PropertyValueUpdateStates.Unchanged Then
                ' Changed again in the same update: it keeps its state.
            ElseIf lobjCurrent.Value Is Nothing OrElse String.IsNullOrEmpty(lobjCurrent.Value.ToString()) Then
                lobjCurrent.UpdateState = PropertyValueUpdateStates.Set
            Else
                mcolValues.Insert(0, New PropertyValue(lobjValue, PropertyValueUpdateStates.Updated))
                Return
            End If
            lobjCurrent.Value = lobjValue
        End Sub

        ''' <summary>Sets the value as read from the store (unchanged).</summary>
        Friend Sub SetLoaded(ByVal pobjValue As Object)
            mblnNew = False
            Dim lobjCurrent As PropertyValue = CurrentValue
            lobjCurrent.Value = pobjValue
            lobjCurrent.UpdateState = PropertyValueUpdateStates.Unchanged
        End Sub

        ''' <summary>Adds an older value (a history read).</summary>
        Friend Sub AddHistoryValue(ByVal pobjValue As Object)
            mblnNew = False
            mcolValues.Add(New PropertyValue(pobjValue, PropertyValueUpdateStates.Unchanged))
        End Sub

        ''' <summary>Marks the values as stored: the next change is an update.</summary>
        Friend Sub AcceptChanges()
            mblnNew = False
            If mcolValues.Count > 1 Then mcolValues.RemoveRange(1, mcolValues.Count - 1)
            If mcolValues.Count > 0 Then mcolValues(0).UpdateState = PropertyValueUpdateStates.Unchanged
        End Sub

        Public Function ToDisplayValue() As String Implements IProperty.ToDisplayValue
            Dim lobjValue As Object = Value
            If lobjValue Is Nothing Then Return String.Empty
            Return lobjValue.ToString()
        End Function

        Public Overrides Function ToString() As String
            Return ToDisplayValue()
        End Function
    End Class

    ''' <summary>The properties of an object, by property def UID.</summary>
    Public Class PropertyDictionary
        Implements IEnumerable(Of IProperty)

        Private ReadOnly mcolProperties As New Dictionary(Of String, IProperty)(StringComparer.Ordinal)
        Private ReadOnly mcolOrder As New List(Of IProperty)

        ''' <summary>The property named, added (empty) when the object has none.</summary>
        Default Public ReadOnly Property Item(ByVal pstrPropertyDefUID As String) As IProperty
            Get
                Return Item(pstrPropertyDefUID, True)
            End Get
        End Property

        ''' <summary>The property named; when the object has none, added if pblnInstantiate, else Nothing.</summary>
        Default Public ReadOnly Property Item(ByVal pstrPropertyDefUID As String, ByVal pblnInstantiate As Boolean) As IProperty
            Get
                Dim lobjProperty As IProperty = Nothing
                If Not mcolProperties.TryGetValue(pstrPropertyDefUID, lobjProperty) AndAlso pblnInstantiate Then
                    lobjProperty = New PropertyItem(pstrPropertyDefUID, True)
                    Add(lobjProperty)
                End If
                Return lobjProperty
            End Get
        End Property

        Public Sub Add(ByVal pobjProperty As IProperty)
            mcolProperties(pobjProperty.PropertyDefinitionUID) = pobjProperty
            mcolOrder.RemoveAll(Function(p) p.PropertyDefinitionUID = pobjProperty.PropertyDefinitionUID)
            mcolOrder.Add(pobjProperty)
        End Sub

        Public Function Contains(ByVal pstrPropertyDefUID As String) As Boolean
            Return mcolProperties.ContainsKey(pstrPropertyDefUID)
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return mcolOrder.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of IProperty) Implements IEnumerable(Of IProperty).GetEnumerator
            Return mcolOrder.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace
