Imports SPF.Server.Utilities
Imports Xunit

''' <summary>
''' The PLMXML reader of 003, as the file download task (TCIntFileUtilities.RunTCFileDownloadTask)
''' reads an export: the occurrence of the product ID and revision, then the files of its attachments.
''' </summary>
Public Class PLMXMLReaderTests

    ''' <summary>
    ''' Builds a small export in a new temporary folder and checks how the reader follows each
    ''' reference. An occurrence leads to its revision and then its product, and an attachment leads
    ''' to its data set and then its external files.
    ''' </summary>
    <Fact>
    Public Sub FindsTheFilesOfTheOccurrenceOfAProductRevision()
        ' The GUID in the folder name keeps this run's export, and the file paths resolved from
        ' it, apart from other runs.
        Dim strFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "plmxml-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(strFolder)
        Dim strFile As String = IO.Path.Combine(strFolder, "export.xml")
        IO.File.WriteAllText(strFile,
            "<PLMXML xmlns=""http://www.plmxml.org/Schemas/PLMXMLSchema"">" &
            "<ProductView id=""v1"" primaryOccurrenceRef=""o1"" rootRefs=""o1"">" &
            "<Occurrence id=""o1"" instancedRef=""#r1"" occurrenceRefs=""o2"" associatedAttachmentRefs=""#a1"">" &
            "<Occurrence id=""o2"" instancedRef=""#r2"" parentRef=""#o1"" associatedAttachmentRefs=""#a2 #a3""/>" &
            "</Occurrence></ProductView>" &
            "<ProductRevision id=""r1"" name=""Bracket assy"" revision=""B"" masterRef=""#p1"" subType=""ItemRevision""/>" &
            "<ProductRevision id=""r2"" name=""Bracket"" revision=""A"" masterRef=""#p2"" subType=""ItemRevision""><Description>plate</Description></ProductRevision>" &
            "<Product id=""p1"" name=""Bracket assy"" productId=""P-100"" subType=""Item""/>" &
            "<Product id=""p2"" name=""Bracket"" productId=""P-101"" subType=""Item""/>" &
            "<AssociatedAttachment id=""a1"" role=""specification"" attachmentRef=""#d1""/>" &
            "<AssociatedAttachment id=""a2"" role=""specification"" attachmentRef=""#d2""/>" &
            "<AssociatedAttachment id=""a3"" role=""rendering"" attachmentRef=""#d3""/>" &
            "<DataSet id=""d1"" version=""1"" type=""Model"" memberRefs=""#f1""/>" &
            "<DataSet id=""d2"" version=""3"" type=""Model"" memberRefs=""#f2 #f3""/>" &
            "<DataSet id=""d3"" version=""1"" type=""Picture"" memberRefs=""#f4""/>" &
            "<ExternalFile id=""f1"" locationRef=""assy.stp"" format=""stp""/>" &
            "<ExternalFile id=""f2"" locationRef=""Bracket%20A/bracket.stp"" format=""stp""/>" &
            "<ExternalFile id=""f3"" locationRef=""Bracket%20A/bracket.jt"" format=""jt""/>" &
            "<ExternalFile id=""f4"" locationRef=""bracket.png"" format=""png""/>" &
            "</PLMXML>")

        ' The reader takes only the file's path. As the asserts below show, every ExternalFile
        ' location is resolved against the folder that holds the export.
        Dim objView As ProductView = New PLMXMLReader().ReadPLMXLMLFile(strFile)

        ' The nested o2 is counted as well as the root o1, so an Occurrence nested inside another
        ' one still appears in the list.
        Assert.Equal(2, objView.Occurrences.Count)
        ' The part is found through instancedRef r2, then r2's masterRef p2 for the product ID,
        ' with r2's revision letter. Single also fails if more than one occurrence matches.
        Dim objPart As Occurrence = objView.Occurrences.Single(Function(o) o.Product.productId = "P-101" AndAlso o.ProductRevision.revision = "A")
        Assert.Equal("o2", objPart.id)
        ' parentRef keeps its leading '#' exactly as written in the file.
        Assert.Equal("#o1", objPart.parentRef)
        ' The description comes from the revision's child element, not from an attribute.
        Assert.Equal("plate", objPart.ProductRevision.Description)
        ' Attachments keep the order of the associatedAttachmentRefs list, a2 then a3.
        Assert.Equal({"specification", "rendering"}, objPart.AssociatedAttachments.Select(Function(a) a.role))
        Dim objModel As DataSet = objPart.AssociatedAttachments(0).DataSet
        Assert.Equal("3", objModel.version)
        ' The reader URL-decodes locationRef (%20 becomes a space) and turns its slash into a path
        ' level under the export folder. So both files of d2 land in "Bracket A", in memberRefs
        ' order.
        Assert.Equal({IO.Path.Combine(strFolder, "Bracket A", "bracket.stp"), IO.Path.Combine(strFolder, "Bracket A", "bracket.jt")},
                     objModel.ExternalFiles.Select(Function(f) f.FileInfo.FullName))
        Assert.Equal({"stp", "jt"}, objModel.ExternalFiles.Select(Function(f) f.format))
        ' Each external file points back to the very DataSet instance that lists it.
        Assert.Same(objModel, objModel.ExternalFiles(1).DataSet)
        ' The rendering attachment's single file has no folder part, so it resolves directly in
        ' the export folder.
        Assert.Equal(IO.Path.Combine(strFolder, "bracket.png"), objPart.AssociatedAttachments(1).DataSet.ExternalFiles.Single().FileInfo.FullName)
    End Sub

End Class
