' Stand-in for the engineering-data server: how the process cache looks an item up, and what a
' configuration gives back.
Namespace SPF.Server.Schema.Collections

    Public Enum QueryTypes
        Standard
        UniqueID
        ClassDefinition
        ClassDefinitionByName
        SchemaObj
        SchemaObjByUID
        Objects_Definitions
        OBJDEFNAME
        APQName
    End Enum

    Public Enum ReturnTypes
        [Object]
        UID
    End Enum

End Namespace
