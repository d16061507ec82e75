' Stand-in for the engineering-data server: the API that returns the object of a UID in a domain.
Imports SPF.Server.Schema.Collections

Namespace SPF.Server.Components.Core.APIs

    Public Class GetObjByUIDAndDomain
        Inherits ServerAPI

        Protected Overrides Sub OnDeSerialize()
            Throw New NotImplementedException("GetObjByUIDAndDomain: requests (issue 6)")
        End Sub

        Protected Overrides Sub OnHandlerBody()
            Throw New NotImplementedException("GetObjByUIDAndDomain: queries (issue 6)")
        End Sub

        Protected Overrides Sub OnSerialize()
            Throw New NotImplementedException("GetObjByUIDAndDomain: requests (issue 6)")
        End Sub
    End Class

End Namespace
