' Stand-in for the engineering-data server: the process cache, which finds schema items and objects
' by name or UID for the whole process (reading them from the store the first time).
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Context

    Public Class ProcessCache

        Private Const NotYet As String = "ProcessCache: store (issue 5)"

        ''' <summary>The item of the UID (a schema item, or an object).</summary>
        Default Public ReadOnly Property Item(ByVal pstrUID As String) As IObject
            Get
                Throw New NotImplementedException(NotYet)
            End Get
        End Property

        ''' <summary>The item of the UID in the domain given.</summary>
        Default Public ReadOnly Property Item(ByVal pstrUID As String, ByVal pstrDomainUID As String) As IObject
            Get
                Throw New NotImplementedException(NotYet)
            End Get
        End Property

        ''' <summary>The item of the key, looked up the way given.</summary>
        Default Public ReadOnly Property Item(ByVal penuType As QueryTypes, ByVal pstrKey As String) As IObject
            Get
                Throw New NotImplementedException(NotYet)
            End Get
        End Property

    End Class

End Namespace
