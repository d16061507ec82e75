' Turns XML status-record nodes into server objects. Report records become MMSReport objects, each
' optionally backed by an MMSFile that is uploaded to the machine configuration's vault.
' In-service records either open a new MMSInService tied to a machine and a login record, or close
' an existing one. Each entry point validates the XML and resolves the referenced records by UID
' before it begins a transaction. It then commits, or rolls back and rethrows on any error. Report
' data flows OnProcessReportRecordNode → OnCreateReports → PrepareReportAndFile (renamed copy on
' disk) → OnCreateReport (objects, relations, upload). The end-of-idle and end-of-service handlers
' both restore a LinkedIn object's MP state from its object history.
Imports SPF.Server.Components.FileService
Imports System.IO
Imports SPF.Server.Utilities.MMSCoreSchemaUtilities
Imports System.Collections.Generic
Imports SPF.Server.Utilities.MMSCommonUtilities
Imports SPF.Server.Utilities
Imports System.Linq
Imports SPF.Server.Schema.Interface.Generated
Imports System.Xml
Imports System.Configuration
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Context
Imports SPF.Diagnostics


Namespace Utilities
Partial Public Class MMSDataLoadingUtilities


    'ENDEXELOGIN
    'NEXECIDLE
    Private Sub OnEndExectueIdle(ByVal pobjExecuteIdleRecord As SPF.Server.Schema.Interface.Generated.IObject, ByVal pobjLinkedIn As SPF.Server.Schema.Interface.Generated.IObject, ByVal pstrEndExecuteIdleTime As String)
        ' Closes an execute-idle record and resets the related LinkedIn state. The LinkedIn state
        ' is taken from its history when that history holds more than one value; otherwise a fixed
        ' default is used.
        Try
            ' The end time is written only when the record exists and has no ending time yet, so
            ' processing the same end record again leaves the first end time unchanged.
            If (pobjExecuteIdleRecord IsNot Nothing) AndAlso (Not MMSCommonUtilities.RecordHasEndingTime(pobjExecuteIdleRecord)) Then
                pobjExecuteIdleRecord.BeginUpdate()
                pobjExecuteIdleRecord.Interfaces("IMMSExecuteIdleRecord").Properties("MMSExecuteIdleEndTime").SetValue(pstrEndExecuteIdleTime)
                pobjExecuteIdleRecord.FinishUpdate()
            End If


            If (pobjLinkedIn IsNot Nothing) Then
                Dim oGen As New QueryClasses.GeneralQuery
                ' The historical view of the LinkedIn is read by OBID; its MMSLinkedInMPState
                ' property can carry several values, which the loop below walks.
                Dim otmpLinkedin As SPF.Server.Schema.Interface.Generated.IObject = oGen.GetObjHistoryByOBID(pobjLinkedIn.OBID)

                ' This is the fallback state written when no usable history exists. It is stored
                ' as is.
                Dim strmpState As String = "{EBF0419E-36A5-47F9-972D-7B0AC4864566}"

                ' At least two historical values are required; with one or none, the default above
                ' is kept.
                If (otmpLinkedin IsNot Nothing) AndAlso (otmpLinkedin.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState") IsNot Nothing) AndAlso _
                    (otmpLinkedin.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState").PropertyValues.Count > 1) Then
                    Dim i As Integer = 0
                    ' Index 0 is read but can never end the loop. From index 1 on, the loop stops
                    ' at the first value that differs from the GUID tested below. Values [A, B]
                    ' give B. Values [A, X, B], where X is that GUID, give B. Values [A, X] give
                    ' X, because the loop ends on the last value.
                    For Each val As PropertyValue In otmpLinkedin.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState").PropertyValues
                        strmpState = val.Value.ToString

                        If (i > 0) AndAlso (strmpState <> "{CE073288-CB59-4308-BED7-7DAE6924578F}") Then
                            Exit For
                        End If
                        i += 1
                    Next
                    Tracing.Info(Diagnostics.TracingTypes.MMSServer, "Last LinkedIn status from Historical Data: " & strmpState & " for " & pobjLinkedIn.Name)
                End If

                ' The state is written in every case once a LinkedIn is given, either the value
                ' found in history or the default.
                pobjLinkedIn.BeginUpdate()
                pobjLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState").SetValue(strmpState)
                pobjLinkedIn.FinishUpdate()

            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub


#Region "OnProcessReportRecordNode"
    ''' <summary>
    ''' Processes one report record for the given machines. It reads the user, the optional routine
    ''' name and the optional execute GUID. It then creates every report inside one transaction.
    ''' Finally it deletes the temporary renamed copies of the report files.
    ''' </summary>
    Private Sub OnProcessReportRecordNode(ByVal pobjMMSDataContainer As SPF.Server.Schema.Collections.ContainerDictionary, ByVal pobjMMSMachines As SPF.Server.Schema.Collections.IObjectDictionary, ByVal pnodMachineStatusRecord As XmlNode, ByVal pstrFilePath As String, ByRef pobjReferencedFiles As List(Of FileInfo))
        ' This is declared outside the Try so the Finally block can reach the reports that were
        ' created.
        Dim lstReports As List(Of MMSReportInfo) = Nothing
        Try
            ' At least one machine is required; OnCreateReport later uses the first machine's
            ' configuration to find the vault.
            If pobjMMSMachines Is Nothing OrElse pobjMMSMachines.Count = 0 Then
                Throw New Exception("Cannot file one ore more machines for report record.")
            End If

            Dim strCreationUser As String = String.Empty
            ' The user comes from the Name attribute of the User child; when it is missing or
            ' empty, processing stops before any lookup or transaction.
            Dim nodTmp As XmlNode = pnodMachineStatusRecord.SelectSingleNode("User")
            If nodTmp IsNot Nothing Then
                If nodTmp.Attributes.GetNamedItem("Name") IsNot Nothing Then
                    strCreationUser = nodTmp.Attributes.GetNamedItem("Name").Value
                End If
            End If
            If String.IsNullOrEmpty(strCreationUser) Then Throw New Exception("User is not provided in XML file for Report record.")
            Dim objMMSExecuteRecord As IObject = Nothing

            Dim strRoutineName As String = String.Empty
            ' The Routine element is optional, but when present its Name attribute must exist,
            ' because .Value is read without a check.
            nodTmp = pnodMachineStatusRecord.SelectSingleNode("Routine")
            If nodTmp IsNot Nothing Then
                strRoutineName = nodTmp.Attributes.GetNamedItem("Name").Value
            End If

            Dim strExecuteRecordUID As String = String.Empty
            ' The Execute element is optional; without it the reports are created without an
            ' MMSExecuteReport relation and without a measure count.
            nodTmp = pnodMachineStatusRecord.SelectSingleNode("Execute")
            If nodTmp IsNot Nothing Then
                strExecuteRecordUID = nodTmp.Attributes.GetNamedItem("GUID").Value
            End If
            Dim objMachinestatusRecord As IObject = Nothing
            If Not String.IsNullOrEmpty(strExecuteRecordUID) Then
                ' The GUID must resolve to at least one object, and the first one must be an
                ' MMSExecuteRecord; either failure is traced and thrown before any transaction
                ' starts.
                Dim objMMSMachineExecuteRecords As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(strExecuteRecordUID)
                If objMMSMachineExecuteRecords.Count = 0 Then
                    Dim ex As New Exception("Can't find Machine execute Record with UID=" + strExecuteRecordUID)
                    Tracing.Error(Diagnostics.TracingTypes.MMSServer, ex)
                    Throw ex
                End If
                objMachinestatusRecord = objMMSMachineExecuteRecords(0)
                If objMachinestatusRecord.ClassDefinitionUID <> "MMSExecuteRecord" Then
                    Dim ex As New Exception("The UID given is not for MMSExecuteRecord. UID=" + strExecuteRecordUID + " ClassDefUID=" + objMachinestatusRecord.ClassDefinitionUID)
                    Tracing.Error(Diagnostics.TracingTypes.MMSServer, ex)
                    Throw ex
                End If

            End If

            If String.IsNullOrEmpty(strCreationUser) AndAlso (objMachinestatusRecord IsNot Nothing) Then
                strCreationUser = objMachinestatusRecord.CreationUser
            End If

            ' Validation and lookups are finished before Begin. All report objects, relations and
            ' uploads run between Begin and Commit, so a failure on any Report element discards
            ' every report of this record.
            OnSetCreationUser(strCreationUser)
            SPFRequestContext.Instance.Transaction.Begin()
            lstReports = OnCreateReports(pobjMMSDataContainer, pobjMMSMachines, strRoutineName, objMachinestatusRecord, pnodMachineStatusRecord, strCreationUser, pstrFilePath, pobjReferencedFiles)
            SPFRequestContext.Instance.Transaction.Commit()
        Catch ex As Exception
            ' A failure during validation happens before Begin, so there may be no transaction to
            ' roll back.
            If SPFRequestContext.Instance.Transaction.InTransaction Then
                SPFRequestContext.Instance.Transaction.Rollback()
            End If
            Tracing.Error(Diagnostics.TracingTypes.MMSServer, ex)
            Throw ex
        Finally
            ' lstReports is assigned only when OnCreateReports returns. Cleanup therefore runs
            ' over a completed list, after either Commit or a later failure.
            If lstReports IsNot Nothing Then
                For Each objReportInfo As MMSReportInfo In lstReports
                    If Not String.IsNullOrEmpty(objReportInfo.ReportFileNameFullPath) AndAlso _
                        IO.File.Exists(objReportInfo.ReportFileNameFullPath) Then
                        Dim bFile As Boolean = True
                        If pobjReferencedFiles IsNot Nothing Then
                            For Each objRefFile As FileInfo In pobjReferencedFiles
                                ' The comparison uses the file name only and ignores case. A
                                ' generated copy that has the same name as a referenced source
                                ' file is kept, so the source itself is never deleted.
                                If objRefFile.Name.ToUpper = IO.Path.GetFileName(objReportInfo.ReportFileNameFullPath).ToUpper Then
                                    bFile = False
                                    Exit For
                                End If
                            Next
                        End If

                        If bFile Then
                            Try
                                ' Delete errors are swallowed, so cleanup never replaces the
                                ' exception or the success of the main work.
                                IO.File.Delete(objReportInfo.ReportFileNameFullPath)
                            Catch ex As Exception
                                'do nothing
                            End Try
                        End If
                    End If
                Next
            End If

        End Try

    End Sub
    ''' <summary>
    ''' Creates one MMSReport per Report element below the record node and returns their
    ''' MMSReportInfo list. Referenced source files are added to pobjReferencedFiles, which is
    ''' created when it is Nothing so the caller receives it.
    ''' </summary>
    Private Function OnCreateReports(ByVal pobjMMSDataContainer As SPF.Server.Schema.Collections.ContainerDictionary, ByVal pobjMMSMachines As SPF.Server.Schema.Collections.IObjectDictionary, ByVal pstrProgramName As String, ByVal pobjMMSExecuteRecord As SPF.Server.Schema.Interface.Generated.IObject, ByVal pnodMachineStatusRecord As XmlNode, ByVal pstrUserName As String, ByVal pstrFilePath As String, ByRef pobjReferencedFiles As List(Of FileInfo)) As List(Of MMSReportInfo)
        Dim ReportDict As SPF.Server.Schema.Collections.IObjectDictionary = New SPF.Server.Schema.Collections.ObjectDictionary()
        Dim lstReportInfoList As New List(Of MMSReportInfo)
        ' -1 marks the measure count as unknown; it stays -1 unless the setting is enabled and an
        ' existing report of the execute record qualifies.
        Dim intMeasureCount As Integer = -1
        If pobjMMSExecuteRecord IsNot Nothing Then
            ' The feature is on only when the MMSAddMeasureCountToReport app setting equals TRUE
            ' in any letter case; a missing setting leaves it off.
            Dim strAddMeasureCount As String = ConfigurationManager.AppSettings("MMSAddMeasureCountToReport")
            If (Not String.IsNullOrEmpty(strAddMeasureCount)) AndAlso (strAddMeasureCount.ToUpper = "TRUE") Then
                ' Only the first report already related to the execute record is examined.
                Dim objExecuteReports As IRelDictionary = pobjMMSExecuteRecord.GetEnd1Relationships.GetRels("MMSExecuteReport")
                If objExecuteReports.Count > 0 Then
                    Dim objReportObj As SPF.Server.Schema.Interface.Generated.IObject = objExecuteReports.Item(0).GetEnd2()
                    Dim objMMSReportUtil As New MMSReportFileUtils(objReportObj)
                    ' The count is taken only when NameValuesCount is 10 or more.
                    If objMMSReportUtil.NameValuesCount > 9 Then
                        intMeasureCount = objMMSReportUtil.MeasurementCount
                    End If
                End If
            End If
        End If

        ' intIndex counts every Report element, including those without a file, and becomes
        ' ReportIndex of each report info.
        Dim intIndex As Integer = 0
        ' The leading .// keeps the search inside this record node. Report elements of other
        ' records in the file are not turned into reports here.
        Dim lstReportList As XmlNodeList = pnodMachineStatusRecord.SelectNodes(".//Report")
        If lstReportList.Count > 0 Then
            If pobjReferencedFiles Is Nothing Then
                pobjReferencedFiles = New List(Of FileInfo)
            End If
            For Each curReportNode As XmlNode In lstReportList
                Dim bNoFile As Boolean = False

                Dim strReportFile As String = String.Empty
                If (curReportNode.Attributes.GetNamedItem("Name") IsNot Nothing) Then
                    strReportFile = curReportNode.Attributes.GetNamedItem("Name").Value
                End If
                ' A Report element without a Name still yields a report object, but with no file,
                ' copy or upload.
                If String.IsNullOrEmpty(strReportFile) Then
                    bNoFile = True
                End If

                Dim objFileInfo As FileInfo = Nothing

                If Not bNoFile Then
                    ' The name is resolved against the data folder. The check below rejects names
                    ' that leave the folder. For example, with folder C:\data, the name ..\x.txt
                    ' resolves to C:\x.txt and is thrown out; an absolute name outside the folder
                    ' is rejected the same way.
                    strReportFile = Path.Combine(pstrFilePath, strReportFile)
                    objFileInfo = New FileInfo(strReportFile)
                    If Not IsInsideFolder(pstrFilePath, objFileInfo.FullName) Then
                        Dim ex As New Exception("Report file is not located in the data folder: " & curReportNode.Attributes.GetNamedItem("Name").Value)
                        Tracing.Error(Diagnostics.TracingTypes.MMSServer, ex)
                        Throw ex
                    End If
                    Dim bFile As Boolean = False
                    ' A file is added only when no entry has the same FullName (case-sensitive),
                    ' so several Report elements naming one file list it once.
                    For Each objRefFile As FileInfo In pobjReferencedFiles
                        If objRefFile.FullName = objFileInfo.FullName Then
                            bFile = True
                        End If
                    Next
                    If Not bFile Then
                        pobjReferencedFiles.Add(objFileInfo)
                    End If


                End If
                ' This builds a list of machine names for the report info. Machines M1 and M2
                ' first give "M1, M2, ". Cutting at the last comma then gives "M1, M2".
                Dim strMachines As String = String.Empty
                If pobjMMSMachines.Count > 0 Then
                    Dim machineEnum As SPF.Server.Schema.Collections.IObjectEnumerator = pobjMMSMachines.GetEnumerator()
                    While machineEnum.MoveNext()
                        strMachines = strMachines & machineEnum.Value.Name & ", "
                    End While
                End If
                If Not String.IsNullOrEmpty(strMachines) Then
                    strMachines = strMachines.Substring(0, strMachines.LastIndexOf(","))
                End If
                ' This may copy the source file to a new name beside it. The copy's path is
                ' recorded in the report info, and the caller's Finally block removes it.
                Dim objReportInfo As MMSReportInfo = PrepareReportAndFile(objFileInfo, pstrUserName, strMachines, pstrProgramName, curReportNode, intIndex, intMeasureCount)

                lstReportInfoList.Add(objReportInfo)

                Try
                    ' Each report is linked through the first machine only, whatever the number of
                    ' machines in the list.
                    Dim objMMSReport As IObject = OnCreateReport(pobjMMSDataContainer, pobjMMSMachines(0), pobjMMSExecuteRecord, objReportInfo)
                    ReportDict.Add(objMMSReport)
                Catch ex As Exception
                    Throw ex
                End Try


                intIndex += 1
            Next
        End If
        Return lstReportInfoList
    End Function


#Region "OnCreateReport"

    ''' <summary>
    ''' Creates an MMSReport from the report info and relates it to the execute record when one is
    ''' given. When the renamed copy exists on disk, it also creates an MMSFile, uploads the copy to
    ''' the vault of the machine's configuration, and relates the file to the vault, its file type
    ''' and the report.
    ''' </summary>
    Private Function OnCreateReport(ByVal pobjMMSDataContainer As SPF.Server.Schema.Collections.ContainerDictionary, _
                                    ByVal pobjMMSMachine As SPF.Server.Schema.Interface.Generated.IObject, _
                                    ByVal pobjExecuteRecord As SPF.Server.Schema.Interface.Generated.IObject, _
                                    ByVal pobjReportInfo As MMSReportInfo) As SPF.Server.Schema.Interface.Generated.IObject
        Dim objFileInfo As FileInfo = Nothing
        ' The full path is set only when PrepareReportAndFile received a source file, so reports
        ' without a file skip every file step below.
        If Not String.IsNullOrEmpty(pobjReportInfo.ReportFileNameFullPath) Then
            objFileInfo = New FileInfo(pobjReportInfo.ReportFileNameFullPath)
        End If
        Dim strReportDate As String = pobjReportInfo.ReportDate
        ' ReportDate must have at least 14 characters. They are regrouped as chars 0-3 "/" 4-5 "/"
        ' 6-7 "-" 8-9 ":" 10-11 ":" 12-13 for SPFDate.CreateServer. A shorter value throws
        ' ArgumentOutOfRangeException, which rolls back the whole record.
        Dim tmpDate As String = strReportDate.Substring(0, 4) + "/" + strReportDate.Substring(4, 2) + "/" + strReportDate.Substring(6, 2) + _
            "-" + strReportDate.Substring(8, 2) + ":" + strReportDate.Substring(10, 2) + ":" + strReportDate.Substring(12, 2)
        Dim objDate As SPFDate = SPFDate.CreateServer(tmpDate)

        Dim strName As String = pobjReportInfo.ReportFileName
        ' A name of 128 or more characters is cut to 126; a 130-character name becomes 126
        ' characters, while one of 127 stays whole. The same name is used for the MMSFile.
        If strName.Length >= 128 Then
            strName = strName.Substring(0, 126)
        End If

        Dim objReport As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateObject("MMSReport", strName, "", "MMSCore", "")
        Dim objRelInterface As SPF.Server.Schema.Model.IInterface
        objRelInterface = objReport.Interfaces("ISPFFileComposition", True)

        ' CreationDate carries the report's own time, not the load time.
        objReport.Interfaces("IObject").Properties("CreationDate").SetValue(objDate.ToServerString())

        objReport.Interfaces("IMMSReport").Properties("MMSReportReportFile").SetValue(pobjReportInfo.ReportFileName)
        ' The routine UID is written only when it is non-empty and the schema defines
        ' MMSReportRoutineUID, so schemas without that property still work.
        If (Not String.IsNullOrEmpty(pobjReportInfo.RoutineUID)) AndAlso MMSCommonUtilities.IsSchemaItemExists("MMSReportRoutineUID") Then
            objReport.Interfaces("IMMSReport").Properties("MMSReportRoutineUID").SetValue(pobjReportInfo.RoutineUID)
        End If

        ' FinishCreate runs after all properties are set; the relations below are created only
        ' after it.
        objReport.GetClassDefinition.FinishCreate(objReport)

        If pobjExecuteRecord IsNot Nothing Then
            Dim objExecuteReportRel As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("MMSExecuteReport", pobjExecuteRecord, objReport)
            objExecuteReportRel.GetClassDefinition.FinishCreate(objExecuteReportRel)
        End If

        ' File objects are created only when the copy exists; a missing source file leaves a
        ' report with no MMSFile.
        If (objFileInfo IsNot Nothing) AndAlso objFileInfo.Exists Then
            Dim objReportFile As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateObject("MMSFile", strName, "", "MMSCore", "")
            objReportFile.Interfaces("IObject").Properties("CreationDate").SetValue(objDate.ToServerString())

            Dim objSPFReportFile As SPF.Server.Schema.Interface.Generated.ISPFFile = CType(objReportFile.ToInterface("ISPFFile"), SPF.Server.Schema.Interface.Generated.ISPFFile)

            objRelInterface = objReportFile.Interfaces("ISPFOwnedObj", True)

            objReportFile.Interfaces("ISPFBusinessFile").Properties("SPFViewInd").SetValue("True")
            objReportFile.Interfaces("IMMSFile").Properties("MMSFileFileRole").SetValue("{60152CB5-DF97-4A0C-AC59-BBFC9AC95C46}")


            'Set physical file in File object (IFile) 
            Dim objReportIFile As SPF.Server.Schema.Interface.Generated.ISPFFile = objSPFReportFile
            ' The local directory, name and host point at the renamed copy on this server; the
            ' upload and vault move below use them.
            objReportIFile.SPFLocalDirectory = objFileInfo.DirectoryName
            objReportIFile.SPFLocalFileName = objFileInfo.Name
            objReportIFile.SPFLocalHostName = Environment.MachineName
            CType(objSPFReportFile, IObject).GetClassDefinition.FinishCreate(CType(objSPFReportFile, IObject))

            ' The vault is found through the machine configuration's SPFConfigurationItemVault
            ' relation.
            Dim targetConfigReference As SPF.Server.Schema.Interface.Generated.IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain(pobjMMSMachine.Config, "SPFREFERENCE")
            Dim targetVault As SPF.Server.Schema.Interface.Generated.IObject = targetConfigReference.GetEnd1Relationships.GetRel("SPFConfigurationItemVault").GetEnd2

            ' Without a vault the method returns Nothing. The MMSReport and the MMSFile already
            ' created in the container are not removed here.
            If (targetVault Is Nothing) Then
                Tracing.Warning(Diagnostics.TracingTypes.MMSServer, "*** Couldn't find vault for config UID=" & pobjMMSMachine.Config)
                Return Nothing
            End If

            Dim vault As SPF.Server.Schema.Interface.Generated.ISPFVault = CType(targetVault.Interfaces("ISPFVault"), SPF.Server.Schema.Interface.Generated.ISPFVault)

            Dim objHost As SPF.Server.Schema.Interface.Generated.ISPFHost = vault.GetHost()
            ' A vault with no host ends the load with SPFException; the vault name is passed as
            ' its message parameter.
            If objHost Is Nothing Then
                Throw New SPF.Server.SPFException(1506L, "There is no host object associated with vault ‘" & CType(vault, IObject).Name & "’", New String() {CType(vault, IObject).Name})
            End If
            Dim objService As New SPF.Server.Components.FileService.SPFFileService
            ' The file is uploaded to the host first, then moved into the vault; the relations are
            ' created only after both succeed.
            objService.UploadFileFromURL(objFileInfo, CType(objHost, IObject).Name)
            objSPFReportFile.MoveFileToVault(vault)

            Dim objFileToConf As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("SPFFileVault", objReportFile, targetVault)
            objFileToConf.GetClassDefinition.FinishCreate(objFileToConf)

            'Set file type
            Dim curFileType As SPF.Server.Schema.Interface.Generated.ISPFFileType = MMSCommonUtilities.GetFileTypeFromFileExtension(objFileInfo)
            ' An unknown extension is only logged; the file is still created, with no file-type
            ' relation.
            If curFileType IsNot Nothing Then
                Dim objFileTypeRel As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("SPFFileFileType", objReportFile, CType(curFileType, IObject))
                objFileTypeRel.GetClassDefinition.FinishCreate(objFileTypeRel)
            Else
                Tracing.Warning(Diagnostics.TracingTypes.MMSServer, "Failed to get file type for file " & objFileInfo.Name)
            End If

            ' This composition relation ties the vaulted file to its report.
            Dim objReportCompositionRel As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("SPFFileComposition", CType(objSPFReportFile, IObject), objReport)
            objReportCompositionRel.GetClassDefinition.FinishCreate(objReportCompositionRel)

        End If
        Return objReport

    End Function
    ''' <summary>
    ''' Fills an MMSReportInfo from the Report element's attributes. When a source file is given, it
    ''' copies that file beside itself under the name that ReportFileName computes. A missing source
    ''' is only logged.
    ''' </summary>
    Private Function PrepareReportAndFile(ByVal pobjReportFile As FileInfo, ByVal pstrUserName As String, ByVal pstrMachineName As String, ByVal pstrRoutineName As String, ByVal pobjReport As XmlNode, ByVal pintIndex As Integer, ByVal pintMeasurementCount As Integer) As MMSReportInfo
        Dim objReportInfo As MMSReportInfo = Nothing
        Try
            If (pobjReportFile IsNot Nothing) AndAlso Not pobjReportFile.Exists Then
                Tracing.Warning(Diagnostics.TracingTypes.MMSServer, "Report file doesn't exist: " & pobjReportFile.FullName)
            End If
            Dim strROFullFileName As String = ""

            objReportInfo = New MMSReportInfo

            objReportInfo.UserName = pstrUserName
            objReportInfo.MachineName = pstrMachineName
            objReportInfo.RoutineName = pstrRoutineName
            ' The tolerance counts default to "0" and the serial number to an empty string.
            ' GetAttributeValue treats an empty attribute like a missing one.
            objReportInfo.NegativeTolCount = GetAttributeValue(pobjReport, "NegativeTolCount", "0")
            objReportInfo.InTolCount = GetAttributeValue(pobjReport, "InTolCount", "0")
            objReportInfo.PositiveTolCount = GetAttributeValue(pobjReport, "PositiveTolCount", "0")
            objReportInfo.SerialNo = GetAttributeValue(pobjReport, "SerialNo", "")
            ' The Time attribute is mandatory; a Report element without it throws, because .Value
            ' is read without a check.
            objReportInfo.ReportTime = pobjReport.Attributes.GetNamedItem("Time").Value
            objReportInfo.ReportIndex = pintIndex.ToString
            objReportInfo.MeasurementCount = pintMeasurementCount
            If pobjReportFile IsNot Nothing Then
                ' Every field is set before ReportFileName is read below, so any of them that the
                ' name uses is already in place.
                objReportInfo.ReportFileExtension = pobjReportFile.Extension
            Else
                objReportInfo.ReportFileExtension = ""
            End If
            strROFullFileName = objReportInfo.ReportFileName
            If pobjReportFile IsNot Nothing Then
                ' The copy goes into the source file's directory, so it stays inside the checked
                ' data folder.
                strROFullFileName = Path.Combine(pobjReportFile.DirectoryName, strROFullFileName)
                If pobjReportFile.Exists Then
                    ' Overwrite is on, so processing the same file again replaces an earlier copy.
                    ' When the source is missing, the path is still recorded, and OnCreateReport
                    ' then decides by whether that path exists.
                    pobjReportFile.CopyTo(strROFullFileName, True)
                End If
                objReportInfo.ReportFileNameFullPath = strROFullFileName
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return objReportInfo
    End Function

    ''' <summary>
    ''' Resolves both paths to full form and tests the prefix, ignoring case. An empty base means
    ''' the current directory.
    ''' </summary>
    Private Shared Function IsInsideFolder(ByVal pstrBaseFolder As String, ByVal pstrFullPath As String) As Boolean
        Dim strBase As String = If(String.IsNullOrEmpty(pstrBaseFolder), Directory.GetCurrentDirectory(), Path.GetFullPath(pstrBaseFolder))
        ' The trailing separator stops sibling folders with a shared prefix from passing. With
        ' base C:\data, the path C:\data2\r.txt fails because "C:\data\" is not its prefix.
        If Not strBase.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            strBase &= Path.DirectorySeparatorChar
        End If
        Return Path.GetFullPath(pstrFullPath).StartsWith(strBase, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Returns the attribute's value, or the default when the attribute is absent or empty.
    ''' </summary>
    Private Function GetAttributeValue(ByVal pobjNode As XmlNode, ByVal pstrAttribute As String, ByVal pstrDefault As String) As String
        Dim strValue As String = String.Empty
        If (pobjNode.Attributes.GetNamedItem(pstrAttribute) IsNot Nothing) Then
            strValue = pobjNode.Attributes.GetNamedItem(pstrAttribute).Value
        End If
        If String.IsNullOrEmpty(strValue) Then
            strValue = pstrDefault
        End If
        Return strValue
    End Function

#End Region
#End Region

#Region "OnProcessInServiceRecordNode"
    ''' <summary>
    ''' Handles one in-service record, which must be either a start or an end. A start creates an
    ''' MMSInService under the record's GUID for the first machine and relates it to a login record.
    ''' An end closes the existing MMSInService found by that GUID. Each branch writes in its own
    ''' transaction.
    ''' </summary>
    Private Sub OnProcessInServiceRecordNode(ByVal pobjMMSDataContainer As SPF.Server.Schema.Collections.ContainerDictionary, ByVal pnodInServiceRecord As XmlNode, ByVal pobjMMSMachines As SPF.Server.Schema.Collections.IObjectDictionary)
        Dim strStartServiceTime As String = String.Empty
        Dim strEndServiceTime As String = String.Empty
        Dim strServiceContent As String = String.Empty
        Dim nodTmp As XmlNode = Nothing
        Try

            Dim strUID As String = ""
            ' The GUID element's Value attribute is required in both cases. A start uses it as the
            ' new object's UID; an end looks up the existing object with it.
            nodTmp = pnodInServiceRecord.SelectSingleNode("GUID")
            If nodTmp IsNot Nothing Then
                strUID = nodTmp.Attributes.GetNamedItem("Value").Value
            End If
            If String.IsNullOrEmpty(strUID) Then
                Dim ex As New Exception("GUID value is required but is not given in execute record.")
                Tracing.Error(Diagnostics.TracingTypes.MMSServer, ex)
                Throw ex
            End If

            ' When StartRecord is present, both its Time and its Description attributes must
            ' exist, since .Value is read directly.
            nodTmp = pnodInServiceRecord.SelectSingleNode("StartRecord")
            If nodTmp IsNot Nothing Then
                strStartServiceTime = nodTmp.Attributes.GetNamedItem("Time").Value
                strServiceContent = nodTmp.Attributes.GetNamedItem("Description").Value
            End If
            nodTmp = pnodInServiceRecord.SelectSingleNode("EndRecord")
            If nodTmp IsNot Nothing Then
                strEndServiceTime = nodTmp.Attributes.GetNamedItem("Time").Value
            End If

            ' Exactly one of the start and end times must be given. Neither time fails here, and
            ' both fail in the next check.
            If strStartServiceTime = "" AndAlso strEndServiceTime = "" Then
                Dim ex As New Exception("Neither start time, nor end time is given for service record.")
                Tracing.Error(Diagnostics.TracingTypes.MMSServer, ex)
                Throw ex
            End If
            If (Not String.IsNullOrEmpty(strStartServiceTime)) AndAlso (Not String.IsNullOrEmpty(strEndServiceTime)) Then
                Dim ex As New Exception("Both start time and end time are given for service record, therefore not sure this is a start record or end record.")
                Tracing.Error(Diagnostics.TracingTypes.MMSServer, ex)
                Throw ex
            End If
            If Not String.IsNullOrEmpty(strStartServiceTime) Then
                'this confirm is a start login record
                Dim strLoginRecord As String = ""
                ' A start needs a Login GUID that resolves to an object whose class is
                ' MMSLoginKindRecord.
                nodTmp = pnodInServiceRecord.SelectSingleNode("Login")
                If nodTmp IsNot Nothing Then
                    strLoginRecord = nodTmp.Attributes.GetNamedItem("GUID").Value
                End If
                If String.IsNullOrEmpty(strLoginRecord) Then
                    Dim ex As New Exception("Login GUID is required but is not given for service start record.")
                    Tracing.Error(Diagnostics.TracingTypes.MMSServer, ex)
                    Throw ex
                End If

                Dim objLoginKindRecord As IObject = Nothing
                Dim objMMSMachineLoginRecords As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(strLoginRecord)
                If objMMSMachineLoginRecords.Count = 0 Then
                    Dim ex As New Exception("Cann't find Machine Login Record with UID=" + strLoginRecord)
                    Tracing.Error(Diagnostics.TracingTypes.MMSServer, ex)
                    Throw ex
                End If
                objLoginKindRecord = objMMSMachineLoginRecords(0)
                If objLoginKindRecord.ClassDefinitionUID <> "MMSLoginKindRecord" Then
                    Dim ex As New Exception("The UID given is not for MMSLoginKindRecord. UID=" + strLoginRecord + " ClassDefUID=" + objLoginKindRecord.ClassDefinitionUID)
                    Tracing.Error(Diagnostics.TracingTypes.MMSServer, ex)
                    Throw ex
                End If
                ' For a start, machines come only from the caller. The login-record fallback
                ' exists only in the end branch.
                If pobjMMSMachines Is Nothing OrElse pobjMMSMachines.Count = 0 Then
                    Throw New Exception("Cannot find one or more valid machines for service record.")
                End If

                ' The new service record is created under the login record's creation user.
                OnSetCreationUser(objLoginKindRecord.CreationUser)
                SPFRequestContext.Instance.Transaction.Begin()
                OnStartServiceRecord(pobjMMSDataContainer, strStartServiceTime, strServiceContent, strUID, pobjMMSMachines(0), objLoginKindRecord)
                SPFRequestContext.Instance.Transaction.Commit()

            ElseIf Not String.IsNullOrEmpty(strEndServiceTime) Then
                'this confirm is a end login record
                Dim objInService As IObject = Nothing
                ' The end looks up the object created by the start with the same GUID; it must be
                ' an MMSInService.
                Dim objMMSMachineInServiceRecords As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(strUID)
                If objMMSMachineInServiceRecords.Count = 0 Then
                    Dim ex As New Exception("Cann't find Machine Service Record with UID=" + strUID)
                    Tracing.Error(Diagnostics.TracingTypes.MMSServer, ex)
                    Throw ex
                End If
                objInService = objMMSMachineInServiceRecords(0)
                If objInService.ClassDefinitionUID <> "MMSInService" Then
                    Dim ex As New Exception("The UID given is not for MMSInService. UID=" + strUID + " ClassDefUID=" + objInService.ClassDefinitionUID)
                    Tracing.Error(Diagnostics.TracingTypes.MMSServer, ex)
                    Throw ex
                End If

                ' When the caller gives no machines, they are found through the service record.
                ' The path goes from MMSLoginRecordService to the first login record, and then
                ' through MMSLoginRecordMachine to its machines.
                Dim tmpMMSMachines As IObjectDictionary = pobjMMSMachines
                If tmpMMSMachines Is Nothing OrElse tmpMMSMachines.Count = 0 Then
                    'Check if LoginRecord is still there
                    Dim dicLoginRecords As SPF.Server.Schema.Collections.IObjectDictionary = objInService.GetEnd1Relationships.GetRels("MMSLoginRecordService").GetEnd1s
                    If dicLoginRecords.Count > 0 Then
                        tmpMMSMachines = dicLoginRecords(0).GetEnd1Relationships.GetRels("MMSLoginRecordMachine").GetEnd2s
                    End If
                End If
                If tmpMMSMachines Is Nothing OrElse tmpMMSMachines.Count = 0 Then
                    Throw New Exception("Cannot find one or more machines for end service record.")
                End If

                ' The update is made under the user who created the service record.
                OnSetCreationUser(objInService.CreationUser)
                SPFRequestContext.Instance.Transaction.Begin()
                OnEndServiceRecord(objInService, strEndServiceTime, tmpMMSMachines(0))
                SPFRequestContext.Instance.Transaction.Commit()

            End If
        Catch ex As Exception
            ' Validation failures happen before Begin, so Rollback runs only when a transaction is
            ' open.
            If SPFRequestContext.Instance.Transaction.InTransaction Then
                SPFRequestContext.Instance.Transaction.Rollback()
            End If
            Throw ex
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Creates the MMSInService with its start time, its content and an initial end time. It
    ''' relates the record to the machine and to the login record, then sets that login's LinkedIn
    ''' to a fixed state.
    ''' </summary>
    Private Sub OnStartServiceRecord(ByVal pobjMMSDataContainer As SPF.Server.Schema.Collections.ContainerDictionary, ByVal pstrStartServiceTime As String, ByVal pstrServiceContent As String, ByVal pstrUID As String, ByVal pobjMachine As SPF.Server.Schema.Interface.Generated.IObject, ByVal pobjLoginKindRecord As SPF.Server.Schema.Interface.Generated.IObject)
        ' The name uses the raw start-time text from the XML, not the normalized server string.
        Dim strInServiceRecName As String = "In-service-" & pstrStartServiceTime
        ' The record GUID is passed as the last argument; the end path later finds this object by
        ' RunByUID with the same GUID.
        Dim objInService As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateObject("MMSInService", strInServiceRecName, "", "", pstrUID)
        Dim strServiceTime As String = SPFDate.CreateServer(pstrStartServiceTime).ToServerString


        objInService.Interfaces("IMMSInService").Properties("MMSInServiceStartTime").SetValue(strServiceTime)
        objInService.Interfaces("IMMSInService").Properties("MMSInServiceContent").SetValue(pstrServiceContent)
        Dim strTmp As String = ""
        ' The end time is filled from an SPFDate built on an empty string rather than left unset.
        ' The end path writes the real time only when RecordHasEndingTime reports none.
        Dim strEndTime As String = SPFDate.CreateServer(strTmp).ToServerString
        objInService.Interfaces("IMMSInService").Properties("MMSInServiceEndTime").SetValue(strEndTime)
        objInService.GetClassDefinition.FinishCreate(objInService)


        Dim objMachineInServiceRel As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("MMSMachineInService", pobjMachine, objInService)
        objMachineInServiceRel.GetClassDefinition.FinishCreate(objMachineInServiceRel)

        ' The MMSLoginRecordService relation is the one that the end path follows to find the
        ' login record and, when needed, the machines.
        Dim objLoginRecordInServiceRel As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("MMSLoginRecordService", pobjLoginKindRecord, objInService)
        objLoginRecordInServiceRel.GetClassDefinition.FinishCreate(objLoginRecordInServiceRel)
        Tracing.Info(Diagnostics.TracingTypes.MMSServer, "Related LoginKindRecord: '" & pobjLoginKindRecord.Name & "' to Service: " & objInService.Name)

        ' At the start of service the LinkedIn state is set directly, with no history lookup.
        Dim objLinkedIn As IObject = MMSCommonUtilities.GetLinkedInForLogin(pobjLoginKindRecord)
        If objLinkedIn IsNot Nothing Then
            objLinkedIn.BeginUpdate()
            objLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState").SetValue("{ACF605E6-7B99-4A59-9A3A-C23A5F01BA52}")
            objLinkedIn.FinishUpdate()
        End If

    End Sub
    ''' <summary>
    ''' Closes a service record and restores its LinkedIn state. The LinkedIn is reached through the
    ''' service's login record.
    ''' </summary>
    Private Sub OnEndServiceRecord(ByVal pobjMMSInService As SPF.Server.Schema.Interface.Generated.IObject, ByVal pstrEndServiceTime As String, ByVal pobjMachine As SPF.Server.Schema.Interface.Generated.IObject)
        ' The end time is written only when none is present, so repeated end records keep the
        ' first value.
        If (pobjMMSInService IsNot Nothing) AndAlso (Not MMSCommonUtilities.RecordHasEndingTime(pobjMMSInService)) Then
            pobjMMSInService.BeginUpdate()
            Dim strServiceTime As String = SPFDate.CreateServer(pstrEndServiceTime).ToServerString
            pobjMMSInService.Interfaces("IMMSInService").Properties("MMSInServiceEndTime").SetValue(strServiceTime)
            pobjMMSInService.FinishUpdate()
        End If
        Dim objLoginKindRecord As SPF.Server.Schema.Interface.Generated.IObject = MMSCommonUtilities.GetLoginKindRecordFromService(pobjMMSInService)
        Dim objLinkedIn As SPF.Server.Schema.Interface.Generated.IObject = MMSCommonUtilities.GetLinkedInForLogin(objLoginKindRecord)
        If objLinkedIn IsNot Nothing Then
            Dim oGen As New QueryClasses.GeneralQuery
            Dim otmpLinkedin As SPF.Server.Schema.Interface.Generated.IObject = oGen.GetObjHistoryByOBID(objLinkedIn.OBID)
            ' This fallback state is used when the history holds fewer than two values.
            Dim strmpState As String = "{970BF40D-A4A9-49D4-B2CE-3D46F36F07E1}"

            ' Unlike the end-of-idle handler, this takes the history value at index 1 directly,
            ' with no value skipped; for values [A, B, C] the state becomes B.
            If (otmpLinkedin IsNot Nothing) AndAlso (otmpLinkedin.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState") IsNot Nothing) AndAlso _
                (otmpLinkedin.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState").PropertyValues.Count > 1) Then
                strmpState = otmpLinkedin.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState").PropertyValues(1).Value.ToString
                Tracing.Info(Diagnostics.TracingTypes.MMSServer, "Last LinkedIn status from Historical Data: " & strmpState & " for " & objLinkedIn.Name)
            End If
            objLinkedIn.BeginUpdate()
            objLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState").SetValue(strmpState)
            objLinkedIn.FinishUpdate()
        End If
    End Sub

#End Region


End Class
End Namespace
