' Stand-in for the engineering-data server: what the IObject core adds for relationships made from
' XML between objects not yet created (a copy of a workflow template).
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Schema.Interface.Default

    Partial Public Class IObjectDefault

        ''' <summary>Made and not yet created (nor dropped).</summary>
        Friend ReadOnly Property IsBeingCreated As Boolean
            Get
                Return menuState = ObjectState.Creating
            End Get
        End Property

        ''' <summary>Makes the new relationship known to its two ends until it is created, as NewRel does.</summary>
        Friend Sub JoinEnds(ByVal pobjEnd1 As IObject, ByVal pobjEnd2 As IObject)
            CoreOf(pobjEnd1).mcolPendingEnd1Rels.Add(Head)
            CoreOf(pobjEnd2).mcolPendingEnd2Rels.Add(Head)
        End Sub

    End Class

End Namespace
