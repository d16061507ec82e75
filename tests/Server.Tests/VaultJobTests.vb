Imports System.Collections.Specialized
Imports System.IO
Imports System.Xml
Imports Xunit

''' <summary>
''' The jobs of 002 that put files into the vault or take them out of it, run through the server
''' stand-in's start (SPFStart.modStart.Run) as the server runs them: the test writes the data,
''' request and record files, the start loads the data into a new store whose vaults lie in the
''' test's folder and runs the requests or a poll; the test reads the replies, the store and the
''' folders.
''' </summary>
Public Class VaultJobTests
    Inherits StartTestBase

    ''' <summary>The test's plant: its name names its folders in the view folder, which all tests share.</summary>
    Private ReadOnly mstrPlant As String = "PL_" & Guid.NewGuid().ToString("N").Substring(0, 8)

    Public Overrides Sub Dispose()
        For Each strFolder As String In {mstrFolder, SessionFolder, Path.Combine(Path.GetTempPath(), "SPFFileService", mstrSessionID), ViewFolder("MMSData"), ViewFolder("MMSDataProcessed"), ViewFolder("MMSDataFailed"), ViewFolder("MMSPrograms")}
            Try
                If Directory.Exists(strFolder) Then Directory.Delete(strFolder, True)
            Catch ex As IOException
            End Try
        Next
    End Sub

