' Stand-in for the engineering-data server: the transaction of a request. Begin opens it (an inner
' Begin nests), Commit closes one level and, at the outermost, keeps the store's changes; Rollback
' closes every level and undoes the store's changes made since the outermost Begin.
Imports SPF.Server.DataAccess

Namespace SPF.Server.Context

    Public Class Transaction
        Private mintDepth As Integer

        Public ReadOnly Property InTransaction As Boolean
            Get
                Return mintDepth > 0
            End Get
        End Property

        Public Sub Begin()
            If mintDepth = 0 AndAlso SPFStore.IsOpen Then SPFStore.Current.BeginTransaction()
            mintDepth += 1
        End Sub

        Public Sub Commit()
            If mintDepth = 0 Then Return
            If mintDepth = 1 Then TransactionCreatedValues.WriteValuesSetAfterCreate()
            mintDepth -= 1
            If mintDepth = 0 AndAlso SPFStore.IsOpen Then SPFStore.Current.CommitTransaction()
        End Sub

        ''' <summary>Commits after the checks given (pblnRunEvents: run the objects' commit steps; the stand-in ran them as each change was made).</summary>
        Public Sub Commit(ByVal pblnRunEvents As Boolean, ByVal penuValidation As CommitValidationOptions)
            Commit()
        End Sub

        Public Sub Rollback()
            mintDepth = 0
            If SPFStore.IsOpen Then SPFStore.Current.RollbackTransaction()
        End Sub
    End Class

    Public Enum CommitValidationOptions
        AllPreProcessing
        NoValidation
    End Enum

End Namespace
