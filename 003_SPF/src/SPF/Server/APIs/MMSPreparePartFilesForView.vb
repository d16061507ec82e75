' Downloads the files of one part revision, and optionally its previous revision, into per-session
' view folders and replies with a URL for each file. OnDeSerialize reads the product ID, revision,
' a numeric file-type level and the previous-revision flag. OnHandlerBody only finds the part and
' fails if it is missing; OnSerialize does the downloading. OnSerialize sets the base view URL,
' then SerializePartFiles builds one part element and calls the CAD, inspection and routine
' helpers up to the requested level. Each helper writes into its own sub-folder and uses
' GetUniqueRelativeFileName to keep file names apart.
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Utilities
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Context
Imports System.IO
Imports System.Collections.Generic
Imports System.Configuration
Imports System.Xml
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema

Namespace SPF.Server.APIs
Public Class MMSPreparePartFilesForView
    Inherits ServerAPI


#Region " Member variables "

    Private mstrProductID As String = ""
    Private mstrProductRevision As String = ""
    ''' <summary>
    ''' Read as an integer level in SerializePartFiles: 1 or more adds CAD files, 2 or more adds
    ''' inspection files, and 3 or more adds routine files.
    ''' </summary>
    Private mstrFileType As String = ""
    ''' <summary>
    ''' Set through Boolean.TryParse, which accepts True or False in any letter case; other text
    ''' leaves the flag False.
    ''' </summary>
    Private mbIncludePreviousRevision As Boolean = False
    ''' <summary>
    ''' Assigned in OnSerialize before any SerializePartFiles call, which appends the part type to
    ''' it.
    ''' </summary>
    Private mstrSPFViewDirURL As String = String.Empty


