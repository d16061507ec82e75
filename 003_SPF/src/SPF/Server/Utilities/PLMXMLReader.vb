' Loads a PLMXML file and turns its first ProductView into objects: occurrences, each with a
' product revision, a product and attachments whose data sets list external files. ReadPLMXLMLFile
' must run first, because it stores the file path and the parsed document in fields the later
' readers depend on. GetNodeByNodeNameAndID searches the stored document for referenced elements,
' and ReadExternalFile resolves file locations against the stored path's directory. References of
' the form "#id" have the '#' removed before lookup. Optional attributes default to "", while a
' missing required attribute raises an exception that is rethrown to the caller.
Imports System.Xml

Namespace SPF.Server.Utilities
Public Class PLMXMLReader

    ''' <summary>
    ''' Set by ReadPLMXMLDom and read by every id lookup.
    ''' </summary>
    Dim mdomPLMXML As XmlDocument
    ''' <summary>
    ''' Set before loading; ReadExternalFile uses its directory as the base for relative file
    ''' locations.
    ''' </summary>
    Dim mstrPLMXMLFile As String

    ''' <summary>
    ''' Throws if the file does not exist; otherwise parses the file and returns the filled
    ''' ProductView.
    ''' </summary>
    Public Function ReadPLMXLMLFile(pstrPLMXMLFile As String) As ProductView
        Dim objProductView As ProductView = Nothing

        Try
            If System.IO.File.Exists(pstrPLMXMLFile) = True Then
                mstrPLMXMLFile = pstrPLMXMLFile
                Dim domPLMXML As New XmlDocument()
                domPLMXML.Load(pstrPLMXMLFile)
                objProductView = ReadPLMXMLDom(domPLMXML)
            Else
                Throw New Exception("XML file doesn't exist. File:" & pstrPLMXMLFile)
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return objProductView
    End Function

    Private Function ReadPLMXMLDom(pdomPLMXML As XmlDocument) As ProductView
        mdomPLMXML = pdomPLMXML
        ' Only the first PLMXML element and its first ProductView descendant are read; any other
        ' ProductView is ignored.
        Dim PLMXML As XmlElement = pdomPLMXML.GetElementsByTagName("PLMXML").Item(0)

        Dim nodProductView As XmlElement = PLMXML.GetElementsByTagName("ProductView").Item(0)

        Dim ProductView As ProductView = ReadProductView(nodProductView)

        Return ProductView
    End Function

    Private Function ReadProductView(pnodXML As XmlElement) As ProductView
        Dim ProductView As New ProductView()
        Try

            ' These two attributes are required and are kept as raw text, including any '#'.
            ProductView.primaryOccurrenceRef = pnodXML.Attributes.GetNamedItem("primaryOccurrenceRef").InnerText
            ProductView.rootRefs = pnodXML.Attributes.GetNamedItem("rootRefs").InnerText
            ProductView.Occurrences = New List(Of Occurrence)
            ' GetElementsByTagName returns Occurrence elements at any depth in document order, so
            ' nested occurrences end up in one flat list. Their hierarchy survives only in the raw
            ' parentRef and occurrenceRefs strings.
            Dim OccurrenceElements As XmlNodeList = pnodXML.GetElementsByTagName("Occurrence")
            For Each nodOccurrence As XmlElement In OccurrenceElements
                Dim Occurrence As Occurrence = ReadOccurrence(nodOccurrence)
                ProductView.Occurrences.Add(Occurrence)
            Next

        Catch ex As Exception
            Throw ex
        End Try


        Return ProductView
    End Function

    Private Function ReadOccurrence(pnodXML As XmlElement) As Occurrence
        Dim objOccurrence As New Occurrence()
        Try
            objOccurrence.id = pnodXML.Attributes.GetNamedItem("id").InnerText
            objOccurrence.occurrenceRefs = ""

            If pnodXML.Attributes.GetNamedItem("occurrenceRefs") IsNot Nothing Then
                objOccurrence.occurrenceRefs = pnodXML.Attributes.GetNamedItem("occurrenceRefs").InnerText
            End If

            objOccurrence.parentRef = ""

            If pnodXML.Attributes.GetNamedItem("parentRef") IsNot Nothing Then
                objOccurrence.parentRef = pnodXML.Attributes.GetNamedItem("parentRef").InnerText
            End If

            objOccurrence.instanceRefs = ""

            If pnodXML.Attributes.GetNamedItem("instanceRefs") IsNot Nothing Then
                objOccurrence.instanceRefs = pnodXML.Attributes.GetNamedItem("instanceRefs").InnerText
            End If

            ' instancedRef is required. It is stored raw, then stripped of '#' to find the
            ' ProductRevision with that id, e.g. "#id12" becomes "id12".
            Dim strInstancedRef As String = pnodXML.Attributes.GetNamedItem("instancedRef").InnerText
            objOccurrence.instancedRef = strInstancedRef
            strInstancedRef = strInstancedRef.Replace("#", "")
            objOccurrence.ProductRevision = ReadProductRevision(GetNodeByNodeNameAndID("ProductRevision", strInstancedRef))

            ' The revision's masterRef, stripped the same way, identifies the Product element.
            Dim strRevisionMasterRef As String = objOccurrence.ProductRevision.masterRef
            strRevisionMasterRef = strRevisionMasterRef.Replace("#", "")
            Dim nodProduct As XmlElement = GetNodeByNodeNameAndID("Product", strRevisionMasterRef)

            objOccurrence.Product = ReadProduct(nodProduct)
            objOccurrence.AssociatedAttachments = New List(Of AssociatedAttachment)
            Dim strAssociatedAttachmentRefs As String = ""
            If pnodXML.Attributes.GetNamedItem("associatedAttachmentRefs") IsNot Nothing Then
                strAssociatedAttachmentRefs = pnodXML.Attributes.GetNamedItem("associatedAttachmentRefs").InnerText
            End If
            ' Splitting on '#' turns "#a1 #a2" into "", "a1 " and "a2". Trimming and skipping
            ' empty pieces leaves a1 and a2, and a missing attribute leaves the list empty.
            Dim arrNodIDs As String() = strAssociatedAttachmentRefs.Split("#"c)
            For Each strNodID As String In arrNodIDs
                strNodID = strNodID.Trim()
                If Not String.IsNullOrEmpty(strNodID) Then
                    Dim nodAssociatedAttachment As AssociatedAttachment = ReadAssociatedAttachment(GetNodeByNodeNameAndID("AssociatedAttachment", strNodID))
                    objOccurrence.AssociatedAttachments.Add(nodAssociatedAttachment)
                End If
            Next

        Catch ex As Exception
            Throw ex
        End Try


        Return objOccurrence
    End Function

    Private Function ReadProductRevision(pnodXML As XmlElement) As ProductRevision
        Dim ProductRevision As New ProductRevision()
        Try
            ProductRevision.name = pnodXML.Attributes.GetNamedItem("name").InnerText
            ProductRevision.revision = pnodXML.Attributes.GetNamedItem("revision").InnerText
            ProductRevision.masterRef = pnodXML.Attributes.GetNamedItem("masterRef").InnerText
            ProductRevision.subType = pnodXML.Attributes.GetNamedItem("subType").InnerText

            ' Takes the first Description found anywhere below this element; otherwise Description
            ' is "". ReadProduct and ReadDataSet follow the same rule.
            If pnodXML.GetElementsByTagName("Description").Count > 0 Then
                ProductRevision.Description = pnodXML.GetElementsByTagName("Description").Item(0).InnerText
            Else
                ProductRevision.Description = ""
            End If

        Catch ex As Exception
            Throw ex
        End Try


        Return ProductRevision
    End Function

    Private Function ReadProduct(pnodXML As XmlElement) As Product
        Dim Product As New Product()
        Try
            Product.name = pnodXML.Attributes.GetNamedItem("name").InnerText
            Product.productId = pnodXML.Attributes.GetNamedItem("productId").InnerText
            Product.subType = pnodXML.Attributes.GetNamedItem("subType").InnerText

            If pnodXML.GetElementsByTagName("Description").Count > 0 Then
                Product.Description = pnodXML.GetElementsByTagName("Description").Item(0).InnerText
            Else
                Product.Description = ""
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return Product
    End Function

    Private Function ReadAssociatedAttachment(pnodXML As XmlElement) As AssociatedAttachment
        Dim AssociatedAttachment As New AssociatedAttachment()
        Try
            AssociatedAttachment.role = pnodXML.Attributes.GetNamedItem("role").InnerText
            ' attachmentRef names the DataSet element to read, after '#' is removed.
            Dim strAttachmentIDRef As String = pnodXML.Attributes.GetNamedItem("attachmentRef").InnerText
            strAttachmentIDRef = strAttachmentIDRef.Replace("#", "")
            Dim nodDataSet As XmlElement = GetNodeByNodeNameAndID("DataSet", strAttachmentIDRef)
            AssociatedAttachment.DataSet = ReadDataSet(nodDataSet)
        Catch ex As Exception
            Throw ex
        End Try


        Return AssociatedAttachment
    End Function

    Private Function ReadDataSet(pnodXML As XmlElement) As DataSet
        Dim objDataSet As New DataSet()
        Try
            objDataSet.version = pnodXML.Attributes.GetNamedItem("version").InnerText

            objDataSet.type = pnodXML.Attributes("type").InnerText

            If pnodXML.GetElementsByTagName("Description").Count > 0 Then
                objDataSet.Description = pnodXML.GetElementsByTagName("Description").Item(0).InnerText
            Else
                objDataSet.Description = ""
            End If

            objDataSet.ExternalFiles = New List(Of ExternalFile)
            Dim memberRefs As String = pnodXML.Attributes.GetNamedItem("memberRefs").InnerText

            ' Unlike attachment refs, member refs are split on spaces and then '#' is removed from
            ' each, e.g. "#f1 #f2" gives f1 and f2. Ids with no matching ExternalFile element are
            ' skipped.
            Dim arrMemberRefIDs As String() = memberRefs.Split(" "c)
            For Each strMemberRef As String In arrMemberRefIDs
                strMemberRef = strMemberRef.Replace("#", "").Trim()
                If Not String.IsNullOrEmpty(strMemberRef) Then
                    Dim nodExternalFile As XmlElement = GetNodeByNodeNameAndID("ExternalFile", strMemberRef)
                    If nodExternalFile IsNot Nothing Then
                        Dim objExternalFile As ExternalFile = ReadExternalFile(nodExternalFile)
                        ' Back-reference so each file can reach its owning data set.
                        objExternalFile.DataSet = objDataSet
                        objDataSet.ExternalFiles.Add(objExternalFile)
                    End If
                End If
            Next

        Catch ex As Exception
            Throw ex
        End Try

        Return objDataSet
    End Function

    Private Function ReadExternalFile(pnodXML As XmlElement) As ExternalFile
        Dim ExternalFile As New ExternalFile()
        Try
            Dim strlocationRef As String = pnodXML.Attributes.GetNamedItem("locationRef").InnerText

            ' Only "%20" is decoded to a space; other percent escapes are kept as written.
            ExternalFile.locationRef = strlocationRef.Replace("%20", " ")
            ExternalFile.format = pnodXML.Attributes.GetNamedItem("format").InnerText

            Dim fiPLMXML As New System.IO.FileInfo(mstrPLMXMLFile)
            ' A relative location is resolved against the PLMXML file's folder; Path.Combine
            ' returns the location unchanged when it is already rooted.
            Dim strFullPath As String = System.IO.Path.Combine(fiPLMXML.DirectoryName, ExternalFile.locationRef)
            ExternalFile.FileInfo = New System.IO.FileInfo(strFullPath)


        Catch ex As Exception
            Throw ex
        End Try

        Return ExternalFile
    End Function

    ''' <summary>
    ''' Linear scan of every element with the given tag, done once per reference; the first element
    ''' whose id matches is returned, or Nothing if none does. Each element with that tag must carry
    ''' an id attribute.
    ''' </summary>
    Private Function GetNodeByNodeNameAndID(pstrNodeName As String, pstrID As String) As XmlElement
        Dim nodes As XmlNodeList = mdomPLMXML.GetElementsByTagName(pstrNodeName)
        For Each nod As XmlNode In nodes
            If nod.Attributes.GetNamedItem("id").InnerText = pstrID Then
                Return nod
            End If
        Next

        Return Nothing
    End Function
