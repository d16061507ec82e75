' Stand-in for the engineering-data server: schema helpers.
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Schema

    Public NotInheritable Class SchemaUtilities

        Private Sub New()
        End Sub

        ''' <summary>Begins an update of the object, claiming it into the current configuration first if need be.</summary>
        Public Shared Function BeginUpdateWithImplicitClaim(ByVal pobjObject As IObject) As IObject
            Throw New NotImplementedException("SchemaUtilities.BeginUpdateWithImplicitClaim: store (issue 5)")
        End Function

    End Class

End Namespace
