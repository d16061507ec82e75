' Stand-in for the engineering-data server: the transaction of a request. Begin opens it (an inner
' Begin nests), Commit closes one level and, at the outermost, keeps the store's changes; Rollback
' closes every level and undoes the store's changes made since the outermost Begin. A step put off
' until the commit (AfterCommit) runs then, or never when the transaction is rolled back.
Imports SPF.Server.DataAccess

Namespace SPF.Server.Context

    Public Class Transaction
        Private mintDepth As Integer
        Private ReadOnly mcolAfterCommit As New List(Of Action)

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
            If mintDepth = 0 Then
                Dim lcolSteps As New List(Of Action)(mcolAfterCommit)
                mcolAfterCommit.Clear()
                lcolSteps.ForEach(Sub(s) s())
            End If
        End Sub

        ''' <summary>Runs the step when the outermost transaction commits (at once outside a transaction); a rollback drops it.</summary>
        Friend Sub AfterCommit(ByVal pobjStep As Action)
            If mintDepth = 0 Then
                pobjStep()
            Else
                mcolAfterCommit.Add(pobjStep)
            End If
        End Sub

        ''' <summary>Commits after the checks given (pblnRunEvents: run the objects' commit steps; the stand-in ran them as each change was made).</summary>
        Public Sub Commit(ByVal pblnRunEvents As Boolean, ByVal penuValidation As CommitValidationOptions)
            Commit()
        End Sub

        Public Sub Rollback()
            mintDepth = 0
            mcolAfterCommit.Clear()
            If SPFStore.IsOpen Then SPFStore.Current.RollbackTransaction()
        End Sub
    End Class

    Public Enum CommitValidationOptions
        AllPreProcessing
        NoValidation
    End Enum

End Namespace