#End Region


    ''' <summary>
    ''' This function retrieves the Part ID and Revision here
    ''' </summary>
    Protected Overrides Sub OnDeSerialize()
        Dim objXMLRequestHelper As XMLRequestHelper

        objXMLRequestHelper = New XMLRequestHelper()

        mstrProductID = objXMLRequestHelper.XMLSelectSingleNodeValue("ProductID")
        mstrProductRevision = objXMLRequestHelper.XMLSelectSingleNodeValue("ProductRevision")
        mstrFileType = objXMLRequestHelper.XMLSelectSingleNodeValue("FileType")

        Dim strIncludePreviousRevision As String = objXMLRequestHelper.XMLSelectSingleNodeValue("IncludePreviousRevision")
        If (Not String.IsNullOrWhiteSpace(strIncludePreviousRevision)) Then
            Boolean.TryParse(strIncludePreviousRevision, mbIncludePreviousRevision)
        End If

    End Sub


    Protected Overrides Sub OnHandlerBody()
        ' get the product with the Product ID and revision
        Me.BaseItem = TCIntCommonUtilities.GetAssemblyByProductIDAndRevision(mstrProductID, mstrProductRevision)
        If Me.BaseItem Is Nothing Then
            ' A missing part stops the request, since OnSerialize reads BaseItem without a Nothing
            ' check.
            Throw New Exception("Part with product ID " & mstrProductID & " and revision " & mstrProductRevision & " cannot be found.")
        End If
    End Sub


    Protected Overrides Sub OnSerialize()
        ' get the Reply and Object
        Dim nodReply As XmlNode = Context.SPFRequestContext.Instance.Response.AppendChild(Context.SPFRequestContext.Instance.Response.CreateElement("Reply"))

        ' create part view dir
        mstrSPFViewDirURL = GeneralUtilities.PrepareSPFServerViewDirURL(True)
        ' serialize the current part
        SerializePartFiles("Part", nodReply, Me.BaseItem, mstrFileType)
        ' check if previous Part needs to be serialized
        Dim objSPFDocRevision As ISPFDocumentRevision = Me.BaseItem.ToInterface("ISPFDocumentRevision")
        ' The previous revision in the configuration is looked up whatever the flag says, but
        ' PreviousPart is written only when the flag is set and a previous revision exists.
        Dim objPrevSPFDoc As ISPFDocumentRevision = DocMgmtUtilities.GetPreviousRevisionInConfig(objSPFDocRevision, False)
        If mbIncludePreviousRevision AndAlso objPrevSPFDoc IsNot Nothing Then
            SerializePartFiles("PreviousPart", nodReply, objPrevSPFDoc, mstrFileType)
        End If
    End Sub

    ''' <summary>
    ''' Serialize Part Files
    ''' </summary>
    Private Sub SerializePartFiles(ByVal pstrPartType As String, ByVal pnodReply As XmlNode, ByVal pobjPart As IObject, ByVal pstrFileType As String)
        ' prepare part view dir
        Dim strPartViewFolder As String = PreparePartViewFolder(pstrPartType)
        ' Each part type gets its own folder and URL segment, so Part and PreviousPart files stay
        ' apart. For example, with FileType 3 a CAD file of the current part is listed as the base
        ' URL followed by Part/CAD/ and its name.
        Dim strPartViewURL As String = mstrSPFViewDirURL & pstrPartType & "/"

        ' FileType drives nested thresholds. For example, 2 passes the checks > 0 and > 1 but not
        ' > 2, so CAD and inspection files are included and routines are not.
        Dim intFileType As Integer = 1
        Integer.TryParse(pstrFileType, intFileType)
        Dim nodPart As XmlNode = Context.SPFRequestContext.Instance.Response.CreateElement(pstrPartType)
        Dim nodAttrPartName As Xml.XmlAttribute = Context.SPFRequestContext.Instance.Response.CreateAttribute("ID")
        ' ID and Revision come from IMMSExternalProductRevision, so both the part and its previous
        ' revision must carry that interface.
        nodAttrPartName.InnerText = pobjPart.Interfaces("IMMSExternalProductRevision").Properties("ProductID").ToDisplayValue()
        nodPart.Attributes.SetNamedItem(nodAttrPartName)
        Dim nodAttrRevName As Xml.XmlAttribute = Context.SPFRequestContext.Instance.Response.CreateAttribute("Name")
        nodAttrRevName.InnerText = pobjPart.Name
        nodPart.Attributes.SetNamedItem(nodAttrRevName)
        Dim nodAttrRevision As Xml.XmlAttribute = Context.SPFRequestContext.Instance.Response.CreateAttribute("Revision")
        nodAttrRevision.InnerText = pobjPart.Interfaces("IMMSExternalProductRevision").Properties("ProductRevisionRevision").ToDisplayValue()
        nodPart.Attributes.SetNamedItem(nodAttrRevision)

        ' Serialize CAD Files
        If intFileType > 0 Then
            SerializeCADFiles(pobjPart, nodPart, strPartViewFolder, strPartViewURL)
        End If
        ' Serialize Inspection Files
        If intFileType > 1 Then
            SerializeInspectionFiles(pobjPart, nodPart, strPartViewFolder, strPartViewURL)
        End If
        ' Serialize Routine Files
        If intFileType > 2 Then
            SerializeRoutineFiles(pobjPart, nodPart, strPartViewFolder, strPartViewURL)
        End If

        ' add part node to the reply
        pnodReply.AppendChild(nodPart)
    End Sub

    Private Sub SerializeCADFiles(ByVal pobjPart As IObject, ByVal pnodPart As XmlNode, ByVal pstrPartViewFolder As String, ByVal pstrPartViewURL As String)
        'Create sub-folder 
        Dim strTCFilesFolder As String = Path.Combine(pstrPartViewFolder, "CAD")
        If (Not Directory.Exists(strTCFilesFolder)) Then Directory.CreateDirectory(strTCFilesFolder)
        Dim objSPFDocRevision As ISPFDocumentRevision = pobjPart.ToInterface("ISPFDocumentRevision")
        ' Only the first object returned by GetLatestVersion is used, and of its files only those
        ' with IMMSCADFile are downloaded and listed.
        Dim objLatestRev As ISPFDocumentVersion = objSPFDocRevision.GetLatestVersion()(0).ToInterface("ISPFDocumentVersion")
        Dim objAllFiles As IObjectDictionary = objLatestRev.GetAllFiles()

        Dim nodCAD As XmlNode = Context.SPFRequestContext.Instance.Response.CreateElement("CAD")
        Dim objCADFileIterator As IObjectEnumerator = objAllFiles.GetEnumerator()
        Do While objCADFileIterator.MoveNext()
            ' get the CAD file object for the next file in the iteration.
            If objCADFileIterator.Value.Interfaces.Contains("IMMSCADFile") Then
                Dim objCADFile As ISPFFile = objCADFileIterator.Value.Interfaces("ISPFFile")
                ' Each CAD file is saved under its SPFLocalFileName directly in the CAD folder.
                objCADFile.Download(Path.Combine(strTCFilesFolder, objCADFile.SPFLocalFileName), False)
                Dim nodFile As XmlNode = Context.SPFRequestContext.Instance.Response.CreateElement("File")
                Dim nodAttrURL As XmlAttribute = Context.SPFRequestContext.Instance.Response.CreateAttribute("URL")
                ' URLs use forward slashes and the same folder names as on disk, so each URL
                ' mirrors the download path under the view directory.
                nodAttrURL.InnerText = pstrPartViewURL & "CAD/" & objCADFile.SPFLocalFileName
                nodFile.Attributes.SetNamedItem(nodAttrURL)
                nodCAD.AppendChild(nodFile)
            End If
        Loop
        objCADFileIterator = Nothing

        pnodPart.AppendChild(nodCAD)
    End Sub

    Private Sub SerializeInspectionFiles(ByVal pobjPart As IObject, ByVal pnodPart As XmlNode, ByVal pstrPartViewFolder As String, ByVal pstrPartViewURL As String)
        'Create sub-folder 
        Dim strTCFilesFolder As String = Path.Combine(pstrPartViewFolder, "Inspections")
        If (Not Directory.Exists(strTCFilesFolder)) Then Directory.CreateDirectory(strTCFilesFolder)

        ' Every inspection plan linked to the part adds its files to one shared "Inspections"
        ' folder. A file whose local name an earlier plan already used goes in a sub-folder named
        ' by the plan's position, so each URL entry has its own file.
        Dim objInspectionRels As IObjectDictionary = pobjPart.GetEnd1Relationships().GetRels("MMSProductRevisionInspectionPlan").GetEnd2s()
        Dim nodInspections As XmlNode = Context.SPFRequestContext.Instance.Response.CreateElement("Inspections")
        Dim objInspectionIterator As IObjectEnumerator = objInspectionRels.GetEnumerator()
        ' The name set ignores case, as Windows does for file names, so Report.pdf and REPORT.PDF
        ' count as the same name.
        Dim colUsedNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        ' The plan index is raised before any file is handled, so sub-folders are numbered from 1
        ' in enumeration order.
        Dim intPlanIndex As Integer = 0
        Do While objInspectionIterator.MoveNext()
            intPlanIndex += 1
            ' Plan files are the End1 side of SPFFileComposition relationships whose End2 is the
            ' plan, while the plans themselves are End2 of MMSProductRevisionInspectionPlan from
            ' the part.
            Dim objAllFiles As IObjectDictionary = objInspectionIterator.Value.GetEnd2Relationships().GetRels("SPFFileComposition").GetEnd1s()
            Dim objFileIterator As IObjectEnumerator = objAllFiles.GetEnumerator()
            Do While objFileIterator.MoveNext()
                ' get the file object for the next file in the iteration.
                Dim objFile As ISPFFile = objFileIterator.Value.Interfaces("ISPFFile")
                Dim strRelName As String = GetUniqueRelativeFileName(strTCFilesFolder, colUsedNames, intPlanIndex, objFile.SPFLocalFileName)
                objFile.Download(Path.Combine(strTCFilesFolder, strRelName), False)
                Dim nodFile As XmlNode = Context.SPFRequestContext.Instance.Response.CreateElement("File")
                Dim nodAttrURL As XmlAttribute = Context.SPFRequestContext.Instance.Response.CreateAttribute("URL")
                nodAttrURL.InnerText = pstrPartViewURL & "Inspections/" & strRelName
                nodFile.Attributes.SetNamedItem(nodAttrURL)
                nodInspections.AppendChild(nodFile)
            Loop
            objFileIterator = Nothing
        Loop
        objInspectionIterator = Nothing

        pnodPart.AppendChild(nodInspections)
    End Sub


    Private Sub SerializeRoutineFiles(ByVal pobjPart As IObject, ByVal pnodPart As XmlNode, ByVal pstrPartViewFolder As String, ByVal pstrPartViewURL As String)
        'Create sub-folder 
        Dim strTCFilesFolder As String = Path.Combine(pstrPartViewFolder, "Routines")
        If (Not Directory.Exists(strTCFilesFolder)) Then Directory.CreateDirectory(strTCFilesFolder)

        ' Routines mirror the inspection handling. Programs linked through
        ' MMSProductRevisionPartProgram each add their files to one Routines folder, and repeated
        ' names move into a sub-folder named by the program's 1-based position.
        Dim objPartProgRels As IObjectDictionary = pobjPart.GetEnd1Relationships().GetRels("MMSProductRevisionPartProgram").GetEnd2s()
        Dim nodRoutines As XmlNode = Context.SPFRequestContext.Instance.Response.CreateElement("Routines")
        Dim objProgIterator As IObjectEnumerator = objPartProgRels.GetEnumerator()
        Dim colUsedNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Dim intProgIndex As Integer = 0
        Do While objProgIterator.MoveNext()
            intProgIndex += 1
            Dim objAllFiles As IObjectDictionary = objProgIterator.Value.GetEnd2Relationships().GetRels("SPFFileComposition").GetEnd1s()
            Dim objFileIterator As IObjectEnumerator = objAllFiles.GetEnumerator()
            Do While objFileIterator.MoveNext()
                ' get the file object for the next file in the iteration.
                Dim objFile As ISPFFile = objFileIterator.Value.Interfaces("ISPFFile")
                Dim strRelName As String = GetUniqueRelativeFileName(strTCFilesFolder, colUsedNames, intProgIndex, objFile.SPFLocalFileName)
                objFile.Download(Path.Combine(strTCFilesFolder, strRelName), False)
                Dim nodFile As XmlNode = Context.SPFRequestContext.Instance.Response.CreateElement("File")
                Dim nodAttrURL As XmlAttribute = Context.SPFRequestContext.Instance.Response.CreateAttribute("URL")
                nodAttrURL.InnerText = pstrPartViewURL & "Routines/" & strRelName
                nodFile.Attributes.SetNamedItem(nodAttrURL)
                nodRoutines.AppendChild(nodFile)
            Loop
            objFileIterator = Nothing
        Loop
        objProgIterator = Nothing

        pnodPart.AppendChild(nodRoutines)
    End Sub


    ''' <summary>
    ''' HashSet.Add returns False for a name already seen, so the first holder of a name keeps the
    ''' plain form. A later holder, say the second plan's a.pdf after the first plan's A.PDF,
    ''' becomes 2/a.pdf. The returned relative name uses a forward slash, which serves both the URL
    ''' and the Windows path given to Download. The sub-folder is created first, and CreateDirectory
    ''' does nothing if it already exists.
    ''' </summary>
    Private Function GetUniqueRelativeFileName(ByVal pstrFolder As String, ByVal pcolUsedNames As HashSet(Of String), ByVal pintGroupIndex As Integer, ByVal pstrFileName As String) As String
        If pcolUsedNames.Add(pstrFileName) Then Return pstrFileName
        Dim strGroupFolder As String = pintGroupIndex.ToString()
        Directory.CreateDirectory(Path.Combine(pstrFolder, strGroupFolder))
        Return strGroupFolder & "/" & pstrFileName
    End Function


    ''' <summary>
    ''' Returns SPFViewDir\&lt;session ID&gt;\&lt;part type&gt;, deleted and recreated so it starts
    ''' empty on every call. Unlike the other view APIs, the root is not created here, and when it
    ''' is missing the result is an empty string.
    ''' </summary>
    Private Function PreparePartViewFolder(ByVal pstrPartType As String) As String
        ' prepare part view dir
        Dim strPartViewFolder As String = String.Empty

        Dim strSPFViewDir As String = ConfigurationManager.AppSettings("SPFViewDir")
        If Directory.Exists(strSPFViewDir) Then
            Dim strSessionIDFolder As String = Path.Combine(strSPFViewDir, Context.SPFRequestContext.Instance.SessionID)
            If (Not Directory.Exists(strSessionIDFolder)) Then Directory.CreateDirectory(strSessionIDFolder)

            strPartViewFolder = Path.Combine(strSessionIDFolder, pstrPartType)
            If Directory.Exists(strPartViewFolder) Then Directory.Delete(strPartViewFolder, True)
            Directory.CreateDirectory(strPartViewFolder)
        End If

        Return strPartViewFolder
    End Function

End Class
End Namespace
