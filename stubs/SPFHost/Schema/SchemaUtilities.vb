' Stand-in for the engineering-data server: schema helpers.
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Schema

    Public NotInheritable Class SchemaUtilities

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Begins an update of the object, claiming it into the current configuration first if need
        ''' be. The store keeps one object per OBID whatever the configuration, so there is nothing to
        ''' claim: the object itself is returned, its update begun.
        ''' </summary>
        Public Shared Function BeginUpdateWithImplicitClaim(ByVal pobjObject As IObject) As IObject
            pobjObject.BeginUpdate()
            Return pobjObject
        End Function

    End Class

End Namespace
