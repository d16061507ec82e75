' Stand-in for the engineering-data server: a relationship, itself an object, joining End 1 to End 2
' under a rel def.
Namespace SPF.Server.Schema.Interface.Generated

    Public Interface IRel
        Inherits IObject
        Property DefUID As String
        Property OBID1 As String
        Property OBID2 As String
        Property UID1 As String
        Property UID2 As String
        Property DomainUID1 As String
        Property DomainUID2 As String
        Function GetEnd1() As IObject
        Function GetEnd2() As IObject
    End Interface

End Namespace
