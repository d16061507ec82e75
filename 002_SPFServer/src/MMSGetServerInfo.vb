' Reports facts about the running server: its base URI and site name, and the product and file
' version data and last write time of MMSServerModule.dll in the application's bin folder. It also
' reports the schema version stored on the MMSComponentCore definition. OnHandlerBody derives the
' site name and checks that the DLL exists. OnSerialize reads the file metadata and writes each
' value as a child element of Reply.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml

Imports SPF
Imports SPF.Utilities
Imports SPF.Server.Context
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Utilities
Imports SPF.Server.Schema.Generated
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Collections
Imports System.IO

Public Class MMSGetServerInfo
    Inherits ServerAPI
    Dim mstrMMSServerModuleDLL As String = String.Empty
    Dim mstrCurrentSiteName As String = String.Empty

    Protected Overrides Sub OnDeSerialize()
    End Sub

    Protected Overrides Sub OnHandlerBody()
        Dim strCurrentURL As String = SPFRequestContext.Instance.RawUrl.ToString()
        ' The URL must contain ServerRequest.asmx, since Substring with a -1 length throws. The
        ' part before it loses every slash, e.g. "/Site/ServerRequest.asmx" gives "Site".
        mstrCurrentSiteName = strCurrentURL.Substring(0, SPFRequestContext.Instance.RawUrl.ToString().LastIndexOf("ServerRequest.asmx")).Replace("/", "")

        mstrMMSServerModuleDLL = IO.Path.Combine(HttpRuntime.AppDomainAppPath, "bin", "MMSServerModule.dll")

        ' Checking here makes a missing DLL fail the request before any reply is written, since
        ' OnSerialize reads the file's metadata.
        If Not File.Exists(mstrMMSServerModuleDLL) Then
            Throw New ArgumentException("The MMSServerModule.DLL does Not exit:  " + mstrMMSServerModuleDLL)
        End If

    End Sub

    Protected Overrides Sub OnSerialize()
        Dim mobjReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

        'Current URL
        Dim strCurrentURL As String = SPFRequestContext.Instance.RequestSettings.RequestURI.ToString()
        Dim mobjResultElement As XmlElement = SPFRequestContext.Instance.Response.CreateElement("ServerURI")
        mobjReply.AppendChild(mobjResultElement)
        ' Keeps everything up to the service page, e.g. ".../Site/ServerRequest.asmx" becomes
        ' ".../Site/".
        mobjResultElement.InnerText = strCurrentURL.Substring(0, SPFRequestContext.Instance.RequestSettings.RequestURI.ToString().LastIndexOf("ServerRequest.asmx"))

        'Current Site Name
        mobjResultElement = SPFRequestContext.Instance.Response.CreateElement("SiteName")
        mobjReply.AppendChild(mobjResultElement)
        mobjResultElement.InnerText = mstrCurrentSiteName

        Dim objfileversion As FileVersionInfo = FileVersionInfo.GetVersionInfo(mstrMMSServerModuleDLL)

        'product name
        mobjResultElement = SPFRequestContext.Instance.Response.CreateElement("ServerProductName")
        mobjReply.AppendChild(mobjResultElement)
        mobjResultElement.InnerText = objfileversion.ProductName

        'product version
        mobjResultElement = SPFRequestContext.Instance.Response.CreateElement("ServerProductVersion")
        mobjReply.AppendChild(mobjResultElement)
        mobjResultElement.InnerText = objfileversion.ProductVersion

        'file version
        mobjResultElement = SPFRequestContext.Instance.Response.CreateElement("ServerFileVersion")
        mobjReply.AppendChild(mobjResultElement)
        mobjResultElement.InnerText = objfileversion.FileVersion


        'comments
        mobjResultElement = SPFRequestContext.Instance.Response.CreateElement("ServerComments")
        mobjReply.AppendChild(mobjResultElement)
        mobjResultElement.InnerText = objfileversion.Comments

        Dim ObjFileinfo As New FileInfo(mstrMMSServerModuleDLL)

        'Last Write Time
        mobjResultElement = SPFRequestContext.Instance.Response.CreateElement("LastWriteTimeUtc")
        mobjReply.AppendChild(mobjResultElement)
        ' The timestamp text follows the server's current culture format.
        mobjResultElement.InnerText = ObjFileinfo.LastWriteTimeUtc.ToString()

        'Schema Version
        Dim strMMSComponentCoreUID As String
        Dim ObjProc As IObject = Nothing
        strMMSComponentCoreUID = "MMSComponentCore"
        ' The component's definition is looked up by name through the process cache.
        ObjProc = SPFRequestContext.Instance.ProcessCache(QueryTypes.OBJDEFNAME, strMMSComponentCoreUID)

        mobjResultElement = SPFRequestContext.Instance.Response.CreateElement("SchemaVersion")
        mobjReply.AppendChild(mobjResultElement)

        ' SchemaVersion is always written. It is empty when the definition is not found; otherwise
        ' it holds the SchemaRevVer property, read for the definition's OBID with the "SCHEMA"
        ' argument.
        If Not ObjProc Is Nothing Then
            Dim objdbquery As New MMSDBQueryUtilities()
            mobjResultElement.InnerText = objdbquery.GetPropertyValue(ObjProc.OBID, "SchemaRevVer", "SCHEMA")
        Else

            mobjResultElement.InnerText = ""
        End If

    End Sub


End Class
