' Loads machine-monitoring XML files from a root\factory\machine folder tree into the server's
' object store, and applies user login and logout records. MMSDataLoading walks each factory
' folder. Each factory walks its machine folders, and each machine folder feeds its sorted files
' one by one into LoadMMSDataFile. That method reads the StatusType of the root
' MachineStatusRecord and dispatches to a per-type handler. Every level catches its own exceptions
' and writes a serialized exception XML into the failed folder, so a bad factory, machine or file
' normally does not halt its siblings. LoadMachineStatusData runs the same dispatch on a record
' node passed in directly, with no file moving.
Option Strict Off
Option Explicit On


Imports System.IO
Imports System.Math
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Context
Imports SPF.Common.Constants
Imports SPF.Server.Schema.Relations
Imports SPF.Server.Schema.Constants
Imports SPF.Server.Repositories
Imports SPF.Diagnostics
Imports SPF.Server.Sync
Imports SPF.Client
Imports SPF.Server.Security

Namespace Utilities


    Partial Public Class MMSDataLoadingUtilities

        ''' <summary>
        ''' Folder name constants for incoming, failed and processed data; the code shown here reads
        ''' full paths only from the mstr path fields below.
        ''' </summary>
        Private MMSDATAFOLDER As String = "MMSData"
        Private MMSDATAFAILEDFOLDER As String = "MMSDataFailed"
        Private MMSDATAPROCESSEDFOLDER As String = "MMSDataProcessed"
        Private mstrNoEndDate As String = "9999/12/31-23:59:59:999"
        ''' <summary>
        ''' Root of the incoming tree and the failed-data folder; both start empty, and
        ''' MMSDataLoading only enumerates mstrDataFolder after OnPreparingFolders has run.
        ''' </summary>
        Private mstrDataFolder As String = ""
        Private mstrDataProcessedFolder As String = ""
        Private mstrDataFailedFolder As String = ""


