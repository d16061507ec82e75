' Stand-in for the engineering-data server: the schema compare, which finds the differences between
' a schema file and the store and turns them into load instructions.
Imports System.Xml

Namespace SPF.Common.DifferenceClasses

    Public Class SchemaCompareUtilities
        ''' <summary>Compares the file with the store; returns the file of differences it writes.</summary>
        Public Function RunFileContextCompare(ByVal pstrFile As String, ByVal pblnIncludeDeletes As Boolean, ByVal pblnIncludeUpdates As Boolean) As String
            Throw New NotImplementedException("SchemaCompareUtilities: component schema update (no issue yet)")
        End Function
    End Class

    Public Class PropertyDifference
        Public Property Value As String
        Public Property NewValue As String
    End Class

    Public Class InterfaceDifference
        Public ReadOnly Property Properties As New Hashtable()
    End Class

    Public Class ObjectDifference
        Public Property ClassDefinitionUID As String
        Public ReadOnly Property Interfaces As New Hashtable()
    End Class

    Public Class ObjectDifferenceCollection
        Inherits List(Of ObjectDifference)

        Public Sub New()
        End Sub

        ''' <summary>Reads the differences from a file the compare wrote.</summary>
        Public Sub New(ByVal pstrFile As String)
            Throw New NotImplementedException("ObjectDifferenceCollection: component schema update (no issue yet)")
        End Sub

        ''' <summary>The container's own attributes.</summary>
        Public Property ContainerProperties As IDictionary

        ''' <summary>The load instructions that make the store match.</summary>
        Public Function GetInstructions() As XmlDocument
            Throw New NotImplementedException("ObjectDifferenceCollection: component schema update (no issue yet)")
        End Function
    End Class

End Namespace
