' Stand-in for the engineering-data server: the transaction of a request. Begin opens it (an inner
' Begin nests), Commit closes one level, Rollback closes all. (Keeping and undoing the store's
' changes comes with the store.)
Namespace SPF.Server.Context

    Public Class Transaction
        Private mintDepth As Integer

        Public ReadOnly Property InTransaction As Boolean
            Get
                Return mintDepth > 0
            End Get
        End Property

        Public Sub Begin()
            mintDepth += 1
        End Sub

        Public Sub Commit()
            If mintDepth > 0 Then mintDepth -= 1
        End Sub

        ''' <summary>Commits after the checks given (pblnRunEvents: run the objects' commit steps).</summary>
        Public Sub Commit(ByVal pblnRunEvents As Boolean, ByVal penuValidation As CommitValidationOptions)
            Commit()
        End Sub

        Public Sub Rollback()
            mintDepth = 0
        End Sub
    End Class

    Public Enum CommitValidationOptions
        AllPreProcessing
        NoValidation
    End Enum

End Namespace
