' Stand-in for the engineering-data server: SQL text with its bound values. The provider appends a
' named placeholder for each value and keeps the value with the text.
Imports System.Text

Namespace SPF.Common.DataAccessLayer.DataRetrieval

    Public Class SPFSQL
        Private ReadOnly mobjText As New StringBuilder()
        Private ReadOnly mcolParameters As New List(Of KeyValuePair(Of String, Object))

        Public Sub Append(ByVal pstrText As String)
            mobjText.Append(pstrText)
        End Sub

        Public Sub AppendLine(ByVal pstrText As String)
            mobjText.AppendLine(pstrText)
        End Sub

        ''' <summary>The bound values, in order, by placeholder name.</summary>
        Friend ReadOnly Property Parameters As IList(Of KeyValuePair(Of String, Object))
            Get
                Return mcolParameters
            End Get
        End Property

        ''' <summary>Appends a placeholder for the value and binds the value to it.</summary>
        Friend Sub AppendParameter(ByVal pstrName As String, ByVal pobjValue As Object)
            Dim lstrName As String = "@" & pstrName
            Dim lintSuffix As Integer = 1
            While DirectCast(mcolParameters, List(Of KeyValuePair(Of String, Object))).Exists(Function(p) p.Key = lstrName)
                lintSuffix += 1
                lstrName = "@" & pstrName & lintSuffix
            End While
            mcolParameters.Add(New KeyValuePair(Of String, Object)(lstrName, pobjValue))
            mobjText.Append(lstrName)
        End Sub

        Public Overrides Function ToString() As String
            Return mobjText.ToString()
        End Function
    End Class

End Namespace
