Imports SPF.Common.DataAccessLayer.DBConnection
Imports SPF.Common.DataAccessLayer.DataRetrieval
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Collections

Namespace Utilities

''' <summary>
''' Shared query helpers over the platform tables. Statements are built in SPFSQL, values are bound
''' through mobjDBProvider, and everything runs through the inherited ExecuteDataTable. Almost every
''' query keeps only rows whose TERMINATIONDATE equals TERMINATION_DATE, which are the live rows.
''' Queries that want terminated rows test for any other value.
''' </summary>
Public Class MMSDBQueryUtilities
    Inherits SPF.Server.QueryClasses.BaseQuery

#Region "MMS Database Query Utilities Class"

#Region "Custom Created Methods to run against DB"

    ''' <summary>
    ''' Remove all History Not Retained for the passed in OBJOBIDs 
    ''' </summary>
    ''' <param name="pstrOBJOBIDs">OBJOBIDs delimited by comma single quote e.g: 'AFE4B19F9B5B4349A79137C148F23B69','56DED8DB9DA54B3BBA01407D9C55B55C'</param>    
    ''' <remarks>
    ''' The following rules must be applied: Scheduler Task Properties - Last Run Date / Scheduler Run Status / Task Execution Start Date / Task Execution End Date
    ''' </remarks>
    Public Sub RemoveHistoryNotRetainedEntries(ByVal pstrOBJOBIDs As String)
        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        strSqlCommand.Append("DELETE FROM SCHEMAOBJPR WHERE OBJOBID IN (")
        ' Each element is trimmed of spaces and single quotes, so both "'A','B'" and "A,B" bind
        ' the values A and B.
        mobjDBProvider.AppendInListBindValues(strSqlCommand, pstrOBJOBIDs.Split(","c).Select(Function(s) s.Trim().Trim("'"c)), "OBJOBID")
        strSqlCommand.AppendLine(") ")
        strSqlCommand.AppendLine(" AND PROPERTYDEFUID IN ('SPFSchTskLocked','SPFSchTskStatus','SPFSchTskStartDate','SPFSchTskEndDate') ")
        ' "!=" keeps the live row and removes only terminated history rows of the four scheduler
        ' task properties.
        strSqlCommand.AppendLine(" AND TERMINATIONDATE != '" + TERMINATION_DATE + "'")

        ' ExecuteDataTable also runs the DELETE. Its result is not used.
        Me.ExecuteDataTable(strSqlCommand)
    End Sub

    ''' <summary>
    ''' Update Data Object Property value.  
    ''' </summary>
    ''' <param name="pstrObjOBID">Data Object Internal ID</param>
    ''' <param name="pstrPropertyDefUID">Property Definition UID</param>
    ''' <param name="pstrValue">NEW Value to apply to Property of Data Object</param>
    ''' <remarks>No need to Terminate the current record as this is NOT History Retained.</remarks>
    Public Sub UpdatePropertyValue(ByVal pstrObjOBID As String, ByVal pstrPropertyDefUID As String, ByVal pstrValue As String)
        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        strSqlCommand.Append("UPDATE DATAOBJPR SET STRVALUE = ")
        ' A Nothing value is stored as an empty string.
        mobjDBProvider.AppendBindVariable(strSqlCommand, "STRVAL", If(pstrValue, String.Empty))
        strSqlCommand.Append(" WHERE PROPERTYDEFUID = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "PROPDEFUID", pstrPropertyDefUID)
        strSqlCommand.Append(" AND OBJOBID = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "OBJOBID", pstrObjOBID)
        ' Only the live row is changed in place, and no history row is written. Every live row
        ' with this object and property is updated.
        strSqlCommand.AppendLine(" AND TERMINATIONDATE = '" + TERMINATION_DATE + "'")

        Me.ExecuteDataTable(strSqlCommand)
    End Sub

    ''' <summary>
    ''' Get Data Object Property Value by OBID passed by Pending changes!!!
    ''' </summary>
    ''' <param name="pstrDomainGroup">DATA or SCHEMA Domain Group Name. Default is "DATA".</param>    
    ''' <remarks>Retrieve the Property Value from DATAOBJPR table where OBJOBID matching the passed in OBID.</remarks>
    Public Function GetPropertyValueByOBID(ByVal pstrOBID As String, Optional ByVal pstrDomainGroup As String = "DATA") As String
        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL

        strSqlCommand.Append("SELECT STRVALUE FROM ")
        ' The domain group becomes part of the table name: "DATA" reads DATAOBJPR and "SCHEMA"
        ' reads SCHEMAOBJPR. The match is on OBID, the property row's own id, not on OBJOBID.
        strSqlCommand.Append(pstrDomainGroup + "OBJPR WHERE OBID = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "OBID", pstrOBID)
        strSqlCommand.AppendLine(" AND TERMINATIONDATE = '" + TERMINATION_DATE + "'")

        Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
        ' The first non-null value wins. The query has no ORDER BY, so with several live rows the
        ' choice is not fixed.
        If Not dt Is Nothing And dt.Rows.Count > 0 Then
            For Each rowThisRow As DataRow In dt.Rows
                If (Not TypeOf (rowThisRow.Item(0)) Is DBNull) Then
                    Return rowThisRow.Item(0).ToString
                End If
            Next
        End If

        ' An empty string is returned both when nothing is found and when the only value is null.
        Return String.Empty
    End Function

    ''' <summary>
    ''' Get Data Object Property Value passed by Pending changes!!
    ''' </summary>    
    ''' <param name="pstrDomainGroup">DATA or SCHEMA Domain Group Name. Default is "DATA".</param>    
    ''' <remarks>Retrieve the Property Value from DATAOBJPR table.</remarks>
    Public Function GetPropertyValue(ByVal pstrObjectOBID As String, ByVal pstrPropertyDefUID As String, Optional ByVal pstrDomainGroup As String = "DATA") As String
        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL

        strSqlCommand.Append("SELECT STRVALUE FROM ")
        strSqlCommand.Append(pstrDomainGroup + "OBJPR WHERE OBJOBID = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "OBJOBID", pstrObjectOBID)
        strSqlCommand.Append(" AND PROPERTYDEFUID = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "PROPDEFUID", pstrPropertyDefUID)
        strSqlCommand.AppendLine(" AND TERMINATIONDATE = '" + TERMINATION_DATE + "'")

        Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
        If Not dt Is Nothing And dt.Rows.Count > 0 Then
            For Each rowThisRow As DataRow In dt.Rows
                If (Not TypeOf (rowThisRow.Item(0)) Is DBNull) Then
                    Return rowThisRow.Item(0).ToString
                End If
            Next
        End If

        ' An empty string is returned both when nothing is found and when the only value is null.
        Return String.Empty
    End Function

    ''' <summary>
    ''' Get Data Object Property Value passed by CreationDate
    ''' </summary>
    ''' <param name="pstrCreationFromDate">CreationFromDate e.g: '2013/11/29' or '2013/11/29 10:10:10'</param>
    ''' <param name="pstrCreationByDate">CreationByDate e.g: '2013/11/29' or '2013/11/29 10:10:10'</param>
    ''' <remarks>Retrieve the Property Value from HISxxxOBJPR table based on date specified.</remarks>
    Public Function GetHistoricalPropertyValueBetweenDates(ByVal pstrTablePrefix As String, ByVal pstrObjOBID As String, ByVal pstrPropertyDefUID As String, _
                                                           ByVal pstrCreationFromDate As String, ByVal pstrCreationByDate As String) As DataTable
        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL

        strSqlCommand.Append("SELECT STRVALUE FROM ")
        ' The prefix is joined straight onto "OBJPR". There is no TERMINATIONDATE filter, so live
        ' and history rows are both returned, in no fixed order.
        strSqlCommand.Append(pstrTablePrefix)
        strSqlCommand.Append("OBJPR WHERE PROPERTYDEFUID = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "PROPDEFUID", pstrPropertyDefUID)
        strSqlCommand.Append(" AND OBJOBID = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "OBJOBID", pstrObjOBID)
        ' Both dates are needed for BETWEEN, which includes both ends. If only one is given, no
        ' date filter is applied at all.
        If (Not String.IsNullOrEmpty(pstrCreationFromDate)) AndAlso (Not String.IsNullOrEmpty(pstrCreationByDate)) Then
            strSqlCommand.Append(" AND CREATIONDATE BETWEEN ")
            mobjDBProvider.AppendBindVariable(strSqlCommand, "FROMDATE", pstrCreationFromDate)
            strSqlCommand.Append(" AND ")
            mobjDBProvider.AppendBindVariable(strSqlCommand, "TODATE", pstrCreationByDate)
        End If
        Return Me.ExecuteDataTable(strSqlCommand)

    End Function

    ''' <summary>
    ''' Get Data Object Property Value passed by CreationFromDate
    ''' </summary>
    ''' <param name="pstrCreationFromDate">CreationFromDate e.g: '2013/11/29' or '2013/11/29 10:10:10'</param>    
    ''' <remarks>Retrieve the Property Value from HISxxxOBJPR table based on date specified.</remarks>
    Public Function GetHistoricalPropertyValueFromDate(ByVal pstrTablePrefix As String, ByVal pstrObjOBID As String, ByVal pstrPropertyDefUID As String, _
                                                       ByVal pstrCreationFromDate As String) As DataTable
        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL

        strSqlCommand.Append("SELECT STRVALUE FROM ")
        strSqlCommand.Append(pstrTablePrefix)
        strSqlCommand.Append("OBJPR WHERE PROPERTYDEFUID = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "PROPDEFUID", pstrPropertyDefUID)
        strSqlCommand.Append(" AND OBJOBID = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "OBJOBID", pstrObjOBID)
        ' The filter includes the from-date itself. Without a date, every row for the object and
        ' property is returned.
        If (Not String.IsNullOrEmpty(pstrCreationFromDate)) Then
            strSqlCommand.Append(" AND CREATIONDATE >= ")
            mobjDBProvider.AppendBindVariable(strSqlCommand, "FROMDATE", pstrCreationFromDate)
        End If
        Return Me.ExecuteDataTable(strSqlCommand)

    End Function

    ''' <summary>
    ''' Get Data Object Property Value passed by CreationByDate
    ''' </summary>
    ''' <param name="pstrCreationByDate">CreationByDate e.g: '2013/11/29' or '2013/11/29 10:10:10'</param>    
    ''' <remarks>Retrieve the Property Value from HISxxxOBJPR table based on date specified.</remarks>
    Public Function GetHistoricalPropertyValueByDate(ByVal pstrTablePrefix As String, ByVal pstrObjOBID As String, ByVal pstrPropertyDefUID As String, _
                                                       ByVal pstrCreationByDate As String) As DataTable
        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        strSqlCommand.Append("SELECT STRVALUE FROM ")
        strSqlCommand.Append(pstrTablePrefix)
        strSqlCommand.Append("OBJPR WHERE PROPERTYDEFUID = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "PROPDEFUID", pstrPropertyDefUID)
        strSqlCommand.Append(" AND OBJOBID = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "OBJOBID", pstrObjOBID)
        ' The filter includes the by-date itself. Without a date, every row for the object and
        ' property is returned.
        If (Not String.IsNullOrEmpty(pstrCreationByDate)) Then
            strSqlCommand.Append(" AND CREATIONDATE <= ")
            mobjDBProvider.AppendBindVariable(strSqlCommand, "TODATE", pstrCreationByDate)
        End If
        Return Me.ExecuteDataTable(strSqlCommand)

    End Function

    ''' <summary>
    ''' Get all Terminated File connected to a Routine.
    ''' </summary>
    ''' <param name="pstrRoutineUID">Routine UID.</param>    
    ''' <remarks>Retrieve all Terminated File connected to a Routine from DATAREL table.</remarks>
    Public Function GetTerminatedRoutineFiles(ByVal pstrRoutineUID As String) As List(Of String)
        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        strSqlCommand.AppendLine("SELECT UID1 FROM DATAREL WHERE DEFUID = 'SPFFileComposition'")
        strSqlCommand.Append(" AND UID2 = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "ROUTINEUID", pstrRoutineUID)
        ' "!=" selects terminated composition rows only. UID1 is the file end.
        strSqlCommand.AppendLine(" AND TERMINATIONDATE != '" + TERMINATION_DATE + "'")

        Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)

        Return GetDataTableResult(dt)
    End Function

    ''' <summary>
    ''' This method will do the following:
    ''' 1. Query all objects of MMSReports and MMSCalibrationRecords where the order by creation date is from the newest to oldest.
    ''' 2. Return the correct Report/Calibration Record Objects Dictionary from Query
    ''' </summary>    
    ''' <param name="pstrMachineUID">Machine Object UID for Calibration Record. If empty, all machines.</param>
    ''' <returns>Object Dictionary of MMSReports or MMSCalibrationRecords</returns>
    ''' <remarks>Do NOT use this to compare any files of zero-byte file size</remarks>
    Public Function GetLastReportsWithFiles(ByVal pintQueryCount As Integer, ByVal pstrReportType As String, ByVal pstrMachineUID As String) As IObjectDictionary
        Dim objLastReportFiles As IObjectDictionary = Nothing
        Dim strClassDefUID As String = "MMSReport"
        ' Any other report type, including Nothing, falls back to MMSReport. The comparison
        ' ignores case.
        If String.Compare(pstrReportType, "CalibrationReport", StringComparison.InvariantCultureIgnoreCase) = 0 Then
            strClassDefUID = "MMSCalibrationRecord"
        End If

        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        If SPF.Server.Context.SPFRequestContext.Instance.IDBProviderDetails.DatabaseType = DatabaseType.SqlServer Then
            strSqlCommand.AppendLine("SELECT TOP " + pintQueryCount.ToString)
        Else
            strSqlCommand.AppendLine("SELECT UID2 FROM (SELECT ")
        End If

        ' UID2 is the report or calibration record end of SPFFileComposition. A record composed of
        ' several files yields its UID once per file.
        strSqlCommand.Append(" rel.UID2 FROM DATAREL rel WHERE rel.DEFUID = 'SPFFileComposition' AND rel.TERMINATIONDATE  = '" + TERMINATION_DATE + "'")
        
        ' The machine filter applies only to calibration records and only when a machine UID is
        ' given. Otherwise records of all machines are candidates.
        If (strClassDefUID = "MMSCalibrationRecord") AndAlso (Not String.IsNullOrEmpty(pstrMachineUID)) Then
            strSqlCommand.AppendLine(" AND rel.UID2 IN (")
            strSqlCommand.AppendLine("SELECT r2.UID2 FROM DATAREL r2 ")
            strSqlCommand.Append(" WHERE r2.DEFUID = 'MMSMachineCalibrationRecords'")
            strSqlCommand.Append(" AND r2.UID1 = ")
            mobjDBProvider.AppendBindVariable(strSqlCommand, "MACHINEUID", pstrMachineUID)
            strSqlCommand.Append(" AND r2.TERMINATIONDATE = '" + TERMINATION_DATE + "')")
        End If

        strSqlCommand.AppendLine(" AND rel.UID2 IN (")
        strSqlCommand.AppendLine("SELECT o.OBJUID FROM DATAOBJ o WHERE o.OBJDEFUID = '" + strClassDefUID + "'")
        strSqlCommand.AppendLine(" AND o.TERMINATIONDATE = '" + TERMINATION_DATE + "'")
        ' Only MMSReport objects are restricted to the current configuration. Calibration records
        ' are returned from any configuration.
        If strClassDefUID = "MMSReport" Then
            strSqlCommand.Append(" AND o.CONFIG = ")
            mobjDBProvider.AppendBindVariable(strSqlCommand, "CONFIGUID", SPF.Server.Context.SPFRequestContext.Instance.CreateConfiguration.GetCurrentConfig.UID)
        End If

        strSqlCommand.AppendLine(" )")
        strSqlCommand.AppendLine(" ORDER BY rel.CREATIONDATE DESC")
        If SPF.Server.Context.SPFRequestContext.Instance.IDBProviderDetails.DatabaseType = DatabaseType.Oracle Then
            ' ROWNUM sits outside the ordered subquery so that it limits the newest rows. Inside
            ' the subquery it would be assigned before sorting.
            strSqlCommand.AppendLine(" ) WHERE ROWNUM <= " + pintQueryCount.ToString)
        End If

        Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
        Dim schDomainsLastReports As New SortedList
        schDomainsLastReports.Add("MMSCore", "MMSCore")

        Dim lcolUIDLastReports As New SortedList
        Dim iCount As Integer = 0
        If Not dt Is Nothing And dt.Rows.Count > 0 Then
            For Each rowThisRow As DataRow In dt.Rows
                If (Not TypeOf (rowThisRow.Item(0)) Is DBNull) Then
                    ' A record with several current SPFFileComposition rows arrives once per
                    ' file and is taken once. The list is keyed and sorted by UID, so the
                    ' newest-first order of the query is not kept.
                    If Not lcolUIDLastReports.ContainsKey(rowThisRow.Item(0).ToString) Then
                        lcolUIDLastReports.Add(rowThisRow.Item(0).ToString, "MMSCore")
                        iCount += 1
                    End If
                    ' This cap repeats the SQL row limit and counts only non-null UIDs.
                    If iCount >= pintQueryCount Then
                        Exit For
                    End If
                End If
            Next
        End If

        ' Every UID is mapped to the MMSCore domain, and MMSCore is the only domain searched.
        objLastReportFiles = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.GetObjectsByUIDsAndDomain(lcolUIDLastReports, schDomainsLastReports)

        Return objLastReportFiles

    End Function

    ''' <summary>
    ''' Returns up to pintQueryCount of the newest current MMSReport objects in the query
    ''' configuration levels, loaded from MMSCore.
    ''' </summary>
    Public Function GetLastReports(ByVal pintQueryCount As Integer) As IObjectDictionary
        Dim objLastReportFiles As IObjectDictionary = Nothing
        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        'Get by Configuration Level(s)
        strSqlCommand.AppendLine("SELECT OBJUID FROM DATAOBJ WHERE OBJDEFUID = 'MMSReport'")
        strSqlCommand.AppendLine(" AND TERMINATIONDATE = '" + TERMINATION_DATE + "'")

        Dim strWhereClauseConfig As String = String.Empty         
        ' The level UIDs are written into the SQL as quoted literals, not bound. For levels A and
        ' B the filter becomes CONFIG IN ('A','B').
        Dim objLevelEnumerator As IObjectEnumerator = SPF.Server.Context.SPFRequestContext.Instance.QueryConfiguration.Levels.GetEnumerator()

        While objLevelEnumerator.MoveNext()
            If String.IsNullOrEmpty(strWhereClauseConfig) Then
                strWhereClauseConfig = "'" + objLevelEnumerator.Value.UID + "'"
            Else
                strWhereClauseConfig = strWhereClauseConfig + ",'" + objLevelEnumerator.Value.UID + "'"
            End If
        End While
        objLevelEnumerator = Nothing
        ' When the configuration has no levels, no CONFIG filter is added and reports from every
        ' configuration qualify.
        If Not String.IsNullOrEmpty(strWhereClauseConfig) Then
            strSqlCommand.AppendLine(" AND CONFIG IN (" + strWhereClauseConfig + ")")
        End If

        ' There is no SQL row limit here. All matching reports are read, and the loop below keeps
        ' the first ones in newest-first order.
        strSqlCommand.AppendLine(" ORDER BY CREATIONDATE DESC")

        Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
        Dim schDomainsLastReports As New SortedList
        schDomainsLastReports.Add("MMSCore", "MMSCore")

        Dim lcolUIDLastReports As New SortedList
        Dim iCount As Integer = 0
        If Not dt Is Nothing And dt.Rows.Count > 0 Then
            For Each rowThisRow As DataRow In dt.Rows
                If (Not TypeOf (rowThisRow.Item(0)) Is DBNull) Then
                    lcolUIDLastReports.Add(rowThisRow.Item(0).ToString, "MMSCore")
                    iCount = iCount + 1
                    ' The check runs after the add, so a pintQueryCount of zero or less still
                    ' returns one UID when any row exists. For example, with 0 the first row makes
                    ' iCount 1, then 1 >= 0 exits.
                    If iCount >= pintQueryCount Then
                        Exit For
                    End If
                End If
            Next
        End If

        ' Keys are UIDs, so the order is by UID, not by creation date. Duplicate UIDs make
        ' SortedList.Add throw.
        objLastReportFiles = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.GetObjectsByUIDsAndDomain(lcolUIDLastReports, schDomainsLastReports)

        Return objLastReportFiles
    End Function

    ''' <summary>
    ''' Returns the number of measurements contained in the last report file for a routine.
    ''' </summary>
    ''' <param name="pstrReportFile"></param>
    ''' <returns>Integer count of number of measurements in last report file.</returns>
    ''' <remarks>
    ''' 1. Query for last report file uploaded - EXCEPT THE CURRENT FILE UPLOADED
    ''' 2. Get measurement count from the last report file
    ''' </remarks>
    Public Function GetMeasureCountForReport(ByVal pstrReportFile As String) As Integer
        Dim intLastMeasureCount As Integer = 0

        'Get Routine Name and Serial #
        Dim objReportNameUtils As New MMSReportFileUtils(pstrReportFile)
        Dim strRoutineName As String = objReportNameUtils.RoutineName
        Dim strSerialNo As String = objReportNameUtils.SerialNo
        Dim strFileExtn As String = objReportNameUtils.FileExtension
        'Get the list of files for this report
        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        strSqlCommand.AppendLine("SELECT STRVALUE FROM DATAOBJPR WHERE PROPERTYDEFUID = 'MMSReportReportFile' AND TERMINATIONDATE = '" + TERMINATION_DATE + "'")
        strSqlCommand.Append(" AND UPPER(STRVALUE) LIKE ")
        ' The pattern is "%" + routine + "%" + serial + "%" + extension, upper-cased. It has no
        ' trailing "%", so the stored file name must end with the extension. The match is loose:
        ' routine R1 also matches R10, and "_" or "%" inside the routine or serial act as LIKE
        ' wildcards.
        mobjDBProvider.AppendBindVariable(strSqlCommand, "REPORTFILE", "%" + strRoutineName.ToUpper + "%" + strSerialNo.ToUpper + "%" + strFileExtn.ToUpper)
        ' Newest first, so the first file that passes both checks is the one used.
        strSqlCommand.AppendLine(" ORDER BY CREATIONDATE DESC")

        Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)

        If Not dt Is Nothing And dt.Rows.Count > 0 Then
            For Each rowThisRow As DataRow In dt.Rows
                If (Not TypeOf (rowThisRow.Item(0)) Is DBNull) Then
                    Dim strThisReportFile As String = rowThisRow.Item(0).ToString

                    'Determine the number of measurements for the current routine for this file,
                    'by reading values from the last report.txt file
                    Dim objLastFileNameUtils As New MMSReportFileUtils(strThisReportFile)

                    ' Names that parse into nine or fewer values are skipped, even if the pattern
                    ' matched.
                    If objLastFileNameUtils.NameValuesCount > 9 Then
                        'Only consider this file if the routine name AND the serial number match
                        If objLastFileNameUtils.RoutineName = strRoutineName AndAlso objLastFileNameUtils.SerialNo = strSerialNo Then
                            intLastMeasureCount = objLastFileNameUtils.MeasurementCount
                            SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.DataAccess, _
                                "Found Last Report Count for Routine: '" + strRoutineName + "', Serial No: '" + strSerialNo + _
                                "', Last count = " + intLastMeasureCount.ToString())
                            Exit For
                        End If
                    End If
                End If
            Next
        End If
        
        ' 0 when no earlier file matched. A caller cannot tell this apart from a last file that
        ' held zero measurements.
        Return intLastMeasureCount
    End Function

    ''' <summary>
    ''' Returns the calibration results for the given machine and interval.
    ''' </summary>
    ''' <param name="pstrMachineUID">The Machine Object UID.</param>
    ''' <param name="pstrFromDate">The From Date of interval.</param>
    ''' <param name="pstrToDate">The To Date of interval.</param>
    ''' <returns>
    ''' The Object Dictionary Containing all Calibration Results for the given Machine.
    ''' </returns>
    ''' <remarks>
    ''' 1. Query for Calibration revords for a machine, with the filter by CreationDate.
    ''' </remarks>
    Public Function GetCalibrationResult(ByVal pstrMachineUID As String, ByVal pstrFromDate As String, ByVal pstrToDate As String) As IObjectDictionary

        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        strSqlCommand.Append("SELECT rel0.UID1 FROM DATAREL rel0")
        strSqlCommand.Append(" WHERE rel0.DEFUID = 'SPFFileComposition'")
        strSqlCommand.Append(" AND rel0.TERMINATIONDATE = '" + TERMINATION_DATE + "'")
        ' The dates are those of the file composition rows, bound as strings. BETWEEN includes
        ' both ends.
        strSqlCommand.Append(" AND rel0.CREATIONDATE BETWEEN ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "FROMDATE", pstrFromDate)
        strSqlCommand.Append(" AND ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "TODATE", pstrToDate)
        ' Only files of calibration records with a live MMSMachineCalibrationRecords link to this
        ' machine are returned.
        strSqlCommand.Append(" AND rel0.UID2 IN (")
        strSqlCommand.AppendLine(" SELECT rel1.UID2 FROM DATAREL rel1 WHERE rel1.DEFUID = 'MMSMachineCalibrationRecords' ")
        strSqlCommand.Append(" AND rel1.TERMINATIONDATE = '" + TERMINATION_DATE + "'")
        strSqlCommand.Append(" AND rel1.UID1 = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "MACHINEUID", pstrMachineUID)
        strSqlCommand.Append(")")

        Dim dt As DataTable = Me.MMSExecuteQuery(strSqlCommand)

        Dim lstrObjectUIDs As List(Of String) = Me.GetDataTableResult(dt)

        ' No files give an empty dictionary, not Nothing.
        Return GetObjectsByUIDsAndDomain(lstrObjectUIDs, "MMSCore")
    End Function

    Public Function GetObjectNameByUID(ByVal pstrUID As String, ByVal pstrDefUID As String) As String
        Dim strName As String = String.Empty
        'Get the Object Name for the passed UID
        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        strSqlCommand.Append("SELECT OBJNAME FROM DATAOBJ WHERE OBJUID = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "OBJUID", pstrUID)
        ' Without a definition UID, any class may match. The first non-null name is returned, or
        ' an empty string when there is none.
        If Not String.IsNullOrEmpty(pstrDefUID) Then
            strSqlCommand.Append(" AND OBJDEFUID = ")
            mobjDBProvider.AppendBindVariable(strSqlCommand, "DEFUID", pstrDefUID)
        End If
        strSqlCommand.AppendLine(" AND TERMINATIONDATE = '" + TERMINATION_DATE + "'")

        Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
        If Not dt Is Nothing And dt.Rows.Count > 0 Then
            For Each rowThisRow As DataRow In dt.Rows
                If (Not TypeOf (rowThisRow.Item(0)) Is DBNull) Then
                    strName = rowThisRow.Item(0).ToString
                    Exit For
                End If
            Next
        End If

        Return strName
    End Function

    Public Function GetObjectNameByUID(ByVal pstrUID As String) As String
        Return GetObjectNameByUID(pstrUID, String.Empty)
    End Function

#End Region

#Region "MMS Database Utilities"

    ''' <summary>
    ''' This Function is used to run MMS Customized Query and it will return the Result in DataTable.
    ''' </summary>
    ''' <param name="pobjSPFSQL">SPFSQL object</param>
    ''' <returns>DataTable</returns>
    ''' <remarks>This function will invoke the ExecuteDataTable function in BaseQuery Class.</remarks>
    Public Function MMSExecuteQuery(ByVal pobjSPFSQL As SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL) As DataTable
        Return Me.ExecuteDataTable(pobjSPFSQL)
    End Function

    ''' <summary>
    ''' Populates DataTable Results into String List
    ''' </summary>
    ''' <param name="pobjDataTable">DataTable result.</param>
    ''' <returns>String List of UIDs.</returns>
    Private Function GetDataTableResult(ByVal pobjDataTable As DataTable) As List(Of String)
        ' Null values are skipped. Duplicates and the query's row order are kept.
        Dim lcolRequestedData As New List(Of String)
        If pobjDataTable IsNot Nothing And pobjDataTable.Rows.Count > 0 Then
            For Each drRow As DataRow In pobjDataTable.Rows
                If Not TypeOf (drRow.Item(0)) Is DBNull Then
                    lcolRequestedData.Add(drRow.Item(0).ToString)
                End If
            Next
        End If

        Return lcolRequestedData
    End Function

    ''' <summary>
    ''' Get ObjectDictionary of Objects from list of UIDs
    ''' </summary>
    ''' <param name="pcolObjectUID">String list of Object UIDs.</param>
    ''' <param name="pstrDomainUID">Object domain UID.</param>
    ''' <returns>ObjectDictionary containing Objects based on UIDs passed.</returns>
    Private Function GetObjectsByUIDsAndDomain(ByVal pcolObjectUID As List(Of String), ByVal pstrDomainUID As String) As IObjectDictionary
        Dim colObjs As IObjectDictionary = New ObjectDictionary

        ' An empty list skips the server call and returns an empty dictionary, so callers never
        ' get Nothing from here.
        If pcolObjectUID.Count > 0 Then
            colObjs = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.RunByUIDCollection(ArrayList.Adapter(pcolObjectUID), pstrDomainUID)
        End If
        Return colObjs
    End Function

    ''' <summary>
    ''' Search for objects (returns objects by partial keywords or all objects in class)
    ''' </summary>
    ''' <param name="pstrClassDefUID">Class Definition UID to search e.g "MMSArea"</param>
    ''' <param name="pobjKeywords">List of keywords, if set to nothing, when passed, it return all objects in class</param>
    ''' <returns>ObjectDictionary Containing Objects based on keywords provided.</returns>
    Public Function MMSGetObjectsByKeywords(ByVal pstrClassDefUID As String, ByVal pobjKeywords As List(Of String)) As IObjectDictionary
        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        strSqlCommand.Append("SELECT OBJUID FROM DATAOBJ WHERE OBJDEFUID = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "CLASSDEFUID", pstrClassDefUID)
        strSqlCommand.AppendLine(" AND TERMINATIONDATE = '" + TERMINATION_DATE + "'")

        ' Each keyword adds its own AND, so every keyword must occur in the name. Nothing or an
        ' empty list returns all live objects of the class.
        If pobjKeywords IsNot Nothing AndAlso pobjKeywords.Count > 0 Then
            Dim intKeyword As Integer = 0
            For Each strKeyWord As String In pobjKeywords
                strSqlCommand.Append(" AND OBJNAME LIKE ")
                ' The index keeps bind names unique (KEYWORD0, KEYWORD1 and so on). "%" or "_"
                ' inside a keyword act as LIKE wildcards.
                mobjDBProvider.AppendBindVariable(strSqlCommand, "KEYWORD" & intKeyword.ToString, "%" + strKeyWord + "%")
                intKeyword += 1
            Next
        End If
        Dim dbDataTable As DataTable = Me.ExecuteDataTable(strSqlCommand)

        Dim lcolRequestedUIDs As List(Of String) = GetDataTableResult(dbDataTable)
        Dim objObjects As IObjectDictionary = Nothing
        If (lcolRequestedUIDs IsNot Nothing) AndAlso (lcolRequestedUIDs.Count > 0) Then
            objObjects = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.RunByUIDCollection(ArrayList.Adapter(lcolRequestedUIDs), "MMSCore")
        End If
        ' Nothing, not an empty dictionary, when no object matches.
        Return objObjects
    End Function


    ''' <summary>
    ''' Returns the top level product for a given item.  For example, passing 
    ''' the uid of an output reission will return the top product (in the same
    ''' part family hierarchy) where the file was released.
    ''' </summary>
    ''' <param name="pstrItemUID">The uid of the file, qualification, output revision etc.</param>
    ''' <param name="pstrRelDefUID">The relationship between the item and its Product.</param>
    ''' <returns>The top level or root product where the item is used.</returns>
    Public Function GetToplineProductUIDForItem(ByVal pstrItemUID As String, ByVal pstrRelDefUID As String) As String
        ' An empty product UID from the inner lookup is still passed on to the parent walk.
        Return GetToplineProductUID(GetProductUIDForQualityItem(pstrItemUID, pstrRelDefUID))
    End Function

    ''' <summary>
    ''' Returns the Product UID for a given Qulaifaction UID
    ''' </summary>
    ''' <param name="pstrItemUID"></param>
    ''' <returns>UID of the Product</returns>
    Private Function GetProductUIDForQualityItem(ByVal pstrItemUID As String, ByVal pstrRelDefUID As String) As String
        'Query for the Product UID containing this item.
        Dim strProductUID As String = String.Empty
        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        strSqlCommand.AppendLine("SELECT UID1 FROM DATAREL WHERE DEFUID = 'SPFDocumentRevisions' AND UID2 = ")
        ' For SPFDocumentRevisions the item is the revision itself. For any other relationship,
        ' the item is first mapped to its UID1 end, and that end is looked up as the revision.
        If pstrRelDefUID = "SPFDocumentRevisions" Then
            mobjDBProvider.AppendBindVariable(strSqlCommand, "ITEMUID", pstrItemUID)
        Else
            ' The subquery is compared with "=", so it must yield at most one row. Several live
            ' relationships of pstrRelDefUID for the item make the database reject the statement.
            strSqlCommand.Append(" (SELECT UID1 FROM DATAREL WHERE DEFUID = ")
            mobjDBProvider.AppendBindVariable(strSqlCommand, "RELDEFUID", pstrRelDefUID)
            strSqlCommand.Append(" AND UID2 = ")
            mobjDBProvider.AppendBindVariable(strSqlCommand, "ITEMUID", pstrItemUID)
            strSqlCommand.AppendLine(" AND TERMINATIONDATE = '" + TERMINATION_DATE + "') ")
        End If
        strSqlCommand.AppendLine(" AND TERMINATIONDATE = '" + TERMINATION_DATE + "' ")

        Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
        ' The first non-null product UID is returned. An empty string comes back when none is
        ' found.
        If Not dt Is Nothing And dt.Rows.Count > 0 Then
            For Each rowThisRow As DataRow In dt.Rows
                If (Not TypeOf (rowThisRow.Item(0)) Is DBNull) Then
                    strProductUID = rowThisRow.Item(0).ToString
                    Exit For
                End If
            Next
        End If

        Return strProductUID
    End Function

    ''' <summary>
    ''' Gets the top level or root Assembly UID for a given product.  For example,
    ''' given the UID of a bolt, find the top level Assembly (drivetrain) which 
    ''' contains it.
    ''' </summary>
    ''' <param name="pstrProductUID">An assembly or its child (part, bolt etc.)</param>
    ''' <returns>The UID of the top level or root assembly.</returns>
    Public Function GetToplineProductUID(ByVal pstrProductUID As String) As String
        Dim strAssemblyUID As String = pstrProductUID
        Dim strParentFoundUID As String = ""

        ' The loop has no depth limit and relies on MMSAssemblyAssemblyChild forming no cycle. For
        ' example, bolt, then gearbox, then drivetrain takes three lookups and returns the
        ' drivetrain. An item with no parent is returned unchanged.
        While (True)
            strParentFoundUID = GetParentPartUID(strAssemblyUID)
            If (Not String.IsNullOrEmpty(strParentFoundUID)) Then
                strAssemblyUID = strParentFoundUID
            Else
                Exit While
            End If
        End While

        Return strAssemblyUID
    End Function

    ''' <summary>
    ''' Given the UID of a part, find the parent part (an Assembly GUID connected to this UID
    ''' through a TOP-LEVLE MMSAssemblyChild relationship.
    ''' </summary>                                                               
    ''' <param name="pstrChildUID">An existing UID, assumed to be in an MMSAseembly object</param>
    ''' <returns>Parent Assembly UID or empty string</returns>                                                                      
    Private Function GetParentPartUID(ByVal pstrChildUID As String) As String
        Dim strParentPartUID As String = String.Empty
        'Get the parent UID for the UID passed
        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL

        strSqlCommand.Append("SELECT UID1 FROM DATAREL WHERE UID2 = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "CHILDUID", pstrChildUID)
        strSqlCommand.AppendLine(" AND DEFUID = 'MMSAssemblyAssemblyChild' ")
        strSqlCommand.AppendLine(" AND TERMINATIONDATE = '" + TERMINATION_DATE + "'")
        
        Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
        ' With several live parents, the first non-null row wins. The query has no ORDER BY, so
        ' which one is taken is not fixed.
        If Not dt Is Nothing And dt.Rows.Count > 0 Then
            For Each rowThisRow As DataRow In dt.Rows
                If (Not TypeOf (rowThisRow.Item(0)) Is DBNull) Then
                    strParentPartUID = rowThisRow.Item(0).ToString
                    Exit For
                End If
            Next
        End If

        Return strParentPartUID
    End Function

    ''' <summary>
    ''' This checks to see if there are any Cad File Products in the list of Products 
    ''' (The Outputs Files)
    ''' </summary>
    ''' <param name="pobjProductsToCheck">The list of Products to see if they have Cad File</param>
    ''' <returns>True or False if it has Cad File Products</returns>
    Public Function HasCadFileProducts(ByVal pobjProductsToCheck As List(Of String)) As Boolean

        ' Empty or Nothing input returns False without querying.
        If Not pobjProductsToCheck Is Nothing AndAlso pobjProductsToCheck.Count > 0 Then
            ''' Get the Number of Cad Files Found in This list of Product
            Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
            ' COUNT always returns one row, so the loop below reads at most that one value.
            strSqlCommand.AppendLine("SELECT COUNT('x') FROM DATAREL WHERE DEFUID = 'SPFFileComposition'")
            strSqlCommand.Append(" AND TERMINATIONDATE = '" + TERMINATION_DATE + "'")
            strSqlCommand.AppendLine(" AND UID2 IN (")
            ' The revRel and maRel levels are not limited by DEFUID. Any live relationship links a
            ' product to the next level, and that level to the file composition end.
            strSqlCommand.AppendLine(" SELECT revRel.UID2 FROM DATAREL revRel WHERE revRel.TERMINATIONDATE = '" + TERMINATION_DATE + "'")
            strSqlCommand.Append(" AND revRel.UID1 IN (")
            strSqlCommand.AppendLine(" SELECT maRel.UID2 FROM DATAREL maRel WHERE maRel.TERMINATIONDATE = '" + TERMINATION_DATE + "'")
            strSqlCommand.Append(" AND maRel.UID1 IN (")
            mobjDBProvider.AppendInListBindValues(strSqlCommand, pobjProductsToCheck, "PRODUCTUID")
            strSqlCommand.Append(")))")

            Dim dtResult As DataTable = Me.ExecuteDataTable(strSqlCommand)
            If dtResult IsNot Nothing And dtResult.Rows.Count > 0 Then
                For Each drRow As DataRow In dtResult.Rows
                    If Not TypeOf (drRow.Item(0)) Is DBNull Then
                        Dim lintCount As Long = CLng(drRow.Item(0).ToString)
                        Return (lintCount > 0)
                    End If
                Next
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Given a UID for a user, find all the roles they can play.  Roles 
    ''' that are assigned in templates as well as roles that are directly 
    ''' assigned to the user will be returned.  This handles the situation  
    ''' where a template grants several roles but a person is directly granted 
    ''' one that's not listed in the template.  Passing a configuration UID 
    ''' will restrict the assignments to that configuration and those above it in the 
    ''' hierarchy.
    ''' </summary>
    ''' <param name="pstrUserUID">User UID to use in searching for Roles</param>
    ''' <param name="pstrConfigUID">Config UID to restrict the search for role assignments</param>
    ''' <returns>A list of role UIDs</returns>
    Private Function GetRolesAssignedForUserInConfiguration(ByVal pstrUserUID As String, ByVal pstrConfigUID As String) As System.Collections.Specialized.StringCollection
        Dim lcolRoles As System.Collections.Specialized.StringCollection = Nothing
        ''' lcolRoleUIDs is what get returned from the query from the Sql String             
        Dim lcolRoleUIDs As System.Collections.Specialized.StringCollection = Nothing
        Try
            ''' Query to get Role assignments for the login user
            lcolRoleUIDs = New System.Collections.Specialized.StringCollection
            Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
            ' A role counts only when a live role assignment links it, via SPFRoleAssignmentRole,
            ' SPFRoleAssignmentUser and SPFRoleAssignmentConfigItem, to both this user and exactly
            ' this configuration UID. The role object must also carry IMMSRole.
            strSqlCommand.AppendLine("SELECT DISTINCT OBJUID FROM SCHEMAOBJ WHERE TERMINATIONDATE = '9999/12/31-23:59:59:999' ")
            strSqlCommand.AppendLine("    AND OBID IN (SELECT OBJOBID FROM SCHEMAOBJIF WHERE INTERFACEDEFUID = 'IMMSRole' AND TERMINATIONDATE = '9999/12/31-23:59:59:999') ")
            strSqlCommand.AppendLine("    AND OBJUID IN (SELECT UID2 FROM SCHEMAREL WHERE DEFUID = 'SPFRoleAssignmentRole' AND TERMINATIONDATE = '9999/12/31-23:59:59:999' ")
            strSqlCommand.Append("       AND UID1 IN (SELECT UID1 FROM SCHEMAREL WHERE DEFUID = 'SPFRoleAssignmentUser' AND UID2 = ")
            mobjDBProvider.AppendBindVariable(strSqlCommand, "USERUID", pstrUserUID)
            strSqlCommand.AppendLine(" AND TERMINATIONDATE = '9999/12/31-23:59:59:999' ")
            strSqlCommand.Append("           AND UID1 IN (Select UID1 FROM SCHEMAREL WHERE DEFUID = 'SPFRoleAssignmentConfigItem' AND UID2 = ")
            mobjDBProvider.AppendBindVariable(strSqlCommand, "CONFIGUID", pstrConfigUID)
            strSqlCommand.AppendLine(" AND TERMINATIONDATE = '9999/12/31-23:59:59:999')))")


            ''' Invoke the Query through BaseQuery to obtain the Role UID assignments
            Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
            If Not dt Is Nothing And dt.Rows.Count > 0 Then
                For Each rowThisRow As DataRow In dt.Rows
                    If (Not TypeOf (rowThisRow.Item(0)) Is DBNull) Then
                        lcolRoleUIDs.Add(rowThisRow.Item(0).ToString)
                    End If
                Next
            End If

            ' lcolRoles is still Nothing at this point. ExpandMangesRoles creates it through ByRef
            ' and fills it with the assigned roles plus every role they manage.
            SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.DataAccess, "lcolRoleUIDs count: " & lcolRoleUIDs.Count)
            ''' Expand any managing roles
            ExpandMangesRoles(lcolRoles, lcolRoleUIDs)
        Catch ex As System.Exception
            SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.DataAccess, ex)
            ' The error is traced and passed on to the caller, so a failed query never returns a
            ' partial role list.
            Throw ex
        End Try

        If Not lcolRoles Is Nothing Then
            SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.DataAccess, "lcolRoles count: " & lcolRoles.Count)
        End If

        ' This is Nothing only if an exception was thrown before expansion. Otherwise it is a
        ' collection, possibly empty.
        Return lcolRoles
    End Function

    ''' <summary>
    ''' Searches for any managing roles and adds them to a collection (if not already 
    ''' present). 
    ''' </summary>
    ''' <param name="pcolResult">A string list of role UIDs to start with as 
    ''' well as the list of managing roles.</param>
    ''' <param name="pcolRolesToExpand">Starting list of roles to analyze</param>
    Private Sub ExpandMangesRoles(ByRef pcolResult As System.Collections.Specialized.StringCollection, ByVal pcolRolesToExpand As System.Collections.Specialized.StringCollection)
        ' ByRef lets the first call create the collection, so
        ' GetRolesAssignedForUserInConfiguration can start with Nothing.
        If pcolResult Is Nothing Then
            pcolResult = New System.Collections.Specialized.StringCollection
        End If
        ''' Query to get managing Role assignments for the Roles UIDs passed in
        If Not pcolRolesToExpand Is Nothing AndAlso pcolRolesToExpand.Count > 0 Then
            ''' Add all the current list of Roles to expand
            Dim strRoleUID As String
            For Each strRoleUID In pcolRolesToExpand
                ''' Only add if not already exist in the collection
                If Not pcolResult.Contains(strRoleUID) Then
                    pcolResult.Add(strRoleUID)
                End If
            Next

            ''' Now search for any new managing Roles 
            Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
            ' UID1 is the managing role and UID2 the managed role.
            strSqlCommand.AppendLine("SELECT UID2 FROM SCHEMAREL WHERE TERMINATIONDATE = '9999/12/31-23:59:59:999' ")
            strSqlCommand.AppendLine(" AND DEFUID = 'SPFManagesRoles' ")
            strSqlCommand.AppendLine(" AND UID1 IN (")
            mobjDBProvider.AppendInListBindValues(strSqlCommand, pcolRolesToExpand.Cast(Of String)(), "ROLESUID")
            strSqlCommand.Append(")")

            '' Collection of extra roles to expand
            Dim lcolNewRoleUIDs As New System.Collections.Specialized.StringCollection
            ''' Invoke the Query through BaseQuery to obtain the Role UID assignments
            Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
            If Not dt Is Nothing And dt.Rows.Count > 0 Then
                For Each rowThisRow As DataRow In dt.Rows
                    If (Not TypeOf (rowThisRow.Item(0)) Is DBNull) Then
                        ''' If not already exist, then add to the collection of new roles
                        If Not pcolResult.Contains(rowThisRow.Item(0).ToString) Then
                            ' Duplicates within one result set are not removed here. The next call
                            ' checks Contains before adding, so pcolResult still holds each role
                            ' once.
                            Dim strNewRoleUID As String = rowThisRow.Item(0).ToString
                            lcolNewRoleUIDs.Add(strNewRoleUID)
                        End If
                    End If
                Next
            End If
            ' Only roles not yet in pcolResult are expanded on the next call, so a cycle such as A
            ' manages B manages A stops. For example, A manages B and B manages C: the calls add
            ' A, then B, then C, and the fourth call receives an empty list and stops.
            SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.DataAccess, "lcolNewRoleUIDs count: " & lcolNewRoleUIDs.Count)

            ''' Try to find more roles to manage in a recursive way
            ExpandMangesRoles(pcolResult, lcolNewRoleUIDs)
        End If
    End Sub

    ''' <summary>
    ''' Get all the MMSClientMethodsAPI Method Object(IObject) given the list of Roles.
    ''' </summary>
    ''' <param name="pcolRoles">Roles to query for their MMSClientMethodsAPI Mehtod Object UIDs</param>
    ''' <returns>IObjectDictionary of MMSClientMethodsAPI Method Object</returns>
    Private Function GetMMSClientMethodForRoles(ByVal pcolRoles As System.Collections.Specialized.StringCollection) As IObjectDictionary
        Dim loclObjectUIDs As New List(Of String)
        If Not pcolRoles Is Nothing AndAlso pcolRoles.Count > 0 Then
            Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
            ' Methods must be reachable through role, then access group, then method, and must
            ' also be listed under C_MMSClientAPI. Methods granted to a role but not part of that
            ' API are left out.
            strSqlCommand.AppendLine("SELECT DISTINCT rel1.UID2 FROM SCHEMAREL rel1 WHERE rel1.UID1 = 'C_MMSClientAPI' AND rel1.DEFUID = 'SPFClientAPIMethods' AND rel1.TERMINATIONDATE = '9999/12/31-23:59:59:999' ")
            strSqlCommand.AppendLine("    AND UID2 IN (")
            strSqlCommand.Append("SELECT rel2.UID2 FROM SCHEMAREL rel2 WHERE rel2.DEFUID = 'SPFAccessGroupMethod' AND rel2.TERMINATIONDATE = '9999/12/31-23:59:59:999' ")
            strSqlCommand.AppendLine("    AND rel2.UID1 IN (")
            strSqlCommand.Append("SELECT rel3.UID2 FROM SCHEMAREL rel3 WHERE rel3.DEFUID = 'SPFRoleAccessGroup' AND rel3.TERMINATIONDATE = '9999/12/31-23:59:59:999' ")
            strSqlCommand.AppendLine("    AND rel3.UID1 IN (")
            mobjDBProvider.AppendInListBindValues(strSqlCommand, pcolRoles.Cast(Of String)(), "ROLESUID")
            strSqlCommand.Append(")))")

            Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
            loclObjectUIDs = GetDataTableResult(dt)
        End If

        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.DataAccess, "lstrObjectUIDs count: " & loclObjectUIDs.Count)
        Dim lobjObjects As IObjectDictionary = New ObjectDictionary
        If Not loclObjectUIDs Is Nothing AndAlso loclObjectUIDs.Count > 0 Then
            ' The client method objects are loaded from the ADMIN domain. With no roles or no
            ' methods, the caller gets an empty dictionary, never Nothing.
            lobjObjects = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.RunByUIDCollection(ArrayList.Adapter(loclObjectUIDs), "ADMIN")
        End If
        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.DataAccess, "lobjObjects count: " & lobjObjects.Count)

        Return lobjObjects
    End Function

    ''' <summary>
    ''' Get the User's allowed MMSClientMethodsAPI Methods Objects given the User UID and the Config UID.
    ''' </summary>
    ''' <param name="pstrUserUID">User Object UID</param>
    ''' <param name="pstrConfigUID">Configuration Item UID</param>
    ''' <returns>ObjectDictionary of MMSClientMethodsAPI Method Objects given only the User UID and ConfigUID as input parameters.</returns>
    Public Function GetMMSClientMethodsForUserInConfig(ByVal pstrUserUID As String, ByVal pstrConfigUID As String) As IObjectDictionary
        Return GetMMSClientMethodForRoles(GetRolesAssignedForUserInConfiguration(pstrUserUID, pstrConfigUID))
    End Function

    ''' <summary>
    ''' Expand into all the managing Roles given the Role UID.
    ''' If the Role A manages Role B and there were 1000 role assignments for Role A, then 1000 new role assignment records with all
    ''' the same Users would be created for Role B by the SPF Core automatically
    ''' </summary> 
    ''' <param name="pstrRoleUID">The Role UID.</param>
    ''' <returns>String List of Role UIDs.</returns>
    Public Function ExpandRoleForManagedRoles(ByVal pstrRoleUID As String) As System.Collections.Specialized.StringCollection
        ' The result holds pstrRoleUID itself plus every role it manages, directly or indirectly.
        Dim lcolRoles As New System.Collections.Specialized.StringCollection
        Dim lcolRoleUIDs As New System.Collections.Specialized.StringCollection
        lcolRoleUIDs.Add(pstrRoleUID)
        ExpandMangesRoles(lcolRoles, lcolRoleUIDs)

        Return lcolRoles
    End Function

    ''' <summary>
    ''' Return the correct UIDs from the check of DB
    ''' </summary>
    ''' <param name="pcolUIDs">Candidate UIDs to verify with SPF Database</param>
    ''' <param name="pstrDefUID">Class Definition UID</param>
    ''' <returns>String List of verified UIDs</returns>
    Public Function MMSValidateUIDs(ByVal pcolUIDs As List(Of String), ByVal pstrDefUID As String) As List(Of String)
        Dim loclObjectUIDs As New List(Of String)
        ' Empty or Nothing input returns an empty list without querying. The result follows
        ' database order, not input order, and holds only UIDs of live objects of the class when
        ' one is given.
        If (Not pcolUIDs Is Nothing) AndAlso (pcolUIDs.Count > 0) Then
            Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
            strSqlCommand.Append("SELECT OBJUID FROM DATAOBJ WHERE OBJUID IN (")
            mobjDBProvider.AppendInListBindValues(strSqlCommand, pcolUIDs, "OBJUID")
            strSqlCommand.AppendLine(")")
            If (Not String.IsNullOrEmpty(pstrDefUID)) Then
                strSqlCommand.Append(" AND OBJDEFUID = ")
                mobjDBProvider.AppendBindVariable(strSqlCommand, "DEFUID", pstrDefUID)
            End If
            strSqlCommand.AppendLine(" AND TERMINATIONDATE = '" + TERMINATION_DATE + "'")

            Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
            loclObjectUIDs = GetDataTableResult(dt)
        End If

        Return loclObjectUIDs
    End Function

    ''' <summary>
    ''' All referenced DataObject UID get updated to the new UID
    ''' For Example:
    ''' DataObject UID will get updated to new UID
    ''' Relationship UID1/UID2 of this pobjDataObj.UID will need to get updated to the new pobjDataObj.UID
    ''' </summary>
    ''' <param name="pobjDataObj">DataObject to modifyUID.</param>    
    Public Sub UpdateDataObjectUID(ByVal pobjDataObj As IObject)
        ' The five statements run one after another and must all succeed. A failure part way
        ' leaves the object and some relationship ends on different UIDs.
        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL

        'Generate the new UID for this Data Object
        Dim strNewUID As String = Guid.NewGuid.ToString
        ' Every DATAOBJ row of the object is renamed, terminated history rows included, because no
        ' TERMINATIONDATE filter is applied.
        strSqlCommand.Append("UPDATE DATAOBJ SET OBJUID = ")
        ' Guid.ToString gives the 36-character hyphenated form. The value is not returned and not
        ' written back to pobjDataObj, whose UID still holds the old value used as OLDUID in every
        ' statement.
        mobjDBProvider.AppendBindVariable(strSqlCommand, "NEWUID", strNewUID)
        strSqlCommand.Append(" WHERE OBJDEFUID = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "DEFUID", pobjDataObj.ClassDefinitionUID)
        strSqlCommand.Append(" AND OBJUID = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "OLDUID", pobjDataObj.UID)
        Me.ExecuteDataTable(strSqlCommand)

        ' Relationship ends are renamed in any relationship definition, domain or history row, on
        ' both the UID1 and UID2 sides.
        strSqlCommand = New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        strSqlCommand.Append("UPDATE DATAREL SET UID1 = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "NEWUID", strNewUID)
        strSqlCommand.Append(" WHERE UID1 = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "OLDUID", pobjDataObj.UID)
        Me.ExecuteDataTable(strSqlCommand)

        strSqlCommand = New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        strSqlCommand.Append("UPDATE DATAREL SET UID2 = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "NEWUID", strNewUID)
        strSqlCommand.Append(" WHERE UID2 = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "OLDUID", pobjDataObj.UID)
        Me.ExecuteDataTable(strSqlCommand)

        strSqlCommand = New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        strSqlCommand.Append("UPDATE SCHEMAREL SET UID1 = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "NEWUID", strNewUID)
        strSqlCommand.Append(" WHERE UID1 = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "OLDUID", pobjDataObj.UID)
        Me.ExecuteDataTable(strSqlCommand)

        strSqlCommand = New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        strSqlCommand.Append("UPDATE SCHEMAREL SET UID2 = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "NEWUID", strNewUID)
        strSqlCommand.Append(" WHERE UID2 = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "OLDUID", pobjDataObj.UID)
        Me.ExecuteDataTable(strSqlCommand)
    End Sub

    ''' <summary>
    ''' Expand into all the sub-factory and sub-factories given a list of factory to the new list.
    ''' </summary>
    ''' <param name="pcolFactoryToExpand">Factory to search to expand.</param>
    ''' <param name="pstrFactoriesExpanded">List of New Factories Found in the Tree</param>
    Public Sub ExpandFactoryTree(ByVal pcolFactoryToExpand As System.Collections.Specialized.StringCollection, ByRef pstrFactoriesExpanded As System.Collections.Specialized.StringCollection)
        ' ByRef lets the first call create the result collection, so callers may pass Nothing.
        If pstrFactoriesExpanded Is Nothing Then
            pstrFactoriesExpanded = New System.Collections.Specialized.StringCollection
        End If
        ''' Query to get sub-factories assignments for the factory UIDs passed in
        If Not pcolFactoryToExpand Is Nothing AndAlso pcolFactoryToExpand.Count > 0 Then
            ''' Add all the current list of new factories
            Dim strNewFactoryUID As String
            ' The first call adds the starting factories themselves, so the result also contains
            ' the roots. For example, expanding F gives F plus all of its sub-factories.
            For Each strNewFactoryUID In pcolFactoryToExpand
                ''' Only add if not already exist in the collection
                If Not pstrFactoriesExpanded.Contains(strNewFactoryUID) Then
                    pstrFactoriesExpanded.Add(strNewFactoryUID)
                End If
            Next

            ''' Now search for sub-factories
            Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
            strSqlCommand.AppendLine("SELECT UID2 FROM DATAREL WHERE TERMINATIONDATE = '9999/12/31-23:59:59:999' ")
            strSqlCommand.AppendLine(" AND DEFUID IN ('MMSSubFactorySubFactories','MMSFactorySubFactories') ")
            strSqlCommand.AppendLine(" AND UID1 IN (")
            mobjDBProvider.AppendInListBindValues(strSqlCommand, pcolFactoryToExpand.Cast(Of String)(), "FACTORIESUID")
            strSqlCommand.Append(")")

            '' Collection of extra factories to expand
            Dim lcolNewFactoryUIDs As New System.Collections.Specialized.StringCollection
            ''' Invoke the Query through BaseQuery to obtain the new list of factories UID
            Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
            If Not dt Is Nothing And dt.Rows.Count > 0 Then
                For Each rowThisRow As DataRow In dt.Rows
                    If (Not TypeOf (rowThisRow.Item(0)) Is DBNull) Then
                        ''' If not already exist, then add to the collection of new factories
                        If Not lcolNewFactoryUIDs.Contains(rowThisRow.Item(0).ToString) Then
                            Dim strSubFactoryUID As String = rowThisRow.Item(0).ToString
                            lcolNewFactoryUIDs.Add(strSubFactoryUID)
                        End If
                    End If
                Next
            End If
            ' Unlike ExpandMangesRoles, new UIDs are checked only against this level, not against
            ' the factories already expanded. Recursion therefore ends only at a level with no
            ' sub-factories, and the factory relationships must not form a cycle.
            SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.DataAccess, "lcolNewFactoryUIDs count: " & lcolNewFactoryUIDs.Count)

            ''' Try to find more sub factories in a recursive way
            ExpandFactoryTree(lcolNewFactoryUIDs, pstrFactoriesExpanded)
        End If
    End Sub

    ''' <summary>
    ''' Get all the Machine Objects given the list of Factory.
    ''' </summary>
    ''' <param name="pcolFactoryUIDs">Factory UIDs to query for their Machine Object UIDs</param>
    ''' <returns>IObjectDictionary of Machine Object</returns>
    Public Function GetAllMachinesInFactories(ByVal pcolFactoryUIDs As System.Collections.Specialized.StringCollection) As IObjectDictionary
        Dim lobjObjects As IObjectDictionary = Nothing

        ' Needs to expand the Factories all the way down by sub-factories
        Dim lcolFactoriesExpanded As System.Collections.Specialized.StringCollection = Nothing
        Call ExpandFactoryTree(pcolFactoryUIDs, lcolFactoriesExpanded)

        ' Nothing is returned when no factories were given. Factories with no machines give an
        ' empty dictionary instead.
        If Not lcolFactoriesExpanded Is Nothing AndAlso lcolFactoriesExpanded.Count > 0 Then
            Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
            ' Only machine ends in the MMSCore domain are taken, from both factory and sub-factory
            ' relationships.
            strSqlCommand.AppendLine("SELECT UID2 FROM DATAREL WHERE TERMINATIONDATE = '9999/12/31-23:59:59:999' AND DOMAINUID2 = 'MMSCore' ")
            strSqlCommand.AppendLine(" AND DEFUID IN ('MMSSubFactoryMachines','MMSFactoryMachines') ")
            strSqlCommand.AppendLine(" AND UID1 IN (")
            mobjDBProvider.AppendInListBindValues(strSqlCommand, lcolFactoriesExpanded.Cast(Of String)(), "FACTORIESUID")
            strSqlCommand.Append(")")

            '' Collection of machines in these factories
            Dim lcolMachineUIDs As New System.Collections.Specialized.StringCollection
            ''' Invoke the Query through BaseQuery to obtain the list of Machine UIDs
            Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
            If Not dt Is Nothing And dt.Rows.Count > 0 Then
                For Each rowThisRow As DataRow In dt.Rows
                    If (Not TypeOf (rowThisRow.Item(0)) Is DBNull) Then
                        ''' If not already exist, then add to the collection of machines
                        If Not lcolMachineUIDs.Contains(rowThisRow.Item(0).ToString) Then
                            Dim strMachineUID As String = rowThisRow.Item(0).ToString
                            lcolMachineUIDs.Add(strMachineUID)
                        End If
                    End If
                Next
            End If
            SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.DataAccess, "lcolMachines count: " & lcolMachineUIDs.Count)

            lobjObjects = New ObjectDictionary
            If Not lcolMachineUIDs Is Nothing AndAlso lcolMachineUIDs.Count > 0 Then
                lobjObjects = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.RunByUIDCollection(ArrayList.Adapter(lcolMachineUIDs), "MMSCore")
            End If
        End If

        Return lobjObjects
    End Function

    ''' <summary>
    ''' Get all the Machine Objects for a Factory given a Factory UID.
    ''' </summary>
    ''' <param name="pstrFactoryUID">Factory UID</param>
    ''' <returns>IObjectDictionary of Machine Object</returns>
    Public Function GetAllMachinesInFactory(ByVal pstrFactoryUID As String) As IObjectDictionary
        Dim lcolFactories As New System.Collections.Specialized.StringCollection
        lcolFactories.Add(pstrFactoryUID)
        Return GetAllMachinesInFactories(lcolFactories)
    End Function

    ''' <summary>
    ''' Get Factory UID given a Sub Factory UID or Factory UID
    ''' </summary>
    ''' <param name="pstrSubFactoryUID">Sub Factory UID</param>
    ''' <returns>String - Factory UID</returns>
    Public Function GetFactoryUIDForSubFactory(ByVal pstrSubFactoryUID As String) As String
        Dim strFactoryUID As String = pstrSubFactoryUID

        ' The walk starts from the input, so a UID with no parent returns itself. For example, S2
        ' under S1 under F takes two lookups and returns F.
        Dim strParentFactoryUID As String = pstrSubFactoryUID 'Intentionally put this in to start the loop
        Dim bIsFactory As Boolean = False

        ' A chain of sub-factories that loops without reaching a factory never ends.
        While (True)
            ' The flag is passed ByRef and keeps its last value. The walk stops after the first
            ' parent reached through MMSFactorySubFactories, or when no parent is found.
            strParentFactoryUID = OnGetParentFactoryUID(strParentFactoryUID, bIsFactory)
            If (Not String.IsNullOrEmpty(strParentFactoryUID)) Then
                strFactoryUID = strParentFactoryUID
            Else
                Exit While
            End If
            If (bIsFactory) Then
                Exit While
            End If
        End While

        Return strFactoryUID
    End Function

    ''' <summary>
    ''' Given the UID of a sub factory, find the parent sub factory or the factory to which this sub factory was added.   
    ''' </summary>                                                               
    ''' <param name="pstrSubFactoryUID">Factory UID</param>
    ''' <returns>String - Parent Factory UID or empty string</returns>                                                                      
    Private Function OnGetParentFactoryUID(ByVal pstrSubFactoryUID As String, ByRef pbIsFactory As Boolean) As String
        Dim strParentFactoryUID As String = String.Empty
        'Get the parent UID for the UID passed
        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL

        strSqlCommand.AppendLine("SELECT UID1, DEFUID FROM DATAREL WHERE TERMINATIONDATE = '9999/12/31-23:59:59:999' ")
        strSqlCommand.AppendLine(" AND DEFUID IN ('MMSSubFactorySubFactories','MMSFactorySubFactories') ")
        strSqlCommand.Append(" AND UID2 = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "SUBFACTORYUID", pstrSubFactoryUID)

        Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
        If Not dt Is Nothing And dt.Rows.Count > 0 Then
            For Each rowThisRow As DataRow In dt.Rows
                ' The relationship type of the same row tells whether the parent is a factory or
                ' another sub-factory. When no row exists, the flag keeps the caller's value.
                If (Not TypeOf (rowThisRow.Item(1)) Is DBNull) Then
                    'Just to keep track whether the parent is a factory
                    pbIsFactory = (rowThisRow.Item(1).ToString = "MMSFactorySubFactories")
                End If

                If (Not TypeOf (rowThisRow.Item(0)) Is DBNull) Then
                    strParentFactoryUID = rowThisRow.Item(0).ToString
                    Exit For
                End If
            Next
        End If

        Return strParentFactoryUID
    End Function

#End Region

#Region "Get Object & Relationship Existence"
    ''' <summary>
    ''' Check to see if the end2 object exists in the system
    ''' </summary>
    ''' <param name="pstrRelDefs">The relationships the end2 type could be connected to end1 with</param>
    ''' <param name="pstrUID1">UID of the end1 object</param>
    ''' <param name="pstrEnd2DefUIDs">The object definition UIDs to look for end2 within</param>
    ''' <param name="pstrEnd2Name">The end2 name to look for</param>
    ''' <returns>True/False</returns>
    Public Function CheckEnd2ObjectExists(ByVal pstrRelDefs As List(Of String), _
                                          ByVal pstrUID1 As String, _
                                          ByVal pstrEnd2DefUIDs As List(Of String), _
                                          ByVal pstrEnd2Name As String) As Boolean
        Dim strRelationTable As String = "DATAREL r"
        Dim strObjectTableAlias As String = "DATAOBJ o"

        ' Both definition lists must be non-empty. Otherwise the method returns False without
        ' querying.
        If Not pstrRelDefs Is Nothing AndAlso _
           pstrRelDefs.Count > 0 AndAlso _
           Not pstrEnd2DefUIDs Is Nothing AndAlso _
           pstrEnd2DefUIDs.Count > 0 Then
            Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
            ' The table strings carry the aliases "o" and "r" that the fixed predicates use, so
            ' both must be kept if the strings change.
            strSqlCommand.AppendLine("SELECT OBJNAME FROM " + strObjectTableAlias)
            strSqlCommand.Append(" WHERE o.OBJNAME = ")
            ' A Nothing name is bound as an empty string, and the name must match exactly.
            mobjDBProvider.AppendBindVariable(strSqlCommand, "ENDNAME", If(pstrEnd2Name, String.Empty))
            strSqlCommand.Append(" AND o.OBJDEFUID IN (")
            mobjDBProvider.AppendInListBindValues(strSqlCommand, pstrEnd2DefUIDs, "ENDDEFUID")
            strSqlCommand.Append(")")
            strSqlCommand.Append(" AND o.TERMINATIONDATE = '9999/12/31-23:59:59:999' ")

            strSqlCommand.AppendLine(" AND o.OBJUID IN ")
            strSqlCommand.AppendLine(" (SELECT r.UID2 FROM " + strRelationTable + " WHERE r.TERMINATIONDATE = '9999/12/31-23:59:59:999' ")
            strSqlCommand.Append(" AND r.DEFUID IN (")
            mobjDBProvider.AppendInListBindValues(strSqlCommand, pstrRelDefs, "RELDEFUID")
            strSqlCommand.Append(")")
            strSqlCommand.Append(" AND r.UID1 = ")
            mobjDBProvider.AppendBindVariable(strSqlCommand, "ENDUID", pstrUID1)
            strSqlCommand.Append(" ")
            strSqlCommand.Append(")")

            Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
            If Not dt Is Nothing And dt.Rows.Count > 0 Then
                For Each rowThisRow As DataRow In dt.Rows
                    If (Not TypeOf (rowThisRow.Item(0)) Is DBNull) Then
                        Return True
                    End If
                Next
            End If

        End If

        Return False
    End Function

    ''' <summary>
    ''' Check to see if the end1 object exists in the system
    ''' </summary>
    ''' <param name="pstrRelDefs">The relationships the end2 type could be connected to end1 with</param>
    ''' <param name="pstrUID2">UID of the end2 object</param>
    ''' <param name="pstrEnd1DefUIDs">The object definition UIDs to look for end1 within</param>
    ''' <param name="pstrEnd1Name">The end1 name to look for</param>
    ''' <returns>True/False</returns>
    Public Function CheckEnd1ObjectExists(ByVal pstrRelDefs As List(Of String), _
                                          ByVal pstrUID2 As String, _
                                          ByVal pstrEnd1DefUIDs As List(Of String), _
                                          ByVal pstrEnd1Name As String) As Boolean
        Dim strRelationTable As String = "DATAREL r"
        Dim strObjectTableAlias As String = "DATAOBJ o"

        If Not pstrRelDefs Is Nothing AndAlso _
           pstrRelDefs.Count > 0 AndAlso _
           Not pstrEnd1DefUIDs Is Nothing AndAlso _
           pstrEnd1DefUIDs.Count > 0 Then
            Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
            strSqlCommand.AppendLine("SELECT OBJNAME FROM " + strObjectTableAlias)
            strSqlCommand.Append(" WHERE o.OBJNAME = ")
            mobjDBProvider.AppendBindVariable(strSqlCommand, "ENDNAME", If(pstrEnd1Name, String.Empty))
            strSqlCommand.Append(" AND o.OBJDEFUID IN (")
            mobjDBProvider.AppendInListBindValues(strSqlCommand, pstrEnd1DefUIDs, "ENDDEFUID")
            strSqlCommand.Append(")")
            strSqlCommand.Append(" AND o.TERMINATIONDATE = '9999/12/31-23:59:59:999' ")

            strSqlCommand.AppendLine(" AND o.OBJUID IN ")
            ' Mirror of CheckEnd2ObjectExists: the candidate must be the UID1 end of a live
            ' relationship whose UID2 is pstrUID2.
            strSqlCommand.AppendLine(" (SELECT r.UID1 FROM " + strRelationTable + " WHERE r.TERMINATIONDATE = '9999/12/31-23:59:59:999' ")
            strSqlCommand.Append(" AND r.DEFUID IN (")
            mobjDBProvider.AppendInListBindValues(strSqlCommand, pstrRelDefs, "RELDEFUID")
            strSqlCommand.Append(")")
            strSqlCommand.Append(" AND r.UID2 = ")
            mobjDBProvider.AppendBindVariable(strSqlCommand, "ENDUID", pstrUID2)
            strSqlCommand.Append(" ")
            strSqlCommand.Append(")")

            Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
            If Not dt Is Nothing And dt.Rows.Count > 0 Then
                For Each rowThisRow As DataRow In dt.Rows
                    If (Not TypeOf (rowThisRow.Item(0)) Is DBNull) Then
                        Return True
                    End If
                Next
            End If

        End If

        Return False
    End Function
#End Region

    ''' <summary>
    ''' Given a folder UID, is this folder or any of its sub-folder a Product Revision Folder
    ''' </summary>
    ''' <param name="pstrFolderUID"></param>
    ''' <returns>Returns True/False</returns>
    ''' <remarks>
    ''' Part A
    ''' </remarks>
    Public Function IsAProductRevisionFolder(ByVal pstrFolderUID As String) As Boolean
        Dim lcolFolderUIDS As New List(Of String)

        'Collect all decendents of this folder, including itself.
        lcolFolderUIDS.Add(pstrFolderUID)
        ' lcolWorkingUIDs starts as the same list instance as lcolFolderUIDS, not a copy. This is
        ' harmless because the first query reads it before AddRange grows the shared list, and the
        ' reference is replaced straight after.
        Dim lcolWorkingUIDs As List(Of String) = lcolFolderUIDS
        Dim lcolNewUIDs As List(Of String)

        ' The loop ends only when a round finds no further MMSFolderSubFolder end1s. There is no
        ' depth limit, so the folder relationships must not form a cycle. A UID reached by two
        ' paths is added twice.
        Do While Not lcolWorkingUIDs Is Nothing AndAlso lcolWorkingUIDs.Count > 0
            ' This follows MMSFolderSubFolder from the end2 side to the end1 side, one level per
            ' round. OnGetEnd1sForEnd2s returns Nothing for an empty list, and the loop condition
            ' accepts that.
            lcolNewUIDs = OnGetEnd1sForEnd2s(lcolWorkingUIDs, "MMSFolderSubFolder")
            If Not lcolNewUIDs Is Nothing AndAlso lcolNewUIDs.Count > 0 Then
                lcolFolderUIDS.AddRange(lcolNewUIDs)
            End If
            lcolWorkingUIDs = lcolNewUIDs
        Loop

        'See if any of them are Product Revision Folders
        Dim lcolProductRevisionFolders As List(Of String) = OnGetEnd1sForEnd2s(lcolFolderUIDS, "MMSProductRevisionFolder")
        ' True as soon as any collected folder is the end2 of a current MMSProductRevisionFolder
        ' relationship.
        Return (Not lcolProductRevisionFolders Is Nothing AndAlso lcolProductRevisionFolders.Count > 0)
    End Function

    ''' <summary>
    ''' Query the SPF Core DB to find the FileVault Path
    ''' </summary>
    ''' <param name="pstrFileUID">File UID</param>
    ''' <returns>FileVault Path</returns>
    Public Function GetFileVaultPath(ByVal pstrFileUID As String) As String
        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        ' The vault's live SPFLocalPath value is returned.
        strSqlCommand.AppendLine("SELECT p.STRVALUE FROM DATAOBJPR p WHERE p.TERMINATIONDATE='9999/12/31-23:59:59:999' AND p.PROPERTYDEFUID = 'SPFLocalPath'")
        ' Each nested subquery is compared with "=", so each level must produce at most one row.
        strSqlCommand.AppendLine(" AND p.OBJOBID = (")
        strSqlCommand.Append(" SELECT o.OBID FROM DATAOBJ o WHERE o.TERMINATIONDATE='9999/12/31-23:59:59:999'")
        strSqlCommand.AppendLine(" AND o.OBJUID = (")


        strSqlCommand.AppendLine(" SELECT r.UID2 FROM DATAREL r WHERE r.DEFUID = 'SPFFileVault'")
        strSqlCommand.Append(" AND r.UID1 = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "FILEUID", pstrFileUID)
        strSqlCommand.Append(" AND r.TERMINATIONDATE='9999/12/31-23:59:59:999') ")

        strSqlCommand.AppendLine(")")

        Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)

        If Not dt Is Nothing And dt.Rows.Count > 0 Then
            For Each drRow As DataRow In dt.Rows
                If Not TypeOf (drRow.Item(0)) Is DBNull Then
                    Return drRow.Item(0).ToString
                End If
            Next
        End If

        Return String.Empty

    End Function

    ''' <summary>
    ''' Returns a list of Objects IDs (SortedList) for an End2 relation, based on the relation 
    ''' definition and the end1 UID.
    ''' This is not intended to be replaced, but you can replace with some fancy caching if desired.
    ''' </summary>
    ''' <param name="pstrEnd1UID">End1 UID, must be a valid UID even though not checked. Empty string returns no matches.</param>
    ''' <param name="pstrRelDef">The relationship definiiton of interest.</param>
    ''' <param name="pstrEnd2DomainUID">The domain that the contains needs to return objects.</param>
    ''' <returns>A SortedList(of string,string) that contains the UID for arguments to IQueryRequest.GetObjectsByUIDsAndDomain</returns>
    Public Function MMSGetEnd2UIDs(ByVal pstrEnd1UID As String, ByVal pstrRelDef As String, ByVal pstrEnd2DomainUID As String) As SortedList
        Dim lcolUIDs As New SortedList

        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        strSqlCommand.Append("SELECT UID2 FROM DATAREL WHERE DEFUID = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "RELDEFUID", pstrRelDef)
        strSqlCommand.Append(" AND UID1 = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "END1UID", pstrEnd1UID)
        strSqlCommand.AppendLine(" AND TERMINATIONDATE = '" + TERMINATION_DATE + "'")

        Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
        If Not dt Is Nothing And dt.Rows.Count > 0 Then
            For Each rowThisRow As DataRow In dt.Rows
                If (Not TypeOf (rowThisRow.Item(0)) Is DBNull) Then
                    ' The key is the UID and the value is the domain, which is the form
                    ' GetObjectsByUIDsAndDomain expects. Two live relationships to the same end2
                    ' make Add throw.
                    lcolUIDs.Add(rowThisRow.Item(0).ToString, pstrEnd2DomainUID)
                End If
            Next
        End If

        Return lcolUIDs
    End Function

    ''' <summary>
    ''' Returns a SortedList of end1 UIDs for a given end2 UID.
    ''' This is not intended to be replaced, but you can replace with some fancy caching if desired.
    ''' </summary>
    ''' <param name="pstrEnd2UID">End2 UID, must be a valid UID even though not checked. Empty string returns no matches.</param>
    ''' <param name="pstrRelDef">The relationship definiiton of interest.</param>
    ''' <param name="pstrEnd1DomainUID">The domain that the contains needs to return objects.</param>
    ''' <returns>A SortedList(of string,string) that contains the UID for arguments to IQueryRequest.GetObjectsByUIDsAndDomain</returns>
    Public Function MMSGetEnd1UIDs(ByVal pstrEnd2UID As String, ByVal pstrRelDef As String, ByVal pstrEnd1DomainUID As String) As SortedList
        Dim lcolUIDs As New SortedList

        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        strSqlCommand.Append("SELECT UID1 FROM DATAREL WHERE DEFUID = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "RELDEFUID", pstrRelDef)
        strSqlCommand.Append(" AND UID2 = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "END2UID", pstrEnd2UID)
        strSqlCommand.AppendLine(" AND TERMINATIONDATE = '" + TERMINATION_DATE + "'")

        Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
        If Not dt Is Nothing And dt.Rows.Count > 0 Then
            For Each rowThisRow As DataRow In dt.Rows
                If (Not TypeOf (rowThisRow.Item(0)) Is DBNull) Then
                    ' Same key/value form as MMSGetEnd2UIDs. A duplicate end1 UID makes Add throw.
                    lcolUIDs.Add(rowThisRow.Item(0).ToString, pstrEnd1DomainUID)
                End If
            Next
        End If

        Return lcolUIDs
    End Function

    ''' <summary>
    ''' Gets a single relationship's end1s in ObjectDictionary format
    ''' </summary>
    ''' <param name="pstrEnd2UID">End2 UID, must be a valid UID even though not checked. Empty string returns no matches.</param>
    ''' <param name="pstrRelDef">The relationship definiiton of interest.</param>
    ''' <param name="pstrEnd1DomainUID">The domain that the contains needs to return objects.</param>
    ''' <returns>The End1s in an ObjectDictionary.</returns>
    Public Function MMSGetEnd1s(ByVal pstrEnd2UID As String, _
                                ByVal pstrRelDef As String, _
                                ByVal pstrEnd1DomainUID As String) As IObjectDictionary
        ' Only the one given domain is searched for the end1 objects.
        Dim lcolObjectIDs As SortedList = MMSGetEnd1UIDs(pstrEnd2UID, pstrRelDef, pstrEnd1DomainUID)
        Dim lcolClassDomains As New SortedList
        lcolClassDomains.Add(pstrEnd1DomainUID, pstrEnd1DomainUID)

        Return SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.GetObjectsByUIDsAndDomain(lcolObjectIDs, lcolClassDomains)
    End Function

    ''' <summary>
    ''' Gets a single relationship's end2s in ObjectDictionary format
    ''' </summary>
    ''' <param name="pstrEnd1UID">UID for which Gets a single relationship's end2s in ObjectDictionary format.</param>
    ''' <param name="pstrRelDef">The relationship definiiton of interest.</param>
    ''' <param name="pstrEnd2DomainUID">The domain that the contains needs to return objects.</param>
    ''' <returns>The End2s in an ObjectDictionary.</returns>
    Public Function MMSGetEnd2s(ByVal pstrEnd1UID As String, _
                                ByVal pstrRelDef As String, _
                                ByVal pstrEnd2DomainUID As String) As IObjectDictionary
        ' Only the one given domain is searched for the end2 objects.
        Dim lcolObjectIDs As SortedList = MMSGetEnd2UIDs(pstrEnd1UID, pstrRelDef, pstrEnd2DomainUID)
        Dim lcolClassDomains As New SortedList
        lcolClassDomains.Add(pstrEnd2DomainUID, pstrEnd2DomainUID)

        Return SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.GetObjectsByUIDsAndDomain(lcolObjectIDs, lcolClassDomains)
    End Function

    ''' <summary>
    ''' Finds if end2 objects exist on the passed end1s of a specific def.
    ''' </summary>
    ''' <param name="pobjEnd1s">The Objects of end1 type.</param>
    ''' <param name="pstrRelDef">The relationship definiiton of interest.</param>
    ''' <param name="pstrEnd2DomainUID">The domain that the end2 object needs to exist in.</param>
    ''' <returns>IObjectDictionary containing zero or more objects.</returns>
    Public Function MMSGetEnd2s(ByVal pobjEnd1s As IObjectDictionary, ByVal pstrRelDef As String, ByVal pstrEnd2DomainUID As String) As IObjectDictionary
        Dim schObjectUIDs As SortedList
        ' Empty or Nothing input returns Nothing, not an empty dictionary.
        If pobjEnd1s Is Nothing OrElse pobjEnd1s.Count = 0 Then
            Return Nothing
        ElseIf pobjEnd1s.Count = 1 Then
            ' A single end1 reuses the single-UID query.
            schObjectUIDs = MMSGetEnd2UIDs(pobjEnd1s.Item(0).UID, pstrRelDef, pstrEnd2DomainUID)
        Else
            schObjectUIDs = New SortedList
            Dim lcolEnd1UIDs As New List(Of String)
            Dim objEnd1Enumerator As IObjectEnumerator = pobjEnd1s.GetEnumerator()
            While objEnd1Enumerator.MoveNext()
                lcolEnd1UIDs.Add(objEnd1Enumerator.Value.UID)
            End While
            objEnd1Enumerator = Nothing

            Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
            strSqlCommand.Append("SELECT UID2 FROM DATAREL WHERE DEFUID = ")
            mobjDBProvider.AppendBindVariable(strSqlCommand, "RELDEFUID", pstrRelDef)
            strSqlCommand.Append(" AND UID1 IN (")
            mobjDBProvider.AppendInListBindValues(strSqlCommand, lcolEnd1UIDs, "END1UID")
            strSqlCommand.Append(")")
            strSqlCommand.AppendLine(" AND TERMINATIONDATE = '" + TERMINATION_DATE + "'")

            Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
            If Not dt Is Nothing And dt.Rows.Count > 0 Then
                For Each rowThisRow As DataRow In dt.Rows
                    If (Not TypeOf (rowThisRow.Item(0)) Is DBNull) Then
                        ' An end2 shared by two end1s is returned twice and taken once.
                        If Not schObjectUIDs.ContainsKey(rowThisRow.Item(0).ToString) Then
                            schObjectUIDs.Add(rowThisRow.Item(0).ToString, pstrEnd2DomainUID)
                        End If
                    End If
                Next
            End If
        End If

        Dim schClassDomains As New SortedList
        schClassDomains.Add(pstrEnd2DomainUID, pstrEnd2DomainUID)

        Return SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.GetObjectsByUIDsAndDomain(schObjectUIDs, schClassDomains)
    End Function
    ''' <summary>
    ''' Given a list of end2's find all the end1's connected to each end2 for this relation definition
    ''' </summary>
    ''' <param name="pcolEnd2List">List of end2's for which to find end1's</param>
    ''' <param name="pstrDefUID">Relationship Definition's UID</param>
    ''' <returns>List of end1</returns>
    ''' <remarks>Could and should be done in SQL more efficiently but this is allow start</remarks>
    Public Function OnGetEnd1sForEnd2s(ByVal pcolEnd2List As List(Of String), ByVal pstrDefUID As String) As List(Of String)
        If Not pcolEnd2List Is Nothing AndAlso pcolEnd2List.Count > 0 Then
            'Build and run the SQL command
            Dim objSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
            objSqlCommand.Append("SELECT UID1 FROM DATAREL WHERE UID2 IN (")
            mobjDBProvider.AppendInListBindValues(objSqlCommand, pcolEnd2List, "END2UID")
            objSqlCommand.AppendLine(")")
            objSqlCommand.Append(" AND DEFUID = ")
            mobjDBProvider.AppendBindVariable(objSqlCommand, "DEFUID", pstrDefUID)
            objSqlCommand.AppendLine(" AND TERMINATIONDATE = '9999/12/31-23:59:59:999'")

            'Retrieve all the end1UIDs that we want to query for
            Dim colEnd1UIDs As New List(Of String)
            Dim objMMsCore As New MMSDBQueryUtilities
            Dim dt As DataTable = objMMsCore.MMSExecuteQuery(objSqlCommand)
            If Not dt Is Nothing And dt.Rows.Count > 0 Then
                For Each rowThisRow As DataRow In dt.Rows
                    If Not TypeOf (rowThisRow.Item(0)) Is DBNull Then
                        colEnd1UIDs.Add(rowThisRow.Item(0).ToString)
                    End If
                Next
            End If     'Returns the List of Objects

            Return colEnd1UIDs
        Else
            ' Nothing, not an empty list, for empty or Nothing input. Callers check both.
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Given a list of end1s find all the end2s connected to each end1 for this relation definition
    ''' </summary>
    ''' <param name="pcolEnd1List">List of end1's for which to find end2's</param>
    ''' <param name="pstrDefUID">Relationship Definition's UID</param>
    ''' <returns>List of end2</returns>
    ''' 
    ''' <remarks>Could and should be done in SQL more efficiently but this is allow start</remarks>
    Public Function OnGetEnd2sForEnd1s(ByVal pcolEnd1List As List(Of String), ByVal pstrDefUID As String) As List(Of String)
        If Not pcolEnd1List Is Nothing AndAlso pcolEnd1List.Count > 0 Then
            'Build and run the SQL command
            Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
            strSqlCommand.Append("SELECT UID2 FROM DATAREL WHERE UID1 IN (")
            mobjDBProvider.AppendInListBindValues(strSqlCommand, pcolEnd1List, "END1UID")
            strSqlCommand.AppendLine(")")
            strSqlCommand.Append(" AND DEFUID = ")
            mobjDBProvider.AppendBindVariable(strSqlCommand, "DEFUID", pstrDefUID)
            strSqlCommand.AppendLine(" AND TERMINATIONDATE = '9999/12/31-23:59:59:999'")

            'Retrieve all the end2UIDs that we want to query for
            Dim colEnd2UIDs As New List(Of String)
            Dim objMMsCore As New MMSDBQueryUtilities
            Dim dt As DataTable = objMMsCore.MMSExecuteQuery(strSqlCommand)
            If Not dt Is Nothing And dt.Rows.Count > 0 Then
                For Each rowThisRow As DataRow In dt.Rows
                    If Not TypeOf (rowThisRow.Item(0)) Is DBNull Then
                        colEnd2UIDs.Add(rowThisRow.Item(0).ToString)
                    End If
                Next
            End If     'Returns the List of Objects

            Return colEnd2UIDs
        Else
            ' Nothing, not an empty list, for empty or Nothing input.
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Check whether a specified Unique Key exists in the DB
    ''' </summary>
    ''' <param name="pstrUniqueKey">Unique Key to check against DB entries</param>
    ''' <param name="pstrTablePrefix">Optional prefix for the DB table to check against e.g: 'DATA'</param>
    ''' <returns>True or False based if the specified Unique Key exists in the DB</returns>
    Public Function IsUniqueKeyExistsInDB(ByVal pstrUniqueKey As String, Optional ByVal pstrTablePrefix As String = "DATA") As Boolean
        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        ' The prefix is joined straight onto "OBJ": "DATA" reads DATAOBJ. A Nothing key is checked
        ' as an empty string.
        strSqlCommand.AppendLine("SELECT UNIQUEKEY FROM " + pstrTablePrefix + "OBJ")
        strSqlCommand.Append(" WHERE UNIQUEKEY = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "UNIQUEKEY", If(pstrUniqueKey, String.Empty))
        strSqlCommand.AppendLine(" AND TERMINATIONDATE = '" + TERMINATION_DATE + "'")

        Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
        ' Any returned row means the key is already in use.
        If Not dt Is Nothing And dt.Rows.Count > 0 Then
            'If there is rows return then Unique Key is taken and in use already
            For Each rowThisRow As DataRow In dt.Rows
                Return True
            Next
        End If

        Return False
    End Function

#Region "Workflow and WorkflowStep Utilities"

    ''' <summary>
    ''' Get all the workflows in a Factory
    ''' </summary>
    ''' <param name="pstrFactoryUID">The Factory UID</param>
    ''' <param name="pstrTablePrefix">Table Prefix.</param>
    ''' <returns>List of WorkFlow UID</returns>
    Public Function GetWorkflowsForFactory(ByVal pstrFactoryUID As String, ByVal pstrTablePrefix As String) As List(Of String)
        Dim loclWorkflowsUID As New List(Of String)

        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        ' The prefix is joined straight onto "OBJ" and "OBJPR", so it must name an existing table
        ' pair. DISTINCT removes repeats caused by several matching property rows.
        strSqlCommand.AppendLine("SELECT DISTINCT o.OBJUID FROM " + pstrTablePrefix + "OBJ o ")
        strSqlCommand.Append(" WHERE ")
        strSqlCommand.Append(" o.OBID IN ( ")
        strSqlCommand.Append(" SELECT DISTINCT p.OBJOBID FROM " + pstrTablePrefix + "OBJPR p ")
        strSqlCommand.Append(" WHERE p.PROPERTYDEFUID = 'MMSWorkflowFactoryUID' ")
        strSqlCommand.Append(" AND p.STRVALUE = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "FACTORYUID", pstrFactoryUID)
        strSqlCommand.Append(" AND p.TERMINATIONDATE = '9999/12/31-23:59:59:999') ")
        strSqlCommand.Append(" AND o.OBJDEFUID = 'SPFWorkflow'") 'have to specify as it can capture the ISPFWorkflow interface for other workflows and perform calculations usign the WF values 
        strSqlCommand.Append(" AND o.TERMINATIONDATE = '9999/12/31-23:59:59:999' ")

        Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
        If dt IsNot Nothing And dt.Rows.Count > 0 Then
            For Each drRow As DataRow In dt.Rows
                If Not TypeOf (drRow.Item(0)) Is DBNull Then
                    loclWorkflowsUID.Add(drRow.Item(0).ToString)
                End If
            Next
        End If

        Return loclWorkflowsUID
    End Function
    ''' <summary>
    ''' Get all the workflowsteps in a Factory at a given step status 
    ''' </summary>
    ''' <param name="pstrFactoryUID">The Factory UID</param>    
    ''' <param name="pstrStepStatus">The step status</param>
    ''' <returns>ObjectDictionary of WorkFlowSteps</returns>
    Public Function GetWFStepsInFactoryAtStatus(ByVal pobjValidRolesForConfig As IObjectDictionary, ByVal pstrLoginUserUID As String, ByVal pstrFactoryUID As String, pobjContainer As IContainer, ByVal pstrStepStatus As String) As IObjectDictionary

        ' make sure we are getting an Object from the current domain group
      
        Dim strDomainUID As String = Criteria.DataAccessCache.GetDomainsForClassDef("SPFWorkflow").ElementAtOrDefault(0)

        ' This is the fallback when no domain is found for SPFWorkflow. In that case strDomainUID
        ' stays empty and is still passed to GetObjectsByUIDsAndDomain at the end.
        Dim strTablePrefix As String = "Schema"
        Dim bIsCaseInsensitiveOracle As Boolean = CaseInsensitiveOracle()

        If Not String.IsNullOrWhiteSpace(strDomainUID) Then
            strTablePrefix = Criteria.DataAccessCache.GetTablePrefixForDomain(strDomainUID, Criteria.DBProvider.ContextInformation.QueryConfigUID)
        End If
       
        Dim loclWorkflowUIDs As List(Of String) = GetWorkflowsForFactory(pstrFactoryUID, strTablePrefix)

        ' When the factory has no workflows, an empty dictionary is returned without running the
        ' step query.
        If loclWorkflowUIDs.Count > 0 Then
            Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
            strSqlCommand.Append(" SELECT DISTINCT o.OBJUID FROM ")
            strSqlCommand.Append(strTablePrefix + "OBJ o")
            strSqlCommand.AppendLine(" INNER JOIN ")
            strSqlCommand.Append(" (SELECT UID2 FROM " + strTablePrefix + "REL ")
            strSqlCommand.Append(" WHERE DEFUID = 'SPFWorkflowWorkflowStep' ")
            strSqlCommand.Append(" AND TERMINATIONDATE = '9999/12/31-23:59:59:999' ")
            strSqlCommand.Append(" AND UID1 IN (")
            mobjDBProvider.AppendInListBindValues(strSqlCommand, loclWorkflowUIDs, "WFUID")
            strSqlCommand.Append(") ")
            strSqlCommand.Append(") wfRel ON o.OBJUID = wfRel.UID2 ")
            strSqlCommand.Append(" INNER JOIN ")
            strSqlCommand.Append("  (SELECT UID1 FROM ")
            strSqlCommand.Append(strTablePrefix + "REL ")
            strSqlCommand.Append("  WHERE DEFUID = 'SPFWorkflowStepStepRecipient' ")
            strSqlCommand.Append("  AND TERMINATIONDATE = '9999/12/31-23:59:59:999' ")
            strSqlCommand.Append("  AND UID2 IN ") 'USER OR ROLE
            strSqlCommand.Append("   (")

            Dim dt As DataTable
            If pobjValidRolesForConfig.Count > 0 Then  'do not add the user role rel if there is no role assigned for the user in any of the config level
                strSqlCommand.Append("SELECT UID1  FROM ")
                strSqlCommand.Append(strTablePrefix + "REL ")
                ' Recipient objects are the UID1 ends. Their UID2 is either a role or a user,
                ' which is why roles and the user share one IN list.
                strSqlCommand.Append(" WHERE DEFUID IN ('SPFRecipientRole','SPFRecipientUser') ")

                Dim strValidRoleUIDs As New List(Of String)

                Dim objRoleEnumerator As IObjectEnumerator = pobjValidRolesForConfig.GetEnumerator()
                While objRoleEnumerator.MoveNext()
                    strValidRoleUIDs.Add(objRoleEnumerator.Value.UID)
                End While
                objRoleEnumerator = Nothing

                ' The login user is added beside the role UIDs so that steps sent directly to the
                ' user via SPFRecipientUser match as well as steps sent to one of the roles.
                strValidRoleUIDs.Add(pstrLoginUserUID)

                strSqlCommand.Append("   AND UID2  IN (")
                mobjDBProvider.AppendInListBindValues(strSqlCommand, strValidRoleUIDs, "PARTICIPANTUID")
                strSqlCommand.Append(") ")

                strSqlCommand.Append(" AND TERMINATIONDATE = '9999/12/31-23:59:59:999')) ")
            Else
                ' No role there: the recipient list matches nothing, so the user gets no steps.
                strSqlCommand.Append("NULL)) ")
            End If

            ' The derived tables join through UID2 of SPFWorkflowWorkflowStep and UID1 of
            ' SPFWorkflowStepStepRecipient, so a step must belong to one of the factory workflows
            ' and have a matching recipient.
            strSqlCommand.Append(" Relcrit On o.OBJUID = Relcrit.UID1 ")

            strSqlCommand.Append(" INNER JOIN ")
            strSqlCommand.Append(" (SELECT OBJOBID ")
            strSqlCommand.Append(" FROM " + strTablePrefix + "OBJPR")
            strSqlCommand.Append(" WHERE PROPERTYDEFUID = 'SPFStepStatus' ")
            ' With a case-insensitive Oracle setup the stored status is upper-cased before
            ' comparing. Otherwise the comparison is exact.
            If bIsCaseInsensitiveOracle Then
                strSqlCommand.Append(" AND UPPER(STRVALUE) = ")
                mobjDBProvider.AppendBindVariable(strSqlCommand, "STEPSTATUS", pstrStepStatus.ToUpper)
            Else
                strSqlCommand.Append(" AND STRVALUE = ")
                mobjDBProvider.AppendBindVariable(strSqlCommand, "STEPSTATUS", pstrStepStatus)
            End If

            strSqlCommand.Append(" AND TERMINATIONDATE = '9999/12/31-23:59:59:999') ")
            strSqlCommand.Append(" p ON o.OBID = p.OBJOBID ")

            strSqlCommand.AppendLine(" WHERE ")
            strSqlCommand.Append(" o.OBJDEFUID = 'SPFWorkflowStep' ")
            strSqlCommand.Append(" AND o.TERMINATIONDATE = '9999/12/31-23:59:59:999' ")

            dt = Me.ExecuteDataTable(strSqlCommand)
            Return Me.GetObjectsByUIDsAndDomain(GetDataTableResult(dt), strDomainUID)
        Else
            Return New ObjectDictionary
        End If

    End Function

    ''' <summary>
    ''' Get the workflows of the current configuration for the report
    ''' </summary>
    ''' <param name="pstrWorkflowName">Workflow name, may contain * or % as wildcards</param>
    ''' <param name="pstrCompletedStartDate">Start of the completion interval</param>
    ''' <param name="pstrCompletedEndDate">End of the completion interval</param>
    ''' <returns>ObjectDictionary of Workflows</returns>
    Public Function GetWorkflowsForReport(ByVal pstrWorkflowName As String, ByVal pstrCompletedStartDate As String, ByVal pstrCompletedEndDate As String) As IObjectDictionary
        Dim strTablePrefix As String = "SCHEMA"
        Dim strDomainUID As String = "ADMIN"
        ' The defaults SCHEMA and ADMIN stay in force unless the SPFWorkflowComponent schema
        ' object, its domain and its domain group are all found.
        Dim objWorkflowComponent As IObject = SPF.Server.Context.SPFRequestContext.Instance.ProcessCache(QueryTypes.SchemaObjByUID, "SPFWorkflowComponent")
        Dim objConfiguration As SPF.Server.SPFConfiguration
        Dim strConfigUID As String
        Dim strSqlCommand As SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        Dim dt As DataTable
        Dim lcolObjectUIDs As List(Of String)

        If objWorkflowComponent IsNot Nothing Then
            Dim objCompSchema As ICompSchema = CType(objWorkflowComponent.Interfaces("ICompSchema"), ICompSchema)
            Dim objDomain As ISPFDomain = objCompSchema.GetComponentSchemasDomain()
            If objDomain IsNot Nothing Then
                strDomainUID = objDomain.UID
                Dim objDomainGroup As ISPFDomainGroup = objDomain.GetDomainGroup()
                If objDomainGroup IsNot Nothing Then
                    strTablePrefix = objDomainGroup.SPFTablePrefix
                End If
            End If
        End If

        objConfiguration = SPF.Server.Context.SPFRequestContext.Instance.QueryConfiguration
        strConfigUID = objConfiguration.GetCurrentConfig(ReturnTypes.UID)
        ' The current configuration UID goes into the parameter that OnGetWorkflowsReport compares
        ' with MMSWorkflowFactoryUID. Workflows are therefore selected where that property holds
        ' the configuration UID.
        strSqlCommand = OnGetWorkflowsReport(pstrWorkflowName, strConfigUID, strTablePrefix, pstrCompletedStartDate, pstrCompletedEndDate)
        dt = Me.ExecuteDataTable(strSqlCommand)
        lcolObjectUIDs = GetDataTableResult(dt)
        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.DataAccess, "Objects count from GetWorkflowsForReport: " & lcolObjectUIDs.Count)
        Return GetObjectsByUIDsAndDomain(lcolObjectUIDs, strDomainUID)
    End Function

    Private Function GetWorkflowsInprogress(ByVal pstrWorkflowName As String, ByVal pstrFactoryUID As String, ByVal pstrTablePrefix As String) As SPFSQL

        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        strSqlCommand.AppendLine("SELECT DISTINCT o.OBJUID FROM " + pstrTablePrefix + "OBJ o")
        strSqlCommand.AppendLine(" INNER JOIN")
        strSqlCommand.AppendLine(" (SELECT i.OBJOBID FROM " + pstrTablePrefix + "OBJIF i")
        strSqlCommand.AppendLine("    INNER JOIN")
        strSqlCommand.AppendLine("    (")
        ' Only workflows whose ISPFObjectWorkflow status is 'WF', compared upper-cased, count as
        ' in progress.
        strSqlCommand.AppendLine("    SELECT INTERFACEOBID FROM " + pstrTablePrefix + "OBJPR WHERE PROPERTYDEFUID = 'SPFWorkflowStatus' AND UPPER(STRVALUE)  = 'WF' AND TERMINATIONDATE  = '9999/12/31-23:59:59:999'")
        strSqlCommand.AppendLine("    ) pi10 ON i.OBID = pi10.INTERFACEOBID WHERE i.INTERFACEDEFUID = 'ISPFObjectWorkflow' AND i.TERMINATIONDATE   = '9999/12/31-23:59:59:999'")
        strSqlCommand.AppendLine("  ) i1 ON o.OBID = i1.OBJOBID")
        strSqlCommand.AppendLine(" INNER JOIN")
        strSqlCommand.AppendLine(" (SELECT i.OBJOBID FROM " + pstrTablePrefix + "OBJIF i")
        strSqlCommand.AppendLine("          INNER JOIN")
        strSqlCommand.AppendLine("            (")
        strSqlCommand.Append("            SELECT INTERFACEOBID FROM " + pstrTablePrefix + "OBJPR WHERE PROPERTYDEFUID = 'MMSWorkflowFactoryUID' AND STRVALUE = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "FACTORYUID", pstrFactoryUID)
        strSqlCommand.AppendLine(" AND TERMINATIONDATE = '9999/12/31-23:59:59:999'")
        strSqlCommand.AppendLine("            ) pi20 ON i.OBID = pi20.INTERFACEOBID WHERE i.INTERFACEDEFUID = 'ISPFWorkflow' AND i.TERMINATIONDATE = '9999/12/31-23:59:59:999'")
        strSqlCommand.AppendLine(" ) i2 ON o.OBID = i2.OBJOBID ")
        strSqlCommand.AppendLine("WHERE o.OBJDEFUID = 'SPFWorkflow'")
        strSqlCommand.AppendLine("AND o.TERMINATIONDATE = '9999/12/31-23:59:59:999' ")
        If Not String.IsNullOrEmpty(pstrWorkflowName) Then
            ' "*" is accepted as a user-friendly wildcard and turned into the SQL "%". For
            ' example, "pump*" becomes the pattern "PUMP%". Both sides are upper-cased, so the
            ' match ignores case.
            If pstrWorkflowName.Contains("*") OrElse pstrWorkflowName.Contains("%") Then
                Dim strModifiedWorkflowName As String = pstrWorkflowName.Replace("*", "%")
                strSqlCommand.Append("AND UPPER(o.OBJNAME) LIKE ")
                mobjDBProvider.AppendBindVariable(strSqlCommand, "WFNAME", strModifiedWorkflowName.ToUpper())
            Else
                strSqlCommand.Append("AND UPPER(o.OBJNAME) = ")
                mobjDBProvider.AppendBindVariable(strSqlCommand, "WFNAME", pstrWorkflowName.ToUpper())
            End If
        End If
        Return strSqlCommand

    End Function

    Private Function OnGetWorkflowsReport(ByVal pstrWorkflowName As String, ByVal pstrFactoryUID As String, ByVal pstrTablePrefix As String, _
     ByVal pstrCompletedStartDate As String, ByVal pstrCompletedEndDate As String) As SPFSQL

        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL
        strSqlCommand.AppendLine("SELECT DISTINCT o.OBJUID FROM " + pstrTablePrefix + "OBJ o")
        ' Without a completion interval, only live workflows whose SPFWorkflowStatus is 'WF' are
        ' wanted, so the status join is added. With an interval, the status join is left out and
        ' the termination dates below select the rows instead.
        If String.IsNullOrEmpty(pstrCompletedStartDate) AndAlso String.IsNullOrEmpty(pstrCompletedEndDate) Then
            strSqlCommand.AppendLine(" INNER JOIN")
            strSqlCommand.AppendLine(" (SELECT i.OBJOBID FROM " + pstrTablePrefix + "OBJIF i")
            strSqlCommand.AppendLine("    INNER JOIN")
            strSqlCommand.AppendLine("    (")
            strSqlCommand.AppendLine("    SELECT INTERFACEOBID FROM " + pstrTablePrefix + "OBJPR WHERE PROPERTYDEFUID = 'SPFWorkflowStatus' AND UPPER(STRVALUE)  = 'WF'")
            strSqlCommand.Append(" AND TERMINATIONDATE  = '9999/12/31-23:59:59:999'")
            strSqlCommand.AppendLine("    ) pi10 ON i.OBID = pi10.INTERFACEOBID WHERE i.INTERFACEDEFUID = 'ISPFObjectWorkflow' ")
            strSqlCommand.Append(" AND i.TERMINATIONDATE   = '9999/12/31-23:59:59:999'")
            strSqlCommand.AppendLine("  ) i1 ON o.OBID = i1.OBJOBID")
        End If
        strSqlCommand.AppendLine(" INNER JOIN")
        strSqlCommand.AppendLine(" (SELECT i.OBJOBID FROM " + pstrTablePrefix + "OBJIF i")
        strSqlCommand.AppendLine("          INNER JOIN")
        strSqlCommand.AppendLine("            (")
        strSqlCommand.Append("            SELECT INTERFACEOBID FROM " + pstrTablePrefix + "OBJPR WHERE PROPERTYDEFUID = 'MMSWorkflowFactoryUID' AND STRVALUE = ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "FACTORYUID", pstrFactoryUID)
        ' The empty alias writes an unqualified TERMINATIONDATE inside the pi20 subquery. That
        ' subquery has a single table, so the name is not ambiguous there.
        GetTerminationCriteria(strSqlCommand, String.Empty, pstrCompletedStartDate, pstrCompletedEndDate)
        strSqlCommand.AppendLine("            ) pi20 ON i.OBID = pi20.INTERFACEOBID WHERE i.INTERFACEDEFUID = 'ISPFWorkflow' ")
        ' The three calls pass the aliases "", "i" and "o". GetTerminationCriteria adds the alias
        ' to its bind names, which gives TERMFROM, TERMFROMi and TERMFROMo, so the statement has
        ' no duplicate names.
        GetTerminationCriteria(strSqlCommand, "i", pstrCompletedStartDate, pstrCompletedEndDate)
        strSqlCommand.AppendLine(" ) i2 ON o.OBID = i2.OBJOBID ")
        strSqlCommand.AppendLine("WHERE o.OBJDEFUID = 'SPFWorkflow'")
        GetTerminationCriteria(strSqlCommand, "o", pstrCompletedStartDate, pstrCompletedEndDate)

        If Not String.IsNullOrEmpty(pstrWorkflowName) Then
            ' The name is matched the same way as in GetWorkflowsInprogress: "*" becomes "%", and
            ' the match ignores case.
            If pstrWorkflowName.Contains("*") OrElse pstrWorkflowName.Contains("%") Then
                Dim strModifiedWorkflowName As String = pstrWorkflowName.Replace("*", "%")
                strSqlCommand.Append("AND UPPER(o.OBJNAME) LIKE ")
                mobjDBProvider.AppendBindVariable(strSqlCommand, "WFNAME", strModifiedWorkflowName.ToUpper())
            Else
                strSqlCommand.Append("AND UPPER(o.OBJNAME) = ")
                mobjDBProvider.AppendBindVariable(strSqlCommand, "WFNAME", pstrWorkflowName.ToUpper())
            End If
        End If

        Return strSqlCommand

    End Function

    Private Function GetTerminationCriteria(ByVal pobjSPFSQL As SPFSQL, ByVal pstrTableAlias As String, _
                                            ByVal pstrTerminatedFromDate As String, ByVal pstrTerminatedToDate As String) As SPFSQL
        Dim strTerDateTable As String = "TERMINATIONDATE"
        If Not String.IsNullOrEmpty(pstrTableAlias) Then
            strTerDateTable = pstrTableAlias + ".TERMINATIONDATE"
        End If
        ' Either bound may be given alone, and both are inclusive. Only when both are empty are
        ' the rows restricted to live rows.
        If Not String.IsNullOrEmpty(pstrTerminatedFromDate) OrElse Not String.IsNullOrEmpty(pstrTerminatedToDate) Then
            If Not String.IsNullOrEmpty(pstrTerminatedFromDate) Then
                pobjSPFSQL.Append(" AND " + strTerDateTable + " >= ")
                ' The alias suffix keeps bind names unique when the method is called several times
                ' for one statement. For example, alias "o" gives TERMFROMo and TERMTOo.
                mobjDBProvider.AppendBindVariable(pobjSPFSQL, "TERMFROM" & pstrTableAlias, pstrTerminatedFromDate)
                pobjSPFSQL.Append(" ")
            End If
            If Not String.IsNullOrEmpty(pstrTerminatedToDate) Then
                pobjSPFSQL.Append(" AND " + strTerDateTable + " <= ")
                mobjDBProvider.AppendBindVariable(pobjSPFSQL, "TERMTO" & pstrTableAlias, pstrTerminatedToDate)
                pobjSPFSQL.Append(" ")
            End If
        Else
            pobjSPFSQL.Append(" AND " + strTerDateTable + " = '9999/12/31-23:59:59:999' ")
        End If
        ' The same SPFSQL instance is returned. The callers in this class ignore the return value
        ' and rely on the in-place appends.
        Return pobjSPFSQL
    End Function

#End Region

    ''' <summary>
    ''' Get all Scheduler Task to Execute any given time
    ''' </summary>
    ''' <param name="pobjColInterfaceDefToQuery">List of Interfaces to query from</param>
    ''' <param name="pobjResultContainer">Containers to retrieve data from</param>
    ''' <returns>Object Dictionary of Scheduler Tasks</returns>
    Public Function GetAllScheduledTasks(ByVal pobjColInterfaceDefToQuery As System.Collections.Specialized.StringCollection, ByVal pobjResultContainer As IContainer) As IObjectDictionary
        Try
            ' The connection is opened here and closed in Finally on every path, including when
            ' the query fails.
            mobjDBProvider.OpenConnection(True)
            ' Return all due scheduled task rows
            Dim objSQL As New SPFSQL
            objSQL.AppendLine("SELECT o.OBID")
            objSQL.AppendLine(" FROM SCHEMAOBJ o")
            ' The outer joins on i and p do not restrict the result. Only i2, p11, p12 and p13 are
            ' inner joins.
            objSQL.AppendLine(" LEFT OUTER JOIN SCHEMAOBJIF i ON o.OBID  = i.OBJOBID")
            objSQL.AppendLine(" AND i.TERMINATIONDATE = '" & TERMINATION_DATE & "'")
            objSQL.AppendLine(" LEFT OUTER JOIN SCHEMAOBJPR p ON i.OBID = p.INTERFACEOBID")
            objSQL.AppendLine(" AND p.TERMINATIONDATE = '" & TERMINATION_DATE & "'")
            ' The p11 and p13 joins have no property filter, so they only require the object to
            ' have some live property. Together with the joins on i and p, they repeat each OBID
            ' once per matching row combination, and the SELECT has no DISTINCT.
            objSQL.AppendLine(" INNER JOIN SCHEMAOBJPR p11")
            objSQL.AppendLine(" ON p11.OBJOBID = o.OBID")
            objSQL.AppendLine(" AND p11.TERMINATIONDATE = '" & TERMINATION_DATE & "'")
            objSQL.AppendLine(" INNER JOIN SCHEMAOBJPR p12")
            objSQL.AppendLine(" ON p12.OBJOBID = o.OBID")
            objSQL.AppendLine(" AND p12.TERMINATIONDATE = '" & TERMINATION_DATE & "'")
            objSQL.AppendLine(" INNER JOIN SCHEMAOBJPR p13")
            objSQL.AppendLine(" On p13.OBJOBID = o.OBID ")
            objSQL.AppendLine(" And p13.TERMINATIONDATE = '" & TERMINATION_DATE & "'")
            objSQL.AppendLine(" Inner Join SCHEMAOBJIF i2 On i2.OBJOBID  = o.OBID")
            objSQL.AppendLine(" AND i2.TERMINATIONDATE = '" & TERMINATION_DATE & "'")
            objSQL.AppendLine(" WHERE p12.PROPERTYDEFUID = 'SPFSchTskStartDate'")
            objSQL.AppendLine(" AND (p12.STRVALUE) < ")
            ' The cut-off is the current local time, converted to the server string form when the
            ' statement is built. The comparison is between strings.
            mobjDBProvider.AppendBindVariable(objSQL, "STARTDATE", SPF.SPFDate.CreateLocal(DateTime.Now).ToServerString)
            objSQL.AppendLine(" AND o.DOMAINUID = 'ADMIN'")
            objSQL.AppendLine(" AND o.TERMINATIONDATE = '" & TERMINATION_DATE & "'")
            objSQL.AppendLine(" AND i2.INTERFACEDEFUID in (")
            mobjDBProvider.AppendInListBindValues(objSQL, pobjColInterfaceDefToQuery.Cast(Of String)(), "INTERFACEUID")
            objSQL.Append(")")

            Return GetIObjectsWithSpecificSQL(objSQL, "SCHEMA", pobjResultContainer)
        Catch ex As Exception
            SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.Database, SPF.Server.Resources.SPFResources.GetString(2346), ex)
            ' Any failure is traced and rethrown as SPFException 2346 with the original as inner
            ' exception.
            Throw New SPF.Server.SPFException(2346, "Failed to retrieve scheduler tasks", ex)
        Finally
            ' Ensures the connection is closed when exiting this method
            mobjDBProvider.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Check whether the component schema version is up to date
    ''' </summary>    
    ''' <returns>True/False whether the Schema Version is UP TO DATE</returns>
    Public Function IsComponentSchemaUpToDate(ByVal pstrSchemaRevVer As String) As Boolean
        Dim strSqlCommand As New SPF.Common.DataAccessLayer.DataRetrieval.SPFSQL

        ' The subquery is compared with "=", so exactly one live MMSComponentCore schema object is
        ' expected.
        strSqlCommand.AppendLine("SELECT STRVALUE FROM SCHEMAOBJPR WHERE OBJOBID = (")
        strSqlCommand.Append("SELECT OBID FROM SCHEMAOBJ ")
        strSqlCommand.Append(" WHERE OBJUID = 'MMSComponentCore' AND TERMINATIONDATE = '9999/12/31-23:59:59:999')")
        strSqlCommand.AppendLine(" AND PROPERTYDEFUID = 'SchemaRevVer' AND TERMINATIONDATE = '9999/12/31-23:59:59:999'")
        ' Versions are compared as strings, so they order correctly only when every part has the
        ' same width. For example, '10.0' >= '9.0' is false, because '1' sorts before '9'.
        strSqlCommand.Append(" AND STRVALUE >= ")
        mobjDBProvider.AppendBindVariable(strSqlCommand, "SCHEMAREVVER", pstrSchemaRevVer)

        Dim dt As DataTable = Me.ExecuteDataTable(strSqlCommand)
        If Not dt Is Nothing And dt.Rows.Count > 0 Then
            For Each drRow As DataRow In dt.Rows
                ' Any returned row means the stored version is at least the requested one.
                Return True
            Next
        End If

        Return False
    End Function
#End Region

End Class
End Namespace
