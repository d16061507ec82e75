' Stand-in for the engineering-data server: the server's error, with a message number; "$1", "$2",
' ... in the message stand for the values given with it.
Namespace SPF.Server

    Public Class SPFException
        Inherits Exception

        Private ReadOnly mlngNumber As Long

        Public Sub New(ByVal plngNumber As Long, ByVal pstrMessage As String, ByVal ParamArray parrArguments As String())
            MyBase.New(Fill(pstrMessage, parrArguments))
            mlngNumber = plngNumber
        End Sub

        Public Sub New(ByVal plngNumber As Long, ByVal pstrMessage As String, ByVal pobjInner As Exception)
            MyBase.New(pstrMessage, pobjInner)
            mlngNumber = plngNumber
        End Sub

        Public Sub New(ByVal plngNumber As Long, ByVal pstrMessage As String, ByVal pstrArgument As String, ByVal pobjInner As Exception)
            MyBase.New(Fill(pstrMessage, New String() {pstrArgument}), pobjInner)
            mlngNumber = plngNumber
        End Sub

        Friend ReadOnly Property Number As Long
            Get
                Return mlngNumber
            End Get
        End Property

        Private Shared Function Fill(ByVal pstrMessage As String, ByVal parrArguments As String()) As String
            If pstrMessage Is Nothing OrElse parrArguments Is Nothing Then Return pstrMessage
            For lintIndex As Integer = parrArguments.Length To 1 Step -1
                pstrMessage = pstrMessage.Replace("$" & lintIndex, parrArguments(lintIndex - 1))
            Next
            Return pstrMessage
        End Function
    End Class

End Namespace
