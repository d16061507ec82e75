' Stand-in for the engineering-data server: a commit refused by the checks run before it.
Namespace SPF.Server

    Public Class SPFCommitValidationException
        Inherits Exception

        Public Sub New(ByVal pstrMessage As String)
            MyBase.New(pstrMessage)
        End Sub
    End Class

End Namespace
