' Copies an assembly's CAD files from the vault into a per-session view folder and tells the
' client where to fetch them. OnDeSerialize reads the product ID, revision and translated CAD
' application. OnHandlerBody finds the assembly revision, resets its folder and hands the copying
' to MMSCADUtilities.CopyCADFilesForAssembly. OnSerialize then builds a Reply with the view URL
' and one File element per collected file. The assembly, the CAD file and the file list are kept
' in fields so that the serialize step can read what the handler produced.
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Diagnostics
Imports SPF.Server.DataAccessEngine
Imports System.IO
Imports System.Configuration
Imports System.Xml

Namespace SPF.Server.APIs
Public Class MMSPrepareAssemblyFilesForView
    Inherits ServerAPI


#Region "Member variables"

    Private mstrProductID As String = ""
    Private mstrProductRevision As String = ""
    ''' <summary>
    ''' Stays Nothing when no assembly matches; OnSerialize then leaves the UID out of the view URL
    ''' and lists no files.
    ''' </summary>
    Private mobjAssembly As IObject = Nothing
    Private mstrSPFViewDirURL As String = String.Empty
    ''' <summary>
    ''' mobjCADFile and mobjFiles are handed to CopyCADFilesForAssembly, and the reply lists files
    ''' only when both are set afterwards.
    ''' </summary>
    Private mobjCADFile As IObject = Nothing
    Private mobjFiles As IObjectDictionary = Nothing
    Private mstrTranslatedCADApp As String = String.Empty

#End Region

    ''' <summary>
    ''' This function retrieves the Part ID and Revision here
    ''' </summary>
    Protected Overrides Sub OnDeSerialize()
        Dim objXMLRequestHelper As XMLRequestHelper

        objXMLRequestHelper = New XMLRequestHelper()

        mstrProductID = objXMLRequestHelper.XMLSelectSingleNodeValue("ProductID")
        mstrProductRevision = objXMLRequestHelper.XMLSelectSingleNodeValue("ProductRevision")
        ' Nothing is validated here; a failed lookup leaves mobjAssembly as Nothing instead of
        ' raising an error.
        mstrTranslatedCADApp = objXMLRequestHelper.XMLSelectSingleNodeValue("TranslatedCADApp")
    End Sub


    Protected Overrides Sub OnHandlerBody()
        Dim strDestPath As String = String.Empty

        Try
            ' get the product with the Product ID and revision
            mobjAssembly = TCIntCommonUtilities.GetAssemblyByProductIDAndRevision(mstrProductID, mstrProductRevision)
            If mobjAssembly IsNot Nothing Then

                '''''''''''''''' TCINT-103 The original code is designed for only one CAD file and move CAD file to assembly root folder.
                ''''''''''''''' The changed code just prepare assmembly drawings and CAD files in assembly folder.
                ''''''''''''''' The assembly drawing and CAD file only copied to \SPFViews folder from vault


                Dim strSPFViewDirRoot As String = ConfigurationManager.AppSettings("SPFViewDir")
                ' The folder layout is SPFViewDir\<session ID>\<assembly UID>, built level by
                ' level so each parent exists before its child.
                If Not Directory.Exists(strSPFViewDirRoot) Then Directory.CreateDirectory(strSPFViewDirRoot)
                Dim strSessionIDFolder As String = Path.Combine(strSPFViewDirRoot, Context.SPFRequestContext.Instance.SessionID)
                If Not Directory.Exists(strSessionIDFolder) Then Directory.CreateDirectory(strSessionIDFolder)
                strDestPath = Path.Combine(strSessionIDFolder, mobjAssembly.UID)
                ' Deleting an existing assembly folder first means files from an earlier request
                ' in the same session do not linger beside the fresh copies.
                If Directory.Exists(strDestPath) Then Directory.Delete(strDestPath, True)
                Directory.CreateDirectory(strDestPath)

                Dim objSPFDocRev As ISPFDocumentRevision = mobjAssembly.Interfaces.Item("ISPFDocumentRevision")
                MMSCADUtilities.CopyCADFilesForAssembly(mstrProductID, mstrProductRevision, objSPFDocRev, strDestPath, mobjCADFile, mobjFiles, False, mstrTranslatedCADApp)
            End If

        Catch ex As Exception
            Tracing.Error(TracingTypes.TCINTServer, ex)
            ' The error is traced to TCINTServer and rethrown, so the request fails instead of
            ' replying with a partial file list.
            Throw ex
        Finally
        End Try
    End Sub


    Protected Overrides Sub OnSerialize()
        ' get the Reply and Object
        Dim nodReply As XmlNode = Context.SPFRequestContext.Instance.Response.AppendChild(Context.SPFRequestContext.Instance.Response.CreateElement("Reply"))
        mstrSPFViewDirURL = GeneralUtilities.PrepareSPFServerViewDirURL(True)
        If mobjAssembly IsNot Nothing Then
            ' The URL ends with the assembly UID and a slash, matching the folder named by UID in
            ' OnHandlerBody, so a file name can be appended directly.
            mstrSPFViewDirURL += mobjAssembly.UID + "/"
        End If

        'Prepare root attributes
        Dim nodViewURL As XmlNode = Context.SPFRequestContext.Instance.Response.CreateElement("ViewURL")
        nodViewURL.InnerText = mstrSPFViewDirURL
        nodReply.AppendChild(nodViewURL)

        If mobjCADFile IsNot Nothing AndAlso mobjFiles IsNot Nothing Then
            Dim objFileIterator As IObjectEnumerator = mobjFiles.GetEnumerator()
            Do While objFileIterator.MoveNext()
                ' get the file object for the next file in the iteration.
                Dim objFile As ISPFFile = objFileIterator.Value.Interfaces("ISPFFile")
                'Add file to the response
                Dim strFileName As String = objFile.SPFLocalFileName
                Dim nodFile As XmlNode = Context.SPFRequestContext.Instance.Response.CreateElement("File")
                Dim nodAttrName As XmlAttribute = Context.SPFRequestContext.Instance.Response.CreateAttribute("Name")
                nodAttrName.InnerText = strFileName
                nodFile.Attributes.SetNamedItem(nodAttrName)
                Dim nodAttrUID As XmlAttribute = Context.SPFRequestContext.Instance.Response.CreateAttribute("UID")
                nodAttrUID.InnerText = objFile.UID
                nodFile.Attributes.SetNamedItem(nodAttrUID)
                Dim nodAttrCreationTime As XmlAttribute = Context.SPFRequestContext.Instance.Response.CreateAttribute("ServerTime")
                ' ServerTime comes from the file object's CreationDate.Date value, converted by
                ' SPFDate into its server string form.
                nodAttrCreationTime.InnerText = SPFDate.CreateServer(objFileIterator.Value.CreationDate.Date).ToServerString()
                nodFile.Attributes.SetNamedItem(nodAttrCreationTime)
                ' check if the file is the assembly CAD
                If strFileName.ToUpper() = DirectCast(mobjCADFile.Interfaces.Item("ISPFFile"), ISPFFile).SPFLocalFileName.ToUpper() Then
                    Dim AssemblyCADAttr As XmlAttribute = Context.SPFRequestContext.Instance.Response.CreateAttribute("IsAssemblyCAD")
                    AssemblyCADAttr.InnerText = "True"
                    nodFile.Attributes.SetNamedItem(AssemblyCADAttr)
                End If
                nodReply.AppendChild(nodFile)
            Loop
            objFileIterator = Nothing
        End If

    End Sub

End Class
End Namespace
