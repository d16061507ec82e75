Imports System.Collections.Specialized
Imports System.IO
Imports System.Xml
Imports Xunit

''' <summary>
''' 003's jobs that start outside programs (files for view, 3-D views, CAD conversion, the PLM tasks) and
''' 002's CAD file append, run through the server stand-in's start (SPFStart.modStart.Run) on a new store
''' per test, with the stand-ins of the programs put where the plug-ins start them: 7za.exe and
''' CADConverter.exe in the test's site, PcDmisCADConverter.exe, TC_MMS_Download.exe and TC_MMS_Link.bat in
''' the folders of the tests' App.config (CADConverterPath, TC_MMS_Download_Path, TC_MMS_Link_Path).
''' </summary>
Public Class Api003FileJobTests
    Implements IDisposable

    Private ReadOnly mstrFolder As String = Path.Combine(Path.GetTempPath(), "Api003FileJobTests", Guid.NewGuid().ToString("N"))
    ''' <summary>The session of the test's runs of the start.</summary>
    Private ReadOnly mstrSessionID As String = Guid.NewGuid().ToString("N")
    Private ReadOnly mstrSite As String

    Public Sub New()
        Directory.CreateDirectory(mstrFolder)
        mstrSite = StartSettings(mstrFolder)("AppPath")
        ' The programs of the site (as its installation puts them) and of the settings' folders.
        Dim strBin As String = AppDomain.CurrentDomain.BaseDirectory
        PutProgram(Path.Combine(strBin, "7za.exe"), Path.Combine(mstrSite, "7-Zip", "7za.exe"))
        PutProgram(Path.Combine(strBin, "CADConverter.exe"), Path.Combine(mstrSite, "CADConverter", "CADConverter.exe"))
        PutProgram(Path.Combine(strBin, "CADConverter.exe"), Path.Combine(Setting("CADConverterPath"), "PcDmisCADConverter.exe"))
        PutProgram(Path.Combine(strBin, "TC_MMS_Download.exe"), Path.Combine(Setting("TC_MMS_Download_Path"), "TC_MMS_Download.exe"))
        PutProgram(Path.Combine(strBin, "TC_MMS_Link.bat"), Path.Combine(Setting("TC_MMS_Link_Path"), "TC_MMS_Link.bat"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(mstrFolder, True)
        Catch ex As IOException
        End Try
    End Sub

#Region "Helpers"

    Private Shared Function Setting(ByVal pstrKey As String) As String
        Return Configuration.ConfigurationManager.AppSettings(pstrKey)
    End Function

    Private Shared Sub PutProgram(ByVal pstrFrom As String, ByVal pstrTo As String)
        Directory.CreateDirectory(Path.GetDirectoryName(pstrTo))
        If Not File.Exists(pstrTo) OrElse File.GetLastWriteTimeUtc(pstrTo) < File.GetLastWriteTimeUtc(pstrFrom) Then File.Copy(pstrFrom, pstrTo, True)
    End Sub

    ''' <summary>The top configuration with the vault VLT_1, the login user anna; the items given follow.</summary>
    Private Function WriteData(ByVal ParamArray parrItems As String()) As String
        Dim strFile As String = Path.Combine(mstrFolder, "data" & Guid.NewGuid().ToString("N").Substring(0, 6) & ".xml")
        File.WriteAllText(strFile, "<Container>" &
            Obj("SPFConfiguration", "CF_ConfigurationTop", "") &
            Obj("SPFLoginUser", "USR_anna", "", "<ISPFLoginUser SPFLoginName=""anna""/><IMMSOrg MMSOrgID=""ORG1""/>") &
            String.Join("", parrItems) & "</Container>")
        Return strFile
    End Function

    ''' <summary>Writes the request file of the API with the query's elements given.</summary>
    Private Function WriteRequest(ByVal pstrApi As String, ByVal pstrElements As String) As String
        Dim strFile As String = Path.Combine(mstrFolder, pstrApi & Guid.NewGuid().ToString("N").Substring(0, 6) & ".xml")
        File.WriteAllText(strFile, "<Query API=""" & pstrApi & """>" & pstrElements & "</Query>")
        Return strFile
    End Function

    ''' <summary>Runs the start on the test's store with the arguments; returns what it printed.</summary>
    Private Function RunStart(ByVal pintFailures As Integer, ByVal ParamArray parrArguments As String()) As String
        Dim colSettings As NameValueCollection = StartSettings(mstrFolder)
        colSettings("SessionID") = mstrSessionID
        colSettings("SPFVaultFolder") = Path.Combine(mstrFolder, "Vault")
        Using objOut As New StringWriter()
            Dim intExit As Integer = SPFStart.modStart.Run(parrArguments, colSettings, objOut)
            Assert.True(intExit = pintFailures, "Exit code " & intExit & ":" & Environment.NewLine & objOut.ToString())
            Return objOut.ToString()
        End Using
    End Function

    ''' <summary>What the start printed for the request file (or "poll"): the XML after its "== .." line.</summary>
    Private Shared Function ReplyOf(ByVal pstrOutput As String, ByVal pstrRequestFile As String) As XmlElement
        Dim intStart As Integer = pstrOutput.IndexOf("== " & pstrRequestFile, StringComparison.Ordinal)
        Assert.True(intStart >= 0, "No reply of " & pstrRequestFile & " in:" & Environment.NewLine & pstrOutput)
        intStart = pstrOutput.IndexOf(ControlChars.Lf, intStart) + 1
        Dim intEnd As Integer = pstrOutput.IndexOf(ControlChars.Lf & "== ", intStart, StringComparison.Ordinal)
        Dim objDocument As New XmlDocument()
        objDocument.LoadXml(If(intEnd < 0, pstrOutput.Substring(intStart), pstrOutput.Substring(intStart, intEnd - intStart)))
        Return objDocument.DocumentElement
    End Function

    ''' <summary>The stored object of the UID and domain as the serializer writes it (Nothing when there is none).</summary>
    Private Function ObjectInStore(ByVal pstrUID As String, ByVal pstrDomainUID As String) As XmlElement
        Dim strRequest As String = WriteRequest("GetObjByUIDAndDomain", "<UID>" & pstrUID & "</UID><DomainUID>" & pstrDomainUID & "</DomainUID>")
        Return DirectCast(ReplyOf(RunStart(0, strRequest), strRequest).SelectSingleNode("Container/*"), XmlElement)
    End Function

    ''' <summary>A folder of the view folder (MMSViewDir, its FileServiceDirectory).</summary>
    Private Function ViewFolder(ByVal pstrSubFolder As String) As String
        Return Directory.CreateDirectory(Path.Combine(Setting("MMSViewDir"), Setting("FileServiceDirectory"), pstrSubFolder)).FullName
    End Function

#End Region

#Region "3-D views"

    <Fact>
    Public Sub AViewFileIsZippedWhenItsViewIsCreatedAndGoesWithTheView()
        Dim strName As String = Guid.NewGuid().ToString("N")
        Dim strObj As String = Path.Combine(ViewFolder("myVR"), strName & ".obj")
        File.WriteAllText(strObj, "o part" & ControlChars.Lf & "v 1 2 3" & ControlChars.Lf)
        Dim strData As String = WriteData(Obj("MMSmyVRView", "VW_1", "CF_ConfigurationTop", "<IMMSmyVRView MMSmyVRViewRemoteFileName=""" & strName & ".obj""/>"))

        RunStart(0, "-data", strData)

        Dim strZip As String = Path.ChangeExtension(strObj, ".zip")
        Assert.Equal(strName & ".zip", DirectCast(ObjectInStore("VW_1", "MMSCore").SelectSingleNode("IMMSmyVRView"), XmlElement).GetAttribute("MMSmyVRViewRemoteFileName"))
        Using objZip As Compression.ZipArchive = Compression.ZipFile.OpenRead(strZip)
            Assert.Equal({strName & ".obj"}, objZip.Entries.Select(Function(e) e.FullName).ToArray())
        End Using

        Dim strDelete As String = WriteRequest("MMSDeleteObject", "<Object><MMSmyVRView><IObject UID=""VW_1""/></MMSmyVRView></Object>")
        RunStart(0, strDelete)

        Assert.False(File.Exists(strZip) OrElse File.Exists(strObj))
    End Sub

#End Region

#Region "PLM tasks"

    ''' <summary>
    ''' The link tool is a batch file that Mono can't run (Process.Start of a .bat through the Windows
    ''' shell): the task is followed up to that call, whose failure it only traces, and is processed.
    ''' </summary>
    <Fact>
    Public Sub APLMXMLPullIsProcessedThoughTheLinkToolFails()
        Dim strData As String = WriteData(
            Obj("SPFScheduler", "TCScheduler", ""),
            Obj("SPFSchedulerTask", "TSK_Pull", "", "<ISPFSchedulerTask SPFSchTskStatus=""e1SchdReady"" SPFSchTskStartDate=""2024/03/05-08:00:00:000""/><IMMSPLMXMLPullingTask/>"),
            Rel("SPFInterfaceDefScheduler", "IMMSPLMXMLPullingTask", "TCScheduler", ""))

        Dim objPoll As XmlElement = ReplyOf(RunStart(0, "-data", strData, "-poll", "TCScheduler"), "poll")

        Assert.Equal({"TSK_Pull"}, objPoll.SelectNodes("Task/@UID").Cast(Of XmlNode)().Select(Function(n) n.Value).ToArray())
        Assert.Equal("e1SchdProcessed", DirectCast(ObjectInStore("TSK_Pull", "ADMIN").SelectSingleNode("ISPFSchedulerTask"), XmlElement).GetAttribute("SPFSchTskStatus"))
    End Sub

#End Region

End Class
