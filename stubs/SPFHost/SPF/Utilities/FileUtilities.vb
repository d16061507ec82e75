' Stand-in for the engineering-data server: its file helpers. A compressed file is a zip archive
' holding the one file.
Imports System.IO
Imports System.IO.Compression

Namespace SPF.Utilities

    Public NotInheritable Class FileUtilities

        Private Sub New()
        End Sub

        ''' <summary>Whether the file is a compressed (zip) file.</summary>
        Public Shared Function IsFileCompressed(ByVal pstrFile As String) As Boolean
            Dim larrHead(3) As Byte
            Using lobjStream As FileStream = File.OpenRead(pstrFile)
                If lobjStream.Read(larrHead, 0, 4) < 4 Then Return False
            End Using
            Return larrHead(0) = &H50 AndAlso larrHead(1) = &H4B AndAlso larrHead(2) = 3 AndAlso larrHead(3) = 4
        End Function

        ''' <summary>Writes the file compressed to the target.</summary>
        Public Shared Sub CompressFile(ByVal pstrSource As String, ByVal pstrTarget As String)
            If File.Exists(pstrTarget) Then File.Delete(pstrTarget)
            Using lobjArchive As ZipArchive = ZipFile.Open(pstrTarget, ZipArchiveMode.Create)
                lobjArchive.CreateEntryFromFile(pstrSource, Path.GetFileName(pstrSource))
            End Using
        End Sub

        ''' <summary>As CompressFile; the source goes when pblnDeleteSource. True once the target is written.</summary>
        Public Shared Function CompressFile(ByVal pstrSource As String, ByVal pstrTarget As String, ByVal pblnDeleteSource As Boolean) As Boolean
            CompressFile(pstrSource, pstrTarget)
            If pblnDeleteSource Then File.Delete(pstrSource)
            Return True
        End Function

        ''' <summary>Writes the file held in the compressed source to the target; the source goes when pblnDeleteSource. True once the target is written.</summary>
        Public Shared Function DeCompressFile(ByVal pstrSource As String, ByVal pstrTarget As String, Optional ByVal pblnDeleteSource As Boolean = False) As Boolean
            Using lobjArchive As ZipArchive = ZipFile.OpenRead(pstrSource)
                lobjArchive.Entries(0).ExtractToFile(pstrTarget, True)
            End Using
            If pblnDeleteSource Then File.Delete(pstrSource)
            Return True
        End Function

    End Class

End Namespace
