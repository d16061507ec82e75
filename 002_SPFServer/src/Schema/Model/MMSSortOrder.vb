' Sort directions as signed values: -1 descending, 0 none, 1 ascending.
Namespace Schema.Model

    Public Enum MMSSortOrder
        Descending = -1
        None = 0
        Ascending = 1
    End Enum


End Namespace
