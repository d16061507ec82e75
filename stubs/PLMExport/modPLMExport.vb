' Stand-in for the PLM system's export tool TC_MMS_Download.exe (an outside Windows program that reaches the
' PLM server, which can't be had here, and is not rebuilt). It does what the plug-in's download task reads
' from it: for each "ID|Revision|" line of the input file it puts into <out_file_dir>\TC_export_dir a PLMXML
' export of that product revision and copies of its files, taken from <source_dir>\<ID>\<Revision> (the
' source_dir argument, a setting of TC_MMS_Download.xml, stands for the PLM server's vault).
'
'   TC_MMS_Download.exe -source_dir=<folder> [-<name>=<value>]... -out_file_dir=<folder> -inp_file=<file>

''' <summary>
''' Writes the PLMXML export of the revisions named in the input file.
''' </summary>
Public Module modPLMExport

    Private ReadOnly mobjPLMXML As XNamespace = "http://www.plmxml.org/Schemas/PLMXMLSchema"

    Public Function Main(ByVal parrArguments As String()) As Integer
        Dim colArguments As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each strArgument As String In parrArguments
            Dim intEquals As Integer = strArgument.IndexOf("="c)
            If strArgument.StartsWith("-") AndAlso intEquals > 1 Then colArguments(strArgument.Substring(1, intEquals - 1)) = strArgument.Substring(intEquals + 1).Trim().Trim(""""c)
        Next
        For Each strKey As String In {"source_dir", "out_file_dir", "inp_file"}
            If Not colArguments.ContainsKey(strKey) Then
                Console.Error.WriteLine("TC_MMS_Download: -" & strKey & "= is missing.")
                Return 2
            End If
        Next
        Try
            Dim strExportFolder As String = Path.Combine(LocalPath(colArguments("out_file_dir")), "TC_export_dir")
            Directory.CreateDirectory(strExportFolder)
            Dim intExported As Integer = 0
            For Each strLine As String In File.ReadAllLines(LocalPath(colArguments("inp_file")))
                Dim arrParts As String() = strLine.Split("|"c)
                If arrParts.Length < 2 OrElse arrParts(0).Trim() = "" Then Continue For
                Dim strSource As String = Path.Combine(LocalPath(colArguments("source_dir")), arrParts(0).Trim(), arrParts(1).Trim())
                If Not Directory.Exists(strSource) Then
                    Console.Error.WriteLine("TC_MMS_Download: no revision " & arrParts(1) & " of " & arrParts(0) & " (" & strSource & ").")
                    Continue For
                End If
                Export(arrParts(0).Trim(), arrParts(1).Trim(), strSource, strExportFolder)
                intExported += 1
            Next
            Return If(intExported > 0, 0, 1)
        Catch ex As Exception
            Console.Error.WriteLine("TC_MMS_Download: " & ex.Message)
            Return 1
        End Try
    End Function

    ''' <summary>The revision's files copied into the export folder, and its PLMXML file: one occurrence, one model data set holding the files.</summary>
    Private Sub Export(ByVal pstrID As String, ByVal pstrRevision As String, ByVal pstrSource As String, ByVal pstrExportFolder As String)
        Dim colFiles As New List(Of XElement)
        Dim intFile As Integer = 0
        For Each strFile As String In Directory.GetFiles(pstrSource).OrderBy(Function(f) f, StringComparer.Ordinal)
            intFile += 1
            File.Copy(strFile, Path.Combine(pstrExportFolder, Path.GetFileName(strFile)), True)
            colFiles.Add(New XElement(mobjPLMXML + "ExternalFile", New XAttribute("id", "f" & intFile),
                New XAttribute("locationRef", Uri.EscapeDataString(Path.GetFileName(strFile))), New XAttribute("format", Path.GetExtension(strFile).TrimStart("."c))))
        Next
        Dim objDocument As New XElement(mobjPLMXML + "PLMXML",
            New XElement(mobjPLMXML + "ProductView", New XAttribute("id", "v1"), New XAttribute("primaryOccurrenceRef", "o1"), New XAttribute("rootRefs", "o1"),
                New XElement(mobjPLMXML + "Occurrence", New XAttribute("id", "o1"), New XAttribute("instancedRef", "#r1"), New XAttribute("associatedAttachmentRefs", "#a1"))),
            New XElement(mobjPLMXML + "ProductRevision", New XAttribute("id", "r1"), New XAttribute("name", pstrID), New XAttribute("revision", pstrRevision), New XAttribute("masterRef", "#p1"), New XAttribute("subType", "ItemRevision")),
            New XElement(mobjPLMXML + "Product", New XAttribute("id", "p1"), New XAttribute("name", pstrID), New XAttribute("productId", pstrID), New XAttribute("subType", "Item")),
            New XElement(mobjPLMXML + "AssociatedAttachment", New XAttribute("id", "a1"), New XAttribute("role", "specification"), New XAttribute("attachmentRef", "#d1")),
            New XElement(mobjPLMXML + "DataSet", New XAttribute("id", "d1"), New XAttribute("version", "1"), New XAttribute("type", "Model"),
                New XAttribute("memberRefs", String.Join(" ", colFiles.Select(Function(f) "#" & f.Attribute("id").Value)))),
            colFiles)
        objDocument.Save(Path.Combine(pstrExportFolder, pstrID & "_" & pstrRevision & ".xml"))
    End Sub

    ''' <summary>A Windows path of the batch file as a path of this machine.</summary>
    Private Function LocalPath(ByVal pstrPath As String) As String
        Return pstrPath.Replace("\"c, Path.DirectorySeparatorChar)
    End Function

End Module
