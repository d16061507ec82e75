' Stand-in for the server's administration console (a Windows Forms host that can't be had here): the
' properties a node hands to the property grid dialog.

Imports System.ComponentModel

''' <summary>
''' One editable setting: a list view row's key, value and tag, shown under a category.
''' </summary>
Public Class SvrMgrProperty
    Public Property Name As String
    Public Property Value As String
    Public Property TagString As String
    Public Property Catergory As String

    Public Sub New(ByVal pstrName As String, ByVal pstrValue As String, ByVal pstrTagString As String)
        Name = pstrName
        Value = pstrValue
        TagString = pstrTagString
    End Sub
End Class

''' <summary>
''' Properties by name, in list order (each entry's Value is a SvrMgrProperty). The property grid
''' shows each as a row of its category.
''' </summary>
Public Class SvrMgrPropertiesCollection
    Inherits System.Collections.Specialized.OrderedDictionary
    Implements ICustomTypeDescriptor

    Public Overloads Sub Add(ByVal pobjProperty As SvrMgrProperty)
        MyBase.Add(pobjProperty.Name, pobjProperty)
    End Sub

#Region " ICustomTypeDescriptor "

    Public Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Dim lcolDescriptors As New PropertyDescriptorCollection(Nothing)
        For Each objEntry As DictionaryEntry In Me
            lcolDescriptors.Add(New SvrMgrPropertyDescriptor(DirectCast(objEntry.Value, SvrMgrProperty)))
        Next
        Return lcolDescriptors
    End Function

    Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Return GetProperties(Nothing)
    End Function

    Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function

    Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function

    Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function

    Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(Me, True)
    End Function

    Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
        Return Nothing
    End Function

    Public Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Public Function GetEvents(ByVal attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function

#End Region

End Class

''' <summary>
''' A SvrMgrProperty as a property grid row: its name, category and string value.
''' </summary>
Friend Class SvrMgrPropertyDescriptor
    Inherits PropertyDescriptor

    Private mobjProperty As SvrMgrProperty

    Public Sub New(ByVal pobjProperty As SvrMgrProperty)
        MyBase.New(pobjProperty.Name, Nothing)
        mobjProperty = pobjProperty
    End Sub

    Public Overrides ReadOnly Property Category As String
        Get
            Return mobjProperty.Catergory
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType As Type
        Get
            Return GetType(SvrMgrPropertiesCollection)
        End Get
    End Property

    Public Overrides ReadOnly Property IsReadOnly As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType As Type
        Get
            Return GetType(String)
        End Get
    End Property

    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return False
    End Function

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return mobjProperty.Value
    End Function

    Public Overrides Sub ResetValue(ByVal component As Object)
    End Sub

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        mobjProperty.Value = CStr(value)
    End Sub

    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return False
    End Function
End Class
