' Orders MMS activity records by the date text each one returns from GetDateTime, for sorts that
' take an IComparer(Of IMMSActivityBase). The direction is fixed when the comparer is built. It is
' applied only after the raw comparison, by returning the result unchanged or negated. Any failure
' inside the comparison, a Nothing argument included, leaves as an SPFException with code 1467.
Imports SPF.Server.Schema.Interface.Generated
Imports System.Collections.Generic
Imports SPF.Server.Schema.Interface
Imports System.Collections
Imports SPF.Server.Schema.Model
Namespace Utilities
    Public Class MMSActivityComparer
        Implements IComparer(Of IMMSActivityBase)

#Region "Class Common Declarations"

        ''' <summary>
        ''' Direction chosen at construction; it is Ascending unless the caller passes another
        ''' value.
        ''' </summary>
        Private meSortOrder As MMSSortOrder
#Region "Class Properties"
#End Region

#Region "Class Constructor"
        Public Sub New()
            Me.meSortOrder = MMSSortOrder.Ascending
        End Sub
        Public Sub New(ByVal peSortOrder As MMSSortOrder)
            Me.meSortOrder = peSortOrder
        End Sub

#End Region

#End Region

#Region "IComparer Implementation"
        Public Function Compare(ByVal x As IMMSActivityBase, ByVal y As IMMSActivityBase) As Integer Implements System.Collections.Generic.IComparer(Of IMMSActivityBase).Compare

            Dim lintResult As Integer = 0
            Try
                Dim lobjObject1 As IMMSActivityBase = Nothing
                Dim lobjObject2 As IMMSActivityBase = Nothing


                ' TypeOf is False for Nothing, so a Nothing argument leaves both locals unset and
                ' raises exception 1339, which the Catch below wraps in 1467.
                If TypeOf (x) Is IMMSActivityBase And TypeOf (y) Is IMMSActivityBase Then
                    lobjObject1 = x
                    lobjObject2 = y
                End If

                If lobjObject1 Is Nothing Or lobjObject2 Is Nothing Then
                    Throw New SPF.Server.SPFException(1339L, "ClassComparer Exception")
                End If

                Dim lstrDate1 As String
                Dim lstrDate2 As String

                lstrDate1 = lobjObject1.GetDateTime()
                lstrDate2 = lobjObject2.GetDateTime()

                ' A null or empty date counts as greater than the other value. In ascending order
                ' undated entries go last, and in descending order first. Two empty dates
                ' compare as equal.
                If String.IsNullOrEmpty(lstrDate1) AndAlso String.IsNullOrEmpty(lstrDate2) Then
                    lintResult = 0
                ElseIf String.IsNullOrEmpty(lstrDate1) Then
                    lintResult = 1
                ElseIf String.IsNullOrEmpty(lstrDate2) Then
                    lintResult = -1
                Else

                    ' The two texts are compared as strings under the current culture, not parsed
                    ' as dates, so the order is chronological only when the text sorts that way,
                    ' e.g. "2021-03-09" before "2021-03-10".
                    lintResult = System.Collections.Comparer.Default.Compare(lstrDate1, lstrDate2)

                End If

            Catch ex As Exception
                Throw New SPF.Server.SPFException(1467L, "Could not compare the objects", ex)
            End Try

            If meSortOrder = MMSSortOrder.Ascending Then
                Return lintResult
            ElseIf meSortOrder = MMSSortOrder.Descending Then
                Return -lintResult
            Else
                ' Any sort order other than Ascending or Descending makes every pair compare
                ' equal.
                Return 0
            End If

        End Function

#End Region


    End Class

End Namespace
