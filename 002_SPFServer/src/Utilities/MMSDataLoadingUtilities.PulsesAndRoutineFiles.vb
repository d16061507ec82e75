' Handles machine status records for the MMS data loader: it closes using and linked-in records,
' broadcasts machine pulses to the MMS web service, imports routine files into programs stored in
' the MMS vault, resolves which machines a record refers to, and moves processed or failed input
' files into per-factory folders. A pulse flows from OnProcessMachinesPulse through
' OnProcessMachinesPulseGetMachines to OnMachinesPulse, which builds a Query document and returns
' the service reply. Routine files flow from OnProcessRoutineFiles into AttachRoutineFile, all
' inside one request transaction that is rolled back on any error. OnPreparingFolders fills the
' folder fields that the move helpers read, so it must run before them.
Imports System.IO
Imports System.Xml
Imports SPF.Diagnostics
Imports SPF.Server.Context
Imports SPF.Server.Components.FileService
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Namespace Utilities
Partial Public Class MMSDataLoadingUtilities

    ''' <summary>
    ''' Either argument may be Nothing, and that half is then skipped; each object that is changed
    ''' is wrapped in its own BeginUpdate/FinishUpdate pair.
    ''' </summary>
    Private Sub OnEndUsingRecord(ByVal pobjUsingRecord As IObject, ByVal pstrServerTime As String, ByVal pobjLinkedIn As IObject)
        If pobjUsingRecord IsNot Nothing Then
            '2018-04-23 added EndTime checking, to only update using record with EndTime if SPCCore has updated
            If Not MMSCommonUtilities.RecordHasEndingTime(pobjUsingRecord) Then
                ' The end time is written only when the record has no ending time yet, so an end
                ' time already present on the record is never overwritten by the server time.
                pobjUsingRecord.BeginUpdate()
                pobjUsingRecord.Interfaces("IMMSUsingRecord").Properties("MMSUsingEndTime").SetValue(pstrServerTime)
                pobjUsingRecord.FinishUpdate()
            End If

        End If

        If pobjLinkedIn IsNot Nothing Then
            'For LinkedIn record, we should set its state same as what state in RelationalHistoricalData
            Dim objGeneralQuery As New SPF.Server.QueryClasses.GeneralQuery()
            ' The linked-in state is taken from the object's history; if no usable history value
            ' is found, the fixed GUID assigned above is used instead.
            Dim objLastLinkedIn As IObject = objGeneralQuery.GetObjHistoryByOBID(pobjLinkedIn.OBID)
            Dim strLinkedInMPState As String = "{970BF40D-A4A9-49D4-B2CE-3D46F36F07E1}"
            ' The value is read from index 1, the second entry in PropertyValues, so a property
            ' with only one value keeps the default state.
            If objLastLinkedIn IsNot Nothing AndAlso objLastLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState") IsNot Nothing AndAlso objLastLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState").PropertyValues.Count > 1 Then
                strLinkedInMPState = objLastLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState").PropertyValues(1).Value.ToString()
                Tracing.Info(TracingTypes.MAIN, "Last LinkedIn status from Historical Data: " & strLinkedInMPState & " for " & pobjLinkedIn.Name)
            End If

            pobjLinkedIn.BeginUpdate()
            ' The state and the cleared using purpose are written in a single update, so the
            ' linked-in record never shows the restored state together with the old purpose.
            pobjLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState").SetValue(strLinkedInMPState)
            pobjLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInUsingPurpose").SetValue("")
            pobjLinkedIn.FinishUpdate()
        End If
    End Sub

    ''' <summary>
    ''' The Time attribute of the Connect element is optional; when it or Connect is missing, the
    ''' empty time makes OnMachinesPulse leave out the MachinePulse element. The result is Nothing
    ''' when no machine names are found.
    ''' </summary>
    Private Function OnProcessMachinesPulse(ByVal pstrFactoryName As String, ByVal pstrMachineName As String, _
                                     ByVal pnodMachineStatusRecord As XmlNode) As XmlDocument

        Dim objMachineNames As List(Of String) = OnProcessMachinesPulseGetMachines(pstrMachineName, pnodMachineStatusRecord)
        Dim objMachinePulseNode As XmlNode
        Dim strPulseTime As String = String.Empty
        objMachinePulseNode = pnodMachineStatusRecord.SelectSingleNode("Connect")
        If objMachinePulseNode IsNot Nothing Then
            If objMachinePulseNode.Attributes.GetNamedItem("Time") IsNot Nothing Then
                strPulseTime = objMachinePulseNode.Attributes.GetNamedItem("Time").Value
            End If
        End If

        'Call Webservice to broadcast
        Return OnMachinesPulse(pstrFactoryName, objMachineNames, strPulseTime)
    End Function

    ''' <summary>
    ''' Names come from one of three sources in order: the record's Machine elements, then (only for
    ''' the multi-machine placeholder names) the machines linked to the login record, and otherwise
    ''' the given name itself. The list can come back empty, for example when the placeholder is
    ''' sent with no Login element.
    ''' </summary>
    Private Function OnProcessMachinesPulseGetMachines(ByVal pstrMachineName As String, _
                                                       ByVal pnodMachineStatusRecord As XmlNode) As List(Of String)
        Dim lstMachineNames As New List(Of String)
        ' ".//Machine" searches only this record. ResolveMachines
        ' uses ".//Machine[@Name]", which is relative to the record and skips machines without a
        ' Name.
        Dim nodesMachine As XmlNodeList = pnodMachineStatusRecord.SelectNodes(".//Machine")
        If nodesMachine.Count > 0 Then
            For Each objMachineNode As XmlNode In nodesMachine
                ' Every Machine element must carry a Name attribute, because GetNamedItem returns
                ' Nothing for a missing one and reading InnerText on it raises a
                ' NullReferenceException.
                lstMachineNames.Add(objMachineNode.Attributes.GetNamedItem("Name").InnerText)
            Next
        Else
            'For this adapter, since there is no fix machine specific status file in MMS View Directory
            '(Adapter pushed to machine, and pushes status in serverdir only
            ' and provides different status files in different machine's WorkDir) 
            'So when broadcast pulse, it will publish this with machine name - MMSMultiMachinesFolder
            'When we get such message, we need to get machine names based on logged in name
            If pstrMachineName.ToUpper = "MMSMultiMachines".ToUpper OrElse pstrMachineName.ToUpper = "MMSMultiMachinesFolder".ToUpper Then
                Dim nodeLogin As XmlNode = pnodMachineStatusRecord.SelectSingleNode("Login")
                If nodeLogin IsNot Nothing Then
                    ' The Login element must have a GUID attribute, because it is used to find the
                    ' MMSLoginKindRecord whose machines are reported.
                    Dim strUsingUID As String = nodeLogin.Attributes.GetNamedItem("GUID").InnerText
                    Dim objUserProfile As IObject = MMSCommonUtilities.GetObjectByUID(strUsingUID, "MMSLoginKindRecord", "")
                    If objUserProfile IsNot Nothing Then
                        ' The machines are the End2 objects of the profile's MMSLoginRecordMachine
                        ' relationships, where the profile is the End1 side.
                        Dim objLoggedinMachines As IObjectDictionary = objUserProfile.GetEnd1Relationships.GetRels("MMSLoginRecordMachine").GetEnd2s
                        For Each objMachine As IObject In objLoggedinMachines
                            lstMachineNames.Add(objMachine.Name)
                        Next
                    End If
                End If
            Else
                'otherwise, simple just get the machine name
                lstMachineNames.Add(pstrMachineName)
            End If
        End If
        Return lstMachineNames
    End Function

    ''' <summary>
    ''' Sends a pulse for one machine with no time, so the Query has no MachinePulse element; the
    ''' service reply is discarded.
    ''' </summary>
    Private Sub SendAliveMessage(ByVal pstrFactoryName As String, ByVal pstrMachineName As String)
        Dim lstNames As New List(Of String)
        lstNames.Add(pstrMachineName)
        OnMachinesPulse(pstrFactoryName, lstNames, String.Empty)
    End Sub
    ''' <summary>
    ''' For factory "F1", machines ["M1","M2"] and time "T", the request is
    ''' &lt;Query&gt;&lt;FactoryName&gt;F1&lt;/FactoryName&gt;&lt;MachineName&gt;M1&lt;/MachineName&gt;&lt;MachineName&gt;M2&lt;/MachineName&gt;&lt;MachinePulse
    ''' Time="T"/&gt;&lt;/Query&gt;. A Nothing or empty list returns Nothing without calling the
    ''' service.
    ''' </summary>
    Private Function OnMachinesPulse(ByVal pstrFactoryName As String, ByVal pobjMachineNames As List(Of String), ByVal pstrMachinePulse As String) As XmlDocument
        If pobjMachineNames Is Nothing OrElse pobjMachineNames.Count = 0 Then
            Return Nothing
        End If

        Dim xmlMachinePulseDoc As New XmlDocument
        Dim xmlPulseResult As XmlDocument = Nothing

        Dim nodeQuery As XmlElement = xmlMachinePulseDoc.AppendChild(xmlMachinePulseDoc.CreateElement("Query"))
        Dim nodeFactoryName As XmlNode = nodeQuery.AppendChild(xmlMachinePulseDoc.CreateElement("FactoryName"))
        nodeFactoryName.InnerText = pstrFactoryName
        For Each strMachineName In pobjMachineNames
            ' The nodeFactoryName variable is reused for each MachineName element. Elements are
            ' appended in list order, so a duplicate name appears twice.
            nodeFactoryName = nodeQuery.AppendChild(xmlMachinePulseDoc.CreateElement("MachineName"))
            nodeFactoryName.InnerText = strMachineName
        Next

        If Not String.IsNullOrEmpty(pstrMachinePulse) Then
            Dim nodeMachinePulse As XmlNode = nodeQuery.AppendChild(xmlMachinePulseDoc.CreateElement("MachinePulse"))
            Dim nodeTimeAttribute As XmlAttribute = xmlMachinePulseDoc.CreateAttribute("Time")
            nodeTimeAttribute.InnerText = pstrMachinePulse
            nodeMachinePulse.Attributes.SetNamedItem(nodeTimeAttribute)
        End If

        Dim strMMSServiceURL As String = MMSCommonUtilities.GetMMSServiceURL()
        Dim objWebService As New MMSWebService(strMMSServiceURL & "MMSWebService.asmx",
            600000, Nothing)
        ' FirstChild is the Query element, because it is the only node appended to the document.
        Dim msgResponse As XmlElement = objWebService.MachinesPulse(xmlMachinePulseDoc.FirstChild)

        ' The reply element is appended to its own owner document, and that document is returned
        ' so callers get a whole XmlDocument rather than a bare element.
        xmlPulseResult = msgResponse.OwnerDocument
        xmlPulseResult.AppendChild(msgResponse)

        Return xmlPulseResult
    End Function

    ''' <summary>
    ''' All checks for user, routine and vault run before the transaction begins; program creation,
    ''' factory links and file attachment run inside it. On any failure the open transaction is
    ''' rolled back and the exception is rethrown. pobjReferencedFiles is ByRef and is created when
    ''' Nothing. Files added to it before a later failure stay in the list for the caller.
    ''' </summary>
    Private Sub OnProcessRoutineFiles(ByVal pobjMMSDataContainer As ContainerDictionary,
                          ByVal pnodMachineStatusRecord As XmlNode,
                          ByVal pstrFilePath As String,
                          ByRef pobjReferencedFiles As List(Of FileInfo),
                          ByVal pobjFactory As IObject)

        Try

            Dim nodeTemp As XmlNode
            Dim strUserName As String = String.Empty
            ' The User element's Name attribute becomes the request user through
            ' OnSetCreationUser, so objects created below carry that user; a missing name stops
            ' processing.
            nodeTemp = pnodMachineStatusRecord.SelectSingleNode("User")
            If nodeTemp IsNot Nothing Then
                If nodeTemp.Attributes.GetNamedItem("Name") IsNot Nothing Then
                    strUserName = nodeTemp.Attributes.GetNamedItem("Name").Value
                End If
            End If
            If String.IsNullOrEmpty(strUserName) Then
                Dim objException As New Exception("User name is required but is not given for RotineFiles record.")
                Tracing.Error(TracingTypes.MAIN, objException)
                Throw objException
            End If

            'Found Routine
            Dim strRoutineName As String = String.Empty
            nodeTemp = pnodMachineStatusRecord.SelectSingleNode("Routine")
            If nodeTemp IsNot Nothing Then
                ' A Routine element without a Name attribute raises a NullReferenceException here;
                ' a missing Routine element leaves the name empty and leads to the exception
                ' below.
                strRoutineName = nodeTemp.Attributes.GetNamedItem("Name").Value
            End If

            If pobjReferencedFiles Is Nothing Then
                pobjReferencedFiles = New List(Of FileInfo)
            End If

            'Find Program object
            Dim objProgram As IObject = Nothing
            Dim objReferencedFiles As IObjectDictionary = Nothing
            If Not String.IsNullOrEmpty(strRoutineName) Then
                SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSProgram")
                ' AddQueryInterface limits this name query to IMMSProgram objects; when several
                ' match, the first is used.
                Dim objPrograms As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName(strRoutineName)
                If objPrograms.Count > 0 Then
                    objProgram = objPrograms(0)
                    ' The program's current files are the End1s of its SPFFileComposition
                    ' relationships; they are matched against incoming file names later to find
                    ' replacements.
                    objReferencedFiles = objProgram.GetEnd2Relationships.GetRels("SPFFileComposition").GetEnd1s
                End If
            Else
                'Exception - requires RoutineName
                Dim objException As New Exception("Routine name is not given in the XML file.")
                Tracing.Error(TracingTypes.MAIN, objException)
                Throw objException
            End If

            'Find vault
            Dim objVaults As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID("VLT_MMSVault")
            Dim objVaultSlot As IObject = Nothing

            ' Only the first vault returned for the UID VLT_MMSVault is used, later passed to
            ' AttachRoutineFile as objVaults(0).
            If objVaults.Count = 0 Then
                'Exception - at least need one vault
                Dim objException As New Exception("Failed to find MMSVault.")
                Tracing.Error(TracingTypes.MAIN, objException)
                Throw objException
            End If

            'Set CurrentUser for CreationUser
            OnSetCreationUser(strUserName)

            'Process
            SPFRequestContext.Instance.Transaction.Begin()

            ' A program is created only when the name query found none. Creating it inside the
            ' transaction means a later file error also removes the new program.
            If objProgram Is Nothing Then
                objProgram = pobjMMSDataContainer.CreateObject("MMSProgram", strRoutineName, "", "", "")
                Dim objSPFFileComposition As IInterface = objProgram.Interfaces("ISPFFileComposition", True)
                objProgram.GetClassDefinition.FinishCreate(objProgram)
                Tracing.Info(TracingTypes.MAIN, "Creating Routine with name: '" & strRoutineName & "'")
            End If

            'Add to factory
            '   If there's no Factory information, then we will add the program to the determined Factory
            '   Otherwise, add the program to the Factories given in the record
            Dim nodesFactory As XmlNodeList = pnodMachineStatusRecord.SelectNodes(".//Factory")
            ' With no Factory elements the program is linked to pobjFactory; otherwise each named
            ' factory is looked up, and names that match no factory are skipped without error. A
            ' link is created on every call, whether the program was new or already existed.
            If nodesFactory.Count = 0 Then
                'Link to default factory
                If objProgram IsNot Nothing AndAlso pobjFactory IsNot Nothing Then
                    Dim objRelation As IObject = pobjMMSDataContainer.CreateRelation("MMSFactoryPrograms", pobjFactory, objProgram)
                    objRelation.GetClassDefinition.FinishCreate(objRelation)
                End If
            Else
                'Look up factory
                For Each nodeFactory As XmlNode In nodesFactory
                    ' Each Factory element must have a Name attribute; the first factory matching
                    ' the name receives the link.
                    Dim strFactoryName As String = nodeFactory.Attributes.GetNamedItem("Name").Value
                    SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSFactory")
                    Dim objFactories As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName(strFactoryName)
                    If objFactories.Count > 0 Then
                        Dim objRelation As IObject = pobjMMSDataContainer.CreateRelation("MMSFactoryPrograms", objFactories(0), objProgram)
                        objRelation.GetClassDefinition.FinishCreate(objRelation)
                    End If
                Next
            End If

            'Create Files and related relationships
            Dim strDefaultDownloadPath As String = String.Empty
            ' The factory's display value for MMSFactoryDownloadPath becomes the default client
            ' directory for files that give no DownloadPath of their own.
            If pobjFactory IsNot Nothing AndAlso pobjFactory.Interfaces("IMMSFactory").Properties("MMSFactoryDownloadPath") IsNot Nothing Then
                strDefaultDownloadPath = pobjFactory.Interfaces("IMMSFactory").Properties("MMSFactoryDownloadPath").ToDisplayValue
            End If

            ' ".//Files/File" is relative to the record, like the Factory lookup above.
            Dim nodesFiles As XmlNodeList = pnodMachineStatusRecord.SelectNodes(".//Files/File")
            For Each nodeFile As XmlNode In nodesFiles
                Dim strFileName As String = nodeFile.Attributes.GetNamedItem("Name").Value
                ' Path.Combine returns the second part alone when it is rooted, and keeps ".."
                ' parts, so the name can point outside pstrFilePath. The check below catches this:
                ' "..\x.nc" resolves to the parent folder and is rejected.
                strFileName = IO.Path.Combine(pstrFilePath, strFileName)
                Dim objSourceFile As New IO.FileInfo(strFileName)

                'Verify file stays inside the data folder
                If Not IsPathInFolder(pstrFilePath, objSourceFile.FullName) Then
                    Dim objException As New Exception("Routine file is outside of the data folder: " & objSourceFile.FullName)
                    Tracing.Error(TracingTypes.MAIN, objException)
                    Throw objException
                End If

                'Verify file exists
                If Not objSourceFile.Exists Then
                    Dim objException As New Exception("Routine file doesn't exist: " & objSourceFile.FullName)
                    Tracing.Error(TracingTypes.MAIN, objException)
                    Throw objException
                Else
                    ' The file is recorded for the caller before it is attached, so it is in the
                    ' list even if attaching then fails.
                    pobjReferencedFiles.Add(objSourceFile)
                End If

                Dim strDownloadPath As String = strDefaultDownloadPath
                ' A DownloadPath attribute overrides the factory default even when its value is
                ' empty. An empty path then makes AttachRoutineFile use the source file's
                ' directory.
                If nodeFile.Attributes.GetNamedItem("DownloadPath") IsNot Nothing Then
                    strDownloadPath = nodeFile.Attributes.GetNamedItem("DownloadPath").Value
                End If

                Dim objExistingFile As IObject = Nothing
                If objReferencedFiles IsNot Nothing Then
                    For Each objFileComposition As IObject In objReferencedFiles
                        ' Existing files are matched by file name only, ignoring folder and case;
                        ' the first match is treated as the file being replaced.
                        If objFileComposition.Name.ToUpper = objSourceFile.Name.ToUpper Then
                            objExistingFile = objFileComposition
                            Exit For
                        End If
                    Next
                End If
                AttachRoutineFile(pobjMMSDataContainer, objProgram, objSourceFile, objVaults(0), objExistingFile, strDownloadPath)
            Next

            SPFRequestContext.Instance.Transaction.Commit()
        Catch ex As Exception
            ' The InTransaction check is needed because validation failures are thrown before
            ' Begin, when there is no transaction to roll back.
            If SPFRequestContext.Instance.Transaction.InTransaction Then
                SPFRequestContext.Instance.Transaction.Rollback()
            End If
            Throw ex
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' pobjFileComposition is the owning program. The new MMSFile is finished, uploaded to the
    ''' vault host, moved into the vault, and linked to the vault, a file type and the program.
    ''' After that, the composition links of the replaced file pobjFoundFile are terminated.
    ''' </summary>
    Private Sub AttachRoutineFile(ByVal pobjMMSDataContainer As ContainerDictionary,
                                  ByVal pobjFileComposition As IObject,
                                  ByVal pobjFileInfo As FileInfo,
                                  ByVal pobjFileVault As IObject,
                                  ByVal pobjFoundFile As IObject,
                                  ByVal pstrDownloadPath As String)

        Dim objMMSFile As IObject = pobjMMSDataContainer.CreateObject("MMSFile", pobjFileInfo.Name, "", "MMSCore", "")
        Dim objSPFFile As ISPFFile = objMMSFile.ToInterface("ISPFFile")

        'Add files and create vault relationship and fileformat relationship
        'Create vault relationship
        Dim objOwnedObj As IInterface = objMMSFile.Interfaces("ISPFOwnedObj", True)
        ' The flags are stored as the strings "True" and "False" from Boolean.TrueString and
        ' Boolean.FalseString: the file can be viewed, cannot be edited, and starts checked in.
        objMMSFile.Interfaces("ISPFBusinessFile").Properties("SPFViewInd").SetValue(Boolean.TrueString)
        objMMSFile.Interfaces("ISPFBusinessFile").Properties("SPFEditInd").SetValue(Boolean.FalseString)
        objMMSFile.Interfaces("ISPFBusinessFile").Properties("SPFIsFileCheckedOut").SetValue(Boolean.FalseString)
        'FileRole = Routine or Output
        objMMSFile.Interfaces("IMMSFile").Properties("MMSFileFileRole").SetValue("{B3A915D3-1CFE-45FD-99AC-C638CE9282E9}")

        With objSPFFile
            ' For download path "D:\NC" the local directory is "D:\NC"; with an empty path, a
            ' source at "C:\View\Data\F1\a.nc" gives "C:\View\Data\F1".
            If Not String.IsNullOrEmpty(pstrDownloadPath) Then
                .SPFLocalDirectory = pstrDownloadPath
            Else
                .SPFLocalDirectory = pobjFileInfo.DirectoryName
            End If

            .SPFLocalFileName = pobjFileInfo.Name
            ' The local host is the machine running this server code, because the file is uploaded
            ' from the server's disk.
            .SPFLocalHostName = Environment.MachineName
        End With

        objSPFFile.GetClassDefinition.FinishCreate(objSPFFile)

        Dim objFileVault As ISPFVault = pobjFileVault.Interfaces("ISPFVault")
        Dim objFileHost As ISPFHost = objFileVault.GetHost()

        ' Without a host there is no upload target, so the SPFException with code 1506 stops the
        ' attach, and the caller's transaction is rolled back.
        If objFileHost Is Nothing Then

            Throw New Server.SPFException(1506L, "There is no host object associated with vault ‘" & objFileVault.Name & "’", New String() {objFileVault.Name})
        End If

        Dim objFileService As New SPFFileService()
        ' The upload to the vault host comes first, and then MoveFileToVault places the uploaded
        ' file in the vault.
        objFileService.UploadFileFromURL(pobjFileInfo, objFileHost.Name)
        objSPFFile.MoveFileToVault(objFileVault)

        Dim objFileVaultRelation As IObject = pobjMMSDataContainer.CreateRelation("SPFFileVault", objMMSFile, pobjFileVault)
        objFileVaultRelation.GetClassDefinition.FinishCreate(objFileVaultRelation)

        'Create fileformat relationship
        Dim objFileType As ISPFFileType = MMSCommonUtilities.GetFileTypeFromFileExtension(pobjFileInfo)
        If objFileType Is Nothing Then
            'If unable to find the file type based on the file extension, 
            'assign the file type to default, 
            'so the file type is not empty to the user
            Dim objFileTypes As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID("FT_Default")
            ' Index 0 assumes the FT_Default file type exists; this fallback keeps a file type
            ' shown to users when the extension is unknown.
            objFileType = objFileTypes(0).Interfaces("ISPFFileType")
        End If
        If objFileType IsNot Nothing Then
            Dim objFileTypeRelation As IObject = pobjMMSDataContainer.CreateRelation("SPFFileFileType", objMMSFile, objFileType)
            objFileTypeRelation.GetClassDefinition.FinishCreate(objFileTypeRelation)
        End If

        'Create file composition for owner program
        Dim objFileCompostionRelation As IObject = pobjMMSDataContainer.CreateRelation("SPFFileComposition", objSPFFile, pobjFileComposition)
        ' The new composition link is finished before the old file's links are terminated, so the
        ' program keeps a file of that name linked throughout the transaction.
        objFileCompostionRelation.GetClassDefinition.FinishCreate(objFileCompostionRelation)

        'found StepProgram has same named program as the one we are creating
        If pobjFoundFile IsNot Nothing Then
            'terminate the relationship with current Program
            Dim objRels As IRelDictionary = pobjFoundFile.GetEnd1Relationships.GetRels("SPFFileComposition")
            ' Every SPFFileComposition relationship of the replaced file is terminated, not only
            ' the one to this program. Terminate is called inside BeginUpdate/FinishUpdate like
            ' any other object change.
            For Each objRel As IObject In objRels
                objRel.BeginUpdate()
                objRel.Terminate()
                objRel.FinishUpdate()
            Next
        End If
    End Sub


    ''' <summary>
    ''' Only the data folder is created here; the failed and processed folders are only stored as
    ''' paths and are created on demand by the move helpers.
    ''' </summary>
    Private Function OnPreparingFolders() As String
        Dim strViewFolder As String = MMSCommonUtilities.GetMMSViewDirFolder()
        mstrDataFolder = Path.Combine(strViewFolder, MMSDATAFOLDER)
        If Not IO.Directory.Exists(mstrDataFolder) Then
            IO.Directory.CreateDirectory(mstrDataFolder)
            Tracing.Info(TracingTypes.MAIN, "Creating Directory : " & mstrDataFolder)
        End If
        mstrDataFailedFolder = Path.Combine(strViewFolder, MMSDATAFAILEDFOLDER)
        mstrDataProcessedFolder = Path.Combine(strViewFolder, MMSDATAPROCESSEDFOLDER)

        Return mstrDataFolder
    End Function

    Private Function MoveFileToProcessedFolder(ByVal pstrFactoryFolderName As String, ByVal pobjFile As FileInfo) As String
        'Move file to processed folder
        Dim strDataProcessedFolder = mstrDataProcessedFolder
        If Not Directory.Exists(strDataProcessedFolder) Then
            Directory.CreateDirectory(strDataProcessedFolder)
        End If
        Dim strFactoryFolder As String = Path.Combine(strDataProcessedFolder, pstrFactoryFolderName)
        If Not Directory.Exists(strFactoryFolder) Then
            Directory.CreateDirectory(strFactoryFolder)
        End If
        Return MoveFileToFolder(strFactoryFolder, pobjFile)
    End Function

    ''' <summary>
    ''' Paths are built from the view directory here rather than from the fields, so this works
    ''' without OnPreparingFolders. The processed tree is deleted only when the view and data
    ''' folders exist, and delete errors are logged, not thrown.
    ''' </summary>
    Public Sub CleanupProessedFolder()
        Dim strViewFolder As String = MMSCommonUtilities.GetMMSViewDirFolder()
        Dim strDataFolder = Path.Combine(strViewFolder, MMSDATAFOLDER)
        If Directory.Exists(strViewFolder) Then
            If Directory.Exists(strDataFolder) Then
                Dim strDataProcessedFolder = Path.Combine(strViewFolder, MMSDATAPROCESSEDFOLDER)
                If Directory.Exists(strDataProcessedFolder) Then
                    Try
                        Directory.Delete(strDataProcessedFolder, True)
                    Catch ex As Exception
                        Tracing.Error(TracingTypes.MAIN, ex)
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This uses the same layout as the processed move, under the failed folder whose path
    ''' OnPreparingFolders stored.
    ''' </summary>
    Private Function MoveFileToFailedFolder(ByVal pstrFactoryFolderName As String, ByVal pobjFile As FileInfo) As String
        'Move file to failed folder
        Dim strDataFailedFolder = mstrDataFailedFolder
        If Not Directory.Exists(strDataFailedFolder) Then
            Directory.CreateDirectory(strDataFailedFolder)
        End If
        Dim strFactoryFailedFolder As String = Path.Combine(strDataFailedFolder, pstrFactoryFolderName)
        If Not Directory.Exists(strFactoryFailedFolder) Then
            Directory.CreateDirectory(strFactoryFailedFolder)
        End If
        Return MoveFileToFolder(strFactoryFailedFolder, pobjFile)
    End Function

    ''' <summary>
    ''' The returned value is the destination directory, not the file path; it is empty if an error
    ''' happens before that path is built. Errors are logged and swallowed, so callers cannot tell
    ''' whether the move succeeded.
    ''' </summary>
    Private Function MoveFileToFolder(ByVal pstrFactoryFolder As String, ByVal pobjFile As FileInfo) As String
        Dim strDestinationPath As String = String.Empty
        Try
            Dim strFactoryName As String = pobjFile.Directory.Name
            strDestinationPath = Path.Combine(pstrFactoryFolder, strFactoryName)
            If Not Directory.Exists(strDestinationPath) Then
                Tracing.Info(TracingTypes.MAIN, "Creating Directory : " & strDestinationPath)
                Directory.CreateDirectory(strDestinationPath)
            End If

            Dim strDestinationFileName As String = Path.Combine(strDestinationPath, pobjFile.Name)
            ' FileInfo.MoveTo does not overwrite, so an earlier copy with the same name is deleted
            ' first and the newest file wins.
            If File.Exists(strDestinationFileName) Then
                File.Delete(strDestinationFileName)
            End If
            Dim strSourceFileName As String = pobjFile.FullName
            ' After MoveTo, pobjFile refers to the new location, which is why the source path was
            ' saved for the trace message.
            pobjFile.MoveTo(strDestinationFileName)
            Tracing.Info(TracingTypes.MAIN, "Moved File from : " & strSourceFileName & " to : " & strDestinationFileName)

        Catch ex As Exception
            Tracing.Error(TracingTypes.MAIN, ex)
        End Try

        Return strDestinationPath

    End Function

    ''' <summary>
    ''' Named Machine elements take priority and are joined as "M1,M2" for a single factory lookup.
    ''' Otherwise the IP/name argument is used, and only the placeholder names can reach the
    ''' login-based fallback. Any error is logged and rethrown, and the result can be Nothing.
    ''' </summary>
    Private Function ResolveMachines(ByVal pstrFactoryName As String, ByVal pstrMachineIPOrName As String, ByVal pnodMachineStatusRecord As XmlNode) As IObjectDictionary
        Dim objMachines As IObjectDictionary = Nothing

        Try
            Dim nodesMachine As XmlNodeList = pnodMachineStatusRecord.SelectNodes(".//Machine[@Name]")
            If nodesMachine IsNot Nothing AndAlso nodesMachine.Count > 0 Then
                Dim strMachineNames As String = String.Empty
                For Each nodeMachine As XmlNode In nodesMachine
                    If nodeMachine.Name = "Machine" Then
                        If String.IsNullOrEmpty(strMachineNames) Then
                            strMachineNames = nodeMachine.Attributes.GetNamedItem("Name").Value
                        Else
                            strMachineNames = strMachineNames & "," & nodeMachine.Attributes.GetNamedItem("Name").Value
                        End If
                    End If
                Next
                objMachines = MMSCommonUtilities.GetMachinesByNamesInFactory(strMachineNames, pstrFactoryName)
            Else
                Dim objMachine As IObject = Nothing
                ' When the configured machine unique key includes MMSMachineMachineIP, the
                ' argument is treated as an IP and the lookup ignores the factory.
                If MMSCommonUtilities.GetMachineUniqueKey().Contains("MMSMachineMachineIP") Then
                    objMachine = MMSCommonUtilities.GetMachineByIP(pstrMachineIPOrName)
                Else
                    objMachine = MMSCommonUtilities.GetMachineByNameInFactory(pstrMachineIPOrName, pstrFactoryName)
                End If

                ' A normal name that matches no machine throws; a found machine becomes a one-item
                ' dictionary, which skips the login fallback below.
                If pstrMachineIPOrName.ToUpper <> "MMSMultiMachines".ToUpper AndAlso pstrMachineIPOrName.ToUpper <> "MMSMultiMachinesFolder".ToUpper Then
                    If objMachine Is Nothing Then
                        'If we cannot find the machine added from Move File UI, then throw error
                        Dim objException As New Exception("Unable to find MMS Machine with IP/Name " & pstrMachineIPOrName & " in database")
                        Throw objException
                    End If
                    If objMachine IsNot Nothing Then
                        objMachines = New ObjectDictionary
                        objMachines.Add(objMachine)
                    End If
                End If

                'If we cannot find the machine added from Move File UI (If it's Auto Add Machine case), try resolve machine by login info
                If objMachines Is Nothing OrElse objMachines.Count = 0 Then
                    'Look for logged in machines from Login section
                    Dim strUsingUID As String = String.Empty

                    ' Reached only for the placeholder names; the machines come from the
                    ' MMSLoginRecordMachine relationships of the login record whose GUID is given.
                    Dim nodeLogin As XmlNode = pnodMachineStatusRecord.SelectSingleNode("Login")
                    If nodeLogin IsNot Nothing Then
                        strUsingUID = nodeLogin.Attributes.GetNamedItem("GUID").InnerText
                        Dim objUserProfile As IObject = MMSCommonUtilities.GetObjectByUID(strUsingUID, "MMSLoginKindRecord", "")
                        If objUserProfile IsNot Nothing Then
                            objMachines = objUserProfile.GetEnd1Relationships.GetRels("MMSLoginRecordMachine").GetEnd2s
                        End If
                    End If
                End If
            End If
        Catch mmsEx As Exception
            Tracing.Error(TracingTypes.MAIN, mmsEx)
            Throw mmsEx
        End Try

        Return objMachines
    End Function

    ''' <summary>
    ''' The folder gets a trailing separator so "C:\Data" does not accept "C:\Data2\x.nc". Both
    ''' paths are normalised by GetFullPath and compared without regard to case. An empty folder
    ''' means the current directory.
    ''' </summary>
    Private Function IsPathInFolder(ByVal pstrFolder As String, ByVal pstrPath As String) As Boolean
        Dim strFolder As String = Path.GetFullPath(If(String.IsNullOrEmpty(pstrFolder), ".", pstrFolder))
        If Not strFolder.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            strFolder &= Path.DirectorySeparatorChar
        End If
        Return Path.GetFullPath(pstrPath).StartsWith(strFolder, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Sub OnSetCreationUser(ByVal pstrUserName As String)
        ' An empty name leaves the current request user unchanged.
        If Not String.IsNullOrEmpty(pstrUserName) Then
            SPFRequestContext.Instance.UserName = pstrUserName
        End If
    End Sub

    ''' <summary>
    ''' The result is the CreationUser of the first object found by UID, or an empty string when
    ''' none is found.
    ''' </summary>
    Private Function GetUserByUserLoginUID(pstrUserLoginUID As String) As String
        Dim objUserLogin As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(pstrUserLoginUID)
        If objUserLogin.Count > 0 Then
            Return objUserLogin(0).CreationUser
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' The tool type is read from the first plan related to the task through MESPlanTasks; with no
    ''' task or no plan the result is empty.
    ''' </summary>
    Private Function GetTaskToolType(pobjTask As IObject) As String
        Dim strToolType As String = String.Empty
        If pobjTask IsNot Nothing Then
            Dim objPlans As IObjectDictionary = pobjTask.GetEnd2Relationships().GetRels("MESPlanTasks").GetEnd1s()
            For Each objPlan As IObject In objPlans
                strToolType = objPlan.Interfaces("IMESInspectionPlan").Properties("MESInspectionPlanToolType").ToDisplayValue
                Exit For
            Next
        End If
        Return strToolType

    End Function

    Private Function IsOlderLinkedIn(ByVal pobjLastLinkedIn As IObject, ByVal pstrLogInTime As String) As Boolean
        ' Only the creation date's day is compared, at midnight, against the full login time. A
        ' record created at 10:00 on day D compared with a login at 09:00 on D gives D 00:00 < D
        ' 09:00, so the result is True.
        Return Date.Compare(pobjLastLinkedIn.CreationDate.Date, SPFDate.CreateServer(pstrLogInTime).ServerDate) < 0
    End Function

End Class
End Namespace
