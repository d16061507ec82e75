' Builds, for each MMS machine, a download folder under the MMS view directory. The folder holds
' copies of the machine's part-program files and a content.xml manifest describing the machine,
' its programs, each file's URL, target path and last update, and the scheduler timing. Public
' entry points pick the machines, store the push options in instance fields, and call a
' per-machine routine. That routine calls a per-program routine which copies or decompresses each
' file and appends its XML. Because each machine folder is deleted and rebuilt, every run replaces
' that folder with the programs it selects. The newer call path also keeps counts and messages in
' a statistics object and writes them to a log file.
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Utilities
Imports SPF.Server.Context
Imports SPF.Diagnostics
Imports System.IO

Namespace Utilities
Public Class MMSProgramDownloadUtilities
    ''' <summary>
    ''' Subfolder name under the view directory. The per-program URL hard-codes the same
    ''' "MMSPrograms/" segment, so the folder layout and the URLs must change together.
    ''' </summary>
    Const MMSPROGRMFOLDER As String = "MMSPrograms"
    Const MMSProgramsDownloadGraph As String = "DGD_MMSProgramsDownloadGraph"
    ''' <summary>
    ''' The entry points set these push options and the per-machine routines read them to decide
    ''' which programs to include, so they must be set before any machine is processed.
    ''' </summary>
    Private mbRunByUser As Boolean = False
    ''' <summary>
    ''' Programs chosen by the caller. They are consulted only when not pushing all programs and the
    ''' run is user-initiated; Nothing means there is no selection list.
    ''' </summary>
    Private mobjProgramsToPush As SPF.Server.Schema.Collections.IObjectDictionary = Nothing
    ''' <summary>
    ''' When True, every program linked to a machine is written, whatever the selection list holds.
    ''' </summary>
    Private mbPushAllForMachine As Boolean = False
    ''' <summary>
    ''' When True, vault files are copied as stored and the manifest says FileCompressed="True";
    ''' when False, each file is decompressed into the machine folder. The automatic entry points
    ''' set it to True, and it stays True for later calls on the same instance.
    ''' </summary>
    Private mbFileCompressed As Boolean = False
    ''' <summary>
    ''' Created on first use and never reset, so messages accumulate and program and file counts
    ''' keep growing across runs on the same instance.
    ''' </summary>
    Private mobjStatisticInfo As StatisticInfo = Nothing


    ''' <summary>
    ''' Run totals and log lines. MachineCounts is overwritten for each machine batch, while
    ''' ProgramCounts and FileCounts are incremented per pushed item.
    ''' </summary>
    Private Class StatisticInfo
        Public MachineCounts As Integer = 0
        Public ProgramCounts As Integer = 0
        Public FileCounts As Integer = 0
        Public Messages As System.Collections.Generic.List(Of String) = New System.Collections.Generic.List(Of String)
    End Class

    ''' <summary>
    ''' Lets a caller choose plain copy versus decompression before calling PushProgramsForDownload;
    ''' the Auto methods overwrite it with True.
    ''' </summary>
    Public Property FileCompressed As Boolean
        Get
            Return mbFileCompressed
        End Get
        Set(value As Boolean)
            mbFileCompressed = value
        End Set
    End Property

    ''' <summary>
    ''' Wraps the single machine in a dictionary so it goes through the same batch path as several
    ''' machines.
    ''' </summary>
    Public Sub AutoPushProgramsForMachine(ByVal pobjMachine As IObject)
        Dim lobjMachines As New Schema.Collections.ObjectDictionary
        lobjMachines.Add(pobjMachine)
        AutoPushProgramsForMachines(lobjMachines)
    End Sub


    ''' <summary>
    ''' Automatic push for given machines: every linked program is written, the run is not
    ''' user-initiated, and files are copied compressed. It calls OnPushProgramsForMachines
    ''' directly, so no push log file is written, although start-time messages still accumulate in
    ''' the statistics.
    ''' </summary>
    Public Sub AutoPushProgramsForMachines(ByVal pobjMachines As Schema.Collections.IObjectDictionary)
        Try
            ' Reset to False in Finally, even if it was True on entry.
            SPFRequestContext.Instance.IgnoreConfiguration = True

            mbPushAllForMachine = True
            mbRunByUser = False


            ' May be Nothing when no scheduler task exists; the manifest then uses the current
            ' server time for RunOn and leaves NextRunOn empty.
            Dim lobjSchedulerTask As IObject = GetSchedulerTask()

            Dim lstrFolder As String = OnPreparingFolders()

            ' Set before any file is processed, because the per-program routine reads it for each
            ' file.
            mbFileCompressed = True

            OnPushProgramsForMachines(lobjSchedulerTask, pobjMachines, lstrFolder, False)
        Catch ex As Exception
            ' Only traced here. Failures inside a single machine are already handled by the
            ' per-machine catch, so they don't reach this point.
            Tracing.Error(TracingTypes.MMS, ex)
        Finally
            SPFRequestContext.Instance.IgnoreConfiguration = False
        End Try
    End Sub

    ''' <summary>
    ''' Pushes one program. Its machines are found through the reverse MMSMachinePrograms link, and
    ''' push-all is requested. Each machine folder is deleted and rebuilt, so pushing only this
    ''' program would drop the other programs' files from it.
    ''' </summary>
    Public Sub AutoPushProgram(ByVal pobjProgram As IObject)
        'from the MMSMachinePrograms relationship point of view, forward link means MMSMachinePrograms (Machine port) linked to MMSProgram (Program Port)

        SPFRequestContext.Instance.IgnoreConfiguration = True

        ' Overwritten by the pbPushAllForMachine argument below, which is also True.
        mbPushAllForMachine = True

        Dim lobjPrograms As New Schema.Collections.ObjectDictionary
        lobjPrograms.Add(pobjProgram)
        mbFileCompressed = True


        ' Run-by-user is True and the factory UID is empty. With a non-empty program list, the
        ' factory UID is not consulted.
        PushProgramsForDownload(lobjPrograms, True, True, String.Empty)

        ' Reached only when the call returns normally. OnPushProgramsForDownloadNew catches its
        ' own errors and restores the value it found on entry, which here is True, so this line is
        ' what clears the flag.
        SPFRequestContext.Instance.IgnoreConfiguration = False
    End Sub

    ''' <summary>
    ''' Queries all objects with IMMSPartProgramSchedulerTask and returns the first one's
    ''' ISPFSchedulerTask interface, or Nothing when the query is empty. With several tasks, the one
    ''' chosen depends on the order of the query result.
    ''' </summary>
    Private Function GetSchedulerTask() As ISPFSchedulerTask
        Dim lobjSchedulerTask As ISPFSchedulerTask = Nothing
        ' The interface filter is added to the shared request query before RunByName, so it limits
        ' that run.
        SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSPartProgramSchedulerTask")
        Dim lobjSchedulerTasks As Schema.Collections.IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName("*")
        Tracing.Info(TracingTypes.MMS, "Query count for IMMSPartProgramSchedulerTask: " & lobjSchedulerTasks.Count)
        If lobjSchedulerTasks.Count > 0 Then
            lobjSchedulerTask = lobjSchedulerTasks(0).Interfaces("ISPFSchedulerTask")
        End If

        Return lobjSchedulerTask
    End Function

    ''' <summary>
    ''' Scheduled entry: no program list, not user-initiated, push all, and an empty factory UID.
    ''' Machines therefore come from every factory accessible to the login user.
    ''' </summary>
    Public Sub PushProgramsForDownload(pobjSchedulerTask As IObject)
        OnPushProgramsForDownloadNew(pobjSchedulerTask, Nothing, False, True, "")

    End Sub
    ''' <summary>
    ''' Looks up the scheduler task itself. Pass programs to limit the machines to those linked to
    ''' them, or pass Nothing with a factory UID to push that factory's machines.
    ''' </summary>
    Public Sub PushProgramsForDownload(pobjPrograms As Schema.Collections.IObjectDictionary, pbRunByUser As Boolean, pbPushAllForMachine As Boolean, ByVal pstrFactoryUID As String)
        Dim lobjSchedulerTask As ISPFSchedulerTask = GetSchedulerTask()

        OnPushProgramsForDownloadNew(lobjSchedulerTask, pobjPrograms, pbRunByUser, pbPushAllForMachine, pstrFactoryUID)
    End Sub

    ''' <summary>
    ''' Returns &lt;view dir&gt;\MMSPrograms and creates it when missing; CreateDirectory also
    ''' creates any missing parent folders.
    ''' </summary>
    Private Function OnPreparingFolders() As String
        Dim lstrMMSViewDir As String = MMSCommonUtilities.GetMMSViewDirFolder
        Dim lstrMMSPrgFolder As String = Path.Combine(lstrMMSViewDir, MMSPROGRMFOLDER)
        If Not Directory.Exists(lstrMMSPrgFolder) Then
            Directory.CreateDirectory(lstrMMSPrgFolder)
            Tracing.Info(TracingTypes.MMS, "Creating Directory : " & lstrMMSPrgFolder)
        End If
        Return lstrMMSPrgFolder
    End Function

    ''' <summary>
    ''' Both sides are resolved with GetFullPath, which collapses '..' segments, and the base gets
    ''' exactly one trailing separator. Example: base C:\v gives the prefix C:\v\, so C:\v\F1\M1
    ''' passes, while C:\v\..\x resolves to C:\x and C:\vx fails. A rooted second argument to
    ''' Path.Combine is caught the same way. A path equal to the base itself fails, and an empty
    ''' base means the current directory. Case is ignored, and the unresolved path is returned.
    ''' </summary>
    Private Shared Function EnsureUnderFolder(ByVal pstrBaseFolder As String, ByVal pstrPath As String) As String
        Dim lstrBaseFull As String = Path.GetFullPath(If(String.IsNullOrEmpty(pstrBaseFolder), ".", pstrBaseFolder)).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        If Not Path.GetFullPath(pstrPath).StartsWith(lstrBaseFull, StringComparison.OrdinalIgnoreCase) Then
            ' Thrown to the caller. In the per-program routines it ends the current machine's run
            ' through the per-machine catch block.
            Throw New IOException("Path '" & pstrPath & "' is outside of folder '" & pstrBaseFolder & "'.")
        End If
        Return pstrPath
    End Function
    ''' <summary>
    ''' To push all programs assigned to all machines to MMS View Directory
    ''' </summary>
    ''' <param name="pobjSchedulerTask"></param>
    ''' <remarks></remarks>
    Private Sub OnPushProgramsForDownload(ByVal pobjSchedulerTask As IObject, ByVal pobjPrograms As Schema.Collections.IObjectDictionary, ByVal pbRunByUser As Boolean, ByVal pbPushAllForMachine As Boolean)
        'get program files localpath or just copy file to view directory
        Dim lstrMMSPrgFolder As String = ""
        ' Holds the caller's IgnoreConfiguration so Finally can restore it instead of forcing
        ' False.
        Dim lblnIgnoreConfiguration As Boolean = False
        Try
            ' Stored in fields because PushProgramsForMachine reads them for every program it
            ' considers.
            mbRunByUser = pbRunByUser
            mobjProgramsToPush = pobjPrograms
            mbPushAllForMachine = pbPushAllForMachine

            lstrMMSPrgFolder = OnPreparingFolders()
            lblnIgnoreConfiguration = SPFRequestContext.Instance.IgnoreConfiguration
            SPFRequestContext.Instance.IgnoreConfiguration = True

            Dim lobjMachines As Schema.Collections.IObjectDictionary = Nothing
            ' With programs given, only the machines linked to them are processed; otherwise every
            ' IMMSMachine object is queried.
            If pobjPrograms IsNot Nothing AndAlso pobjPrograms.Count > 0 Then
                'Use reverse link to find which machines linked to one of following programs
                lobjMachines = pobjPrograms.GetEnd2Relationships().GetRels("MMSMachinePrograms").GetEnd1s
            Else
                SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSMachine")
                lobjMachines = SPFRequestContext.Instance.QueryRequest.RunByName("*")
            End If


            Tracing.Info(TracingTypes.MMS, "Machines: " & lobjMachines.Count.ToString)

            Dim lblnForceToUseMachineFromRelIP As Boolean = False
            ' When the machine unique key includes the IP property, the IP instead of the name
            ' names each machine folder and URL segment.
            lblnForceToUseMachineFromRelIP = MMSCommonUtilities.GetMachineUniqueKey.Contains("MMSMachineMachineIP")

            Dim lobjEnum As Schema.Collections.IObjectEnumerator = lobjMachines.GetEnumerator
            Do While lobjEnum.MoveNext
                Dim lobjMMSMachine As IObject = lobjEnum.Value
                ' Objects of other classes and unnamed machines are skipped without tracing.
                If lobjMMSMachine.ClassDefinitionUID = "MMSMachine" AndAlso
                    lobjMMSMachine.Name <> "" Then
                    PushProgramsForMachine(lobjMMSMachine, lstrMMSPrgFolder, pobjSchedulerTask, lblnForceToUseMachineFromRelIP)
                End If
            Loop
            lobjEnum = Nothing
        Catch ex As Exception
            Tracing.Error(TracingTypes.MMS, ex)

            ' If OnPreparingFolders failed, lstrMMSPrgFolder is still empty and the exception file
            ' lands relative to the current directory.
            Dim strErrLogFile As String = Path.Combine(lstrMMSPrgFolder, "Exception_" & Date.Now.ToString("yyyy-MM-dd-HH-mm-ss") & ".xml")
            Try
                Dim xmlDoc As New Xml.XmlDocument
                ' Serializes the exception to XML and writes it through a new XmlDocument.
                xmlDoc.LoadXml(SerializableException.FromException(ex).ToXml.OuterXml)
                xmlDoc.Save(strErrLogFile)
            Catch ex1 As Exception
                Tracing.Error(TracingTypes.MMS, "Failed saving Exception content to file " & strErrLogFile, ex1)
            End Try
        Finally
            ' Restores the value found on entry, whether True or False.
            SPFRequestContext.Instance.IgnoreConfiguration = lblnIgnoreConfiguration
        End Try
    End Sub

    ''' <summary>
    ''' Uses the machine name for folder naming.
    ''' </summary>
    Private Sub PushProgramsForMachine(ByVal pobjMMSMachine As IObject, ByVal pstrPushToFolder As String, ByVal pobjSchedulerTask As IObject)
        PushProgramsForMachine(pobjMMSMachine, pstrPushToFolder, pobjSchedulerTask, False)
    End Sub
    ''' <summary>
    ''' Builds the machine's content.xml in this order: a PartPrograms root, a Machine element, one
    ''' PartProgram element per selected program, then a Scheduler element. Nodes are created
    ''' through the same document and attached to it only just before saving.
    ''' </summary>
    Private Sub PushProgramsForMachine(ByVal pobjMMSMachine As IObject, ByVal pstrPushToFolder As String, ByVal pobjSchedulerTask As IObject, ByVal pbUseMachineIPForPush As Boolean)
        'when push only one program to a machine, mobjProgramsToPush.Count = 1
        'when push programs to all machines, mobjProgramsToPush is nothing
        'from the MMSMachinePrograms relationship point of view, forward link means MMSMachinePrograms (Machine port) linked to MMSProgram (Program Port)
        Tracing.Info(TracingTypes.MMS, "Pushing program files for machine: " & pobjMMSMachine.Name)
        ' Computed before Try so the catch block can place the exception file under the factory
        ' folder. An empty name leads to a warning and no push for this machine.
        Dim lstrFactoryName As String = MMSCommonUtilities.GetMachineFactoryName(pobjMMSMachine)
        Tracing.Info(TracingTypes.MMS, "Factory name for machine '" & pobjMMSMachine.Name & "' is: " & lstrFactoryName)
        Try
            Dim lobjAttr As Xml.XmlAttribute = Nothing

            Dim lxmlProDoc As New Xml.XmlDocument
            Dim lnodPartPrograms As Xml.XmlNode = lxmlProDoc.CreateElement("PartPrograms")
            lobjAttr = lnodPartPrograms.OwnerDocument.CreateAttribute("FileCompressed")
            If mbFileCompressed Then
                lobjAttr.InnerText = "True"
            Else
                lobjAttr.InnerText = "False"
            End If
            lnodPartPrograms.Attributes.SetNamedItem(lobjAttr)
            Dim lelmMachine As Xml.XmlElement = lnodPartPrograms.OwnerDocument.CreateElement("Machine")
            lobjAttr = lnodPartPrograms.OwnerDocument.CreateAttribute("Name")
            lobjAttr.InnerText = pobjMMSMachine.Name
            lelmMachine.Attributes.SetNamedItem(lobjAttr)
            Dim lstrMachineIP = ""
            lobjAttr = lnodPartPrograms.OwnerDocument.CreateAttribute("IP")
            ' The property and its value may both be missing; the IP attribute is then written
            ' empty.
            If pobjMMSMachine.Interfaces("IMMSMachine").Properties("MMSMachineMachineIP") IsNot Nothing AndAlso
                pobjMMSMachine.Interfaces("IMMSMachine").Properties("MMSMachineMachineIP").Value IsNot Nothing Then
                lstrMachineIP = pobjMMSMachine.Interfaces("IMMSMachine").Properties("MMSMachineMachineIP").Value.ToString
            End If
            lobjAttr.InnerText = lstrMachineIP
            lelmMachine.Attributes.SetNamedItem(lobjAttr)
            Tracing.Info(TracingTypes.MMS, "Machine IP: " & lstrMachineIP)

            Dim lstrMachineIPorName As String = pobjMMSMachine.Name
            ' With IP naming and no IP value, lstrMachineIPorName is empty and the machine is
            ' skipped with a warning.
            If pbUseMachineIPForPush Then lstrMachineIPorName = lstrMachineIP
            If lstrMachineIPorName <> "" Then
                lobjAttr = lnodPartPrograms.OwnerDocument.CreateAttribute("MMSMachineDownloadFolder")
                If pobjMMSMachine.Interfaces("IMMSMachine").Properties("MMSMachineDownloadFolder") IsNot Nothing AndAlso
                pobjMMSMachine.Interfaces("IMMSMachine").Properties("MMSMachineDownloadFolder").Value IsNot Nothing Then
                    lobjAttr.InnerText = pobjMMSMachine.Interfaces("IMMSMachine").Properties("MMSMachineDownloadFolder").Value.ToString
                Else
                    lobjAttr.InnerText = ""
                End If
                lelmMachine.Attributes.SetNamedItem(lobjAttr)
                ' Machine is appended before any PartProgram, so it comes first in the saved
                ' document.
                lnodPartPrograms.AppendChild(lelmMachine)

                'looping through the programs
                If lstrFactoryName <> "" Then

                    lobjAttr = lnodPartPrograms.OwnerDocument.CreateAttribute("FactoryName")
                    lobjAttr.InnerText = lstrFactoryName
                    lelmMachine.Attributes.SetNamedItem(lobjAttr)

                    ' Factory names form a folder level; EnsureUnderFolder rejects a name that
                    ' resolves outside the push folder.
                    Dim lstrJMobJsFolder As String = EnsureUnderFolder(pstrPushToFolder, Path.Combine(pstrPushToFolder, lstrFactoryName))
                    If Not Directory.Exists(lstrJMobJsFolder) Then
                        Directory.CreateDirectory(lstrJMobJsFolder)
                    End If

                    Dim lstrMachineFolder As String = EnsureUnderFolder(lstrJMobJsFolder, Path.Combine(lstrJMobJsFolder, lstrMachineIPorName))
                    ' The machine folder is removed first so files of programs that are no longer
                    ' selected don't remain. A failed delete is ignored, and CreateDirectory below
                    ' doesn't fail on a folder that still exists.
                    If Directory.Exists(lstrMachineFolder) Then
                        Try
                            MMSCommonUtilities.DeleteDirectory(lstrMachineFolder)
                        Catch ex As Exception
                        End Try
                    End If
                    Directory.CreateDirectory(lstrMachineFolder)

                    Dim lstrConFilePath As String = Path.Combine(lstrMachineFolder, "content.xml")

                    ' The forward MMSMachinePrograms link from the machine yields its programs.
                    Dim lobjMMSProgramsRls As Schema.Collections.IObjectDictionary =
                        pobjMMSMachine.GetEnd1Relationships().GetRels("MMSMachinePrograms").GetEnd2s()
                    Dim lobjMMSProgramsEnum As Schema.Collections.IObjectEnumerator = lobjMMSProgramsRls.GetEnumerator()
                    Do While lobjMMSProgramsEnum.MoveNext
                        Dim lobjMMSProgram As IObject = lobjMMSProgramsEnum.Value
                        Dim lblnIsMMSProgramExist As Boolean = False
                        ' A program is written when pushing all, or when the run is user-initiated
                        ' and the selection list contains it. Example: with push-all False and
                        ' run-by-user False, no program is written and content.xml holds only
                        ' Machine and Scheduler.
                        If mbPushAllForMachine = False AndAlso mbRunByUser AndAlso
                        mobjProgramsToPush IsNot Nothing AndAlso
                        mobjProgramsToPush.Count > 0 Then
                            If mobjProgramsToPush.Contains(lobjMMSProgram) Then
                                lblnIsMMSProgramExist = True
                            End If
                        End If
                        If mbPushAllForMachine OrElse lblnIsMMSProgramExist Then
                            OnPushProgramsForMachine(lnodPartPrograms, lobjMMSProgram, lstrFactoryName, lstrMachineIPorName, lstrMachineFolder)
                        End If
                    Loop
                    lobjMMSProgramsEnum = Nothing

                    Dim lobjScheduler As ISPFSchedulerTask = Nothing
                    If pobjSchedulerTask IsNot Nothing Then
                        lobjScheduler = pobjSchedulerTask.Interfaces("ISPFSchedulerTask")
                    End If
                    Dim lnodScheduler As Xml.XmlNode = lnodPartPrograms.OwnerDocument.CreateElement("Scheduler")
                    lobjAttr = lnodPartPrograms.OwnerDocument.CreateAttribute("RunOn")
                    ' Scheduled runs use midnight of the scheduler's start date as RunOn. User
                    ' runs, or runs without a scheduler, use the current UTC time in server
                    ' format.
                    If lobjScheduler IsNot Nothing AndAlso Not mbRunByUser Then
                        lobjAttr.InnerText = lobjScheduler.SPFSchTskStartDate.Date.ToString
                    Else
                        lobjAttr.InnerText = SPFDate.CreateServer(DateTime.UtcNow).ToServerString
                    End If
                    lnodScheduler.Attributes.SetNamedItem(lobjAttr)
                    lobjAttr = lnodPartPrograms.OwnerDocument.CreateAttribute("NextRunOn")
                    If lobjScheduler IsNot Nothing Then
                        ' The interval is added as milliseconds to midnight of the start date.
                        ' Example: an interval of 86400000 gives midnight of the following day,
                        ' whatever time of day the task started.
                        lobjAttr.InnerText = lobjScheduler.SPFSchTskStartDate.Date.AddMilliseconds(lobjScheduler.SPFSchTskInterval).ToString
                    Else
                        lobjAttr.InnerText = ""
                    End If
                    lnodScheduler.Attributes.SetNamedItem(lobjAttr)
                    lnodPartPrograms.AppendChild(lnodScheduler)

                    lxmlProDoc.AppendChild(lnodPartPrograms)
                    ' An existing manifest is deleted first; a failed delete is ignored and Save
                    ' then tries to overwrite it.
                    If File.Exists(lstrConFilePath) Then
                        Try
                            File.Delete(lstrConFilePath)
                        Catch ex As Exception
                        End Try
                    End If
                    ' Saved after all program files have been handled, so the manifest lists only
                    ' files already placed in the folder.
                    lxmlProDoc.Save(lstrConFilePath)
                Else
                    Tracing.Warning(TracingTypes.MMS, "No Factory found for this machine, skip pushing programs for machine " & pobjMMSMachine.Name)
                End If
            Else
                Tracing.Warning(TracingTypes.MMS, "No Machine IP or Name provided, skip pushing programs for machine " & pobjMMSMachine.Name)
            End If
        Catch ex As Exception
            Tracing.Error(TracingTypes.MMS, "Failed Pushing Programs for Machine " & pobjMMSMachine.Name, ex)
            ' Placed under <push folder>\<factory name>. If that folder was never created, the
            ' save fails and is only traced.
            Dim strErrLogFile As String = Path.Combine(pstrPushToFolder, lstrFactoryName, "Exception_" & pobjMMSMachine.Name & "_" & Date.Now.ToString("yyyy-MM-dd-HH-mm-ss") & ".xml")
            Try
                Dim xmlDoc As New Xml.XmlDocument
                xmlDoc.LoadXml(SerializableException.FromException(ex).ToXml.OuterXml)
                ' Checked against the push folder because the machine and factory names come from
                ' data.
                xmlDoc.Save(EnsureUnderFolder(pstrPushToFolder, strErrLogFile))
            Catch ex1 As Exception
                Tracing.Error(TracingTypes.MMS, "Failed saving exception to file " & strErrLogFile, ex1)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Appends one PartProgram element, with a File child per eligible file, and copies or
    ''' decompresses each file into &lt;machine folder&gt;\&lt;program name&gt;. The URL mirrors
    ''' that folder path: factory F1, machine M1, program P1 and file a.nc give the view-dir URL
    ''' plus MMSPrograms/F1/M1/P1/a.nc.
    ''' </summary>
    Private Sub OnPushProgramsForMachine(ByVal pnodPartPrograms As Xml.XmlNode, ByVal pobjMMSProgram As IObject, ByVal pstrFactoryName As String, ByVal pstrMachineIPorName As String, ByVal pstrMachineFolder As String)
        Dim lstrMMSViewDirURL As String = MMSCommonUtilities.PrepareMMSViewDirURL
        Dim lstrProgramURL As String = lstrMMSViewDirURL & "MMSPrograms/" & pstrFactoryName & "/" & pstrMachineIPorName & "/" & pobjMMSProgram.Name

        Dim lobjAttr As Xml.XmlAttribute = Nothing
        'Create Program Node
        Dim lnodPartProgram As Xml.XmlElement = pnodPartPrograms.OwnerDocument.CreateElement("PartProgram")
        ' PartProgram is a child of PartPrograms and a sibling of Machine, not nested inside it.
        pnodPartPrograms.AppendChild(lnodPartProgram)
        lobjAttr = pnodPartPrograms.OwnerDocument.CreateAttribute("Name")
        lobjAttr.InnerText = pobjMMSProgram.Name
        lnodPartProgram.Attributes.SetNamedItem(lobjAttr)
        ' The stop attribute is written only when the display value is exactly "True"; otherwise
        ' it is left out.
        If pobjMMSProgram.Interfaces("IMMSProgram").Properties("MMSProgramStop") IsNot Nothing Then
            If pobjMMSProgram.Interfaces("IMMSProgram").Properties("MMSProgramStop").ToDisplayValue = "True" Then
                lobjAttr = pnodPartPrograms.OwnerDocument.CreateAttribute("MMSProgramStop")
                lobjAttr.InnerText = "True"
                lnodPartProgram.Attributes.SetNamedItem(lobjAttr)
            End If
        End If

        'pulling files for Program
        Dim lstrProFolder As String = EnsureUnderFolder(pstrMachineFolder, Path.Combine(pstrMachineFolder, pobjMMSProgram.Name))
        If Not Directory.Exists(lstrProFolder) Then
            Directory.CreateDirectory(lstrProFolder)
        End If

        ' The reverse SPFFileComposition link from the program yields its files.
        Dim lobjPrgFiles As Schema.Collections.IObjectDictionary =
            pobjMMSProgram.GetEnd2Relationships().GetRels("SPFFileComposition").GetEnd1s
        Tracing.Info(TracingTypes.MMS, "Number of files found for program " & pobjMMSProgram.Name & ": " & lobjPrgFiles.Count)
        Dim lobjFileEnum As Schema.Collections.IObjectEnumerator = lobjPrgFiles.GetEnumerator
        Do While lobjFileEnum.MoveNext
            Dim lobjFile As ISPFFile = lobjFileEnum.Value.Interfaces("ISPFFile")
            Dim lblnIsLayoutFile As Boolean = False
            If lobjFile.Interfaces.Contains("IMMSFile") Then
                If lobjFile.Interfaces("IMMSFile").Properties("MMSFileFileRole") IsNot Nothing Then
                    ' Files whose role equals this fixed identifier are left out of both the
                    ' folder and the manifest.
                    If lobjFile.Interfaces("IMMSFile").Properties("MMSFileFileRole").Value.ToString = "{5819E762-9376-42EC-A489-0DC77CDC0473}" Then
                        lblnIsLayoutFile = True
                    End If
                End If
            End If
            If Not lblnIsLayoutFile Then
                'Machine needs also need file LastUpdatedDate to check which file is newer, some file may not be updated, does not need to donwload from server again
                Dim lobjProFileVault As ISPFVault = Nothing
                ' A failing vault lookup is swallowed; the file is then skipped and gets no File
                ' element.
                Try
                    lobjProFileVault = lobjFile.GetVault
                Catch ex As Exception
                End Try
                If lobjProFileVault IsNot Nothing Then
                    ' The source is named by the remote file name inside the vault, the target by
                    ' the local file name; each is confined to its folder.
                    Dim lstrProFilePath = EnsureUnderFolder(lobjProFileVault.SPFLocalPath, Path.Combine(lobjProFileVault.SPFLocalPath, lobjFile.SPFRemoteFileName))
                    Dim lstrMachineFilePath As String = EnsureUnderFolder(lstrProFolder, Path.Combine(lstrProFolder, lobjFile.SPFLocalFileName))

                    Tracing.Info(TracingTypes.MMS, "DeCompress file from: " & lstrProFilePath)
                    Tracing.Info(TracingTypes.MMS, "DeCompress file to: " & lstrMachineFilePath)
                    If mbFileCompressed Then
                        ' Copied as stored, matching FileCompressed="True" in the manifest;
                        ' overwrite replaces any file of the same name.
                        File.Copy(lstrProFilePath, lstrMachineFilePath, True)
                    Else
                        FileUtilities.DeCompressFile(lstrProFilePath, lstrMachineFilePath)
                    End If

                    'Create File node for Program
                    Dim lnodPartProgramFile As Xml.XmlNode = pnodPartPrograms.OwnerDocument.CreateElement("File")
                    lnodPartProgram.AppendChild(lnodPartProgramFile)
                    lobjAttr = pnodPartPrograms.OwnerDocument.CreateAttribute("URL")
                    lobjAttr.InnerText = lstrProgramURL & "/" & lobjFile.SPFLocalFileName
                    lnodPartProgramFile.Attributes.SetNamedItem(lobjAttr)

                    lobjAttr = pnodPartPrograms.OwnerDocument.CreateAttribute("DownloadPath")
                    ' DownloadPath carries the file's local directory, not the server folder.
                    lobjAttr.InnerText = lobjFile.SPFLocalDirectory
                    lnodPartProgramFile.Attributes.SetNamedItem(lobjAttr)

                    lobjAttr = pnodPartPrograms.OwnerDocument.CreateAttribute("LastUpdatedDate")
                    ' Taken from the enumerated object and formatted with its default ToString.
                    lobjAttr.InnerText = lobjFileEnum.Value.LastUpdatedDate.ToString
                    lnodPartProgramFile.Attributes.SetNamedItem(lobjAttr)
                End If
            End If
        Loop
        lobjFileEnum = Nothing
    End Sub

    ''' <summary>
    ''' Batch step of the newer path. It initializes the statistics if needed, records the start
    ''' time and machine count, decides the IP-naming rule once, and calls PushProgramsForMachineNew
    ''' for each named MMSMachine. It must run before PushProgramsForMachineNew, which increments
    ''' the statistics without creating them.
    ''' </summary>
    Private Sub OnPushProgramsForMachines(ByVal pobjSchedulerTask As IObject, ByVal pobjMMSMachines As Schema.Collections.IObjectDictionary, ByVal pstrProgramFolder As String, ByVal pblnCacheOnly As Boolean)

        Tracing.Info(TracingTypes.MMS, "Machines: " & pobjMMSMachines.Count.ToString)
        If mobjStatisticInfo Is Nothing Then
            mobjStatisticInfo = New StatisticInfo
        End If
        mobjStatisticInfo.Messages.Add("Push programs start time: " & SPFDate.CreateLocal(Date.Now).ToDateTimeDisplayString)

        ' Counts every object in the batch, including non-machine or unnamed ones that the loop
        ' skips.
        mobjStatisticInfo.MachineCounts = pobjMMSMachines.Count
        Dim lblnForceToUseMachineIPRel As Boolean = False
        lblnForceToUseMachineIPRel = MMSCommonUtilities.GetMachineUniqueKey.Contains("MMSMachineMachineIP")
        Dim lobjEnum As Schema.Collections.IObjectEnumerator = pobjMMSMachines.GetEnumerator
        Do While lobjEnum.MoveNext
            Dim lobjMMSMachine As IObject = lobjEnum.Value
            If lobjMMSMachine.ClassDefinitionUID = "MMSMachine" AndAlso
                lobjMMSMachine.Name <> "" Then
                PushProgramsForMachineNew(lobjMMSMachine, pstrProgramFolder, pobjSchedulerTask, lblnForceToUseMachineIPRel, pblnCacheOnly)
            End If
        Loop
        lobjEnum = Nothing
    End Sub

    ''' <summary>
    ''' Newer download path. It stores the options, prepares the folder, picks machines from the
    ''' given programs or from factories, and pushes them. Finally restores IgnoreConfiguration and
    ''' writes the statistics log.
    ''' </summary>
    Private Sub OnPushProgramsForDownloadNew(ByVal pobjSchedulerTask As IObject, ByVal pobjPrograms As Schema.Collections.IObjectDictionary, ByVal pbRunByUser As Boolean, ByVal pbPushAllForMachine As Boolean, ByVal pstrFactoryUID As String)
        'get program files localpath or just copy file to view directory
        Dim lstrMMSPrgFolder As String = ""
        Dim lblnIgnoreConfiguration As Boolean = False
        Try
            mbRunByUser = pbRunByUser
            mobjProgramsToPush = pobjPrograms
            mbPushAllForMachine = pbPushAllForMachine

            lstrMMSPrgFolder = OnPreparingFolders()
            lblnIgnoreConfiguration = SPFRequestContext.Instance.IgnoreConfiguration
            SPFRequestContext.Instance.IgnoreConfiguration = True

            Dim lobjMachines As Schema.Collections.IObjectDictionary = Nothing
            If pobjPrograms IsNot Nothing AndAlso pobjPrograms.Count > 0 Then
                'Use reverse link to find which machines linked to one of following programs
                lobjMachines = pobjPrograms.GetEnd2Relationships().GetRels("MMSMachinePrograms").GetEnd1s
            Else
                Dim lobjFactories As Schema.Collections.IObjectDictionary = Nothing
                ' An empty factory UID means all factories accessible to the login user; otherwise
                ' only the factory with that UID is used.
                If String.IsNullOrEmpty(pstrFactoryUID) Then
                    lobjFactories = MMSCommonUtilities.GetAccessibleFactoriesForLoginUser()
                Else
                    lobjFactories = SPFRequestContext.Instance.QueryRequest.RunByUID(pstrFactoryUID)
                End If
                ' The forward MMSFactoryMachines link from the factories yields their machines.
                lobjMachines = lobjFactories.GetEnd1Relationships.GetRels("MMSFactoryMachines").GetEnd2s
            End If
            OnPushProgramsForMachines(pobjSchedulerTask, lobjMachines, lstrMMSPrgFolder, False)
        Catch ex As Exception
            Tracing.Error(TracingTypes.MMS, ex)

            Dim strErrLogFile As String = Path.Combine(lstrMMSPrgFolder, "Exception_" & Date.Now.ToString("yyyy-MM-dd-HH-mm-ss") & ".xml")
            Try
                Dim xmlDoc As New Xml.XmlDocument
                xmlDoc.LoadXml(SerializableException.FromException(ex).ToXml.OuterXml)
                xmlDoc.Save(strErrLogFile)
            Catch ex1 As Exception
                Tracing.Error(TracingTypes.MMS, "Failed saving Exception content to file " & strErrLogFile, ex1)
            End Try
        Finally
            SPFRequestContext.Instance.IgnoreConfiguration = lblnIgnoreConfiguration
            ' Statistics may still be Nothing if an exception occurred before
            ' OnPushProgramsForMachines ran.
            If mobjStatisticInfo Is Nothing Then
                mobjStatisticInfo = New StatisticInfo
            End If
            mobjStatisticInfo.Messages.Add("Push programs end time: " & SPFDate.CreateLocal(Date.Now).ToDateTimeDisplayString)
            mobjStatisticInfo.Messages.Add("    Number of machines: " & mobjStatisticInfo.MachineCounts)
            mobjStatisticInfo.Messages.Add("    Number of programs: " & mobjStatisticInfo.ProgramCounts)
            mobjStatisticInfo.Messages.Add("    Number of files: " & mobjStatisticInfo.FileCounts)
            Dim lstrLogFile As String = ""
            Try
                lstrLogFile = Path.Combine(lstrMMSPrgFolder, "PushProgramsForDownload.log")
                ' WriteAllLines replaces the file each time, but the message list keeps earlier
                ' runs' lines on the same instance, so the file holds all of them.
                IO.File.WriteAllLines(lstrLogFile, mobjStatisticInfo.Messages)
            Catch ex As Exception
                Tracing.Error(TracingTypes.MMS, "Failed to save log file to : " & lstrLogFile, ex)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Same manifest layout as PushProgramsForMachine. It adds a cache-only flag for the
    ''' relationship query, a warning when no programs are linked, and program counting.
    ''' </summary>
    Private Sub PushProgramsForMachineNew(ByVal pobjMMSMachine As IObject, ByVal pstrPushToFolder As String, ByVal pobjSchedulerTask As IObject, ByVal pbUseMachineIPForPush As Boolean, ByVal pblnCacheOnly As Boolean)
        'when push only one program to a machine, mobjProgramsToPush.Count = 1
        'when push programs to all machines, mobjProgramsToPush is nothing
        'from the MMSMachinePrograms relationship point of view, forward link means MMSMachinePrograms (Machine port) linked to MMSProgram (Program Port)
        Dim lobjMMSMachine As IObject = pobjMMSMachine
        Tracing.Info(TracingTypes.MMS, "Pushing program files for machine: " & lobjMMSMachine.Name)
        Dim lstrFactoryName As String = MMSCommonUtilities.GetMachineFactoryName(lobjMMSMachine)
        Tracing.Info(TracingTypes.MMS, "Factory name for machine '" & lobjMMSMachine.Name & "' is: " & lstrFactoryName)
        Try
            Dim lobjAttr As Xml.XmlAttribute = Nothing

            Dim lxmlProDoc As New Xml.XmlDocument
            Dim lnodPartPrograms As Xml.XmlNode = lxmlProDoc.CreateElement("PartPrograms")
            lobjAttr = lnodPartPrograms.OwnerDocument.CreateAttribute("FileCompressed")
            If mbFileCompressed Then
                lobjAttr.InnerText = "True"
            Else
                lobjAttr.InnerText = "False"
            End If
            lnodPartPrograms.Attributes.SetNamedItem(lobjAttr)
            Dim lelmMachine As Xml.XmlElement = lnodPartPrograms.OwnerDocument.CreateElement("Machine")
            lobjAttr = lnodPartPrograms.OwnerDocument.CreateAttribute("Name")
            lobjAttr.InnerText = lobjMMSMachine.Name
            lelmMachine.Attributes.SetNamedItem(lobjAttr)
            Dim lstrMachineIP = ""
            lobjAttr = lnodPartPrograms.OwnerDocument.CreateAttribute("IP")
            If lobjMMSMachine.Interfaces("IMMSMachine").Properties("MMSMachineMachineIP") IsNot Nothing AndAlso
                lobjMMSMachine.Interfaces("IMMSMachine").Properties("MMSMachineMachineIP").Value IsNot Nothing Then
                lstrMachineIP = lobjMMSMachine.Interfaces("IMMSMachine").Properties("MMSMachineMachineIP").Value.ToString
            End If
            lobjAttr.InnerText = lstrMachineIP
            lelmMachine.Attributes.SetNamedItem(lobjAttr)

            Dim lstrMachineIPorName As String = lobjMMSMachine.Name
            If pbUseMachineIPForPush Then lstrMachineIPorName = lstrMachineIP
            If lstrMachineIPorName <> "" Then
                lobjAttr = lnodPartPrograms.OwnerDocument.CreateAttribute("MMSMachineDownloadFolder")
                If lobjMMSMachine.Interfaces("IMMSMachine").Properties("MMSMachineDownloadFolder") IsNot Nothing AndAlso
                lobjMMSMachine.Interfaces("IMMSMachine").Properties("MMSMachineDownloadFolder").Value IsNot Nothing Then
                    lobjAttr.InnerText = lobjMMSMachine.Interfaces("IMMSMachine").Properties("MMSMachineDownloadFolder").Value.ToString
                Else
                    lobjAttr.InnerText = ""
                End If
                lelmMachine.Attributes.SetNamedItem(lobjAttr)
                lnodPartPrograms.AppendChild(lelmMachine)

                'looping through the programs
                If lstrFactoryName <> "" Then

                    lobjAttr = lnodPartPrograms.OwnerDocument.CreateAttribute("FactoryName")
                    lobjAttr.InnerText = lstrFactoryName
                    lelmMachine.Attributes.SetNamedItem(lobjAttr)

                    Dim lstrJMobJsFolder As String = EnsureUnderFolder(pstrPushToFolder, Path.Combine(pstrPushToFolder, lstrFactoryName))
                    If Not Directory.Exists(lstrJMobJsFolder) Then
                        Directory.CreateDirectory(lstrJMobJsFolder)
                    End If

                    Dim lstrMachineFolder As String = EnsureUnderFolder(lstrJMobJsFolder, Path.Combine(lstrJMobJsFolder, lstrMachineIPorName))
                    If Directory.Exists(lstrMachineFolder) Then
                        Try
                            MMSCommonUtilities.DeleteDirectory(lstrMachineFolder)
                        Catch ex As Exception
                        End Try
                    End If
                    ' Created only when missing, since the delete above may have failed and left
                    ' the folder in place.
                    If Not Directory.Exists(lstrMachineFolder) Then
                        Directory.CreateDirectory(lstrMachineFolder)
                    End If

                    Dim lstrConFilePath As String = Path.Combine(lstrMachineFolder, "content.xml")

                    Dim lobjMMSProgramsRls As Schema.Collections.IObjectDictionary =
                        lobjMMSMachine.GetEnd1Relationships().GetRels("MMSMachinePrograms", pblnCacheOnly).GetEnd2s()
                    If lobjMMSProgramsRls.Count = 0 Then
                        ' Only a warning: processing continues and content.xml is still written
                        ' with Machine and Scheduler.
                        Tracing.Warning(TracingTypes.MMS, "No routine found for machine: " & pobjMMSMachine.Name)
                    End If
                    Dim lobjMMSProgramsEnum As Schema.Collections.IObjectEnumerator = lobjMMSProgramsRls.GetEnumerator()
                    Do While lobjMMSProgramsEnum.MoveNext
                        Dim lobjMMSProgram As IObject = lobjMMSProgramsEnum.Value
                        Dim lblnIsMMSProgramExist As Boolean = False
                        If mbPushAllForMachine = False AndAlso mbRunByUser AndAlso
                        mobjProgramsToPush IsNot Nothing AndAlso
                        mobjProgramsToPush.Count > 0 Then
                            If mobjProgramsToPush.Contains(lobjMMSProgram) Then
                                lblnIsMMSProgramExist = True
                            End If
                        End If
                        If mbPushAllForMachine OrElse lblnIsMMSProgramExist Then
                            OnPushProgramsForMachineNew(lnodPartPrograms, lobjMMSProgram, lstrFactoryName, lstrMachineIPorName, lstrMachineFolder)
                            ' Counted per machine, so a program linked to two machines counts
                            ' twice.
                            mobjStatisticInfo.ProgramCounts += 1
                        End If
                    Loop
                    lobjMMSProgramsEnum = Nothing

                    Dim lobjScheduler As ISPFSchedulerTask = Nothing
                    If pobjSchedulerTask IsNot Nothing Then
                        lobjScheduler = pobjSchedulerTask.Interfaces("ISPFSchedulerTask")
                    End If
                    Dim lnodScheduler As Xml.XmlNode = lnodPartPrograms.OwnerDocument.CreateElement("Scheduler")
                    lobjAttr = lnodPartPrograms.OwnerDocument.CreateAttribute("RunOn")
                    If lobjScheduler IsNot Nothing AndAlso Not mbRunByUser Then
                        lobjAttr.InnerText = lobjScheduler.SPFSchTskStartDate.Date.ToString
                    Else
                        lobjAttr.InnerText = SPFDate.CreateServer(DateTime.UtcNow).ToServerString
                    End If
                    lnodScheduler.Attributes.SetNamedItem(lobjAttr)
                    lobjAttr = lnodPartPrograms.OwnerDocument.CreateAttribute("NextRunOn")
                    If lobjScheduler IsNot Nothing Then
                        lobjAttr.InnerText = lobjScheduler.SPFSchTskStartDate.Date.AddMilliseconds(lobjScheduler.SPFSchTskInterval).ToString
                    Else
                        lobjAttr.InnerText = ""
                    End If
                    lnodScheduler.Attributes.SetNamedItem(lobjAttr)
                    lnodPartPrograms.AppendChild(lnodScheduler)

                    lxmlProDoc.AppendChild(lnodPartPrograms)
                    ' Save replaces any existing content.xml; the folder was normally emptied
                    ' above.
                    lxmlProDoc.Save(lstrConFilePath)
                Else
                    Tracing.Warning(TracingTypes.MMS, "No Factory found for this machine, skip pushing programs for machine " & pobjMMSMachine.Name)
                End If
            Else
                Tracing.Warning(TracingTypes.MMS, "No Machine IP or Name provided, skip pushing programs for machine " & pobjMMSMachine.Name)
            End If
        Catch ex As Exception
            Tracing.Error(TracingTypes.MMS, "Failed Pushing Programs for Machine " & pobjMMSMachine.Name, ex)
            Dim strErrLogFile As String = Path.Combine(pstrPushToFolder, lstrFactoryName, "Exception_" & pobjMMSMachine.Name & "_" & Date.Now.ToString("yyyy-MM-dd-HH-mm-ss") & ".xml")
            Try
                Dim xmlDoc As New Xml.XmlDocument
                xmlDoc.LoadXml(SerializableException.FromException(ex).ToXml.OuterXml)
                xmlDoc.Save(EnsureUnderFolder(pstrPushToFolder, strErrLogFile))
            Catch ex1 As Exception
                Tracing.Error(TracingTypes.MMS, "Failed saving exception to file " & strErrLogFile, ex1)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Newer per-program routine. Unlike OnPushProgramsForMachine, it can add document files: if no
    ''' attached file ends in .CAD, the files of a linked design document version are included too.
    ''' </summary>
    Private Sub OnPushProgramsForMachineNew(ByVal pnodPartPrograms As Xml.XmlNode, ByVal pobjMMSProgram As IObject, ByVal pstrFactoryName As String, ByVal pstrMachineIPorName As String, ByVal pstrMachineFolder As String)
        Dim lobjMMSProgram As IObject = pobjMMSProgram
        Dim lstrMMSViewDirURL As String = MMSCommonUtilities.PrepareMMSViewDirURL
        Dim lstrProgramURL As String = lstrMMSViewDirURL & "MMSPrograms/" & pstrFactoryName & "/" & pstrMachineIPorName & "/" & lobjMMSProgram.Name

        Dim lobjAttr As Xml.XmlAttribute = Nothing
        'Create Program Node
        Dim lnodPartProgram As Xml.XmlElement = pnodPartPrograms.OwnerDocument.CreateElement("PartProgram")
        pnodPartPrograms.AppendChild(lnodPartProgram)
        lobjAttr = pnodPartPrograms.OwnerDocument.CreateAttribute("Name")
        lobjAttr.InnerText = lobjMMSProgram.Name
        lnodPartProgram.Attributes.SetNamedItem(lobjAttr)
        If lobjMMSProgram.Interfaces("IMMSProgram").Properties("MMSProgramStop") IsNot Nothing Then
            If lobjMMSProgram.Interfaces("IMMSProgram").Properties("MMSProgramStop").ToDisplayValue = "True" Then
                lobjAttr = pnodPartPrograms.OwnerDocument.CreateAttribute("MMSProgramStop")
                lobjAttr.InnerText = "True"
                lnodPartProgram.Attributes.SetNamedItem(lobjAttr)
            End If
        End If

        'pulling files for Program
        Dim lstrProFolder As String = EnsureUnderFolder(pstrMachineFolder, Path.Combine(pstrMachineFolder, lobjMMSProgram.Name))
        If Not Directory.Exists(lstrProFolder) Then
            Directory.CreateDirectory(lstrProFolder)
        End If

        Dim lobjPrgFiles As Schema.Collections.IObjectDictionary =
            lobjMMSProgram.GetEnd2Relationships().GetRels("SPFFileComposition").GetEnd1s
        Tracing.Info(TracingTypes.MMS, "Number of files found for program " & lobjMMSProgram.Name & ": " & lobjPrgFiles.Count)
        Dim lblnIsCADProgram As Boolean = False
        Dim lobjFileEnum As Schema.Collections.IObjectEnumerator = lobjPrgFiles.GetEnumerator
        Do While lobjFileEnum.MoveNext
            Dim lobjFile As ISPFFile = lobjFileEnum.Value.Interfaces("ISPFFile")
            ' Case-insensitive through ToUpper; one .CAD file marks the whole program.
            If lobjFile.SPFLocalFileName.ToUpper.EndsWith(".CAD") Then
                lblnIsCADProgram = True
            End If
        Loop
        lobjFileEnum = Nothing

        Dim lobjProFileRls As Schema.Collections.IObjectDictionary = Nothing
        ' A CAD program uses only its own files. Otherwise a new dictionary collects the program's
        ' files plus the document files, so the relationship result itself is not extended.
        If lblnIsCADProgram Then
            lobjProFileRls = lobjPrgFiles
        Else
            lobjProFileRls = New Schema.Collections.ObjectDictionary
            lobjProFileRls.AddRange(lobjPrgFiles)
            'Following logic is to support including all document file into MMS part program in case program is not a CAD program
            Dim lobjDocRevMMSProgramRls As Schema.Collections.IObjectDictionary =
                pobjMMSProgram.GetEnd2Relationships().GetRels("MMSProductRevisionPartProgram").GetEnd1s
            Dim lobjDocRevision As ISPFDocumentRevision = Nothing
            Dim lobjDocVersion As ISPFDocumentVersion = Nothing
            Dim lobjDocRevMMSProgramEnum As Schema.Collections.IObjectEnumerator = lobjDocRevMMSProgramRls.GetEnumerator()
            Do While lobjDocRevMMSProgramEnum.MoveNext
                ' A directly linked version ends the scan and is used; otherwise the last revision
                ' seen is kept.
                If lobjDocRevMMSProgramEnum.Value.ClassDefinitionUID = "SPFDesignDocRevision" Then
                    lobjDocRevision = lobjDocRevMMSProgramEnum.Value.Interfaces("ISPFDocumentRevision")
                ElseIf lobjDocRevMMSProgramEnum.Value.ClassDefinitionUID = "SPFDesignDocVersion" Then
                    lobjDocVersion = lobjDocRevMMSProgramEnum.Value.Interfaces("ISPFDocumentVersion")
                    Exit Do
                End If
            Loop
            lobjDocRevMMSProgramEnum = Nothing

            If lobjDocVersion IsNot Nothing Then
                lobjProFileRls.AddRange(lobjDocVersion.GetAllFiles)
            ElseIf lobjDocRevision IsNot Nothing Then
                ' Falls back to the first version the revision returns. An empty list raises an
                ' exception that the per-machine catch handles, and that machine's content.xml is
                ' then not saved.
                lobjDocVersion = lobjDocRevision.GetDocumentVersions()(0).Interfaces("ISPFDocumentVersion")
                lobjProFileRls.AddRange(lobjDocVersion.GetAllFiles)
            End If
        End If

        lobjFileEnum = lobjProFileRls.GetEnumerator
        Do While lobjFileEnum.MoveNext
            Dim lobjFile As ISPFFile = lobjFileEnum.Value.Interfaces("ISPFFile")
            Dim lblnIsLayoutFile As Boolean = False
            If lobjFile.Interfaces.Contains("IMMSFile") Then
                ' Both the property and its value are checked before comparing, so a file with no
                ' role value is treated as eligible.
                If lobjFile.Interfaces("IMMSFile").Properties("MMSFileFileRole") IsNot Nothing AndAlso
                    lobjFile.Interfaces("IMMSFile").Properties("MMSFileFileRole").Value IsNot Nothing Then
                    ' Files with this fixed role identifier are excluded from the folder and the
                    ' manifest.
                    If lobjFile.Interfaces("IMMSFile").Properties("MMSFileFileRole").Value.ToString = "{5819E762-9376-42EC-A489-0DC77CDC0473}" Then
                        lblnIsLayoutFile = True
                    End If
                End If
            End If
            If Not lblnIsLayoutFile Then
                'Machine needs also need file LastUpdatedDate to check which file is newer, some file may not be updated, does not need to donwload from server again
                Dim lobjProFileVault As ISPFVault = Nothing
                ' A failing vault lookup is swallowed; the file is then skipped and not counted.
                Try
                    lobjProFileVault = lobjFile.GetVault
                Catch ex As Exception
                End Try
                If lobjProFileVault IsNot Nothing Then
                    Dim lstrProFilePath = EnsureUnderFolder(lobjProFileVault.SPFLocalPath, Path.Combine(lobjProFileVault.SPFLocalPath, lobjFile.SPFRemoteFileName))
                    Dim lstrMachineFilePath As String = EnsureUnderFolder(lstrProFolder, Path.Combine(lstrProFolder, lobjFile.SPFLocalFileName))
                    ' Compressed mode copies as stored with overwrite; only the decompress branch
                    ' traces the source and target paths.
                    If mbFileCompressed Then
                        File.Copy(lstrProFilePath, lstrMachineFilePath, True)
                    Else
                        Tracing.Info(TracingTypes.MMS, "DeCompress file from: " & lstrProFilePath)
                        Tracing.Info(TracingTypes.MMS, "DeCompress file to: " & lstrMachineFilePath)
                        FileUtilities.DeCompressFile(lstrProFilePath, lstrMachineFilePath)
                    End If

                    'Create File node for Program
                    Dim lnodPartProgramFile As Xml.XmlNode = pnodPartPrograms.OwnerDocument.CreateElement("File")
                    lnodPartProgram.AppendChild(lnodPartProgramFile)
                    lobjAttr = pnodPartPrograms.OwnerDocument.CreateAttribute("URL")
                    lobjAttr.InnerText = lstrProgramURL & "/" & lobjFile.SPFLocalFileName
                    lnodPartProgramFile.Attributes.SetNamedItem(lobjAttr)

                    lobjAttr = pnodPartPrograms.OwnerDocument.CreateAttribute("DownloadPath")
                    lobjAttr.InnerText = lobjFile.SPFLocalDirectory
                    lnodPartProgramFile.Attributes.SetNamedItem(lobjAttr)

                    lobjAttr = pnodPartPrograms.OwnerDocument.CreateAttribute("LastUpdatedDate")
                    ' Read from the file object itself through its IObject view.
                    lobjAttr.InnerText = CType(lobjFile, IObject).LastUpdatedDate.ToString
                    lnodPartProgramFile.Attributes.SetNamedItem(lobjAttr)
                    ' Counted only when a File element is written, so role-excluded files and
                    ' files without a vault are not included.
                    mobjStatisticInfo.FileCounts += 1
                End If
            End If
        Loop
        lobjFileEnum = Nothing

    End Sub

End Class
End Namespace
