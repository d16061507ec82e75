' Processes one machine status request for the MMS module. The status type string selects a
' branch, which looks up the records it needs by UID, reads further values from the request XML
' through an XMLRequestHelper, and passes everything to the matching On... handler. Every branch
' except SendAliveMessage and the unknown-type branch begins a transaction before touching
' records. After the Select, an open transaction is committed and OnProcessedMachineStatusRecord
' is told which record type was handled; any exception rolls back an open transaction and is
' traced and rethrown. Report files copied into the session temp folder are collected in a list
' and deleted in Finally.
Imports System.IO
Imports System.Runtime.Caching
Imports System.Configuration

Imports SPF.Common
Imports SPF.Diagnostics
Imports SPF.Server.Context
Imports SPF.Server.Configuration.MMS.ConfigurationManager
Imports SPF.Server.Configuration.ConfigurationContext
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Context
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Utilities

Namespace Utilities
    Partial Public Class MMSDataLoadingUtilities


#Region "Machine Status data processing"

        ''' <summary>
        ''' Entry point for a status request. pstrStatusType picks the branch, and the meaning of
        ''' pstrUID depends on it. For Start branches it is the UID handed to the handler for the
        ''' record being opened. For End branches it is the UID of the existing record to close. For
        ''' EndExecuteReport it is the UID of the execute record the report belongs to, and it may
        ''' be empty there.
        ''' </summary>
        Public Sub ProcessMachineStatusRecord(pstrStatusType As String, pobjFactory As IObject, pobjMachine As IObject, pstrUID As String, pobjUser As IObject)

            ' Traced before any work so that requests which later fail can still be matched to
            ' their type, machine and UID in the log.
            Tracing.Info(TracingTypes.ServerModuleMMS, "Processing machine status request, status type = '" & pstrStatusType _
                                                                                                       & "', machine = '" & pobjMachine.Name _
                                                                                                       & "', UID = '" & pstrUID & "'")

            ' A single helper serves the whole request; each branch reads its own node values,
            ' such as SourceName, LoginUID or ExecuteUID, through XMLSelectSingleNodeValue.
            Dim xmlRequestHelper As XMLRequestHelper = New XMLRequestHelper

            ' Declared outside the Try so the Finally block can see it. It stays Nothing unless
            ' the EndExecuteReport branch reaches the point where it registers its files.
            Dim lstTempFiles As List(Of String) = Nothing

            Try

                ' Taken once per request, so every record opened or closed by this call gets the
                ' same server time string.
                Dim strRequestTimeStamp As String = SPFDate.CreateServer(DateTime.UtcNow).ToServerString()

                ' Stays None for EndExecuteReport, SendAliveMessage and unknown status types.
                ' Whatever value it holds at the end is passed to OnProcessedMachineStatusRecord.
                Dim enRecordType As UtilizationRecordType = UtilizationRecordType.None

                ' Reused by the End branches to hold whichever record is being closed, whether a
                ' login-kind, execute, execute-idle, exception, in-service or using record.
                Dim objLoginRecord As IObject = Nothing

                'Retrieve config container for the factory
                Dim objConfigContainer As ContainerDictionary = MMSCommonUtilities.GetCreateContainerForConfig(pobjFactory, True)

                ' Each Case compares the whole status string. A string that matches no Case only
                ' traces a warning: no transaction is opened, so the commit check below does
                ' nothing.
                Select Case pstrStatusType
                    Case "StartLogin"

                        enRecordType = UtilizationRecordType.LoginRecord

                        'if pstrUID is given as login record's UID, validty should be checked here.
                        OnSetUtcOffset(xmlRequestHelper)

                        ' The UTC offset is stored in the session by the line above, before the
                        ' transaction begins, so it is already set when the login handler runs.
                        SPFRequestContext.Instance.Transaction.Begin()

                        ' If SourceName is absent, whatever the helper returns is passed on
                        ' unchanged; no warning is traced here.
                        Dim strSourceName As String = xmlRequestHelper.XMLSelectSingleNodeValue("SourceName")

                        ' pstrUID becomes the UID of the new login record. The two Nothing values
                        ' and True are fixed arguments for this call path.
                        OnUserMachineLogin(objConfigContainer, pobjMachine, strRequestTimeStamp, pobjUser, pstrUID, strSourceName, Nothing, Nothing, True)
                    Case "EndLogin"

                        'this case is hit when xs or client application is terminated abnormally or when a machine status transitions to offline.
                        'in this case, Using Record, Execute Idle Record, Execute Record and Login Kind Record are closed all.

                        enRecordType = UtilizationRecordType.LoginRecord

                        SPFRequestContext.Instance.Transaction.Begin()
                        ' Looks up the login-kind record that this EndLogin request wants closed,
                        ' using the UID the client received when the login started.
                        objLoginRecord = MMSCommonUtilities.GetObjectByUID(pstrUID, "MMSLoginKindRecord", "")

                        ' A missing record only produces a warning. Processing continues, and
                        ' Nothing is passed on to DetermineLinkedIn and OnUserMachineLogout.
                        If IsNothing(objLoginRecord) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "Login record with UID=" & pstrUID & " is not found in DB for the request of EndLogin.")
                        End If

                        ' The linked-in is resolved from the machine, the login record (possibly
                        ' Nothing) and the user. The result is handed to the logout handler along
                        ' with the login record.
                        Dim objLinkedIn As IObject = MMSCommonUtilities.DetermineLinkedIn(pobjMachine, objLoginRecord, pobjUser)

                        OnUserMachineLogout(pobjMachine, strRequestTimeStamp, objLoginRecord, objLinkedIn)

                    Case "StartUserLogin"

                        enRecordType = UtilizationRecordType.UserLoginRecord

                        'if pstrUID is given as login record's UID, validty should be checked here.
                        OnSetUtcOffset(xmlRequestHelper)

                        SPFRequestContext.Instance.Transaction.Begin()

                        Dim strSourceName As String = xmlRequestHelper.XMLSelectSingleNodeValue("SourceName")
                        Dim strUtcOffset As String = xmlRequestHelper.XMLSelectSingleNodeValue("UtcOffsetMinutes")

                        ' Unlike StartLogin, no machine is passed, so this path records a user
                        ' login on its own.
                        OnUserLogin(objConfigContainer, strRequestTimeStamp, pobjUser, pstrUID, strSourceName)

                    Case "EndUserLogin"

                        enRecordType = UtilizationRecordType.UserLoginRecord

                        'if pstrUID is given as login record's UID, validty should be checked here.

                        SPFRequestContext.Instance.Transaction.Begin()
                        ' No warning is traced here when the lookup finds nothing; the result is
                        ' passed straight to OnUserLogout.
                        objLoginRecord = MMSCommonUtilities.GetObjectByUID(pstrUID, "MMSLoginKindRecord", "")
                        OnUserLogout(strRequestTimeStamp, objLoginRecord)

                    Case "StartMachineLogin"

                        enRecordType = UtilizationRecordType.MachineLoginRecord

                        SPFRequestContext.Instance.Transaction.Begin()

                        ' LoginUID names an existing login-kind record that the machine login
                        ' attaches to. pstrUID is the UID for the machine-login record being
                        ' started.
                        Dim strLoginUID As String = xmlRequestHelper.XMLSelectSingleNodeValue("LoginUID")

                        If String.IsNullOrEmpty(strLoginUID) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "LoginUID is not given in request for StartMachineLogin.")
                        End If

                        Dim objMachineLoginRecord As IObject = MMSCommonUtilities.GetObjectByUID(strLoginUID, "MMSLoginKindRecord", "")

                        Dim strRecordType As String = xmlRequestHelper.XMLSelectSingleNodeValue("LoginRecordType")

                        ' The comparison ignores case, so "machine" and "MACHINE" both route to
                        ' OnMachineLoginNew. Any other value, including an empty one, goes to
                        ' OnMachineLogin with the same arguments.
                        If strRecordType.ToUpper = "Machine".ToUpper Then
                            OnMachineLoginNew(objConfigContainer,
                                              pobjMachine,
                                              objMachineLoginRecord,
                                              pobjUser,
                                              pstrUID,
                                              strRequestTimeStamp)
                        Else
                            OnMachineLogin(objConfigContainer,
                                          pobjMachine,
                                          objMachineLoginRecord,
                                          pobjUser,
                                          pstrUID,
                                          strRequestTimeStamp)
                        End If

                    Case "EndMachineLogin"

                        enRecordType = UtilizationRecordType.MachineLoginRecord

                        SPFRequestContext.Instance.Transaction.Begin()
                        ' Unlike the other lookups, this one passes "MMSLinkedIn" with
                        ' "MMSLoginKindRecord" as the third argument. The result goes to
                        ' OnMachineLogOut without a warning if it is missing.
                        objLoginRecord = MMSCommonUtilities.GetObjectByUID(pstrUID, "MMSLinkedIn", "MMSLoginKindRecord")

                        OnMachineLogOut(objLoginRecord, strRequestTimeStamp)

                    Case "StartExecute"

                        enRecordType = UtilizationRecordType.ExecuteRecord

                        SPFRequestContext.Instance.Transaction.Begin()
                        ' StartExecute needs two existing objects: the login-kind record the
                        ' execution runs under, and the routine identified by RoutineUID.
                        Dim strLoginUID As String = xmlRequestHelper.XMLSelectSingleNodeValue("LoginUID")
                        Dim strRoutineUID As String = xmlRequestHelper.XMLSelectSingleNodeValue("RoutineUID")
                        If String.IsNullOrEmpty(strLoginUID) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "LoginUID is not given in request for StartExecute.")
                        End If

                        If String.IsNullOrEmpty(strRoutineUID) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "RoutineUID is not given in request for StartExecute.")
                        End If

                        Dim objLoginKindRecord As IObject = MMSCommonUtilities.GetObjectByUID(strLoginUID, "MMSLoginKindRecord", "")

                        ' Routines are stored under the MMSProgram class. If the UID is empty or
                        ' unknown the lookup yields Nothing, and only a warning follows.
                        Dim objRoutine As IObject = MMSCommonUtilities.GetObjectByUID(strRoutineUID, "MMSProgram", "")

                        If IsNothing(objLoginKindRecord) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "Login record with UID=" & strLoginUID & " is not found in DB for the request of StartExecute.")
                        End If

                        If IsNothing(objRoutine) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "Routine with UID=" & strRoutineUID & " is not found in DB for the request of StartExecute.")
                        End If

                        ' The routine name defaults to empty, so OnStartExecute still receives a
                        ' string when the routine was not found.
                        Dim strRoutineName As String = String.Empty

                        If Not IsNothing(objRoutine) Then
                            strRoutineName = objRoutine.Name
                        End If

                        Dim objLinkedIn As IObject = MMSCommonUtilities.DetermineLinkedIn(pobjMachine, objLoginKindRecord, pobjUser)

                        ' pstrUID is passed as the UID for the new execute record. The routine
                        ' object itself is passed as well as its name.
                        OnStartExecute(objConfigContainer,
                                       pobjMachine,
                                       strRoutineName,
                                       pstrUID,
                                       strRequestTimeStamp,
                                       objLoginKindRecord,
                                       Nothing,
                                       objRoutine,
                                       objLinkedIn)

                        ' Refreshed after the handler so the session caches reflect the execute
                        ' record just opened; the commit itself happens after the Select.
                        OnRefreshLinkedInsCache()


                    ' Same flow as StartExecute, except the routine is named directly by the
                    ' request's RoutineName. No MMSProgram object is looked up, so Nothing goes
                    ' where StartExecute passes the routine object.
                    Case "StartExecuteLocal"

                        enRecordType = UtilizationRecordType.ExecuteRecord

                        SPFRequestContext.Instance.Transaction.Begin()
                        Dim strLoginUID As String = xmlRequestHelper.XMLSelectSingleNodeValue("LoginUID")
                        Dim strRoutineName As String = xmlRequestHelper.XMLSelectSingleNodeValue("RoutineName")
                        If String.IsNullOrEmpty(strLoginUID) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "LoginUID is not given in request for StartExecuteLocal.")
                        End If

                        If String.IsNullOrEmpty(strRoutineName) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "RoutineName is not given in request for StartExecuteLocal.")
                        End If

                        Dim objLoginKindRecord As IObject = MMSCommonUtilities.GetObjectByUID(strLoginUID, "MMSLoginKindRecord", "")
                        If IsNothing(objLoginKindRecord) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "Login record with UID=" & strLoginUID & " is not found in DB for the request of StartExecuteLocal.")
                        End If

                        Dim objLinkedIn As IObject = MMSCommonUtilities.DetermineLinkedIn(pobjMachine, objLoginKindRecord, pobjUser)

                        OnStartExecute(objConfigContainer,
                                       pobjMachine,
                                       strRoutineName,
                                       pstrUID,
                                       strRequestTimeStamp,
                                       objLoginKindRecord,
                                       Nothing,
                                       Nothing,
                                       objLinkedIn)

                        OnRefreshLinkedInsCache()

                    Case "EndExecute"

                        enRecordType = UtilizationRecordType.ExecuteRecord

                        SPFRequestContext.Instance.Transaction.Begin()
                        ' EndExecute closes the execute record named by pstrUID; objLoginRecord
                        ' here holds an execute record, not a login record.
                        objLoginRecord = MMSCommonUtilities.GetObjectByUID(pstrUID, "MMSExecuteRecord", "")
                        If IsNothing(objLoginRecord) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "Execute Record is not found with UID = " & pstrUID & " for EndExecute request.")
                        End If

                        ' Nothing is passed for the login record, so the linked-in is resolved
                        ' from the machine and user only.
                        Dim objLinkedIn As IObject = MMSCommonUtilities.DetermineLinkedIn(pobjMachine, Nothing, pobjUser)

                        ' Both the config container and the argument after the timestamp are
                        ' passed as Nothing on this path.
                        OnEndExectue(Nothing,
                                      pobjMachine,
                                      objLoginRecord,
                                      strRequestTimeStamp,
                                      Nothing,
                                      objLinkedIn)

                        OnRefreshLinkedInsCache()

                    Case "StartExecuteIdle"

                        enRecordType = UtilizationRecordType.ExecuteIdle

                        SPFRequestContext.Instance.Transaction.Begin()
                        ' ExecuteUID names the running execute record that the idle period belongs
                        ' to; pstrUID is the UID for the new idle record.
                        Dim strExecuteUID As String = xmlRequestHelper.XMLSelectSingleNodeValue("ExecuteUID")
                        If String.IsNullOrEmpty(strExecuteUID) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "ExecuteUID is not given in request for StartExecuteIdle.")
                        End If

                        Dim objExecuteRecord As IObject = MMSCommonUtilities.GetObjectByUID(strExecuteUID, "MMSExecuteRecord", "")
                        If IsNothing(objExecuteRecord) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "Execute Record is not found with UID = " & strExecuteUID & " for StartExecuteIdle request.")
                        End If

                        Dim objLinkedIn As IObject = MMSCommonUtilities.DetermineLinkedIn(pobjMachine, Nothing, pobjUser)

                        ' The idle record is opened against the execute record found above, which
                        ' may be Nothing after a warning.
                        OnStartExecuteIdle(objConfigContainer,
                                           pobjMachine,
                                           pstrUID,
                                           objExecuteRecord,
                                           strRequestTimeStamp,
                                           objLinkedIn)

                        OnRefreshLinkedInsCache()

                    Case "EndExecuteIdle"

                        enRecordType = UtilizationRecordType.ExecuteIdle

                        SPFRequestContext.Instance.Transaction.Begin()
                        ' The idle record to close is looked up in the MMSExecuteIdleRecord class
                        ' by the UID returned when it was started.
                        objLoginRecord = MMSCommonUtilities.GetObjectByUID(pstrUID, "MMSExecuteIdleRecord", "")
                        If IsNothing(objLoginRecord) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "ExecuteIdle Record is not found with UID = " & pstrUID & " for EndExecuteIdle request.")
                        End If

                        Dim objLinkedIn As IObject = MMSCommonUtilities.DetermineLinkedIn(pobjMachine, Nothing, pobjUser)

                        ' Argument order differs from the other End handlers: record, then
                        ' linked-in, then timestamp.
                        OnEndExectueIdle(objLoginRecord,
                                       objLinkedIn,
                                       strRequestTimeStamp)

                        OnRefreshLinkedInsCache()

                    Case "StartExecuteException"

                        enRecordType = UtilizationRecordType.ExecuteException

                        SPFRequestContext.Instance.Transaction.Begin()
                        ' An execute exception is tied to an execute record rather than a login
                        ' record. The message text comes from the request and may be empty after a
                        ' warning.
                        Dim strExecuteUID As String = xmlRequestHelper.XMLSelectSingleNodeValue("ExecuteUID")
                        Dim strExceptionMessage As String = xmlRequestHelper.XMLSelectSingleNodeValue("ExceptionMessage")
                        If String.IsNullOrEmpty(strExecuteUID) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "ExecuteUID is not given in request for StartExecuteException.")
                        End If

                        If String.IsNullOrEmpty(strExceptionMessage) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "ExceptionMessage is not given in request for StartExecuteException.")
                        End If

                        Dim objExecuteRecord As IObject = MMSCommonUtilities.GetObjectByUID(strExecuteUID, "MMSExecuteRecord", "")
                        If IsNothing(objExecuteRecord) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "Execute Record is not found with UID = " & strExecuteUID & " for StartExecuteException request.")
                        End If

                        ' Unlike StartGeneralException, no linked-in object is resolved or passed
                        ' for this kind of exception.
                        OnStartExecuteError(objConfigContainer,
                                           pobjMachine,
                                           strRequestTimeStamp,
                                           pstrUID,
                                           strExceptionMessage,
                                           objExecuteRecord)

                        OnRefreshLinkedInsCache()

                    Case "EndExecuteException"

                        enRecordType = UtilizationRecordType.ExecuteException

                        SPFRequestContext.Instance.Transaction.Begin()
                        ' Execute exceptions and general exceptions are both stored as
                        ' MMSException objects, and both End branches close them through
                        ' OnEndErrorRecord.
                        objLoginRecord = MMSCommonUtilities.GetObjectByUID(pstrUID, "MMSException", "")
                        If IsNothing(objLoginRecord) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "Execute Exception Object is not found with UID = " & pstrUID & " for EndExecuteException request.")
                        End If

                        Dim objLinkedIn As IObject = MMSCommonUtilities.DetermineLinkedIn(pobjMachine, Nothing, pobjUser)

                        OnEndErrorRecord(strRequestTimeStamp,
                                         objLoginRecord,
                                         pobjMachine,
                                         objLinkedIn)

                        OnRefreshLinkedInsCache()

                    ' enRecordType is left as None here, so OnProcessedMachineStatusRecord
                    ' receives None for report requests.
                    Case "EndExecuteReport"

                        SPFRequestContext.Instance.Transaction.Begin()

                        ' ReportFile is a file name relative to this session's temp folder, into
                        ' which the client's report was uploaded.
                        Dim strReportFileName As String = xmlRequestHelper.XMLSelectSingleNodeValue("ReportFile")

                        'changed on 2015/08/11 for the work item 55758
                        Dim strSessionTempFolder As String = Path.Combine(Environment.GetEnvironmentVariable("TEMP"),
                                                                          SPFRequestContext.Instance.SessionID)
                        ' The folder is TEMP joined with the session ID, so each session reads and
                        ' writes only its own subfolder.
                        Dim strReportFileFullPath As String = Path.Combine(strSessionTempFolder,
                                                                           strReportFileName)

                        ' Rejects names that resolve outside the session folder, such as ones
                        ' climbing up with "..", as well as files that do not exist. The exception
                        ' is raised inside the Try, so the transaction just begun is rolled back.
                        If Not IsPathInsideFolder(strReportFileFullPath, strSessionTempFolder) OrElse Not File.Exists(strReportFileFullPath) Then
                            Throw New SPFException(1806, "File not found.", strReportFileFullPath)
                        End If

                        ' The FileInfo is used only for the extension, which the renamed copy
                        ' keeps.
                        Dim fiReportFile As FileInfo = New FileInfo(strReportFileFullPath)

                        'changed on 2015/06/03 for the work item 54233
                        Dim objExecuteRecord As IObject = Nothing
                        ' A report may arrive without an execute UID. It is then stored without an
                        ' execute record, and the routine is taken from RoutineUID further down.
                        If Not String.IsNullOrEmpty(pstrUID) Then
                            objExecuteRecord = MMSCommonUtilities.GetObjectByUID(pstrUID, "MMSExecuteRecord", "")
                            If IsNothing(objExecuteRecord) Then
                                Tracing.Warning(TracingTypes.ServerModuleMMS, "Can not find execute recored with UID=" & pstrUID & " for EndExecuteReport request.")
                            End If
                        Else
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "UID is not given in the request of EndExecuteReport")
                        End If

                        Dim objRelDic As IRelDictionary = Nothing
                        Dim intNumberOfReports As Integer = 0

                        If Not IsNothing(objExecuteRecord) Then
                            ' The number of reports already related to this execute record becomes
                            ' the new report's index. For example, two earlier reports give a
                            ' ReportIndex of "2", and a first report gives "0".
                            objRelDic = objExecuteRecord.GetEnd1Relationships().GetRels("MMSExecuteReport")
                            intNumberOfReports = objRelDic.Count
                        End If


                        'get routine name and uid
                        Dim objRoutine As IObject = Nothing
                        ' Used as the routine name in the report when no routine object can be
                        ' found by either route.
                        Dim strRoutineDefaultName = "Routine"
                        Dim objFoundObjs As IObjectDictionary
                        If Not IsNothing(objExecuteRecord) Then
                            ' With an execute record, the routine is the first End2 of its
                            ' MMSExecuteProgram relationships; the request's RoutineUID is not
                            ' consulted in this case.
                            objFoundObjs = objExecuteRecord.GetEnd1Relationships().GetRels("MMSExecuteProgram").GetEnd2s()
                            If objFoundObjs.Count > 0 Then
                                objRoutine = objFoundObjs(0)
                                strRoutineDefaultName = objRoutine.Name
                            End If
                        Else
                            ' Only when there is no execute record does the request's RoutineUID
                            ' decide the routine. An empty value leaves the default name without a
                            ' warning.
                            Dim strRoutineUID As String = xmlRequestHelper.XMLSelectSingleNodeValue("RoutineUID")
                            If Not String.IsNullOrEmpty(strRoutineUID) Then
                                objRoutine = MMSCommonUtilities.GetObjectByUID(strRoutineUID, "MMSProgram", "")
                                If Not IsNothing(objRoutine) Then
                                    strRoutineDefaultName = objRoutine.Name
                                Else
                                    Tracing.Warning(TracingTypes.ServerModuleMMS, "Can not find routine object with UID=" & strRoutineUID & " for EndExecuteReport request.")
                                End If
                            End If
                        End If

                        ' The serial number and tolerance counts are copied into the report info
                        ' as strings, without parsing.
                        Dim strSerialNumber As String = xmlRequestHelper.XMLSelectSingleNodeValue("SerialNo")
                        Dim strNegativeTolCount As String = xmlRequestHelper.XMLSelectSingleNodeValue("NegativeTolCount")
                        Dim strPositiveTolCount As String = xmlRequestHelper.XMLSelectSingleNodeValue("PositiveTolCount")
                        Dim strInTolCount As String = xmlRequestHelper.XMLSelectSingleNodeValue("InTolCount")


                        Dim objReportInfo As New MMSReportInfo()
                        objReportInfo.UserName = pobjUser.Name
                        objReportInfo.MachineName = pobjMachine.Name
                        objReportInfo.RoutineName = strRoutineDefaultName
                        If Not IsNothing(objRoutine) Then
                            objReportInfo.RoutineUID = objRoutine.UID
                        End If
                        objReportInfo.NegativeTolCount = strNegativeTolCount
                        objReportInfo.InTolCount = strInTolCount
                        objReportInfo.PositiveTolCount = strPositiveTolCount
                        objReportInfo.SerialNo = strSerialNumber
                        ' A 14-digit UTC timestamp with no separators, giving a sortable part for
                        ' the generated report name.
                        objReportInfo.ReportDate = DateTime.UtcNow.ToString("yyyyMMddHHmmss")
                        ' The count of earlier reports, so a record with no execute record always
                        ' gets index "0".
                        objReportInfo.ReportIndex = intNumberOfReports.ToString
                        objReportInfo.ReportFileExtension = fiReportFile.Extension

                        'Add measure count for the mms report file name
                        If intNumberOfReports > 0 Then
                            ' The setting is compared case-insensitively with "TRUE". If it is
                            ' absent, empty or any other value, no measurement count is added to
                            ' the name.
                            Dim strAddMeasureCountToReport As String = ConfigurationManager.AppSettings("MMSAddMeasureCountToReport")
                            If Not String.IsNullOrEmpty(strAddMeasureCountToReport) AndAlso strAddMeasureCountToReport.ToUpper = "TRUE" Then
                                ' objRelDic(0) is the first existing report relationship; its End2
                                ' is an earlier report file whose name is parsed by
                                ' MMSReportFileUtils.
                                Dim objPreviousReportFile As IObject = objRelDic(0).GetEnd2
                                Dim objFileUtils As New MMSReportFileUtils(objPreviousReportFile)
                                ' The measurement count is carried over only when the earlier
                                ' file's name yields more than nine name values.
                                If objFileUtils.NameValuesCount > 9 Then
                                    objReportInfo.MeasurementCount = objFileUtils.MeasurementCount
                                End If

                            End If
                        End If


                        ' The target name is built by MMSReportInfo from request-supplied values
                        ' such as SerialNo. It is therefore checked against the session folder
                        ' again before anything is written.
                        Dim strTargetReportPath As String = Path.Combine(strSessionTempFolder,
                                                                         objReportInfo.ReportFileName)
                        If Not IsPathInsideFolder(strTargetReportPath, strSessionTempFolder) Then
                            Throw New SPFException(1806, "Invalid report file name.", strTargetReportPath)
                        End If
                        ' File.Copy without the overwrite flag throws if a file with the generated
                        ' name already exists, and that exception rolls back the transaction.
                        File.Copy(strReportFileFullPath, strTargetReportPath)
                        ' The full path of the renamed copy is what OnCreateReport receives
                        ' through the report info.
                        objReportInfo.ReportFileNameFullPath = strTargetReportPath


                        OnCreateReport(objConfigContainer,
                                       pobjMachine,
                                       objExecuteRecord,
                                       objReportInfo)

                        ' The list is created only here, so it is non-empty only for report
                        ' requests that got this far.
                        If lstTempFiles Is Nothing Then
                            lstTempFiles = New List(Of String)
                        End If

                        ' Both the uploaded file and its renamed copy are queued for deletion in
                        ' Finally. They are added only after OnCreateReport returns.
                        lstTempFiles.Add(strReportFileFullPath)
                        lstTempFiles.Add(strTargetReportPath)

                        OnRefreshLinkedInsCache()

                    Case "StartGeneralException"

                        enRecordType = UtilizationRecordType.GeneralException

                        SPFRequestContext.Instance.Transaction.Begin()
                        ' A general exception is tied to a login-kind record instead of an execute
                        ' record; its message comes from the request.
                        Dim strLoginUID As String = xmlRequestHelper.XMLSelectSingleNodeValue("LoginUID")
                        Dim strExceptionMessage As String = xmlRequestHelper.XMLSelectSingleNodeValue("ExceptionMessage")
                        If String.IsNullOrEmpty(strLoginUID) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "LoginUID is not given in request for StartGeneralException.")
                        End If

                        If String.IsNullOrEmpty(strExceptionMessage) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "ExceptionMessage is not given in request for StartGeneralException.")
                        End If

                        Dim objLoginKindRecord As IObject = MMSCommonUtilities.GetObjectByUID(strLoginUID, "MMSLoginKindRecord", "")
                        If IsNothing(objLoginKindRecord) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "Login record with UID=" & strLoginUID & " is not found in DB for the request of StartGeneralException.")
                        End If

                        ' The linked-in is resolved with the login record, and passed to the
                        ' handler together with it.
                        Dim objLinkedIn As IObject = MMSCommonUtilities.DetermineLinkedIn(pobjMachine, objLoginKindRecord, pobjUser)

                        OnStartGeneralError(objConfigContainer,
                                           pobjMachine,
                                           strRequestTimeStamp,
                                           pstrUID,
                                           strExceptionMessage,
                                           objLoginKindRecord,
                                           objLinkedIn)

                        OnRefreshLinkedInsCache()

                    Case "EndGeneralException"

                        enRecordType = UtilizationRecordType.GeneralException

                        SPFRequestContext.Instance.Transaction.Begin()
                        objLoginRecord = MMSCommonUtilities.GetObjectByUID(pstrUID, "MMSException", "")
                        If IsNothing(objLoginRecord) Then
                            Tracing.Warning(TracingTypes.ServerModuleMMS, "General Exception Object is not found with UID = " & pstrUID & " for EndGeneralException request.")
                        End If

                        Dim objLinkedIn As IObject = MMSCommonUtilities.DetermineLinkedIn(pobjMachine, Nothing, pobjUser)

                        OnEndErrorRecord(strRequestTimeStamp,
                                         objLoginRecord,
                                         pobjMachine,
                                         objLinkedIn)

                        OnRefreshLinkedInsCache()

                    Case "StartService"

                        enRecordType = UtilizationRecordType.ServiceRecord

                        SPFRequestContext.Instance.Transaction.Begin()
                        ' Unlike the other Start branches, missing LoginUID or ServiceMessage
                        ' values trace no warning; the lookup result is passed on as is.
                        Dim strLoginUID As String = xmlRequestHelper.XMLSelectSingleNodeValue("LoginUID")
                        Dim strServiceMessage As String = xmlRequestHelper.XMLSelectSingleNodeValue("ServiceMessage")
                        Dim objLoginKindRecord As IObject = MMSCommonUtilities.GetObjectByUID(strLoginUID, "MMSLoginKindRecord", "")
                        OnStartServiceRecord(objConfigContainer,
                                             strRequestTimeStamp,
                                             strServiceMessage,
                                             pstrUID,
                                             pobjMachine,
                                             objLoginKindRecord)

                        OnRefreshLinkedInsCache()

                    Case "EndService"

                        enRecordType = UtilizationRecordType.ServiceRecord

                        SPFRequestContext.Instance.Transaction.Begin()
                        ' Service periods are stored in the MMSInService class and closed with the
                        ' machine passed alongside the record.
                        objLoginRecord = MMSCommonUtilities.GetObjectByUID(pstrUID, "MMSInService", "")
                        OnEndServiceRecord(objLoginRecord, strRequestTimeStamp, pobjMachine)

                        OnRefreshLinkedInsCache()

                    Case "StartUsing"

                        enRecordType = UtilizationRecordType.UsingRecord

                        SPFRequestContext.Instance.Transaction.Begin()
                        ' Using records are opened against a login-kind record; the UsingPurpose
                        ' text is passed on unchecked.
                        Dim strLoginUID As String = xmlRequestHelper.XMLSelectSingleNodeValue("LoginUID")
                        Dim strUsingPurpose As String = xmlRequestHelper.XMLSelectSingleNodeValue("UsingPurpose")
                        Dim objLoginKindRecord As IObject = MMSCommonUtilities.GetObjectByUID(strLoginUID, "MMSLoginKindRecord", "")
                        OnStartUsingRecord(objConfigContainer,
                                           pstrUID,
                                           strRequestTimeStamp,
                                           strUsingPurpose,
                                           pobjMachine,
                                           objLoginKindRecord)

                        OnRefreshLinkedInsCache()

                    Case "EndUsing"

                        enRecordType = UtilizationRecordType.UsingRecord

                        SPFRequestContext.Instance.Transaction.Begin()
                        ' No warning is traced if the using record is missing; the result goes
                        ' straight to OnEndUsingRecord.
                        objLoginRecord = MMSCommonUtilities.GetObjectByUID(pstrUID, "MMSUsingRecord", "")
                        Dim objLinkedIn As IObject = MMSCommonUtilities.DetermineLinkedIn(pobjMachine, Nothing, pobjUser)

                        OnEndUsingRecord(objLoginRecord, strRequestTimeStamp, objLinkedIn)

                        OnRefreshLinkedInsCache()

                    Case "SendAliveMessage"

                        ' No transaction is begun for this type, so the commit check below skips
                        ' it; only the factory and machine names are passed.
                        SendAliveMessage(pobjFactory.Name, pobjMachine.Name)

                        OnRefreshLinkedInsCache()

                    Case Else
                        ' Unknown types leave enRecordType as None, and
                        ' OnProcessedMachineStatusRecord is still called for them.
                        Tracing.Warning(TracingTypes.ServerModuleMMS, "Unhandled machine status type: " & pstrStatusType)
                End Select

                ' Guarded because the SendAliveMessage and unknown-type branches never begin a
                ' transaction.
                If SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Commit()
                End If

                ' Runs after the commit. If it throws, the rollback below finds no open
                ' transaction, and the records written above stay committed.
                OnProcessedMachineStatusRecord(pstrStatusType,
                                               enRecordType,
                                               pstrUID,
                                               pobjMachine,
                                               pobjUser)
            Catch ex As Exception
                ' Undoes the record changes of a branch that failed part-way, such as a report
                ' whose file check failed after the transaction began.
                If SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Rollback()
                End If

                Tracing.Error(TracingTypes.ServerModuleMMS, ex)
                ' The exception is rethrown after tracing, so callers still see the failure.
                Throw ex
            Finally
                'Delete temp files
                If Not lstTempFiles Is Nothing AndAlso lstTempFiles.Count > 0 Then
                    ' Runs on success and failure alike; each file is deleted only if it still
                    ' exists, so a missing copy does not raise.
                    For Each strTempFile As String In lstTempFiles
                        If File.Exists(strTempFile) Then
                            File.Delete(strTempFile)
                        End If
                    Next
                End If

            End Try

        End Sub



        ''' <summary>
        ''' Refreshes both session caches after status changes. The linked-ins cache is keyed by the
        ''' session ID, and the user-logins cache by the session ID prefixed with "USERLOGIN_".
        ''' </summary>
        Private Sub OnRefreshLinkedInsCache()
            MMSSessionManager.LinkedInsCache.RefreshCacheData(SPFRequestContext.Instance.SessionID)
            MMSSessionManager.UserLoginsCache.RefreshCacheData("USERLOGIN_" & SPFRequestContext.Instance.SessionID)
        End Sub

        ''' <summary>
        ''' Returns True when pstrPath resolves to a location under pstrFolder, comparing full paths
        ''' without regard to case.
        ''' </summary>
        Private Shared Function IsPathInsideFolder(pstrPath As String, pstrFolder As String) As Boolean
            ' A single trailing separator is forced onto the folder so prefixes only match whole
            ' folder names. For example, with folder C:\T\abc the prefix is "C:\T\abc\":
            ' C:\T\abc\r.txt passes, while C:\T\abcd\r.txt and C:\T\abc\..\r.txt fail.
            Dim strFolder As String = Path.GetFullPath(pstrFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Return Path.GetFullPath(pstrPath).StartsWith(strFolder, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Copies UtcOffsetMinutes from the request into the session, as the string it was sent as.
        ''' An empty or missing value leaves the offset already stored in the session unchanged.
        ''' </summary>
        Private Sub OnSetUtcOffset(pobjXMLRequestHelper As XMLRequestHelper)
            Dim strUtcOffset As String = pobjXMLRequestHelper.XMLSelectSingleNodeValue("UtcOffsetMinutes")
            If Not String.IsNullOrEmpty(strUtcOffset) Then
                MMSSessionManager.SessionUtcOffSet = strUtcOffset
            End If
        End Sub

#End Region
    End Class
End Namespace
