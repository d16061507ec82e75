' Stand-in for the CAD converters the plug-ins start: CADConverter.exe (in the site's CADConverter folder,
' MMSCommonUtilities.GetCADConversionTool) and PcDmisCADConverter.exe (in the folder of the
' CADConverterPath setting) are outside Windows programs that can't be had here, and are not rebuilt.
' This one program serves as both: it writes the files of the kind, name and place its callers look
' for, made from the input file they pass (its name, size and lines), and edits a parent CAD file by
' its child's content. Like a Windows program it finds its files ignoring the case of their paths.
'
'   CADConverter.exe -CreateOBJFile "<cad>"         writes <cad>.obj beside it (exit 1 and <cad>.log when it fails)
'   CADConverter.exe -CreateJSONFile "<cad>"        writes <cad>.json beside it (a 2-D drawing's view)
'   CADConverter.exe -AppendCADFileChild "<parent>" "<child>"   appends the child's content to the parent
'   CADConverter.exe -DeleteCADFileChild "<parent>" "<child>"   takes the child's content out of the parent
'   PcDmisCADConverter.exe "<input>" "<output.CAD>" writes the CAD file from the input

''' <summary>
''' The converter's commands.
''' </summary>
Public Module modCADConverter

    Public Function Main(ByVal parrArguments As String()) As Integer
        Try
            If parrArguments.Length = 2 AndAlso Not parrArguments(0).StartsWith("-") Then Return ConvertToCAD(parrArguments(0), parrArguments(1))
            If parrArguments.Length < 2 Then Return Fail(Nothing, "Usage: CADConverter.exe -CreateOBJFile|-CreateJSONFile <cad> | -AppendCADFileChild|-DeleteCADFileChild <parent> <child> | <input> <output.CAD>")
            Select Case parrArguments(0).ToLowerInvariant()
                Case "-createobjfile" : Return CreateViewFile(parrArguments(1), ".obj")
                Case "-createjsonfile" : Return CreateViewFile(parrArguments(1), ".json")
                Case "-appendcadfilechild", "-deletecadfilechild"
                    If parrArguments.Length < 3 Then Return Fail(Nothing, parrArguments(0) & " needs the parent and the child file.")
                    Return EditParent(parrArguments(1), parrArguments(2), parrArguments(0).ToLowerInvariant() = "-appendcadfilechild")
                Case Else : Return Fail(Nothing, "Unknown command " & parrArguments(0))
            End Select
        Catch ex As Exception
            Return Fail(Nothing, ex.Message)
        End Try
    End Function

    ''' <summary>The view file of the CAD file beside it, under its name: OBJ (a 3-D model) or JSON (a drawing).</summary>
    Private Function CreateViewFile(ByVal pstrCADFile As String, ByVal pstrExtension As String) As Integer
        Dim lstrCADFile As String = FindPath(pstrCADFile)
        If Not File.Exists(lstrCADFile) Then Return Fail(pstrCADFile, "CAD file not found: " & pstrCADFile)
        Dim lstrBase As String = Path.Combine(Path.GetDirectoryName(lstrCADFile), Path.GetFileNameWithoutExtension(lstrCADFile))
        Dim lcolLines As String() = File.ReadAllLines(lstrCADFile)
        If pstrExtension = ".obj" Then
            ' One vertex a line of the model: its line number, length and word count.
            Dim lcolObj As New List(Of String) From {"# view of " & Path.GetFileName(lstrCADFile) & " (" & New FileInfo(lstrCADFile).Length & " bytes)", "o " & Path.GetFileNameWithoutExtension(lstrCADFile)}
            For lintLine As Integer = 0 To lcolLines.Length - 1
                lcolObj.Add("v " & (lintLine + 1) & " " & lcolLines(lintLine).Length & " " & lcolLines(lintLine).Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Length)
            Next
            File.WriteAllLines(lstrBase & ".obj", lcolObj)
        Else
            File.WriteAllText(lstrBase & ".json", "{""source"":""" & Path.GetFileName(lstrCADFile).Replace("""", "") & """,""lines"":[" &
                String.Join(",", lcolLines.Select(Function(l) """" & l.Replace("\", "\\").Replace("""", "\""") & """")) & "]}")
        End If
        Return 0
    End Function

    ''' <summary>The parent CAD file with the child's content appended, or taken out (its first place).</summary>
    Private Function EditParent(ByVal pstrParent As String, ByVal pstrChild As String, ByVal pblnAppend As Boolean) As Integer
        Dim lstrParent As String = FindPath(pstrParent)
        Dim lstrChild As String = FindPath(pstrChild)
        If Not File.Exists(lstrParent) Then Return Fail(pstrParent, "Parent CAD file not found: " & pstrParent)
        If Not File.Exists(lstrChild) Then Return Fail(pstrParent, "Child CAD file not found: " & pstrChild)
        Dim lstrParentText As String = File.ReadAllText(lstrParent)
        Dim lstrChildText As String = File.ReadAllText(lstrChild)
        If pblnAppend Then
            File.WriteAllText(lstrParent, lstrParentText & lstrChildText)
        Else
            Dim lintAt As Integer = If(lstrChildText.Length = 0, -1, lstrParentText.IndexOf(lstrChildText, StringComparison.Ordinal))
            If lintAt < 0 Then Return Fail(pstrParent, "The parent holds no child " & Path.GetFileName(lstrChild))
            File.WriteAllText(lstrParent, lstrParentText.Remove(lintAt, lstrChildText.Length))
        End If
        Return 0
    End Function

    ''' <summary>The CAD file converted from the input: a header naming the input, then its content.</summary>
    Private Function ConvertToCAD(ByVal pstrInput As String, ByVal pstrOutput As String) As Integer
        Dim lstrInput As String = FindPath(pstrInput)
        If Not File.Exists(lstrInput) Then Return Fail(Nothing, "Input file not found: " & pstrInput)
        Dim lstrOutput As String = FindPath(pstrOutput)
        File.WriteAllText(lstrOutput, "CAD converted from " & Path.GetFileName(lstrInput) & Environment.NewLine & File.ReadAllText(lstrInput))
        Return 0
    End Function

    ''' <summary>Says why it failed (on the error output, and in the .log beside the file when there is one); exit code 1.</summary>
    Private Function Fail(ByVal pstrFile As String, ByVal pstrMessage As String) As Integer
        Console.Error.WriteLine("CADConverter: " & pstrMessage)
        If pstrFile IsNot Nothing Then
            Dim lstrFile As String = FindPath(pstrFile)
            If Directory.Exists(Path.GetDirectoryName(lstrFile)) Then File.WriteAllText(Path.ChangeExtension(lstrFile, ".log"), pstrMessage)
        End If
        Return 1
    End Function

    ''' <summary>The path as the file system holds it: each part that isn't there as written is the entry of its folder of that name in another case.</summary>
    Private Function FindPath(ByVal pstrPath As String) As String
        Dim lstrFull As String = Path.GetFullPath(pstrPath.Replace("\"c, Path.DirectorySeparatorChar))
        Dim lstrRoot As String = Path.GetPathRoot(lstrFull)
        Dim lstrFound As String = lstrRoot
        For Each lstrPart As String In lstrFull.Substring(lstrRoot.Length).Split({Path.DirectorySeparatorChar}, StringSplitOptions.RemoveEmptyEntries)
            Dim lstrNext As String = Path.Combine(lstrFound, lstrPart)
            If Not File.Exists(lstrNext) AndAlso Not Directory.Exists(lstrNext) AndAlso Directory.Exists(lstrFound) Then
                Dim lstrEntry As String = Directory.GetFileSystemEntries(lstrFound).FirstOrDefault(Function(e) String.Equals(Path.GetFileName(e), lstrPart, StringComparison.OrdinalIgnoreCase))
                If lstrEntry IsNot Nothing Then lstrNext = lstrEntry
            End If
            lstrFound = lstrNext
        Next
        Return lstrFound
    End Function

End Module
