' Stand-in for the engineering-data server: the process cache, which finds schema items and objects
' by UID (or name) for the whole process. Schema items are objects of the store's SCHEMA domain;
' an item the schema lacks is looked for among the live objects. The store keeps each object it has
' read, so the cache asks the store each time.
Imports SPF.Server.DataAccess
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Context

    Public Class ProcessCache

        ''' <summary>The item of the UID (a schema item, or an object); Nothing when there is none.</summary>
        Default Public ReadOnly Property Item(ByVal pstrUID As String) As IObject
            Get
                Dim lobjItem As IObject = SPFStore.Current.GetSchemaItem(pstrUID)
                If lobjItem Is Nothing Then lobjItem = SPFStore.Current.GetByUID(pstrUID).FirstOrDefault()
                Return lobjItem
            End Get
        End Property

        ''' <summary>The item of the UID in the domain given.</summary>
        Default Public ReadOnly Property Item(ByVal pstrUID As String, ByVal pstrDomainUID As String) As IObject
            Get
                Return SPFStore.Current.GetByUID(pstrUID, pstrDomainUID).FirstOrDefault()
            End Get
        End Property

        ''' <summary>The item of the key, looked up the way given (schema items are named by their UIDs, so every way looks the key up as a UID).</summary>
        Default Public ReadOnly Property Item(ByVal penuType As QueryTypes, ByVal pstrKey As String) As IObject
            Get
                Return Item(pstrKey)
            End Get
        End Property

    End Class

End Namespace