End Class

''' <summary>
''' FileInfo holds the location resolved against the PLMXML file's directory; locationRef keeps the
''' decoded relative text.
''' </summary>
Public Class ExternalFile
    Public locationRef As String
    Public format As String
    Public DataSet As DataSet
    Public FileInfo As IO.FileInfo
End Class

Public Class DataSet
    Public ExternalFiles As List(Of ExternalFile)
    Public Description As String
    Public version As String
    Public type As String
End Class

Public Class AssociatedAttachment
    Public role As String
    Public DataSet As DataSet
End Class

Public Class Product
    Public name As String
    Public subType As String
    Public productId As String
    Public Description As String
End Class

Public Class ProductRevision
    Public Description As String
    Public name As String
    Public subType As String
    Public revision As String
    Public masterRef As String
End Class

''' <summary>
''' The reference fields keep raw attribute text, while ProductRevision and Product hold the
''' resolved elements.
''' </summary>
Public Class Occurrence
    Public id As String
    Public instanceRefs As String
    Public instancedRef As String
    Public AssociatedAttachments As List(Of AssociatedAttachment)
    Public OccurrenceChildren As List(Of Occurrence)
    Public ProductRevision As ProductRevision
    Public Product As Product
    Public occurrenceRefs As String
    Public parentRef As String
End Class

Public Class ProductView
    Public primaryOccurrenceRef As String
    Public rootRefs As String
    Public Occurrences As List(Of Occurrence)
    Public PLMXMLFile As String
End Class
End Namespace
