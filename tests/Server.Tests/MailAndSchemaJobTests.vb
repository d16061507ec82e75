Imports System.Collections.Specialized
Imports System.IO
Imports System.Text
Imports System.Xml
Imports Xunit

''' <summary>
''' The jobs of 002 that send mail (the password reset of ValidateUser, the creation mail of a new MMS
''' user) and the component schema check (MMSImportSchemas, the login), run through the server
''' stand-in's start on a new store per test. The mail arrives in the test's pick-up folder (the
''' start's SMTPPickupFolder setting), one .eml file a message, where the test reads it.
''' </summary>
Public Class MailAndSchemaJobTests
    Inherits StartTestBase

#Region "Helpers"

    ''' <summary>The top configuration, the login user anna and the items given.</summary>
    Private Function WriteData(ByVal ParamArray parrItems As String()) As String
        Dim strFile As String = Path.Combine(mstrFolder, "data" & Guid.NewGuid().ToString("N").Substring(0, 6) & ".xml")
        File.WriteAllText(strFile, "<Container>" &
            Obj("SPFConfiguration", "CF_ConfigurationTop", "") &
            Obj("SPFLoginUser", "USR_anna", "", "<ISPFLoginUser SPFLoginName=""anna""/><IMMSOrg MMSOrgID=""ORG1""/>") &
            String.Join("", parrItems) & "</Container>")
        Return strFile
    End Function

    ''' <summary>Runs the start on the test's store with the data file and the requests; returns what it printed.</summary>
    Private Function RunStart(ByVal pintFailures As Integer, ByVal pstrData As String, ByVal ParamArray parrRequests As String()) As String
        Return RunStartAs("anna", pintFailures, pstrData, parrRequests)
    End Function

    ''' <summary>
    ''' Runs the start as the login user given, in a server process whose component schema check has not
    ''' run yet (the check marks itself done for the process: each run of the start is a new one).
    ''' </summary>
    Private Function RunStartAs(ByVal pstrUser As String, ByVal pintFailures As Integer, ByVal pstrData As String, ByVal ParamArray parrRequests As String()) As String
        GetType(SPF.Server.Utilities.MMSSchemaUtilities).GetField("mbSchemaChecked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, False)
        Dim colSettings As NameValueCollection = StartSettings(mstrFolder)
        colSettings("LoginUser") = pstrUser
        Dim colArguments As New List(Of String)
        If pstrData IsNot Nothing Then colArguments.AddRange({"-data", pstrData})
        colArguments.AddRange(parrRequests)
        Using objOut As New StringWriter()
            Dim intExit As Integer = SPFStart.modStart.Run(colArguments.ToArray(), colSettings, objOut)
            Assert.True(intExit = pintFailures, "Exit code " & intExit & ":" & Environment.NewLine & objOut.ToString())
            Return objOut.ToString()
        End Using
    End Function

    ''' <summary>The stored object of the UID and domain as the serializer writes it (asked of GetObjByUIDAndDomain).</summary>
    Private Function ObjectInStore(ByVal pstrUID As String, ByVal pstrDomainUID As String) As XmlElement
        Dim strRequest As String = WriteRequest("GetObjByUIDAndDomain", "<UID>" & pstrUID & "</UID><DomainUID>" & pstrDomainUID & "</DomainUID>")
        Return DirectCast(ReplyOf(RunStart(0, Nothing, strRequest), strRequest).SelectSingleNode("Container/*"), XmlElement)
    End Function

    ''' <summary>The mails that arrived, each as {To, Subject, Body}.</summary>
    Private Function Mails() As String()()
        Dim strFolder As String = Path.Combine(mstrFolder, "Mail")
        If Not Directory.Exists(strFolder) Then Return New String()() {}
        Return Directory.GetFiles(strFolder, "*.eml").Select(Function(f) ReadMail(File.ReadAllText(f))).ToArray()
    End Function

    ''' <summary>A message as the pick-up folder holds it: headers, a blank line, the body (base64 when it is not plain ASCII), its end of line left out.</summary>
    Private Shared Function ReadMail(ByVal pstrText As String) As String()
        Dim intBody As Integer = pstrText.IndexOf(vbCrLf & vbCrLf, StringComparison.Ordinal)
        Dim colHeaders As String() = pstrText.Substring(0, intBody).Split({vbCrLf}, StringSplitOptions.None)
        Dim strBody As String = pstrText.Substring(intBody + 4)
        If colHeaders.Contains("Content-Transfer-Encoding: base64") Then strBody = Encoding.UTF8.GetString(Convert.FromBase64String(strBody))
        Dim objHeader As Func(Of String, String) = Function(n) colHeaders.First(Function(h) h.StartsWith(n & ": ")).Substring(n.Length + 2)
        Return {objHeader("To"), objHeader("Subject"), strBody.TrimEnd()}
    End Function

#End Region

#Region "Mail"

    <Fact>
    Public Sub ResetCodeMailedToTheUserSetsTheNewPassword()
        Dim strData As String = WriteData(Obj("SPFLoginUser", "USR_ben", "", "<ISPFLoginUser SPFLoginName=""ben"" SPFPassword=""old"" SPFEmailAddress=""ben@localhost""/><IMMSOrg MMSOrgID=""ORG1""/>"))
        RunStart(0, strData, WriteRequest("ValidateUser", "<UserAction>SendResetCode</UserAction><UserName>ben</UserName>"))
        Dim colMail As String() = Mails().Single()
        Assert.Equal({"ben@localhost", "SMART Quality verification code"}, colMail.Take(2).ToArray())
        Dim strCode As String = colMail(2).Split({vbCrLf}, StringSplitOptions.None)(3)

        RunStart(0, Nothing, WriteRequest("ValidateUser", "<UserAction>ResetPassword</UserAction><NewPassword>new</NewPassword><ResetCode>" & strCode & "</ResetCode>"))

        Assert.Equal("new", DirectCast(ObjectInStore("USR_ben", "ADMIN").SelectSingleNode("ISPFLoginUser"), XmlElement).GetAttribute("SPFPassword"))
    End Sub

    <Fact>
    Public Sub ResetRefusesAWrongCodeAndAUserWithoutMailAddress()
        Dim strData As String = WriteData(Obj("SPFLoginUser", "USR_ben", "", "<ISPFLoginUser SPFLoginName=""ben"" SPFPassword=""old""/><IMMSOrg MMSOrgID=""ORG1""/>"))
        Dim strSend As String = WriteRequest("ValidateUser", "<UserAction>SendResetCode</UserAction><UserName>ben</UserName>")
        Dim strReset As String = WriteRequest("ValidateUser", "<UserAction>ResetPassword</UserAction><NewPassword>new</NewPassword><ResetCode>000000</ResetCode>")

        Dim strOutput As String = RunStart(2, strData, strSend, strReset)

        Assert.Equal("User doesn't have an email address set in the account.", ReplyOf(strOutput, strSend).InnerText)
        Assert.Equal("Token has expired or not valid. Please re-submit password reset request.", ReplyOf(strOutput, strReset).InnerText)
        Assert.Empty(Mails())
        Assert.Equal("old", DirectCast(ObjectInStore("USR_ben", "ADMIN").SelectSingleNode("ISPFLoginUser"), XmlElement).GetAttribute("SPFPassword"))
    End Sub

    <Fact>
    Public Sub NewMMSUserGetsTheCreationMailWithItsValuesFilledIn()
        Dim strData As String = WriteData(
            "<SPFEmailDef><IObject UID=""EML_1"" Name=""MMSObjectCreationSPFLoginUser""/><ISPFEmailDef SPFSubjectText=""Your account"" SPFBodyText=""User $ISPFLoginUser.SPFLoginName$NL$Password $ISPFLoginUser.SPFPassword$NL$At $SMARTQualityURL""/></SPFEmailDef>",
            Obj("SPFLoginUser", "USR_ben", "", "<ISPFLoginUser SPFLoginName=""ben"" SPFPassword=""pw1"" SPFEmailAddress=""ben@localhost""/><IMMSOrg MMSOrgID=""ORG1""/><IMMSUser/>"))

        RunStart(0, strData)

        Assert.Equal({"ben@localhost", "Your account", "User ben" & vbCrLf & "Password pw1" & vbCrLf & "At SMART Quality: http://localhost/SmartQuality/"}, Mails().Single())
    End Sub

#End Region

#Region "Component schema"

    ''' <summary>The superuser and, when given, the store's component schema object of the version.</summary>
    Private Function WriteSchemaData(Optional ByVal pstrStoreVersion As String = Nothing) As String
        Return WriteData(Obj("SPFLoginUser", "USR_superuser", "", "<ISPFLoginUser SPFLoginName=""superuser""/><IMMSOrg MMSOrgID=""ORG1""/>"),
            If(pstrStoreVersion Is Nothing, "", "<CompSchema><IObject UID=""MMSComponentCore"" Name=""MMSComponentCore""/><ISchemaObj SchemaRevVer=""" & pstrStoreVersion & """/></CompSchema>"))
    End Function

    ''' <summary>The store's component schema objects, each as "OBID SchemaRevVer", after MMSImportSchemas by the superuser.</summary>
    Private Function SchemaAfterImport(ByVal pstrData As String) As String()
        Dim strStored As String = WriteRequest("GetObjByUIDAndDomain", "<UID>MMSComponentCore</UID><DomainUID>SCHEMA</DomainUID>")
        Dim objReply As XmlElement = ReplyOf(RunStartAs("superuser", 0, pstrData, WriteRequest("MMSImportSchemas", ""), strStored), strStored)
        Return objReply.SelectNodes("Container/CompSchema").Cast(Of XmlNode)().Select(
            Function(o) o.SelectSingleNode("IObject/@OBID").Value & " " & o.SelectSingleNode("ISchemaObj/@SchemaRevVer").Value).ToArray()
    End Function

    <Fact>
    Public Sub ImportSchemasLoadsTheComponentSchemaOnANewStoreAndFindsItUpToDateNext()
        Dim colLoaded As String() = SchemaAfterImport(WriteSchemaData())

        Assert.EndsWith(" 01.00", colLoaded.Single())
        Assert.Equal(colLoaded, SchemaAfterImport(Nothing))
    End Sub

    <Fact>
    Public Sub ImportSchemasBringsAnOlderStoreUpToTheFileAndLeavesANewerOne()
        Assert.EndsWith(" 01.00", SchemaAfterImport(WriteSchemaData("00.09")).Single())
        File.Delete(Path.Combine(mstrFolder, "store.db"))

        Assert.EndsWith(" 01.01", SchemaAfterImport(WriteSchemaData("01.01")).Single())
    End Sub

#End Region

End Class
