' Stand-in for the engineering-data server: the members 003 calls on the server's own layers for
' files and file compositions (the rest of each layer is in HostDefaults.vb).
Imports System.IO
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Utilities

Namespace SPF.Server.Schema.Interface.Default

    Partial Public Class ISPFFileDefault

        ''' <summary>
        ''' Copies the file from its vault to the target file; a file the vault holds compressed is
        ''' written decompressed unless pblnKeepCompressed. A file not yet moved to a vault is still the
        ''' file service's upload of the session (as MoveFileToVault takes it).
        ''' </summary>
        Public Sub Download(ByVal pstrTargetFile As String, ByVal pblnKeepCompressed As Boolean) Implements ISPFFile.Download
            Dim lobjVault As ISPFVault = GetVault()
            Dim lstrVaultFile As String = If(lobjVault Is Nothing, Path.Combine(SPF.Server.Components.FileService.SPFFileService.SessionFolder, SPFLocalFileName), Path.Combine(lobjVault.SPFLocalPath, SPFRemoteFileName))
            If Not pblnKeepCompressed AndAlso FileUtilities.IsFileCompressed(lstrVaultFile) Then
                FileUtilities.DeCompressFile(lstrVaultFile, pstrTargetFile)
            Else
                File.Copy(lstrVaultFile, pstrTargetFile, True)
            End If
        End Sub

    End Class

    Partial Public Class ISPFFileCompositionDefault
        Implements ISPFFileComposition

        ''' <summary>The files of the object: the End 1 objects of its SPFFileComposition relationships.</summary>
        Public Function GetAllFiles() As IObjectDictionary Implements ISPFFileComposition.GetAllFiles
            Return GetEnd2Relationships().GetRels("SPFFileComposition").GetEnd1s()
        End Function

        ''' <summary>The vault that holds the object's files (that of its first file).</summary>
        Public Function GetVault() As ISPFVault Implements ISPFFileComposition.GetVault
            Return VaultOfFirstFile(GetAllFiles())
        End Function

        ''' <summary>The vault of the first of the files that is a file (ISPFFile); Nothing when none is.</summary>
        Friend Shared Function VaultOfFirstFile(ByVal pcolFiles As IObjectDictionary) As ISPFVault
            For Each lobjFile As IObject In pcolFiles
                Dim lobjISPFFile As ISPFFile = TryCast(lobjFile.ToInterface("ISPFFile"), ISPFFile)
                If lobjISPFFile IsNot Nothing Then Return lobjISPFFile.GetVault()
            Next
            Return Nothing
        End Function

    End Class

End Namespace
