' Declares an IObject-derived contract whose only member is the MMSOrgID string.
Imports SPF.Server.Schema.Collections
Namespace Schema.Interface.Generated
    Partial Public Interface IMMSOrg
        Inherits IObject
        Property MMSOrgID() As String

    End Interface 'IMMSOrg
End Namespace
