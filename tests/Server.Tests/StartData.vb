Imports System.Collections.Specialized
Imports System.IO
Imports System.Xml
Imports Xunit

''' <summary>
''' Items of a data file for the start, in the form the serializer writes (the form the start loads).
''' </summary>
Friend Module StartData

    ''' <summary>
    ''' The start's settings for a test folder: the tests' App.config (the server's settings the project
    ''' reads, which the start writes into the site's web.config), the test's store, site, mail folder and
    ''' vaults, the plug-ins, the login user anna and the server's URL.
    ''' </summary>
    Friend Function StartSettings(ByVal pstrFolder As String) As NameValueCollection
        Dim colSettings As New NameValueCollection(Configuration.ConfigurationManager.AppSettings)
        colSettings("StoreFile") = Path.Combine(pstrFolder, "store.db")
        colSettings("PlugInFolder") = "."
        colSettings("PlugIns") = "MMSServerModule.dll;TCIntServerModule.dll"
        colSettings("SchemaFiles") = "MMSSchema.xml;TCIntSchema.xml"
        colSettings("LoginUser") = "anna"
        colSettings("ServerURL") = "http://localhost/MMSServer/ServerRequest.asmx"
        colSettings("AppPath") = Path.Combine(pstrFolder, "SPFFiles", "Web", "Sites", "MMSServer")
        colSettings("SMTPPickupFolder") = Path.Combine(pstrFolder, "Mail")
        colSettings("SPFVaultFolder") = Path.Combine(pstrFolder, "vaults")
        Return colSettings
    End Function

    ''' <summary>What the start printed for the request file (pstrMark: the rest of its header, e.g. a sent request's): the XML after its "== file" line.</summary>
    Friend Function ReplyOf(ByVal pstrOutput As String, ByVal pstrRequestFile As String, Optional ByVal pstrMark As String = ":") As XmlElement
        Dim intStart As Integer = pstrOutput.IndexOf("== " & pstrRequestFile & pstrMark, StringComparison.Ordinal)
        Assert.True(intStart >= 0, "No reply of " & pstrRequestFile & " in:" & Environment.NewLine & pstrOutput)
        intStart = pstrOutput.IndexOf(ControlChars.Lf, intStart) + 1
        Dim intEnd As Integer = pstrOutput.IndexOf(ControlChars.Lf & "== ", intStart, StringComparison.Ordinal)
        Dim objDocument As New XmlDocument()
        objDocument.LoadXml(If(intEnd < 0, pstrOutput.Substring(intStart), pstrOutput.Substring(intStart, intEnd - intStart)))
        Return objDocument.DocumentElement
    End Function

    ''' <summary>The tree of the reply's structure as "UID(child,child)" text, children sorted.</summary>
    Friend Function Tree(ByVal pobjReply As XmlElement) As String
        Dim colUIDs As New Dictionary(Of String, String)
        For Each objIdentity As XmlElement In pobjReply.SelectNodes("Container/*/IObject")
            colUIDs(objIdentity.GetAttribute("OBID")) = objIdentity.GetAttribute("UID")
        Next
        Return TreeOf(DirectCast(pobjReply.SelectSingleNode("Container/Structure"), XmlElement), colUIDs)
    End Function

    Friend Function TreeOf(ByVal pobjNode As XmlElement, ByVal pcolUIDs As Dictionary(Of String, String)) As String
        Dim colChildren As New List(Of String)
        For Each objChild As XmlElement In pobjNode.SelectNodes("obj")
            colChildren.Add(TreeOf(objChild, pcolUIDs))
        Next
        Dim strUID As String = If(pobjNode.Name = "obj", pcolUIDs(pobjNode.GetAttribute("obid")), "")
        Return strUID & If(colChildren.Count = 0, "", "(" & String.Join(",", colChildren.OrderBy(Function(c) c, StringComparer.Ordinal)) & ")")
    End Function

    ''' <summary>An object as the serializer writes it.</summary>
    Friend Function Obj(ByVal pstrClassDefUID As String, ByVal pstrUID As String, ByVal pstrConfig As String, Optional ByVal pstrMore As String = "", Optional ByVal pstrIObject As String = "") As String
        Return "<" & pstrClassDefUID & "><IObject UID=""" & pstrUID & """ Name=""" & pstrUID & """ Config=""" & pstrConfig & """ " & pstrIObject & "/>" & pstrMore & "</" & pstrClassDefUID & ">"
    End Function

    Friend Function Rel(ByVal pstrRelDefUID As String, ByVal pstrUID1 As String, ByVal pstrUID2 As String, Optional ByVal pstrConfig As String = "CF_ConfigurationTop", Optional ByVal pstrIObject As String = "") As String
        Return "<Rel><IObject UID=""" & pstrUID1 & "." & pstrUID2 & """ Config=""" & pstrConfig & """ " & pstrIObject & "/><IRel DefUID=""" & pstrRelDefUID & """ UID1=""" & pstrUID1 & """ UID2=""" & pstrUID2 & """/></Rel>"
    End Function

End Module

''' <summary>
''' A test class of runs of the start: its own folder (under the temporary folder, named for the class),
''' removed after each test, and the session of its runs.
''' </summary>
Public MustInherit Class StartTestBase
    Implements IDisposable

    Protected ReadOnly mstrFolder As String
    ''' <summary>The session of the test's runs of the start.</summary>
    Protected ReadOnly mstrSessionID As String = Guid.NewGuid().ToString("N")

    Protected Sub New()
        mstrFolder = Path.Combine(Path.GetTempPath(), Me.GetType().Name, Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(mstrFolder)
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(mstrFolder, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>A request file in the test's folder for the API with the elements given (in the configuration item named).</summary>
    Protected Function WriteRequest(ByVal pstrApi As String, ByVal pstrElements As String, Optional ByVal pstrConfig As String = "") As String
        Dim strFile As String = Path.Combine(mstrFolder, pstrApi & Guid.NewGuid().ToString("N").Substring(0, 6) & ".xml")
        File.WriteAllText(strFile, "<Query API=""" & pstrApi & """" & If(pstrConfig = "", "", " Config=""" & pstrConfig & """") & ">" & pstrElements & "</Query>")
        Return strFile
    End Function

End Class