#Region "Data Processing"

        ''' <summary>
        ''' Top-level entry: expects one subfolder per factory under mstrDataFolder and hands each
        ''' to LoadMMSDataForFactoriesFolder; files lying directly in the root are never read.
        ''' </summary>
        Public Sub MMSDataLoading()

            Dim strMMSDataFolders() As String

            Try


                ' Runs before any path field is read; if mstrDataFolder is still empty when
                ' GetDirectories runs, .NET throws ArgumentException and control goes to the catch
                ' below, so nothing is loaded.
                OnPreparingFolders()

                '  Validate the job result XML file, move it to processed folder if valid, 
                '  otherwise move it to failed folder.
                '
                strMMSDataFolders = Directory.GetDirectories(mstrDataFolder)
                '  This structure is root \ factory \ machine \ data.xml! MMSData \ Texas
                '  This routine goes through each factory folder and only loads those data files.
                '  The final data folder will be for each machine given by root\factoryname subfolder.
                Dim i As Integer
                ' Factories are processed in the order GetDirectories returns them; each call
                ' traps its own errors, so this catch mostly sees failures of the enumeration
                ' itself or of OnPreparingFolders.
                For i = 0 To strMMSDataFolders.Length - 1
                    Call LoadMMSDataForFactoriesFolder(strMMSDataFolders(i))

                Next i

            Catch ex As Exception
                Tracing.Error(TracingTypes.MMS, ex)

                ' The failed folder is created on demand so an exception record can be written
                ' even when it does not exist yet.
                If Not Directory.Exists(mstrDataFailedFolder) Then
                    Directory.CreateDirectory(mstrDataFailedFolder)
                End If

                ' The millisecond timestamp in the name keeps repeated failures in the same second
                ' from overwriting each other's exception files.
                Dim strExceptionFileName As String =
                                Path.Combine(mstrDataFailedFolder, "Exception_MMSDataLoading_" & DateTime.Now.ToString("yyyy-MM-dd-HH-mm-ss-fff") & ".xml")
                ' Saving the exception file is guarded separately: a second failure is only traced
                ' and does not escape from this catch.
                Try
                    Dim xmlDocument As New Xml.XmlDocument
                    xmlDocument.LoadXml(SerializableException.FromException(ex).ToXml.OuterXml)
                    xmlDocument.Save(strExceptionFileName)
                Catch ex2 As Exception
                    Tracing.Error(TracingTypes.MMS, "Failed to save exception file " & strExceptionFileName, ex2)
                End Try

            Finally

            End Try


        End Sub

        ''' <summary>
        ''' Second level of the tree: every subfolder of the factory folder is treated as one
        ''' machine folder; files sitting directly in the factory folder are ignored.
        ''' </summary>
        Private Sub LoadMMSDataForFactoriesFolder(ByVal pstrFactoryFolder As String)


            Tracing.Info(TracingTypes.MMS, "Processing Factory Folder : " & pstrFactoryFolder)

            Try


                Dim strMachineDataFolder() As String = Directory.GetDirectories(pstrFactoryFolder)
                Dim g As Integer
                Dim strMachineFolderName As String = Nothing
                ' A failing machine folder is handled inside LoadMMSDataForMachineFolder, so the
                ' loop normally continues to the next machine.
                For g = 0 To strMachineDataFolder.Length - 1
                    strMachineFolderName = strMachineDataFolder(g)
                    Call LoadMMSDataForMachineFolder(strMachineFolderName)

                Next


            Catch ex As Exception

                Tracing.Error(TracingTypes.MMS, ex)

                If Not Directory.Exists(mstrDataFailedFolder) Then
                    Directory.CreateDirectory(mstrDataFailedFolder)
                End If

                ' The exception file is named after the factory folder, e.g. a factory folder
                ' Texas gives Exception_Texas_<timestamp>.xml directly in the failed root.
                Dim objFactoryFolder As DirectoryInfo = New DirectoryInfo(pstrFactoryFolder)
                Dim strExceptionFileName As String =
                        Path.Combine(mstrDataFailedFolder, "Exception_" & objFactoryFolder.Name & "_" & DateTime.Now.ToString("yyyy-MM-dd-HH-mm-ss-fff") & ".xml")
                Try
                    Dim xmlDocument As New Xml.XmlDocument()
                    xmlDocument.LoadXml(SerializableException.FromException(ex).ToXml.OuterXml)
                    xmlDocument.Save(strExceptionFileName)
                Catch ex2 As Exception
                    Tracing.Error(TracingTypes.MMS, "Failed to save Exception file " & strExceptionFileName, ex2)
                End Try

            Finally

            End Try

        End Sub
        ''' <summary>
        ''' Third level: the parent folder's name is taken as the factory name, which places failure
        ''' records in a per-factory subfolder of the failed folder.
        ''' </summary>
        Private Sub LoadMMSDataForMachineFolder(ByVal pstrMachineFolderName As String)
            Dim strFactoryFolderName As String = ""

            Tracing.Info(TracingTypes.MMS, "Processing Machine Folder : " & pstrMachineFolderName)


            Try
                ' this is the data folder for each machine so we need to look for a file whose name begins with MMSData
                Try
                    Dim objDataFolder As DirectoryInfo = New DirectoryInfo(pstrMachineFolderName)
                    ' Computed first so the catch below can name the factory subfolder; if this
                    ' line fails, strFactoryFolderName stays empty and Path.Combine puts the
                    ' failure record in the failed root.
                    strFactoryFolderName = objDataFolder.Parent.Name

                    ' we are dealing with the data folder for a particular factory
                    Dim strMMSDataFiles() As String = Directory.GetFiles(pstrMachineFolderName)
                    ' Files are processed in sorted path order, which within one folder is
                    ' file-name order (MMSData_001.xml before MMSData_002.xml); this matters
                    ' because a logout record can only be applied once its login record has been
                    ' loaded.
                    Array.Sort(strMMSDataFiles)
                    Dim j As Integer
                    Dim strMMSDataFile As String = Nothing
                    For j = 0 To strMMSDataFiles.Length - 1
                        strMMSDataFile = strMMSDataFiles(j)
                        ' LoadMMSDataFile traps its own processing errors; only errors from its
                        ' move and log step reach the catch below, and those stop the remaining
                        ' files of this machine.
                        Call LoadMMSDataFile(strMMSDataFile, strFactoryFolderName)
                    Next

                Catch ex As Exception
                    Tracing.Error(TracingTypes.MMS, ex)

                    If Not Directory.Exists(mstrDataFailedFolder) Then
                        Directory.CreateDirectory(mstrDataFailedFolder)
                    End If

                    ' failed files are saved to a folder for that factory
                    Dim strFailedFolderName = Path.Combine(mstrDataFailedFolder, strFactoryFolderName)
                    If Not Directory.Exists(strFailedFolderName) Then
                        Directory.CreateDirectory(strFailedFolderName)
                    End If

                    ' Named after the machine folder, e.g. Exception_<machine>_<timestamp>.xml
                    ' under failed\<factory>.
                    Dim objFactoryFolder As DirectoryInfo = New DirectoryInfo(pstrMachineFolderName)
                    Dim strExceptionFileName As String =
                            Path.Combine(strFailedFolderName, "Exception_" & objFactoryFolder.Name & "_" & DateTime.Now.ToString("yyyy-MM-dd-HH-mm-ss-fff") & ".xml")
                    Try
                        Dim xmlDocument As New Xml.XmlDocument()
                        xmlDocument.LoadXml(SerializableException.FromException(ex).ToXml.OuterXml)
                        xmlDocument.Save(strExceptionFileName)
                    Catch ex2 As Exception
                        Tracing.Error(TracingTypes.MMS, "Failed to save Exception file " & strExceptionFileName, ex2)
                    End Try

                End Try

            Finally

            End Try

            ' Also reached after the catch above, since it does not rethrow.
            Tracing.Info(TracingTypes.MMS, "Processed Machine Folder : " & pstrMachineFolderName)


        End Sub

        ''' <summary>
        ''' Loads one data file: parse, resolve the factory from the grandparent folder, dispatch on
        ''' the root record's StatusType, then in Finally move the file and any collected extra
        ''' files to the processed folder, or to the failed folder along with a _log exception file.
        ''' </summary>
        Private Sub LoadMMSDataFile(ByVal pstrMMSDataFile As String, ByVal pstrFactoryFolderName As String)


            Tracing.Info(TracingTypes.MMS, "Processing Data File : " & pstrMMSDataFile)

            Dim lstAdditionalFiles As List(Of FileInfo) = Nothing
            Dim objMMSDataFile As FileInfo = New FileInfo(pstrMMSDataFile)
            Dim xmlExceptionDocument As Xml.XmlDocument = Nothing

            ' Only .xml files whose names start with MMSDATA, compared case-insensitively, are
            ' loaded; any other file returns before the Try and is left in place rather than
            ' moved.
            If objMMSDataFile.Extension.ToUpper() <> ".XML" OrElse
                Not objMMSDataFile.Name.ToUpper().StartsWith("MMSDATA") Then
                Return
            End If

            Try


                Dim objXMLDoc As New Xml.XmlDocument()
                Dim objRecordNode As Xml.XmlNode = Nothing

                ' load the file only if it's an XML file
                Try
                    ' A parse error is traced here and rethrown to the outer catch, which sends
                    ' the file to the failed folder.
                    objXMLDoc.Load(pstrMMSDataFile)

                Catch ex As Exception
                    Tracing.Error(TracingTypes.MMS, ex)
                    Throw ex
                Finally

                End Try

                ' find the first MachineStatusRecord. it contains the type of job results file
                objRecordNode = objXMLDoc.SelectSingleNode("MachineStatusRecord")
                ' SelectSingleNode on the document matches only a root element named
                ' MachineStatusRecord. Returning here still runs the Finally, and with no
                ' exception recorded the file is moved to the processed folder without being
                ' loaded.
                If objRecordNode Is Nothing Then
                    Return
                End If
                Tracing.Info(TracingTypes.MMS, "MMS Data XML file content: " & objXMLDoc.InnerXml)

                ' first we need to find the factory relationshp properly
                ' the file can be anywhere so we can only guess that the folder containing this file
                ' is the factory folder. in that case, the machine resource should be found under this
                ' folder, i.e, the folder of this file's parent
                Dim strFactoryName As String = objMMSDataFile.Directory.Parent.Name
                Dim objFactory As IObject = Nothing
                ' The factory name is the grandparent folder of the file, the same name the caller
                ' passes as pstrFactoryFolderName; the query is limited to IMMSFactory and the
                ' first match by name is used.
                If strFactoryName <> "" Then
                    SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSFactory")

                    Dim objFactories As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName(strFactoryName)

                    If objFactories.Count > 0 Then
                        objFactory = objFactories.Item(0)
                    End If
                End If

                ' A missing or unknown factory fails the file before any record is created.
                If objFactory Is Nothing Then
                    Dim ex As New Exception("Either factory name is not provided, or factory not found in database. Factory Name: " & strFactoryName)
                    Tracing.Error(TracingTypes.MMS, ex)
                    Throw ex
                End If

                ' Every handler except the machine pulse receives this factory container as the
                ' place to create records.
                Dim objMMSDataContainer As ContainerDictionary = MMSCommonUtilities.GetCreateContainerForConfig(objFactory, True)

                Dim strMachineName As String = objMMSDataFile.Directory.Name
                ' The machine name is the file's own folder name. A record without a StatusType
                ' attribute makes GetNamedItem return Nothing and fails here with a
                ' NullReferenceException, so the file goes to the failed folder.
                Dim strFirstRecordType As String = objRecordNode.Attributes.GetNamedItem("StatusType").Value
                strFirstRecordType = strFirstRecordType.ToUpper()

                ' load the MMS data to system. for all types of data, their MachineResource
                ' is required for every record. We need MachineResource only a few times, if
                ' we get it everytime we need it, the repeated calls are fast since the
                ' resource is cached in the SPFRequestContext.Instance

                If strFirstRecordType = "SERVERCONNECTION" Then

                    ' Server-connection, user login/logout and routine-file records are handled
                    ' without resolving a machine.
                    OnProcessMachinesPulse(strFactoryName, strMachineName, objRecordNode)

                ElseIf strFirstRecordType = "USERLOGIN" OrElse
                    strFirstRecordType = "USERLOGOUT" Then

                    Dim bIsLogin As Boolean = (strFirstRecordType = "USERLOGIN")
                    OnProcessUserLogInRecordNode(objMMSDataContainer, objRecordNode, bIsLogin)

                ElseIf strFirstRecordType = "ROUTINEFILES" Then
                    ' Routine files are looked up relative to the data file's own folder, and
                    ' lstAdditionalFiles is passed so that any files it holds afterwards are moved
                    ' with this one.
                    OnProcessRoutineFiles(objMMSDataContainer, objRecordNode, objMMSDataFile.DirectoryName, lstAdditionalFiles, objFactory)
                Else

                    Dim objMachine As IObjectDictionary = Nothing
                    ' All remaining types resolve the machine from the factory name, the machine
                    ' folder name and the record first, so an unknown type still reaches
                    ' ResolveMachines before it is rejected.
                    objMachine = ResolveMachines(strFactoryName, strMachineName, objRecordNode)

                    Select Case strFirstRecordType
                        Case "LOGIN", "LOGOUT"
                            Dim bIsLogin As Boolean = (strFirstRecordType = "LOGIN")
                            OnProcessLogInRecordNode(objMMSDataContainer, objRecordNode, bIsLogin, objMachine)

                        Case "EXECUTE"
                            OnProcessExecuteRecordNode(objMMSDataContainer, objRecordNode, objMMSDataFile.DirectoryName, lstAdditionalFiles, objMachine)

                        Case "SERVICE"
                            OnProcessInServiceRecordNode(objMMSDataContainer, objRecordNode, objMachine)

                        Case "ERROR"
                            OnProcessExceptionRecordNode(objMMSDataContainer, objRecordNode, objMachine)

                        Case "REPORT"
                            OnProcessReportRecordNode(objMMSDataContainer, objMachine, objRecordNode, objMMSDataFile.DirectoryName, lstAdditionalFiles)

                        Case Else
                            ' Unknown types are thrown rather than skipped, so the file lands in
                            ' the failed folder with a _log that names the type.
                            Dim ex As New Exception("Unhandled MachineStatusRecord type: " + strFirstRecordType)
                            Tracing.Error(TracingTypes.MMS, ex)
                            Throw ex

                    End Select
                End If

                Tracing.Info(TracingTypes.MMS, "Processed Data File : " & pstrMMSDataFile)


            Catch ex As Exception
                Tracing.Error(TracingTypes.MMS, ex)

                ' Recording the exception instead of rethrowing lets the Finally choose the failed
                ' folder; the exception goes no further up the call chain.
                xmlExceptionDocument = New Xml.XmlDocument()
                xmlExceptionDocument.LoadXml(SerializableException.FromException(ex).ToXml.OuterXml)

            Finally
                ' Extra files share the data file's outcome and go to the processed or failed
                ' folder with it; entries that are Nothing or no longer exist are skipped.
                If lstAdditionalFiles IsNot Nothing AndAlso lstAdditionalFiles.Count > 0 Then
                    ' Move additional files, collected while processing the record, to Processed or Failed folder
                    For Each objAdditionalFile As FileInfo In lstAdditionalFiles
                        If objAdditionalFile IsNot Nothing AndAlso objAdditionalFile.Exists Then
                            If xmlExceptionDocument Is Nothing Then
                                MoveFileToProcessedFolder(pstrFactoryFolderName, objAdditionalFile)
                            Else
                                MoveFileToFailedFolder(pstrFactoryFolderName, objAdditionalFile)
                            End If
                        End If
                    Next
                End If

                If xmlExceptionDocument Is Nothing Then
                    MoveFileToProcessedFolder(pstrFactoryFolderName, objMMSDataFile)
                Else
                    'Save Exception in Failed Data Folder
                    Dim strOriginalFailedFileName As String = MoveFileToFailedFolder(pstrFactoryFolderName, objMMSDataFile)
                    ' The value returned by MoveFileToFailedFolder is used as the folder for the
                    ' log; when it is empty, the log falls back to failed\<factory>.
                    If String.IsNullOrEmpty(strOriginalFailedFileName) Then
                        strOriginalFailedFileName = Path.Combine(mstrDataFailedFolder, pstrFactoryFolderName)
                    End If
                    Dim strLogFailedFileName As String = objMMSDataFile.Name
                    ' The log name inserts _log before the extension, e.g. MMSData_001.xml becomes
                    ' MMSData_001_log.xml; Replace acts on every occurrence of the extension text
                    ' in the name.
                    strLogFailedFileName = Replace(strLogFailedFileName, objMMSDataFile.Extension, "_log" & objMMSDataFile.Extension)
                    strLogFailedFileName = Path.Combine(strOriginalFailedFileName, strLogFailedFileName)
                    ' Exceptions from moving or saving here are not caught in this method and
                    ' propagate to LoadMMSDataForMachineFolder.
                    xmlExceptionDocument.Save(strLogFailedFileName)
                End If

            End Try

        End Sub

        ''' <summary>
        ''' Same factory lookup and StatusType dispatch as LoadMMSDataFile, but for a record node
        ''' passed in with explicit factory and machine names. It has no catch, so every validation
        ''' or handler error propagates to the caller, and no file is moved.
        ''' </summary>
        Private Sub LoadMachineStatusData(ByVal pstrFactoryName As String,
                                          ByVal pstrMachineName As String,
                                          ByVal pnodMachineStatusRecord As Xml.XmlNode)
            ' MachineResource ' this is the machine resource of the machine
            Dim lstAdditionalFiles As List(Of FileInfo) = Nothing
            ' File-based handlers look for their files in a temp folder named after the request's
            ' session ID rather than a data-file folder; this method neither creates nor cleans
            ' that folder.
            Dim strTempMMSFileDirectory As String = Path.Combine(Path.GetTempPath.ToString, SPFRequestContext.Instance.SessionID)
            Dim objFactory As IObject = Nothing

            If pstrFactoryName <> "" Then
                SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSFactory")

                Dim objFactories As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName(pstrFactoryName)

                If objFactories.Count > 0 Then
                    objFactory = objFactories.Item(0)
                End If
            End If

            If objFactory Is Nothing Then
                Dim ex As New Exception("Either factory name is not provided, or factory not found in database. Factory Name: " & pstrFactoryName)
                Tracing.Error(TracingTypes.MMS, ex)
                Throw ex
            End If

            Dim objMMSDataContainer As ContainerDictionary = MMSCommonUtilities.GetCreateContainerForConfig(objFactory, True)

            Dim strMachineName As String = pstrMachineName
            Dim strFirstRecordType As String = pnodMachineStatusRecord.Attributes.GetNamedItem("StatusType").Value
            strFirstRecordType = strFirstRecordType.ToUpper()

            ' load the MMS data to system. for all types of data, their MachineResource
            ' is required for every record. We need MachineResource only a few times, if
            ' we get it everytime we need it, the repeated calls are fast since the
            ' resource is cached in the SPFRequestContext.Instance

            If strFirstRecordType = "SERVERCONNECTION" Then

                OnProcessMachinesPulse(pstrFactoryName, strMachineName, pnodMachineStatusRecord)

            ElseIf strFirstRecordType = "USERLOGIN" OrElse
                strFirstRecordType = "USERLOGOUT" Then

                Dim bIsLogin As Boolean = (strFirstRecordType = "USERLOGIN")
                OnProcessUserLogInRecordNode(objMMSDataContainer, pnodMachineStatusRecord, bIsLogin)

            ElseIf strFirstRecordType = "ROUTINEFILES" Then
                ' lstAdditionalFiles stays local here and is never moved, unlike in
                ' LoadMMSDataFile.
                OnProcessRoutineFiles(objMMSDataContainer, pnodMachineStatusRecord, strTempMMSFileDirectory, lstAdditionalFiles, objFactory)

            Else

                Dim objMachine As IObjectDictionary = Nothing
                objMachine = ResolveMachines(pstrFactoryName, strMachineName, pnodMachineStatusRecord)

                Select Case strFirstRecordType
                    Case "LOGIN", "LOGOUT"
                        Dim bIsLogin As Boolean = (strFirstRecordType = "LOGIN")
                        OnProcessLogInRecordNode(objMMSDataContainer, pnodMachineStatusRecord, bIsLogin, objMachine)

                    Case "EXECUTE"
                        OnProcessExecuteRecordNode(objMMSDataContainer, pnodMachineStatusRecord, strTempMMSFileDirectory, lstAdditionalFiles, objMachine)

                    Case "SERVICE"
                        OnProcessInServiceRecordNode(objMMSDataContainer, pnodMachineStatusRecord, objMachine)

                    Case "ERROR"
                        OnProcessExceptionRecordNode(objMMSDataContainer, pnodMachineStatusRecord, objMachine)

                    Case "REPORT"
                        OnProcessReportRecordNode(objMMSDataContainer, objMachine, pnodMachineStatusRecord, strTempMMSFileDirectory, lstAdditionalFiles)

                    Case Else
                        Dim ex As New Exception("Unhandled MachineStatusRecord type: " + strFirstRecordType)
                        Tracing.Error(TracingTypes.MMS, ex)
                        Throw ex

                End Select
            End If

        End Sub

        ''' <summary>
        ''' Applies a USERLOGIN or USERLOGOUT record. A login creates an MMSLoginKindRecord whose
        ''' UID is the record's GUID, and a logout finds that same object by the GUID and sets its
        ''' end time. Validation runs before the transaction starts, and each write is rolled back
        ''' on failure.
        ''' </summary>
        Private Overloads Sub OnProcessUserLogInRecordNode(ByVal pobjMMSDataContainer As ContainerDictionary,
                                      ByVal pnodMachineStatusRecord As Xml.XmlNode,
                                      ByVal pbIsLogin As Boolean)
            Dim strLoginTime As String = String.Empty
            Dim strLogoutTime As String = String.Empty
            Dim objUIDNode As Xml.XmlNode = Nothing

            Try
                Try
                    Dim strUserName As String = String.Empty
                    Dim strSource As String = String.Empty
                    Dim strUID As String = String.Empty

                    ' The GUID is required in both directions because it links login and logout. A
                    ' GUID element without a Value attribute fails with a NullReferenceException
                    ' rather than the message below.
                    objUIDNode = pnodMachineStatusRecord.SelectSingleNode("GUID")
                    If objUIDNode IsNot Nothing Then
                        strUID = objUIDNode.Attributes.GetNamedItem("Value").Value
                    End If
                    If String.IsNullOrEmpty(strUID) Then
                        Dim ex As New Exception("GUID value is required but is not given for User login/logout.")
                        Tracing.Error(TracingTypes.MMS, ex)
                        Throw ex
                    End If

                    If pbIsLogin = True Then
                        ' Create the UserLoginRecord
                        objUIDNode = pnodMachineStatusRecord.SelectSingleNode("StartRecord")
                        ' The login time comes from the StartRecord Time attribute; an element
                        ' without Time fails with a NullReferenceException, while a missing
                        ' element gives the message below.
                        If objUIDNode IsNot Nothing Then
                            strLoginTime = objUIDNode.Attributes.GetNamedItem("Time").Value
                        End If

                        If String.IsNullOrEmpty(strLoginTime) Then
                            Dim ex As New Exception("This is a Login record but has not start time in MMS Data XML file.")
                            Tracing.Error(TracingTypes.MMS, ex)
                            Throw ex
                        End If

                        objUIDNode = pnodMachineStatusRecord.SelectSingleNode("User")
                        If objUIDNode IsNot Nothing Then
                            ' Unlike GUID and Time, a missing Name attribute is checked, so it
                            ' produces the message below.
                            If objUIDNode.Attributes.GetNamedItem("Name") IsNot Nothing Then
                                strUserName = objUIDNode.Attributes.GetNamedItem("Name").Value
                            End If
                        End If

                        If String.IsNullOrEmpty(strUserName) Then
                            Dim ex As New Exception("User name is required but is not given for UserLogin record.")
                            Tracing.Error(TracingTypes.MMS, ex)
                            Throw ex
                        End If

                        ' resolve the user object
                        Dim objMMSUser As IObject = MMSCommonUtilities.GetMMSUser(strUserName)
                        ' The user must already exist; a login for an unknown name fails the file
                        ' rather than creating a user.
                        If objMMSUser Is Nothing Then
                            Dim ex As New Exception("User name doesn't exist in MMS system, user name = " & strUserName)
                            Tracing.Error(TracingTypes.MMS, ex)
                            Throw ex
                        End If

                        objUIDNode = pnodMachineStatusRecord.SelectSingleNode("Source")
                        ' Source is optional, but a Source element without a Type attribute fails
                        ' with a NullReferenceException.
                        If objUIDNode IsNot Nothing Then
                            strSource = objUIDNode.Attributes.GetNamedItem("Type").Value
                        End If

                        ' OnSetCreationUser receives the login user name before any object is
                        ' created; for a logout it receives the login record's CreationUser
                        ' instead, so both writes pass the same value.
                        OnSetCreationUser(strUserName)

                        ' Begin and Commit bracket the record and its user relation; an exception
                        ' between them reaches the catch below, which rolls back.
                        SPFRequestContext.Instance.Transaction.Begin()
                        OnUserLogin(pobjMMSDataContainer, strLoginTime, objMMSUser, strUID, strSource)
                        SPFRequestContext.Instance.Transaction.Commit()

                    Else
                        ' Logout record, update the create login kind record with end time
                        objUIDNode = pnodMachineStatusRecord.SelectSingleNode("EndRecord")
                        If objUIDNode IsNot Nothing Then
                            strLogoutTime = objUIDNode.Attributes.GetNamedItem("Time").Value
                        End If

                        If String.IsNullOrEmpty(strLogoutTime) Then
                            Dim ex As New Exception("This is a Logout record but has no end time in MMS Data XML file.")
                            Tracing.Error(TracingTypes.MMS, ex)
                            Throw ex
                        End If

                        Dim objLoginRecord As IObject = Nothing
                        ' RunByUID with the GUID finds the record created by an earlier login
                        ' file; if that login has not been loaded yet, or it failed, this logout
                        ' fails.
                        Dim objIObjDict As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(strUID)
                        If objIObjDict.Count = 0 Then
                            Dim ex As New Exception("Cann't find User Login Record with UID=" & strUID)
                            Tracing.Error(TracingTypes.MMS, ex)
                            Throw ex
                        Else
                            objLoginRecord = objIObjDict(0)
                            ' Rejects a GUID that belongs to an object of another class, which
                            ' would otherwise be given a login end time.
                            If objLoginRecord.ClassDefinitionUID <> "MMSLoginKindRecord" Then
                                Dim ex As New Exception("The UID given is not for MMSLoginKindRecord. UID=" & strUID & " ClassDefUID=" & objLoginRecord.ClassDefinitionUID)
                                Tracing.Error(TracingTypes.MMS, ex)
                                Throw ex
                            Else
                                OnSetCreationUser(objLoginRecord.CreationUser)
                            End If
                        End If

                        SPFRequestContext.Instance.Transaction.Begin()
                        ' The transaction is committed even when OnUserLogout changes nothing,
                        ' e.g. for a second logout of the same login.
                        OnUserLogout(strLogoutTime, objLoginRecord)
                        SPFRequestContext.Instance.Transaction.Commit()

                    End If

                Catch ex As Exception
                    ' Rolls back only when a transaction is open, since validation errors are
                    ' thrown before Begin; the rethrow makes LoadMMSDataFile fail the file.
                    If SPFRequestContext.Instance.Transaction.InTransaction Then SPFRequestContext.Instance.Transaction.Rollback()
                    Throw ex
                End Try
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' Creates the login record in the container with the file's GUID as its UID and the name
        ''' UserLogin-&lt;login time&gt;, fills the start, end and optional source, completes
        ''' creation, then links the record to the user through an MMSLoginRecordUser relation.
        ''' </summary>
        Private Overloads Sub OnUserLogin(ByVal pobjMMSDataContainer As ContainerDictionary,
                                         ByVal pstrLoginTime As String,
                                         ByVal pobjMMSUser As IObject,
                                         ByVal pstrUID As String,
                                         ByVal pstrSourceType As String)
            Dim strName As String = "UserLogin-" & pstrLoginTime
            Dim objUserLoginRecord As IObject
            objUserLoginRecord = pobjMMSDataContainer.CreateObject("MMSLoginKindRecord",
                                                                   strName,
                                                                   "",
                                                                   "",
                                                                   pstrUID)

            ' The start time is normalised through SPFDate into the server string format before it
            ' is stored.
            Dim strStartTime As String = SPFDate.CreateServer(pstrLoginTime).ToServerString
            objUserLoginRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordStartTime").SetValue(strStartTime)

            ' The end time is filled from an SPFDate built with no input; OnUserLogout later
            ' writes a real end only when RecordHasEndingTime returns False for the record.
            Dim strEndTime As String = SPFDate.CreateServer("").ToServerString
            objUserLoginRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").SetValue(strEndTime)

            If Not String.IsNullOrEmpty(pstrSourceType) Then
                objUserLoginRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordSource").SetValue(pstrSourceType)
            End If
            ' The record's creation is completed before the relation to the user is created, and
            ' that relation is then completed in turn.
            objUserLoginRecord.GetClassDefinition.FinishCreate(objUserLoginRecord)

            Tracing.Info(TracingTypes.MMS, "Creating User Login Record '" & strName & "'")

            Dim objRelation As IObject = pobjMMSDataContainer.CreateRelation("MMSLoginRecordUser",
                                                                             objUserLoginRecord,
                                                                             pobjMMSUser)
            objRelation.GetClassDefinition.FinishCreate(objRelation)
        End Sub

        ''' <summary>
        ''' Sets a login record's end time only once: a record that is Nothing, or one that
        ''' RecordHasEndingTime reports as ended, is left untouched, so a repeated logout for the
        ''' same GUID keeps the first end time.
        ''' </summary>
        Private Overloads Sub OnUserLogout(ByVal pstrLogoutTime As String,
                                           ByVal pobjLoginRecord As IObject)

            If Not pobjLoginRecord Is Nothing AndAlso
              Not MMSCommonUtilities.RecordHasEndingTime(pobjLoginRecord) Then

                ' BeginUpdate and FinishUpdate bracket the property change; the caller's
                ' transaction commits it.
                pobjLoginRecord.BeginUpdate()
                Dim strEndTime As String = SPFDate.CreateServer(pstrLogoutTime).ToServerString
                pobjLoginRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").SetValue(strEndTime)

                pobjLoginRecord.FinishUpdate()
            End If

        End Sub

#End Region

    End Class

End Namespace