#Region "Helpers"

    ''' <summary>The folder of a vault of the test (the vaults' folder of StartSettings).</summary>
    Private Function VaultFolder(Optional ByVal pstrVaultName As String = "VLT_A") As String
        Return Path.Combine(mstrFolder, "vaults", pstrVaultName)
    End Function

    ''' <summary>The plant's folder in the folder given of the view folder (MMSViewDir\FileServiceDirectory).</summary>
    Private Function ViewFolder(ByVal pstrFolder As String) As String
        Return Path.Combine(Configuration.ConfigurationManager.AppSettings("MMSViewDir"), Configuration.ConfigurationManager.AppSettings("FileServiceDirectory"), pstrFolder, mstrPlant)
    End Function

    ''' <summary>Where the loader of a request finds the record's files: the session's temp folder.</summary>
    Private ReadOnly Property SessionFolder As String
        Get
            Return Path.Combine(Path.GetTempPath(), mstrSessionID)
        End Get
    End Property

    ''' <summary>
    ''' The top configuration, the login user anna, the test's plant with its vault VLT_A and machine
    ''' MCH_1, the default file type; the items given follow.
    ''' </summary>
    Private Function WriteData(ByVal ParamArray parrItems As String()) As String
        Dim strFile As String = Path.Combine(mstrFolder, "data.xml")
        File.WriteAllText(strFile, "<Container>" &
            Obj("SPFConfiguration", "CF_ConfigurationTop", "") &
            Obj("SPFLoginUser", "USR_anna", "", "<ISPFLoginUser SPFLoginName=""anna""/><IMMSOrg MMSOrgID=""ORG1""/>") &
            Obj("SPFPlant", mstrPlant, "CF_ConfigurationTop") & Obj("SPFVault", "VLT_A", "") & Obj("SPFFileType", "FT_Default", "") &
            Obj("MMSMachine", "MCH_1", mstrPlant) &
            Rel("SPFConfigurationItemVault", mstrPlant, "VLT_A") & Rel("MMSFactoryMachines", mstrPlant, "MCH_1", mstrPlant) &
            String.Join("", parrItems) & "</Container>")
        Return strFile
    End Function

    ''' <summary>Runs the start on the test's store and vaults with the arguments given; returns what it printed.</summary>
    Private Function RunStart(ByVal pintFailures As Integer, ByVal ParamArray parrArguments As String()) As String
        Dim colSettings As NameValueCollection = StartSettings(mstrFolder)
        colSettings("SessionID") = mstrSessionID
        Using objOut As New StringWriter()
            Dim intExit As Integer = SPFStart.modStart.Run(parrArguments, colSettings, objOut)
            Assert.True(intExit = pintFailures, "Exit code " & intExit & ":" & Environment.NewLine & objOut.ToString())
            Return objOut.ToString()
        End Using
    End Function

    ''' <summary>The live relationships of the rel def in the store as "UID1>UID2", sorted.</summary>
    Private Function RelsInStore(ByVal pstrRelDefUID As String) As String()
        Dim strRequest As String = WriteRequest("MMSGetRels", "<DefUID>" & pstrRelDefUID & "</DefUID>")
        Dim objReply As XmlElement = ReplyOf(RunStart(0, strRequest), strRequest)
        Return objReply.SelectNodes("Container/Rel/IRel").Cast(Of XmlElement)().Select(Function(r) r.GetAttribute("UID1") & ">" & r.GetAttribute("UID2")).OrderBy(Function(r) r, StringComparer.Ordinal).ToArray()
    End Function

    ''' <summary>The interface's element of the stored object of the UID and domain, as the serializer writes it.</summary>
    Private Function InStore(ByVal pstrUID As String, ByVal pstrDomainUID As String, ByVal pstrInterface As String) As XmlElement
        Dim strRequest As String = WriteRequest("GetObjByUIDAndDomain", "<UID>" & pstrUID & "</UID><DomainUID>" & pstrDomainUID & "</DomainUID>")
        Return DirectCast(ReplyOf(RunStart(0, strRequest), strRequest).SelectSingleNode("Container/*/" & pstrInterface), XmlElement)
    End Function

    ''' <summary>The text of the compressed file (the vault holds its files compressed).</summary>
    Private Function Decompressed(ByVal pstrFile As String) As String
        Dim strFile As String = Path.Combine(mstrFolder, "out" & Guid.NewGuid().ToString("N"))
        SPF.Utilities.FileUtilities.DeCompressFile(pstrFile, strFile)
        Return File.ReadAllText(strFile)
    End Function

    ''' <summary>What the file of the UID holds in its vault VLT_A: its vault folder and host as it records them, and its text.</summary>
    Private Function FileInVault(ByVal pstrFileUID As String, Optional ByVal pstrVaultName As String = "VLT_A") As String
        Dim objFile As XmlElement = InStore(pstrFileUID, "MMSCore", "ISPFFile")
        Assert.Equal(VaultFolder(pstrVaultName), objFile.GetAttribute("SPFFileVaultLocalPath"))
        Assert.Equal("localhost", objFile.GetAttribute("SPFVaultHostName"))
        Return Decompressed(Path.Combine(VaultFolder(pstrVaultName), objFile.GetAttribute("SPFRemoteFileName")))
    End Function

    ''' <summary>Puts the text into the vault's folder under the remote name, compressed, as the vault holds it.</summary>
    Private Sub PutInVault(ByVal pstrRemoteFileName As String, ByVal pstrText As String)
        Dim strFile As String = WriteFile(mstrFolder, "in" & Guid.NewGuid().ToString("N"), pstrText)
        Directory.CreateDirectory(VaultFolder())
        SPF.Utilities.FileUtilities.CompressFile(strFile, Path.Combine(VaultFolder(), pstrRemoteFileName))
    End Sub

    ''' <summary>Writes a file of the text into the folder (made when missing).</summary>
    Private Shared Function WriteFile(ByVal pstrFolder As String, ByVal pstrName As String, ByVal pstrText As String) As String
        Directory.CreateDirectory(pstrFolder)
        File.WriteAllText(Path.Combine(pstrFolder, pstrName), pstrText)
        Return Path.Combine(pstrFolder, pstrName)
    End Function

    ''' <summary>A scheduler and a due task of the class, whose interface that scheduler handles.</summary>
    Private Shared Function DueTask(ByVal pstrSchedulerUID As String, ByVal pstrClassDefUID As String) As String
        Return Obj("SPFScheduler", pstrSchedulerUID, "") &
            Obj(pstrClassDefUID, "TSK_1", "", "<ISPFSchedulerTask SPFSchTskStatus=""e1SchdReady"" SPFSchTskStartDate=""2024/03/05-08:00:00:000"" SPFSchTskInterval=""0""/>") &
            Rel("SPFInterfaceDefScheduler", "I" & pstrClassDefUID, pstrSchedulerUID, "")
    End Function

    ''' <summary>A routine of the plant (one of a product revision, as a routine must be).</summary>
    Private Function Routine(ByVal pstrRoutineUID As String) As String
        Return Obj("MMSProgram", pstrRoutineUID, mstrPlant, "<IMMSProgram MMSProgramProdRevUID=""REV-1""/><ISPFFileComposition/>")
    End Function

    ''' <summary>A routine of the plant with a file in the vault VLT_A (remote name r_ and the file's name).</summary>
    Private Function RoutineWithFile(ByVal pstrRoutineUID As String, ByVal pstrFileUID As String, ByVal pstrFileName As String) As String
        Return Routine(pstrRoutineUID) &
            Obj("MMSFile", pstrFileUID, mstrPlant, "<IMMSFile MMSFileFileRole=""{B3A915D3-1CFE-45FD-99AC-C638CE9282E9}""/><ISPFFile SPFLocalFileName=""" & pstrFileName & """ SPFRemoteFileName=""r_" & pstrFileName & """ SPFLocalDirectory=""C:\CMM""/>") &
            Rel("SPFFileComposition", pstrFileUID, pstrRoutineUID, mstrPlant) & Rel("SPFFileVault", pstrFileUID, "VLT_A", mstrPlant)
    End Function

#End Region

#Region "Data loading"

    <Fact>
    Public Sub AssetDataLoaderStoresTheReportWithItsFileInTheVaultAndInTheFactorysReports()
        WriteFile(SessionFolder, "r1.csv", "part;1.0")
        Dim strData As String = WriteData()
        Dim strCount As String = "<QueryCount>2</QueryCount>"
        Dim strBefore As String = WriteRequest("MMSWebGetReportDataCount", strCount, mstrPlant)
        Dim strRequest As String = WriteRequest("MMSAssetDataLoader", "<FactoryName>" & mstrPlant & "</FactoryName><MachineName>MCH_1</MachineName>" &
            "<MachineStatusRecord StatusType=""Report""><User Name=""anna""/><Routine Name=""PRG_1""/>" &
            "<Report Name=""r1.csv"" Time=""2024/03/05-10:30:00:000"" InTolCount=""5"" SerialNo=""S9""/><Report Time=""2024/03/05-10:30:00:000""/></MachineStatusRecord>")
        Dim strAfter As String = WriteRequest("MMSWebGetReportDataCount", strCount, mstrPlant)

        Dim strOutput As String = RunStart(0, "-data", strData, strBefore, strRequest, strAfter)

        ' The factory's reports kept by the cache: none before, then the two new ones (the one without a file too, which the store's query for reports with files would not find).
        Dim strReportName As String = "anna--MCH_1--PRG_1--0--5--0--S9--20240305103000--0.csv"
        Assert.Empty(ReplyOf(strOutput, strBefore).SelectNodes("Container/MMSReport"))
        Assert.Equal({"anna--MCH_1--PRG_1--0--0--0----20240305103000--1", strReportName},
            ReplyOf(strOutput, strAfter).SelectNodes("Container/MMSReport/IMMSReport/@MMSReportReportFile").Cast(Of XmlNode)().Select(Function(n) n.Value).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray())
        Dim colFiles As String() = RelsInStore("SPFFileComposition")
        Assert.Single(colFiles)
        Dim strFileUID As String = colFiles(0).Split(">"c)(0)
        Assert.Equal("part;1.0", FileInVault(strFileUID))
        Assert.Equal(strReportName, InStore(strFileUID, "MMSCore", "IObject").GetAttribute("Name"))
        Assert.Equal({strFileUID & ">VLT_A"}, RelsInStore("SPFFileVault"))
    End Sub

    <Fact>
    Public Sub AssetDataLoaderPutsTheRoutinesFilesInTheVaultAndThenReplacesAFileOfTheSameName()
        Dim strData As String = WriteData(Obj("SPFVault", "VLT_MMSVault", ""), Routine("PRG_1"))
        Dim strRecord As String = "<FactoryName>" & mstrPlant & "</FactoryName><MachineName>MCH_1</MachineName>" &
            "<MachineStatusRecord StatusType=""RoutineFiles""><User Name=""anna""/><Routine Name=""PRG_1""/><Files><File Name=""p1.prg""/></Files></MachineStatusRecord>"
        Dim strFirst As String = WriteRequest("MMSAssetDataLoader", strRecord)
        Dim strSecond As String = WriteRequest("MMSAssetDataLoader", strRecord)
        WriteFile(SessionFolder, "p1.prg", "version 1")
        RunStart(0, "-data", strData, strFirst)
        Dim strFirstFile As String = RelsInStore("SPFFileComposition").Single().Split(">"c)(0)
        WriteFile(SessionFolder, "p1.prg", "version 2")

        RunStart(0, strSecond)

        ' The routine found by its name and put into the record's factory; the file of the second record alone composed into it.
        Dim strSecondFile As String = RelsInStore("SPFFileComposition").Single().Replace(">PRG_1", "")
        Assert.NotEqual(strFirstFile, strSecondFile)
        Assert.Equal("version 2", FileInVault(strSecondFile, "VLT_MMSVault"))
        Assert.Equal("version 1", FileInVault(strFirstFile, "VLT_MMSVault"))
        Assert.Equal({mstrPlant & ">PRG_1"}, RelsInStore("MMSFactoryPrograms").Distinct().ToArray())
    End Sub

    <Fact>
    Public Sub AssetDataLoaderGivesOnlyItsOwnFileTheDownloadPathOfAFile()
        Dim strData As String = WriteData(Obj("SPFVault", "VLT_MMSVault", ""), Routine("PRG_1"))
        Dim strRequest As String = WriteRequest("MMSAssetDataLoader", "<FactoryName>" & mstrPlant & "</FactoryName><MachineName>MCH_1</MachineName>" &
            "<MachineStatusRecord StatusType=""RoutineFiles""><User Name=""anna""/><Routine Name=""PRG_1""/><Files><File Name=""p1.prg"" DownloadPath=""D:\CMM""/><File Name=""p2.prg""/></Files></MachineStatusRecord>")
        WriteFile(SessionFolder, "p1.prg", "program 1")
        WriteFile(SessionFolder, "p2.prg", "program 2")

        RunStart(0, "-data", strData, strRequest)

        Dim colDirectories = RelsInStore("SPFFileComposition").Select(Function(r) InStore(r.Split(">"c)(0), "MMSCore", "ISPFFile")).ToDictionary(Function(f) f.GetAttribute("SPFLocalFileName"), Function(f) f.GetAttribute("SPFLocalDirectory"))
        Assert.Equal("D:\CMM", colDirectories("p1.prg"))
        Assert.Equal(New DirectoryInfo(SessionFolder).FullName, colDirectories("p2.prg"))
    End Sub

    <Fact>
    Public Sub DataLoaderPollLoadsTheMachinesRecordFilesAndMovesThemToTheProcessedFolder()
        Dim strMachineFolder As String = Path.Combine(ViewFolder("MMSData"), "MCH_1")
        WriteFile(strMachineFolder, "r1.csv", "part;1.0")
        WriteFile(strMachineFolder, "MMSData_1.xml", "<MachineStatusRecord StatusType=""Report""><User Name=""anna""/><Routine Name=""PRG_1""/>" &
            "<Report Name=""r1.csv"" Time=""2024/03/05-10:30:00:000""/></MachineStatusRecord>")
        Dim strData As String = WriteData(DueTask("MMSScheduler", "MMSDataLoaderSchedulerTask"))

        RunStart(0, "-data", strData, "-poll", "MMSScheduler")

        Assert.Empty(Directory.GetFiles(strMachineFolder))
        Dim strProcessed As String = Path.Combine(ViewFolder("MMSDataProcessed"), "MCH_1")
        Assert.Equal({"MMSData_1.xml", "r1.csv"}, Directory.GetFiles(strProcessed).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray())
        Assert.Equal("part;1.0", FileInVault(RelsInStore("SPFFileComposition").Single().Split(">"c)(0)))
    End Sub

    <Fact>
    Public Sub DataLoaderPollSendsARefusedRecordFileToTheFailedFolderWithItsLog()
        Dim strMachineFolder As String = Path.Combine(ViewFolder("MMSData"), "MCH_1")
        WriteFile(strMachineFolder, "MMSData_2.xml", "<MachineStatusRecord StatusType=""RoutineFiles""><User Name=""anna""/><Routine Name=""PRG_1""/>" &
            "<Files><File Name=""missing.prg""/></Files></MachineStatusRecord>")
        Dim strData As String = WriteData(Obj("SPFVault", "VLT_MMSVault", ""), Routine("PRG_1"), DueTask("MMSScheduler", "MMSDataLoaderSchedulerTask"))

        RunStart(0, "-data", strData, "-poll", "MMSScheduler")

        Dim strFailed As String = Path.Combine(ViewFolder("MMSDataFailed"), "MCH_1")
        Assert.True(File.Exists(Path.Combine(strFailed, "MMSData_2.xml")))
        Assert.Contains("Routine file doesn't exist", File.ReadAllText(Path.Combine(strFailed, "MMSData_2_log.xml")))
        Assert.Empty(Directory.GetFiles(strMachineFolder))
        Assert.Empty(RelsInStore("MMSFactoryPrograms"))
    End Sub

#End Region

#Region "Routines for the machines"

    <Fact>
    Public Sub PartProgramPollWritesEachMachinesRoutineFilesFromTheVaultWithTheirContent()
        PutInVault("r_p1.prg", "program 1")
        Dim strData As String = WriteData(DueTask("MMSScheduler", "MMSPartProgramSchedulerTask"), RoutineWithFile("PRG_1", "FIL_1", "p1.prg"),
            Rel("MMSMachinePrograms", "MCH_1", "PRG_1", mstrPlant))

        RunStart(0, "-data", strData, "-poll", "MMSScheduler")

        Dim strMachineFolder As String = Path.Combine(ViewFolder("MMSPrograms"), "MCH_1")
        Assert.Equal("program 1", Decompressed(Path.Combine(strMachineFolder, "PRG_1", "p1.prg")))
        Dim objContent As New XmlDocument()
        objContent.Load(Path.Combine(strMachineFolder, "content.xml"))
        Assert.Equal("True", objContent.DocumentElement.GetAttribute("FileCompressed"))
        Dim objFile As XmlElement = DirectCast(objContent.SelectSingleNode("PartPrograms/PartProgram[@Name='PRG_1']/File"), XmlElement)
        Assert.EndsWith("/p1.prg", objFile.GetAttribute("URL"))
        Assert.Equal("C:\CMM", objFile.GetAttribute("DownloadPath"))
    End Sub

#End Region

#Region "Files"

    <Fact>
    Public Sub ADeletedFileFindsItsVaultBeforeTheDeleteAndLeavesItsVault()
        PutInVault("r_p1.prg", "program 1")
        PutInVault("r_p2.prg", "program 2")
        Dim strData As String = WriteData(Obj("SPFPlant", "PL_Other", "CF_ConfigurationTop"), RoutineWithFile("PRG_1", "FIL_1", "p1.prg"),
            Rel("MMSFactoryPrograms", mstrPlant, "PRG_1", mstrPlant),
            Obj("MMSFile", "FIL_2", "PL_Other", "<ISPFFile SPFLocalFileName=""p2.prg"" SPFRemoteFileName=""r_p2.prg""/>"), Rel("SPFFileVault", "FIL_2", "VLT_A", "PL_Other"))
        Dim strRequest As String = WriteRequest("MMSDeleteFactoryWithData", "<FactoryUID>" & mstrPlant & "</FactoryUID><DeleteTransition>Delete</DeleteTransition>", mstrPlant)

        RunStart(0, "-data", strData, strRequest)

        ' FIL_1 recorded no vault folder: its layer (ISPFFileDefault1) took it from its vault as it was deleted.
        Assert.Equal({"r_p2.prg"}, Directory.GetFiles(VaultFolder()).Select(Function(f) Path.GetFileName(f)).ToArray())
        Assert.Equal({"FIL_2>VLT_A"}, RelsInStore("SPFFileVault"))
    End Sub

#End Region

End Class
