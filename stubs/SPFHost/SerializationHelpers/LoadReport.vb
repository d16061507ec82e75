' Stand-in for the engineering-data server: what a load of objects from XML reports.
Imports SPF.Server.Schema.Collections

Namespace SPF.Server.SerializationHelpers

    Public Enum DocumentLoadFormat
        Items
    End Enum

    Public Class LoadReport
        Public ReadOnly Property FailedItems As New List(Of String)
        Public ReadOnly Property CreatedObjects As New LoadedObjects()
        Public ReadOnly Property UpdatedObjects As New LoadedObjects()
    End Class

    Public Class LoadedObjects
        Inherits ObjectDictionary

        ''' <summary>Adds those objects not yet here.</summary>
        Public Sub AddRangeUniquely(ByVal pcolObjects As IObjectDictionary)
            AddRange(pcolObjects)
        End Sub
    End Class

End Namespace
