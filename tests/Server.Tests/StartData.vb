Imports System.Collections.Specialized
Imports System.IO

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

    ''' <summary>An object as the serializer writes it.</summary>
    Friend Function Obj(ByVal pstrClassDefUID As String, ByVal pstrUID As String, ByVal pstrConfig As String, Optional ByVal pstrMore As String = "", Optional ByVal pstrIObject As String = "") As String
        Return "<" & pstrClassDefUID & "><IObject UID=""" & pstrUID & """ Name=""" & pstrUID & """ Config=""" & pstrConfig & """ " & pstrIObject & "/>" & pstrMore & "</" & pstrClassDefUID & ">"
    End Function

    Friend Function Rel(ByVal pstrRelDefUID As String, ByVal pstrUID1 As String, ByVal pstrUID2 As String, Optional ByVal pstrConfig As String = "CF_ConfigurationTop", Optional ByVal pstrIObject As String = "") As String
        Return "<Rel><IObject UID=""" & pstrUID1 & "." & pstrUID2 & """ Config=""" & pstrConfig & """ " & pstrIObject & "/><IRel DefUID=""" & pstrRelDefUID & """ UID1=""" & pstrUID1 & """ UID2=""" & pstrUID2 & """/></Rel>"
    End Function

End Module
