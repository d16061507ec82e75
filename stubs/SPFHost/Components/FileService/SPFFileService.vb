' Stand-in for the engineering-data server: the file service. An upload puts the file in the file
' service folder of the session (<upload folder>\<session>, see SPFVaults), from where the file's
' MoveFileToVault takes it into the vault.
Imports System.IO
Imports SPF.Server.Context

Namespace SPF.Server.Components.FileService

    Public Class SPFFileService

        ''' <summary>The file service folder of the current session.</summary>
        Friend Shared ReadOnly Property SessionFolder As String
            Get
                Return Path.Combine(SPFVaults.UploadFolder, If(SPFRequestContext.Instance.SessionID, String.Empty))
            End Get
        End Property

        ''' <summary>Copies the file into the session's file service folder (for the host named).</summary>
        Public Sub UploadFileFromURL(ByVal pobjFile As FileInfo, ByVal pstrHostName As String)
            Directory.CreateDirectory(SessionFolder)
            pobjFile.CopyTo(Path.Combine(SessionFolder, pobjFile.Name), True)
        End Sub

    End Class

End Namespace
