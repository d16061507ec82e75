' Stand-in for the engineering-data server: what 003 reads of the request context besides
' SPFRequestContext.vb.
Imports SPF.Server.Schema.Collections

Namespace SPF.Server.Context

    Partial Public Class SPFRequestContext

        ''' <summary>The roles the request asked to work in (the start sets them from the request).</summary>
        Public Property RequestedRoles As IObjectDictionary = New ObjectDictionary()

    End Class

End Namespace
