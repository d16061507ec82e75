' Collects a timeline of activities within a date window and serializes it to XML. Logins,
' creations, terminations, property updates, machine program runs, reports, exceptions and
' in-service records are gathered through SQL text built with SPFSQL and through criteria added to
' the shared SPFRequestContext query request. Each source becomes IMMSActivityBase objects through
' ConvertDataTable or direct construction. GetActivitiesForMachine, GetActivitiesForUser and
' GetNotificationsForFactory each fill mobjAllActivities with a de-duplicated, sorted list, which
' Serialize then writes. The keyword filter, sort order and notification flag are read during
' these calls, so they must be set first.
#Region " Imports "

Imports SPF.Common.DataAccessLayer
Imports SPF.Common.DataAccessLayer.DataRetrieval
Imports SPF.Common.DataAccessLayer.Provider
Imports SPF.Diagnostics
Imports SPF.Server.Context
Imports SPF.Server.DataAccess
Imports SPF.Server.ObjectFactory
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities
Imports System.Xml

#End Region 'Imports

Namespace Utilities
    ''' <summary>
    ''' Holds one activity result per instance. A caller sets the filter properties, calls one of
    ''' the Get… entry points (which replace mobjAllActivities), and then calls Serialize. Query
    ''' strings compare dates as text, so every date argument must use the same sortable format as
    ''' the stored CREATIONDATE and TERMINATIONDATE columns.
    ''' </summary>
    Public Class MMSActivityBaseUtilities
        Inherits QueryClasses.BaseQuery

#Region " Fields "

        ''' <summary>
        ''' Comma or free-form list of category words such as "Login,Create". When it is empty,
        ''' CheckActivityContinue lets every category run.
        ''' </summary>
        Private mstrActivityKeyWords As String = String.Empty
        ''' <summary>
        ''' Window start. Each entry point overwrites it with its own argument, so a value set
        ''' through the property lasts only until the next Get… call.
        ''' </summary>
        Private mstrActivityStartDate As String
        ''' <summary>
        ''' Window end. It also serves as the cut-off for adding logout and end-of-execution
        ''' activities, whose end times are compared with it as strings.
        ''' </summary>
        Private mstrActivityEndDate As String
        ''' <summary>
        ''' Passed to MMSActivityComparer only when MMSActivitiesSort runs. Changing it afterwards
        ''' does not reorder an already built list.
        ''' </summary>
        Private meActivityOrder As MMSSortOrder = MMSSortOrder.Ascending
        ''' <summary>
        ''' When True, GetCreateActivitiesForMachine returns only exception and in-service
        ''' activities and skips execute records, reports, created objects and created relations.
        ''' </summary>
        Private mbIsNotification As Boolean = False

        ''' <summary>
        ''' Final de-duplicated, sorted list that Serialize writes. It stays Nothing until an entry
        ''' point runs, and Serialize then writes nothing.
        ''' </summary>
        Private mobjAllActivities As List(Of IMMSActivityBase) = Nothing

#End Region 'Fields

#Region " Properties "

        ''' <summary>
        ''' Must be set before the Get… call, because sorting happens inside it. A list taken from
        ''' NotificationCache is used as is and never re-sorted with this value.
        ''' </summary>
        Public Property SortOrder() As MMSSortOrder
            Get
                Return meActivityOrder
            End Get
            Set(pValue As MMSSortOrder)
                meActivityOrder = pValue
            End Set
        End Property

        ''' <summary>
        ''' Read-back of the window start. GetActivitiesForMachine, GetActivitiesForUser and
        ''' GetNotificationsForFactory all overwrite the field from their parameters.
        ''' </summary>
        Public Property ActivityStartDate() As String
            Get
                Return mstrActivityStartDate
            End Get
            Set(pValue As String)
                mstrActivityStartDate = pValue
            End Set
        End Property

        ''' <summary>
        ''' Read-back of the window end. It is overwritten by each entry point just like
        ''' ActivityStartDate.
        ''' </summary>
        Public Property ActivityEndDate() As String
            Get
                Return mstrActivityEndDate
            End Get
            Set(pValue As String)
                mstrActivityEndDate = pValue
            End Set
        End Property

        ''' <summary>
        ''' Category filter used by CheckActivityContinue as a case-insensitive substring match. For
        ''' example, "login;delete" enables the Login and Delete sections and skips Create and
        ''' Update.
        ''' </summary>
        Public Property ActivityKeyWords() As String
            Get
                Return mstrActivityKeyWords
            End Get
            Set(pValue As String)
                mstrActivityKeyWords = pValue
            End Set
        End Property

        ''' <summary>
        ''' Set True before calling GetActivitiesForMachine or GetCreatedActivities to restrict the
        ''' machine create section to exceptions and in-service records.
        ''' </summary>
        Public Property IsNotification() As Boolean
            Get
                Return mbIsNotification
            End Get
            Set(pValue As Boolean)
                mbIsNotification = pValue
            End Set
        End Property

#End Region 'Properties

#Region " Machine Activities "

        ''' <summary>
        ''' Looks up the display name of an MMSMachine row whose TERMINATIONDATE equals the fixed
        ''' open-ended literal. It returns the UID itself when the name is DBNull or empty, so
        ''' callers always get a non-empty label for a non-empty UID.
        ''' </summary>
        Protected Function GetMachineNameByUID(pstrMachineUID As String) As String
            Dim objSPFSQL As New SPFSQL
            objSPFSQL.AppendLine("SELECT OBJNAME FROM DATAOBJ WHERE OBJUID = '" & EscapeSQLValue(pstrMachineUID) & "' AND OBJDEFUID = 'MMSMachine' ")
            objSPFSQL.AppendLine("AND TERMINATIONDATE = '9999/12/31-23:59:59:999' ")
            Dim objDataTable As System.Data.DataTable = OnExecuteDataTable(objSPFSQL)
            Dim strMachineName As String = String.Empty
            ' OBJNAME can be NULL in the table. Converting DBNull with ToString would give an
            ' empty string anyway, but the check keeps the fallback rule explicit.
            If Not TypeOf objDataTable.Rows(0)(0) Is System.DBNull Then
                strMachineName = objDataTable.Rows(0)(0).ToString
            End If

            ' Fallback example: for UID "M-01" with a NULL or blank OBJNAME, the method returns
            ' "M-01".
            If String.IsNullOrEmpty(strMachineName) Then
                strMachineName = pstrMachineUID
            End If

            Return strMachineName
        End Function

        ''' <summary>
        ''' Builds the machine timeline: logins, then create-type activities, then terminated batch
        ''' programs and their relations. An empty machine UID drops every machine restriction, and
        ''' an empty user name drops the user restriction. The combined list is de-duplicated and
        ''' sorted into mobjAllActivities.
        ''' </summary>
        Protected Sub GetActivitiesForMachine(pstrMachineUID As String, pstrMachineName As String, pstrUserName As String, pstrActivityStartDate As String, pstrActivityEndDate As String)
            Dim stopWatch As New Stopwatch()
            stopWatch.Start()
            Dim objAllActivities As New List(Of IMMSActivityBase)
            ' Stored so that the fields reflect the window actually queried, even if the
            ' properties held other values.
            mstrActivityStartDate = pstrActivityStartDate
            mstrActivityEndDate = pstrActivityEndDate

            Dim strClassesList As String = GetClassDefList("Machine")
            Dim strRelDefUIDList As String = GetRelDefUIDList("Machine", False)

            ' Login records are fetched through the advanced query, not SQL. The machine UID
            ' limits them to records linked by MMSLoginRecordMachine.
            If CheckActivityContinue("Login") Then
                Dim lLoginActivities As List(Of IMMSActivityBase) = GetLoginActivities(pstrMachineUID, pstrUserName, pstrActivityStartDate, pstrActivityEndDate)
                If lLoginActivities IsNot Nothing AndAlso lLoginActivities.Count > 0 Then
                    objAllActivities.AddRange(CType(lLoginActivities, IEnumerable(Of IMMSActivityBase)))
                End If
            End If

            ' Adds exceptions, in-service records and, outside notification mode, execute, report
            ' and creation activities straight into objAllActivities.
            If CheckActivityContinue("Create") Then
                GetCreateActivitiesForMachine(objAllActivities, pstrMachineUID, pstrMachineName, pstrUserName, pstrActivityStartDate, pstrActivityEndDate)
            End If

            ' Two SQL passes follow: MMSBatchProgram objects terminated in the window, and then
            ' relations of the machine relation types terminated in the window.
            If CheckActivityContinue("Delete") Then
                Dim objSPFSQL As New SPFSQL
                objSPFSQL.AppendLine(GetObjectsSelect("o"))
                objSPFSQL.AppendLine(" FROM DATAOBJ o ")
                objSPFSQL.AppendLine(" WHERE ")
                ' Both bounds are exclusive, so a row terminated exactly at the start or end
                ' string is not returned.
                objSPFSQL.AppendLine(" o.TERMINATIONDATE > '" & EscapeSQLValue(pstrActivityStartDate) & "' AND o.TERMINATIONDATE < '" & EscapeSQLValue(pstrActivityEndDate) & "' ")
                objSPFSQL.AppendLine(" AND o.OBJDEFUID IN (" & ConvertListStringToStringList(GetClassDefList("MACHINE_END2")) & ") ")
                ' With a machine UID, only batch programs that are UID2 of an
                ' MMSBatchProgramComposition or MMSMachineBatchProgram relation from that machine
                ' count. Without one, every terminated batch program in the window is returned.
                If Not String.IsNullOrEmpty(pstrMachineUID) Then
                    objSPFSQL.AppendLine(" AND o.OBJUID IN (SELECT r.UID2 FROM DATAREL r WHERE r.UID1 = '" & EscapeSQLValue(pstrMachineUID) & "' ")
                    objSPFSQL.AppendLine(" AND r.DEFUID IN (" & ConvertListStringToStringList(GetRelDefUIDList("MACHINE_END2", False)) & ")) ")
                End If
                If Not String.IsNullOrEmpty(pstrUserName) Then
                    ' TERMINATIONUSER is matched here because a deletion belongs to the user who
                    ' terminated the object, not the creator.
                    objSPFSQL.AppendLine(" AND " & GetUserCriteria("o", "TERMINATIONUSER", pstrUserName))
                End If
                Dim objDataTable As DataTable = OnExecuteDataTable(objSPFSQL)
                ' The machine name is passed through, but ConvertDataTable only uses it for
                ' machine-specific activity classes. TerminatedObject rows become
                ' MMSActivityObject without it.
                Dim objActivities As List(Of IMMSActivityBase) = ConvertDataTable(MMSActvityTypes.TerminatedObject, objDataTable, pstrMachineName)
                If objActivities IsNot Nothing AndAlso objActivities.Count > 0 Then
                    objAllActivities.AddRange(CType(objActivities, IEnumerable(Of IMMSActivityBase)))
                End If

                ' Second pass: terminated relations joined to both end objects, so that each row
                ' carries OBJNAME1/OBJDEFUID1 and OBJNAME2/OBJDEFUID2 from
                ' GetRelationAndObjectSelect.
                objSPFSQL = New SPFSQL
                objSPFSQL.AppendLine(GetRelationAndObjectSelect())
                objSPFSQL.AppendLine(" FROM DATAREL r, DATAOBJ o, DATAOBJ o2")
                objSPFSQL.AppendLine(" WHERE ")
                objSPFSQL.AppendLine(" r.TERMINATIONDATE > '" & EscapeSQLValue(pstrActivityStartDate) & "' AND r.TERMINATIONDATE < '" & EscapeSQLValue(pstrActivityEndDate) & "'")
                ' The join to o and o2 drops any relation whose end objects no longer exist in
                ' DATAOBJ.
                objSPFSQL.AppendLine(" AND r.UID1 = o.OBJUID AND r.UID2 = o2.OBJUID ")
                If Not String.IsNullOrEmpty(pstrUserName) Then
                    objSPFSQL.AppendLine(" AND " & GetUserCriteria("r", "TERMINATIONUSER", pstrUserName))
                End If
                objSPFSQL.AppendLine(" AND r.DEFUID IN (" & ConvertListStringToStringList(GetRelDefUIDList("MACHINE_END2", False)) & ") ")
                If Not String.IsNullOrEmpty(pstrMachineUID) Then
                    ' With a machine UID, End1 must be that MMSMachine. Otherwise relations of
                    ' these types from any End1 object are returned, while End2 stays limited to
                    ' MMSBatchProgram below.
                    objSPFSQL.AppendLine(" AND o.OBJDEFUID = 'MMSMachine' AND o.OBJUID = '" & EscapeSQLValue(pstrMachineUID) & "' ")
                End If
                objSPFSQL.AppendLine(" AND o2.OBJDEFUID IN (" & ConvertListStringToStringList(GetClassDefList("MACHINE_END2")) & ") ")
                objDataTable = OnExecuteDataTable(objSPFSQL)
                objActivities = ConvertDataTable(MMSActvityTypes.TerminatedRelation, objDataTable, pstrMachineName)
                If objActivities IsNot Nothing AndAlso objActivities.Count > 0 Then
                    objAllActivities.AddRange(CType(objActivities, IEnumerable(Of IMMSActivityBase)))
                End If
            End If

            ' Duplicates by GetKey collapse here. The traced count that follows is taken from the
            ' unmerged list, so it can exceed the number later serialized.
            mobjAllActivities = MMSActivitiesSort(objAllActivities)
            stopWatch.Stop()
            Tracing.Info(Diagnostics.TracingTypes.BusinessLogicLayer, "Machine activities count: " & CStr(objAllActivities.Count()) & ", time to get machine activities: " & stopWatch.Elapsed.ToString)
        End Sub

        ''' <summary>
        ''' Appends machine creation-type activities to the caller's list in a fixed order:
        ''' exceptions, in-service, execute start/end, reports, created batch programs and created
        ''' relations. An empty machine UID means all machines. In notification mode only the first
        ''' two are added.
        ''' </summary>
        Protected Sub GetCreateActivitiesForMachine(pobjActivities As List(Of IMMSActivityBase), pstrMachineUID As String, pstrMachineName As String, pstrUserName As String, pstrActivityStartDate As String, pstrActivityEndDate As String)
            Dim objSPFSQL As SPFSQL = Nothing
            Dim objDataTable As DataTable = Nothing
            Dim objActivities As List(Of IMMSActivityBase) = Nothing

            Dim strClassesList As String = GetClassDefList("Machine")
            Dim strRelDefUIDList As String = GetRelDefUIDList("Machine", False)

            ' Runs even in notification mode. Exceptions are returned as CreatedObject activities
            ' dated by their start time.
            Dim lExceptionActivities As List(Of IMMSActivityBase) = GetExceptionActivities(pstrMachineUID, pstrUserName, pstrActivityStartDate, pstrActivityEndDate)
            If lExceptionActivities IsNot Nothing AndAlso lExceptionActivities.Count > 0 Then
                pobjActivities.AddRange(CType(lExceptionActivities, IEnumerable(Of IMMSActivityBase)))
            End If

            ' In-service records are also returned as CreatedObject activities, dated by
            ' MMSInServiceStartTime.
            Dim lInServiceActivities As List(Of IMMSActivityBase) = GetInServiceActivities(pstrMachineUID, pstrUserName, pstrActivityStartDate, pstrActivityEndDate)
            If lInServiceActivities IsNot Nothing AndAlso lInServiceActivities.Count > 0 Then
                pobjActivities.AddRange(CType(lInServiceActivities, IEnumerable(Of IMMSActivityBase)))
            End If

            If Not mbIsNotification Then
                ' Returns Nothing when no execute record matches, so the IsNot Nothing check is
                ' required before AddRange.
                Dim lActivities As List(Of IMMSActivityBase) = GetMachineExecuteActivities(pstrMachineUID, pstrUserName, pstrActivityStartDate, pstrActivityEndDate)
                If lActivities IsNot Nothing AndAlso lActivities.Count > 0 Then
                    pobjActivities.AddRange(CType(lActivities, IEnumerable(Of IMMSActivityBase)))
                End If

                objSPFSQL = New SPFSQL
                ' Reads the SPFLocalFileName property of file objects. These are files that are
                ' UID1 of SPFFileComposition relations whose UID2 is UID2 of an MMSExecuteReport
                ' relation, optionally from execute records linked by MMSExecuteMachine to the
                ' machine. Each result row becomes a MachineCreateReport activity dated by the
                ' property's creation.
                objSPFSQL.AppendLine("SELECT p.CREATIONUSER, p.CREATIONDATE, p.STRVALUE FROM DATAOBJPR p WHERE p.PROPERTYDEFUID = 'SPFLocalFileName' AND p.OBJOBID IN ")
                objSPFSQL.AppendLine("(SELECT o.OBID FROM DATAOBJ o WHERE o.OBJUID IN ")
                objSPFSQL.AppendLine("(SELECT DISTINCT r0.UID1 FROM DATAREL r0 WHERE r0.DEFUID = 'SPFFileComposition' AND r0.UID2 IN ")
                objSPFSQL.AppendLine("(SELECT DISTINCT r1.UID2 FROM DATAREL r1 WHERE r1.DEFUID = 'MMSExecuteReport' ")
                If Not String.IsNullOrEmpty(pstrMachineUID) Then
                    ' Narrows the report owners to execute records related to this machine. The
                    ' subquery opens and closes its own parenthesis, so it does not affect the
                    ' closing below.
                    objSPFSQL.AppendLine("AND r1.UID1 IN (SELECT DISTINCT r2.UID1 FROM DATAREL r2 WHERE r2.DEFUID = 'MMSExecuteMachine' AND r2.UID2 = '" & EscapeSQLValue(pstrMachineUID) & "')")
                End If
                ' Closes the three subqueries opened above (OBJOBID IN, OBJUID IN and UID2 IN).
                ' Adding or removing a nesting level requires changing this count.
                objSPFSQL.Append("))) ")
                ' The window and user filters apply to the property row p, so a report counts when
                ' its file name value was written, not when the file or relation was created.
                objSPFSQL.AppendLine("AND p.CREATIONDATE > '" & EscapeSQLValue(pstrActivityStartDate) & "' AND p.CREATIONDATE < '" & EscapeSQLValue(pstrActivityEndDate) & "' ")
                If Not String.IsNullOrEmpty(pstrUserName) Then
                    objSPFSQL.AppendLine(" AND " & GetUserCriteria("p", "CREATIONUSER", pstrUserName))
                End If
                objDataTable = OnExecuteDataTable(objSPFSQL)
                objActivities = ConvertDataTable(MMSActvityTypes.MachineCreateReport, objDataTable, pstrMachineName)
                If objActivities IsNot Nothing AndAlso objActivities.Count > 0 Then
                    pobjActivities.AddRange(CType(objActivities, IEnumerable(Of IMMSActivityBase)))
                End If

                ' Created MMSBatchProgram objects that are UID2 of a machine batch-program
                ' relation, filtered by the object's own creation date and user.
                objSPFSQL = New SPFSQL
                objSPFSQL.AppendLine(GetObjectsSelect("o"))
                objSPFSQL.AppendLine(" FROM DATAOBJ o ")
                objSPFSQL.AppendLine(" WHERE ")
                objSPFSQL.AppendLine(" o.CREATIONDATE > '" & EscapeSQLValue(pstrActivityStartDate) & "' AND o.CREATIONDATE < '" & EscapeSQLValue(pstrActivityEndDate) & "' ")
                objSPFSQL.AppendLine(" AND o.OBJDEFUID IN (" & ConvertListStringToStringList(GetClassDefList("MACHINE_END2")) & ") ")
                ' The subquery's WHERE is completed below. When no machine UID is given, the
                ' "r.UID1 = … AND" prefix is omitted and the relation-type filter alone follows
                ' WHERE, so the SQL stays valid either way.
                objSPFSQL.AppendLine(" AND o.OBJUID IN (SELECT r.UID2 FROM DATAREL r WHERE ")
                If Not String.IsNullOrEmpty(pstrMachineUID) Then
                    objSPFSQL.Append("r.UID1 = '" & EscapeSQLValue(pstrMachineUID) & "' AND ")
                End If
                objSPFSQL.AppendLine(" r.DEFUID IN (" & ConvertListStringToStringList(GetRelDefUIDList("MACHINE_END2", False)) & ")) ")
                If Not String.IsNullOrEmpty(pstrUserName) Then
                    objSPFSQL.AppendLine(" AND " & GetUserCriteria("o", "CREATIONUSER", pstrUserName))
                End If
                objDataTable = OnExecuteDataTable(objSPFSQL)
                objActivities = ConvertDataTable(MMSActvityTypes.CreatedObject, objDataTable, pstrMachineName)
                If objActivities IsNot Nothing AndAlso objActivities.Count > 0 Then
                    pobjActivities.AddRange(CType(objActivities, IEnumerable(Of IMMSActivityBase)))
                End If

                ' Created relations of the machine relation types, joined to both end objects,
                ' using the same shape as the terminated-relation query in GetActivitiesForMachine
                ' but with creation columns.
                objSPFSQL = New SPFSQL
                objSPFSQL.AppendLine(GetRelationAndObjectSelect())
                objSPFSQL.AppendLine(" FROM DATAREL r, DATAOBJ o, DATAOBJ o2")
                objSPFSQL.AppendLine(" WHERE ")
                objSPFSQL.AppendLine(" r.CREATIONDATE > '" & EscapeSQLValue(pstrActivityStartDate) & "' AND r.CREATIONDATE < '" & EscapeSQLValue(pstrActivityEndDate) & "'")
                objSPFSQL.AppendLine(" AND r.UID1 = o.OBJUID AND r.UID2 = o2.OBJUID ")
                If Not String.IsNullOrEmpty(pstrUserName) Then
                    objSPFSQL.AppendLine(" AND " & GetUserCriteria("r", "CREATIONUSER", pstrUserName))
                End If
                objSPFSQL.AppendLine(" AND r.DEFUID IN (" & ConvertListStringToStringList(GetRelDefUIDList("MACHINE_END2", False)) & ") ")
                If Not String.IsNullOrEmpty(pstrMachineUID) Then
                    objSPFSQL.AppendLine(" AND o.OBJDEFUID = 'MMSMachine' AND o.OBJUID = '" & EscapeSQLValue(pstrMachineUID) & "' ")
                End If
                objSPFSQL.AppendLine(" AND o2.OBJDEFUID IN (" & ConvertListStringToStringList(GetClassDefList("MACHINE_END2")) & ") ")
                objDataTable = OnExecuteDataTable(objSPFSQL)
                objActivities = ConvertDataTable(MMSActvityTypes.CreatedRelation, objDataTable, pstrMachineName)
                If objActivities IsNot Nothing AndAlso objActivities.Count > 0 Then
                    pobjActivities.AddRange(CType(objActivities, IEnumerable(Of IMMSActivityBase)))
                End If
            Else
                'for notification, only get the exceptions and in-services for machines
            End If
        End Sub

        ''' <summary>
        ''' Finds MMSExecuteRecord objects whose start time lies in the window by adding criteria to
        ''' the shared SPFRequestContext query request and running it. The matches are expanded
        ''' through a graph definition to reach their machine and program children. It returns
        ''' Nothing when nothing matches, otherwise the list built by
        ''' ConvertExecuteRecordsToActivities.
        ''' </summary>
        Private Function GetMachineExecuteActivities(pstrMachineUID As String, pstrUserName As String, pstrActivityStartDate As String, pstrActivityEndDate As String) As List(Of IMMSActivityBase)
            Dim lActivities As List(Of IMMSActivityBase) = Nothing
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSExecuteRecord")
            ' The dates go into the BETWEEN text exactly as given, without quoting, so they must
            ' already be in the form the advanced query parser accepts.
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordStartTime", "BETWEEN(" & pstrActivityStartDate & " AND " & pstrActivityEndDate & ")")

            If Not String.IsNullOrEmpty(pstrUserName) Then
                ' The user list is inserted raw inside IN (…), unlike the SQL paths, which quote
                ' each name through GetUserCriteria.
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "CreationUser", " IN (" & pstrUserName & ") ")
            End If

            If Not String.IsNullOrEmpty(pstrMachineUID) Then
                ' The comparison string uses the query request's tilde-separated form,
                ' interface~property~operator~value. Here it matches the UID of the object reached
                ' over MMSExecuteMachine from End1 to End2.
                SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteMachine", ExpandRelationDirection.End1ToEnd2, "IObject~UID~=~" & pstrMachineUID)
            End If
            ' All criteria must be added before this call, because they accumulate on the shared
            ' QueryRequest instance.
            Dim objExecuteRecords As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()

            If objExecuteRecords.Count > 0 Then
                Dim objStruture As StructuredObjectCollection = New StructuredObjectCollection()
                objStruture.AddRange(objExecuteRecords)

                ' The matched records become roots of the expansion, and RunByExpandGraphDefNew
                ' returns them with the related objects as Children.
                SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(objStruture)

                Dim objStructure2 As StructuredObjectCollection = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew("DGD_MMSExecuteActivitiesGraph", False)

                lActivities = ConvertExecuteRecordsToActivities(objStructure2, pstrUserName, pstrMachineUID, pstrActivityEndDate)
            End If

            Return lActivities
        End Function

        ''' <summary>
        ''' Turns each expanded execute record into a MachineStartExecute activity and, when its end
        ''' time does not pass the window end, a MachineEndExecute activity. A record is skipped
        ''' when its machine differs from the requested UID, or when either the machine or the
        ''' program child is missing.
        ''' </summary>
        Private Function ConvertExecuteRecordsToActivities(pobjExecuteRecords As StructuredObjectCollection, pstrUserName As String, pstrMachineUID As String, pstrActivityEndDate As String) As List(Of IMMSActivityBase)
            Dim lActivities As New List(Of IMMSActivityBase)
            For Each objExecuteRecord As StructuredObject In pobjExecuteRecords
                Dim strMachineName As String = String.Empty
                Dim strProgramName As String = String.Empty
                Dim bDoNotAdd As Boolean = False

                ' Children may include several object types. Only MMSMachine and MMSProgram are
                ' read, and if a class appears twice the last child wins the name.
                For Each objChild As StructuredObject In objExecuteRecord.Children
                    If objChild IsNot Nothing AndAlso objChild.IObject IsNot Nothing Then
                        If objChild.IObject.ClassDefinitionUID = "MMSMachine" Then
                            strMachineName = objChild.IObject.Name
                            ' The machine filter is re-checked on the expanded children. A record
                            ' linked to several machines is dropped as soon as any linked machine
                            ' differs from the requested UID.
                            If Not String.IsNullOrEmpty(pstrMachineUID) Then
                                If objChild.IObject.UID <> pstrMachineUID Then
                                    bDoNotAdd = True
                                End If
                            End If
                        ElseIf objChild.IObject.ClassDefinitionUID = "MMSProgram" Then
                            strProgramName = objChild.IObject.Name
                        End If
                    End If

                Next

                If Not bDoNotAdd Then
                    ' Both names are required because the start and end activities carry the
                    ' machine name and the executed program.
                    If Not String.IsNullOrEmpty(strMachineName) AndAlso Not String.IsNullOrEmpty(strProgramName) Then
                        Dim objActivityStart As New MMSActivityStartExecute(strMachineName, MMSActvityTypes.MachineStartExecute)
                        objActivityStart.ExecutedProgram = strProgramName
                        ' The start time is taken as a display string from IMMSExecuteRecord.
                        ' Sorting later relies on these strings and the other activity dates being
                        ' comparable.
                        objActivityStart.StartTime = objExecuteRecord.IObject.Interfaces("IMMSExecuteRecord").Properties("MMSExecuteRecordStartTime").ToDisplayValue
                        objActivityStart.ExecuteOBID = objExecuteRecord.IObject.OBID
                        objActivityStart.UserName = objExecuteRecord.IObject.CreationUser

                        lActivities.Add(objActivityStart)
                        ' The end time is compared with the window end as a string. For example,
                        ' an end time greater than the window end leaves a run shown as started
                        ' but not yet ended.
                        Dim strEndTime As String = objExecuteRecord.IObject.Interfaces("IMMSExecuteRecord").Properties("MMSExecuteRecordEndTime").ToDisplayValue
                        If Not strEndTime > pstrActivityEndDate Then
                            Dim objActivityEnd As New MMSActivityEndExecute(strMachineName, MMSActvityTypes.MachineEndExecute)
                            objActivityEnd.ExecutedProgram = strProgramName
                            objActivityEnd.EndTime = strEndTime
                            objActivityEnd.ExecuteOBID = objExecuteRecord.IObject.OBID
                            objActivityEnd.UserName = objExecuteRecord.IObject.CreationUser

                            lActivities.Add(objActivityEnd)
                        End If
                    End If
                End If
            Next

            Return lActivities
        End Function

        ''' <summary>
        ''' Fetches MMSLoginKindRecord objects started within the window, optionally limited by user
        ''' and by machine through MMSLoginRecordMachine. Records without a machine relation become
        ''' UserLogin/UserLogout activities, and those with one become
        ''' MachineUserLogin/MachineUserLogout named after the End2 machine. It always returns a
        ''' list, empty when nothing matches.
        ''' </summary>
        Private Function GetLoginActivities(pstrMachineUID As String, pstrUserName As String, pstrActivityStartDate As String, pstrActivityEndDate As String) As List(Of IMMSActivityBase)
            Dim lLoginActivities As New List(Of IMMSActivityBase)

            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSLoginKindRecord")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordStartTime", "BETWEEN(" & pstrActivityStartDate & " AND " & pstrActivityEndDate & ")")
            If Not String.IsNullOrEmpty(pstrUserName) Then
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "CreationUser", " IN (" & pstrUserName & ") ")
            End If
            If Not String.IsNullOrEmpty(pstrMachineUID) Then
                SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSLoginRecordMachine", ExpandRelationDirection.End1ToEnd2, "IObject~UID~=~" & pstrMachineUID)
            End If
            ' Criteria added above accumulate on the shared request and are consumed by this run.
            ' They must all be added before it.
            Dim objLoginRecords As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()

            Dim objLoginMachines1 As IObjectDictionary
            If objLoginRecords.Count > 0 Then
                objLoginMachines1 = CType(CType(objLoginRecords, IObjectDictionary).GetEnd1Relationships().GetRels("MMSLoginRecordMachine"), 
                    IRelDictionary).GetEnd2s()
                Dim objEnumerator As IObjectEnumerator
                ' Each record is handled on its own through the dictionary enumerator, with Value
                ' being the current IObject.
                objEnumerator = CType(objLoginRecords, IObjectDictionary).GetEnumerator()
                Do While objEnumerator.MoveNext
                    ' GetRel returns the record's MMSLoginRecordMachine relation from its End1
                    ' side. Nothing means the login was not tied to a machine.
                    Dim objIRel As IRel = CType(objEnumerator.Value, IObject).GetEnd1Relationships().GetRel("MMSLoginRecordMachine")
                    If objIRel Is Nothing Then
                        ' The source defaults to an empty string and is overwritten only when the
                        ' record has an MMSLoginKindRecordSource property.
                        Dim objActivity As New MMSActivityUserLoginLogout(MMSActvityTypes.UserLogin)
                        objActivity.LoginSource = ""
                        If objEnumerator.Value.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordSource") IsNot Nothing Then
                            objActivity.LoginSource = objEnumerator.Value.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordSource").ToDisplayValue
                        End If
                        objActivity.LoginTime = objEnumerator.Value.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordStartTime").ToDisplayValue
                        objActivity.UserName = objEnumerator.Value.CreationUser
                        lLoginActivities.Add(objActivity)

                        Dim strLogoutTime As String = objEnumerator.Value.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").ToDisplayValue
                        ' A logout is added only when the end time does not sort after the window
                        ' end. A session still open past the window shows a login without a
                        ' logout.
                        If Not strLogoutTime > pstrActivityEndDate Then
                            Dim objActivity1 As New MMSActivityUserLoginLogout(MMSActvityTypes.UserLogout)
                            objActivity1.LoginSource = ""
                            If objEnumerator.Value.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordSource") IsNot Nothing Then
                                objActivity1.LoginSource = objEnumerator.Value.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordSource").ToDisplayValue
                            End If
                            objActivity1.LogoutTime = strLogoutTime
                            objActivity1.UserName = objEnumerator.Value.CreationUser
                            lLoginActivities.Add(objActivity1)
                        End If
                    Else
                        ' The machine name comes from the relation's End2, so machine logins carry
                        ' the name without a second lookup.
                        Dim objActivity As New MMSActivityLogin(objIRel.GetEnd2().Name, MMSActvityTypes.MachineUserLogin)
                        objActivity.LoginSource = ""
                        If objEnumerator.Value.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordSource") IsNot Nothing Then
                            objActivity.LoginSource = objEnumerator.Value.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordSource").ToDisplayValue
                        End If
                        objActivity.LoginTime = objEnumerator.Value.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordStartTime").ToDisplayValue
                        objActivity.UserName = objEnumerator.Value.CreationUser
                        lLoginActivities.Add(objActivity)

                        Dim strLogoutTime As String = objEnumerator.Value.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").ToDisplayValue
                        If Not strLogoutTime > pstrActivityEndDate Then
                            ' The logout uses the same machine name and source as its login, so
                            ' the pair can be matched in the output.
                            Dim objActivity1 As New MMSActivityLogout(objIRel.GetEnd2().Name, MMSActvityTypes.MachineUserLogout)
                            objActivity1.LoginSource = ""
                            If objEnumerator.Value.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordSource") IsNot Nothing Then
                                objActivity1.LoginSource = objEnumerator.Value.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordSource").ToDisplayValue
                            End If
                            objActivity1.LogoutTime = strLogoutTime
                            objActivity1.UserName = objEnumerator.Value.CreationUser
                            lLoginActivities.Add(objActivity1)
                        End If
                    End If
                Loop
                objEnumerator = Nothing
            End If

            Return lLoginActivities
        End Function

        ''' <summary>
        ''' Fetches MMSException objects whose start time lies in the window, optionally limited by
        ''' user and by the machine reached over MMSMachineException. Each one is wrapped as a
        ''' CreatedObject activity dated by its start time, and an empty list is returned when none
        ''' match.
        ''' </summary>
        Private Function GetExceptionActivities(pstrMachineUID As String, pstrUserName As String, pstrActivityStartDate As String, pstrActivityEndDate As String) As List(Of IMMSActivityBase)
            Dim lExceptionActivities As New List(Of IMMSActivityBase)

            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSException")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSException", "MMSExceptionStartTime", "BETWEEN(" & pstrActivityStartDate & " AND " & pstrActivityEndDate & ")")
            If Not String.IsNullOrEmpty(pstrUserName) Then
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "CreationUser", " IN (" & pstrUserName & ") ")
            End If
            If Not String.IsNullOrEmpty(pstrMachineUID) Then
                ' End2ToEnd1 walks from the exception to the machine at End1 of
                ' MMSMachineException, the reverse of the login and execute relations.
                SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSMachineException", ExpandRelationDirection.End2ToEnd1, "IObject~UID~=~" & pstrMachineUID)
            End If
            Dim objExceptions As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()

            If objExceptions.Count > 0 Then
                Dim objEnumerator As IObjectEnumerator
                objEnumerator = CType(objExceptions, IObjectDictionary).GetEnumerator()
                Do While objEnumerator.MoveNext
                    ' Exceptions reuse the CreatedObject activity type, so Serialize writes them
                    ' through MMSActivityObject like any created object.
                    Dim objActivity As New MMSActivityObject(MMSActvityTypes.CreatedObject)
                    objActivity.IObject = objEnumerator.Value
                    objActivity.OBJDEFUID = objEnumerator.Value.ClassDefinitionUID
                    objActivity.OBJNAME = objEnumerator.Value.Name
                    ' CREATIONDATE is filled from the exception's start time rather than the
                    ' object's creation stamp, so the activity sorts by when the exception began.
                    objActivity.CREATIONDATE = objEnumerator.Value.Interfaces("IMMSException").Properties("MMSExceptionStartTime").ToDisplayValue
                    objActivity.CREATIONUSER = objEnumerator.Value.CreationUser
                    lExceptionActivities.Add(objActivity)
                Loop
                objEnumerator = Nothing
            End If

            Return lExceptionActivities
        End Function

        ''' <summary>
        ''' Same pattern as GetExceptionActivities, for MMSInService objects linked over
        ''' MMSMachineInService. Each activity is dated by MMSInServiceStartTime.
        ''' </summary>
        Private Function GetInServiceActivities(pstrMachineUID As String, pstrUserName As String, pstrActivityStartDate As String, pstrActivityEndDate As String) As List(Of IMMSActivityBase)
            Dim lInServiceActivities As New List(Of IMMSActivityBase)

            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSInService")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSInService", "MMSInServiceStartTime", "BETWEEN(" & pstrActivityStartDate & " AND " & pstrActivityEndDate & ")")
            If Not String.IsNullOrEmpty(pstrUserName) Then
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "CreationUser", " IN (" & pstrUserName & ") ")
            End If
            If Not String.IsNullOrEmpty(pstrMachineUID) Then
                SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSMachineInService", ExpandRelationDirection.End2ToEnd1, "IObject~UID~=~" & pstrMachineUID)
            End If
            Dim objInServices As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()

            If objInServices.Count > 0 Then
                Dim objEnumerator As IObjectEnumerator
                objEnumerator = CType(objInServices, IObjectDictionary).GetEnumerator()
                Do While objEnumerator.MoveNext
                    ' In-service records also use the CreatedObject type so they share
                    ' MMSActivityObject serialization.
                    Dim objActivity As New MMSActivityObject(MMSActvityTypes.CreatedObject)
                    objActivity.IObject = objEnumerator.Value
                    objActivity.OBJDEFUID = objEnumerator.Value.ClassDefinitionUID
                    objActivity.OBJNAME = objEnumerator.Value.Name
                    objActivity.CREATIONDATE = objEnumerator.Value.Interfaces("IMMSInService").Properties("MMSInServiceStartTime").ToDisplayValue
                    objActivity.CREATIONUSER = objEnumerator.Value.CreationUser
                    lInServiceActivities.Add(objActivity)
                Loop
                objEnumerator = Nothing
            End If

            Return lInServiceActivities
        End Function

#End Region 'Machine Activities

#Region " User Activities "

        ''' <summary>
        ''' Builds the timeline for one user or a comma list of users. An empty name means everyone.
        ''' It covers logins, creations, terminations and new property values, each gated by the
        ''' keyword filter and timed separately, then de-duplicates and sorts the result into
        ''' mobjAllActivities.
        ''' </summary>
        Protected Sub GetActivitiesForUser(pstrUserName As String, pstrActivityStartDate As String, pstrActivityEndDate As String)
            Dim objAllActivities As New List(Of IMMSActivityBase)
            mstrActivityStartDate = pstrActivityStartDate
            mstrActivityEndDate = pstrActivityEndDate
            Dim strClassesList As String = String.Empty
            Dim strRelDefUIDList As String = String.Empty
            Dim sw As Stopwatch = New Stopwatch()

            sw.Start()
            If CheckActivityContinue("Login") Then
                strClassesList = GetClassDefList("Login")
                ' An empty machine UID leaves login records unrestricted by machine, so both plain
                ' and machine logins for the user are included.
                Dim lLoginActivities As List(Of IMMSActivityBase) = GetLoginActivities(String.Empty, pstrUserName, pstrActivityStartDate, pstrActivityEndDate)
                If lLoginActivities IsNot Nothing AndAlso lLoginActivities.Count > 0 Then
                    objAllActivities.AddRange(CType(lLoginActivities, IEnumerable(Of IMMSActivityBase)))
                End If
            End If
            sw.Stop()
            Tracing.Info(Diagnostics.TracingTypes.BusinessLogicLayer, "Time to get login activities: " & sw.Elapsed.ToString)

            ' "All" falls through to the default branches of GetClassDefList and GetRelDefUIDList.
            ' The class list includes SPFSchedulerTask, and the relation list excludes the factory
            ' relation types.
            strClassesList = GetClassDefList("All")
            strRelDefUIDList = GetRelDefUIDList("All", False)

            If CheckActivityContinue("Create") Then
                sw = New Stopwatch()
                sw.Start()
                ' Also pulls the machine create activities for all machines, through
                ' GetCreateActivitiesForMachine.
                GetCreatedActivities(objAllActivities, pstrUserName, strClassesList, strRelDefUIDList, pstrActivityStartDate, pstrActivityEndDate)
                sw.Stop()
                Tracing.Info(Diagnostics.TracingTypes.BusinessLogicLayer, "Time to get create activities: " & sw.Elapsed.ToString)
            End If

            If CheckActivityContinue("Delete") Then
                sw = New Stopwatch()
                sw.Start()
                GetTerminatedActivities(objAllActivities, pstrUserName, strClassesList, strRelDefUIDList, pstrActivityStartDate, pstrActivityEndDate)
                sw.Stop()
                Tracing.Info(Diagnostics.TracingTypes.BusinessLogicLayer, "Time to get delete activities: " & sw.Elapsed.ToString)
            End If

            If CheckActivityContinue("Update") Then
                ' The update pass uses the default class list without SPFSchedulerTask, because
                ' pbForUpdate is True.
                strClassesList = GetClassDefList("All", True)

                sw = New Stopwatch()
                sw.Start()
                ' Only newly written property values are reported here. GetUpdatedActivities does
                ' not query terminated property values.
                GetUpdatedActivities(objAllActivities, pstrUserName, strClassesList, pstrActivityStartDate, pstrActivityEndDate)
                sw.Stop()
                Tracing.Info(Diagnostics.TracingTypes.BusinessLogicLayer, "Time to get update activities: " & sw.Elapsed.ToString)
            End If

            ' This is the count before de-duplication in MMSActivitiesSort.
            Tracing.Info(Diagnostics.TracingTypes.BusinessLogicLayer, "Total number of activities: " & objAllActivities.Count)

            sw = New Stopwatch()
            sw.Start()
            mobjAllActivities = MMSActivitiesSort(objAllActivities)
            sw.Stop()
            Tracing.Info(Diagnostics.TracingTypes.BusinessLogicLayer, "Time to sort activities: " & sw.Elapsed.ToString)
        End Sub

#End Region 'User Activities

#Region " Notification "

        ''' <summary>
        ''' Fills mobjAllActivities with factory notifications. A list held in NotificationCache for
        ''' the factory UID is used as is. Otherwise the list is built by OnGetNotification and
        ''' sorted.
        ''' </summary>
        Public Sub GetNotificationsForFactory(pstrFactoryUID As String, pstrNotificationStartDate As String, pstrNotificationEndDate As String)
            mstrActivityStartDate = pstrNotificationStartDate
            mstrActivityEndDate = pstrNotificationEndDate
            ' A Nothing result means no cached list exists for this factory, which triggers a
            ' fresh query.
            Dim objAllActivities As List(Of IMMSActivityBase) = NotificationCache.GetNotifications(pstrFactoryUID)

            If objAllActivities Is Nothing Then
                objAllActivities = New List(Of IMMSActivityBase)
                OnGetNotification(objAllActivities, pstrFactoryUID, pstrNotificationStartDate, pstrNotificationEndDate)

                mobjAllActivities = MMSActivitiesSort(objAllActivities)
            Else
                ' The cached list is neither re-sorted nor de-duplicated, so it must already be in
                ' the wanted order.
                mobjAllActivities = objAllActivities
            End If
        End Sub
        ''' <summary>
        ''' Collects notification activities for one factory with inclusive window bounds: created
        ''' MMSMachine and MMSException objects in the factory's CONFIG, terminated MMSMachine
        ''' objects in it, and terminated machine relations from the factory or any factory in its
        ''' expanded tree.
        ''' </summary>
        Private Sub OnGetNotification(pobjAllActivities As List(Of IMMSActivityBase), pstrFactoryUID As String, pstrNotificationStartDate As String, pstrNotificationEndDate As String)
            Dim objSPFSQL As New SPFSQL

            objSPFSQL.AppendLine(GetObjectsSelectFrom("DATAOBJ", "o"))
            objSPFSQL.AppendLine(" WHERE ")
            ' Unlike the user and machine queries, both bounds are inclusive here (>= and <=).
            objSPFSQL.AppendLine(" o.CREATIONDATE >= '" & EscapeSQLValue(pstrNotificationStartDate) & "' AND o.CREATIONDATE <= '" & EscapeSQLValue(pstrNotificationEndDate) & "' ")
            ' Only rows whose TERMINATIONDATE equals the fixed open-ended literal are kept, so an
            ' object created and terminated inside the window is not listed as created.
            objSPFSQL.AppendLine(" AND o.TERMINATIONDATE = '9999/12/31-23:59:59:999' ")
            objSPFSQL.AppendLine(" AND o.OBJDEFUID IN ('MMSMachine', 'MMSException') ")
            ' CONFIG must equal the factory UID exactly. Objects in sub-factories are not covered
            ' by this query.
            objSPFSQL.Append(" AND o.CONFIG = '" & EscapeSQLValue(pstrFactoryUID) & "' ")
            Dim objDataTable As DataTable = OnExecuteDataTable(objSPFSQL)
            Dim objActivities As List(Of IMMSActivityBase) = ConvertDataTable(MMSActvityTypes.CreatedObject, objDataTable)
            If objActivities IsNot Nothing AndAlso objActivities.Count > 0 Then
                pobjAllActivities.AddRange(objActivities)
            End If

            'get the terminated objects for configuration/factory
            objSPFSQL = New SPFSQL
            ' Terminated machines use alias o2 but the same object column list, so
            ' ConvertDataTable reads them like any object row.
            objSPFSQL.AppendLine(GetObjectsSelectFrom("DATAOBJ", "o2"))
            objSPFSQL.AppendLine(" WHERE ")
            objSPFSQL.AppendLine(" o2.TERMINATIONDATE >= '" & EscapeSQLValue(pstrNotificationStartDate) & "' AND o2.TERMINATIONDATE <= '" & EscapeSQLValue(pstrNotificationEndDate) & "' ")
            objSPFSQL.AppendLine(" AND o2.OBJDEFUID = 'MMSMachine' ")
            objSPFSQL.Append(" AND o2.CONFIG = '" & EscapeSQLValue(pstrFactoryUID) & "' ")

            objDataTable = OnExecuteDataTable(objSPFSQL)
            objActivities = ConvertDataTable(MMSActvityTypes.TerminatedObject, objDataTable)
            If objActivities IsNot Nothing AndAlso objActivities.Count > 0 Then
                pobjAllActivities.AddRange(objActivities)
            End If

            Dim objFactoryUIDs As New System.Collections.Specialized.StringCollection
            objFactoryUIDs.Add(pstrFactoryUID)
            Dim objAllFactorieUIDs As System.Collections.Specialized.StringCollection = Nothing
            Dim objDBQueryUtilities As New MMSDBQueryUtilities
            ' objAllFactorieUIDs starts as Nothing and is read below, so the code depends on
            ' ExpandFactoryTree setting it from the starting factory collection.
            objDBQueryUtilities.ExpandFactoryTree(objFactoryUIDs, objAllFactorieUIDs)

            'get the terminated relations for configuration
            objSPFSQL = New SPFSQL
            objSPFSQL.AppendLine(GetRelationAndObjectSelect())
            objSPFSQL.AppendLine("FROM DATAREL r, DATAOBJ o, DATAOBJ o2")
            objSPFSQL.AppendLine(" WHERE ")
            objSPFSQL.AppendLine(" r.TERMINATIONDATE >= '" & EscapeSQLValue(pstrNotificationStartDate) & "' AND r.TERMINATIONDATE <= '" & EscapeSQLValue(pstrNotificationEndDate) & "'")
            objSPFSQL.AppendLine(" AND r.UID1 = o.OBJUID AND r.UID2 = o2.OBJUID ")
            ' Only machine-membership relation types are considered, with End1 being the factory
            ' or sub-factory.
            objSPFSQL.AppendLine(" AND r.DEFUID IN ('MMSSubFactoryMachines', 'MMSFactoryMachines') ")
            objSPFSQL.AppendLine(" AND r.UID1 IN (")
            ' The factory UIDs are passed as bind values under the name FACTORIESUID, not as
            ' quoted literals, so the list length does not change the escaping.
            mobjDBProvider.AppendInListBindValues(objSPFSQL, objAllFactorieUIDs.Cast(Of String), "FACTORIESUID")
            objSPFSQL.Append(")")
            objDataTable = OnExecuteDataTable(objSPFSQL)
            Dim objTerminatedRels As List(Of IMMSActivityBase) = ConvertDataTable(MMSActvityTypes.TerminatedRelation, objDataTable)
            If objTerminatedRels IsNot Nothing AndAlso objTerminatedRels.Count > 0 Then
                pobjAllActivities.AddRange(objTerminatedRels)
            End If
        End Sub
        ''' <summary>
        ''' De-duplicates by GetKey and sorts with MMSActivityComparer using meActivityOrder. When
        ''' two activities share a key, the first in input order is kept. For example, a machine
        ''' login returned twice, once through the user pass and once through the machine pass,
        ''' appears once.
        ''' </summary>
        Private Function MMSActivitiesSort(pobjActivites As List(Of IMMSActivityBase)) As List(Of IMMSActivityBase)
            Dim lSortedActivites As New List(Of IMMSActivityBase)

            Dim lTempActivities As New Hashtable
            Dim objEnumerator As IEnumerator = pobjActivites.GetEnumerator
            Dim objActivity As MMSActivityBase
            Dim strKey As String
            'merge IDV
            While objEnumerator.MoveNext
                ' The cast requires every item to derive from MMSActivityBase, because GetKey is
                ' called on that class and not on the interface.
                objActivity = CType(objEnumerator.Current, MMSActivityBase)
                strKey = objActivity.GetKey
                If Not lTempActivities.ContainsKey(strKey) Then
                    lTempActivities.Add(strKey, objActivity)
                End If
            End While

            ' Hashtable enumeration order is arbitrary, so the sort below is what gives the output
            ' its order.
            For Each objDictionaryEntry As DictionaryEntry In lTempActivities
                lSortedActivites.Add(CType(objDictionaryEntry.Value, IMMSActivityBase))
            Next

            ' sort
            Dim objComparer As IComparer(Of IMMSActivityBase) = New MMSActivityComparer(meActivityOrder)
            ' List.Sort is not stable, so activities the comparer rates equal may come out in any
            ' order.
            lSortedActivites.Sort(objComparer)

            Return lSortedActivites
        End Function
#End Region 'Notification

#Region " OnExecuteDataTable "

        ''' <summary>
        ''' Traces the full SQL text at verbose level before running it, so a query can be inspected
        ''' in the trace log.
        ''' </summary>
        Private Function OnExecuteDataTable(pobjSPFSQL As SPFSQL) As DataTable
            Tracing.Verbose(TracingTypes.BusinessLogicLayer, pobjSPFSQL.ToString)
            Return ExecuteDataTable(pobjSPFSQL)
        End Function
#End Region 'OnExecuteDataTable

#Region " Activity Methods "

        ''' <summary>
        ''' Appends created-object and created-relation activities for the given classes and
        ''' relation types. It then appends the two factory relation types and SPFFileComposition
        ''' relations ending at an MMSProgram, and finally the machine create activities for all
        ''' machines. Each step adds to the caller's list without clearing it.
        ''' </summary>
        Protected Sub GetCreatedActivities(pobjActivityList As List(Of IMMSActivityBase), pstrUserName As String,
                    pstrClassesList As String, pstrRelDefUIDList As String, pstrCreationStartDate As String, pstrCreationEndDate As String)

            Dim objDataTable As DataTable = GetCreatedObjects(pstrUserName, pstrClassesList, pstrCreationStartDate, pstrCreationEndDate)
            Dim objActivities As List(Of IMMSActivityBase) = ConvertDataTable(MMSActvityTypes.CreatedObject, objDataTable)
            If objActivities IsNot Nothing AndAlso objActivities.Count > 0 Then
                pobjActivityList.AddRange(objActivities)
            End If

            ' DATA only: created schema relations are not included here, unlike
            ' GetTerminatedActivities, which uses BOTH.
            objDataTable = GetCreatedRelations(QueryTable.DATA, pstrUserName, pstrRelDefUIDList, pstrCreationStartDate, pstrCreationEndDate)
            objActivities = ConvertDataTable(MMSActvityTypes.CreatedRelation, objDataTable)
            If objActivities IsNot Nothing AndAlso objActivities.Count > 0 Then
                pobjActivityList.AddRange(objActivities)
            End If

            'Get MMS_Factory_Programs relations
            objDataTable = GetCreatedRelations(QueryTable.DATA, pstrUserName, "MMSFactoryPrograms", pstrCreationStartDate, pstrCreationEndDate)
            objActivities = ConvertDataTable(MMSActvityTypes.CreatedRelation, objDataTable)
            If objActivities IsNot Nothing AndAlso objActivities.Count > 0 Then
                pobjActivityList.AddRange(objActivities)
            End If

            'Get MMS_User_Factory relations
            objDataTable = GetCreatedRelations(QueryTable.DATA, pstrUserName, "MMSUserFactory", pstrCreationStartDate, pstrCreationEndDate)
            objActivities = ConvertDataTable(MMSActvityTypes.CreatedRelation, objDataTable)
            If objActivities IsNot Nothing AndAlso objActivities.Count > 0 Then
                pobjActivityList.AddRange(objActivities)
            End If

            ' Limits SPFFileComposition relations to those whose End2 is an MMSProgram, so only
            ' files attached to programs appear. End1 is not filtered.
            objDataTable = GetCreatedRelations(QueryTable.DATA, pstrUserName, "SPFFileComposition", pstrCreationStartDate, pstrCreationEndDate, "", "MMSProgram")
            objActivities = ConvertDataTable(MMSActvityTypes.CreatedRelation, objDataTable)
            If objActivities IsNot Nothing AndAlso objActivities.Count > 0 Then
                pobjActivityList.AddRange(objActivities)
            End If

            ' Empty machine UID and name cover all machines. The mbIsNotification flag still
            ' decides which parts run.
            GetCreateActivitiesForMachine(pobjActivityList, String.Empty, String.Empty, pstrUserName, pstrCreationStartDate, pstrCreationEndDate)

        End Sub

        ''' <summary>
        ''' Returns created objects in the window from DATAOBJ, limited to the configuration levels
        ''' or unconfigured rows, merged with created SCHEMAOBJ rows, which have no configuration
        ''' filter. Class and user filters apply to both.
        ''' </summary>
        Protected Function GetCreatedObjects(pstrUserName As String, pstrClassesList As String,
                pstrCreationStartDate As String, pstrCreationEndDate As String) As DataTable

            'Get all instance objects created from odf files
            Dim objSPFSQL As New SPFSQL
            objSPFSQL.AppendLine(GetObjectsSelectFrom("DATAOBJ", "o"))
            objSPFSQL.AppendLine(" WHERE ")
            objSPFSQL.AppendLine(" o.CREATIONDATE > '" & EscapeSQLValue(pstrCreationStartDate) & "' AND o.CREATIONDATE < '" & EscapeSQLValue(pstrCreationEndDate) & "' ")
            If Not String.IsNullOrEmpty(pstrUserName) Then
                objSPFSQL.AppendLine(" AND " & GetUserCriteria("o", "CREATIONUSER", pstrUserName))
            End If
            If Not String.IsNullOrEmpty(pstrClassesList) Then
                objSPFSQL.AppendLine(" AND o.OBJDEFUID IN (" & ConvertListStringToStringList(pstrClassesList) & ") ")
            End If
            ' GetConfigUIDSet returns already quoted UIDs, so the set can be placed directly
            ' inside IN (…). Rows with blank or NULL CONFIG are kept as well.
            Dim strConfigUIDSet As String = GetConfigUIDSet()
            If Not String.IsNullOrEmpty(strConfigUIDSet) Then
                objSPFSQL.AppendLine(" AND (o.CONFIG IN (" & strConfigUIDSet & ")")
                objSPFSQL.Append(" OR (o.CONFIG = '' OR o.CONFIG IS NULL))")
            End If
            Dim objDataTable As DataTable = OnExecuteDataTable(objSPFSQL)

            'Get all the schema objects created from odf files
            objSPFSQL = New SPFSQL
            ' Schema objects are queried without a CONFIG condition.
            objSPFSQL.AppendLine(GetObjectsSelectFrom("SCHEMAOBJ", "o"))
            objSPFSQL.AppendLine(" WHERE ")
            objSPFSQL.AppendLine(" o.CREATIONDATE > '" & EscapeSQLValue(pstrCreationStartDate) & "' AND o.CREATIONDATE < '" & EscapeSQLValue(pstrCreationEndDate) & "'")
            If Not String.IsNullOrEmpty(pstrUserName) Then
                objSPFSQL.AppendLine(" AND " & GetUserCriteria("o", "CREATIONUSER", pstrUserName))
            End If
            If Not String.IsNullOrEmpty(pstrClassesList) Then
                objSPFSQL.AppendLine(" AND o.OBJDEFUID IN (" & ConvertListStringToStringList(pstrClassesList) & ")")
            End If
            Dim objDataTableSchema As DataTable = OnExecuteDataTable(objSPFSQL)
            ' Merge appends the schema rows into the instance table, and the method returns that
            ' combined table.
            objDataTable.Merge(objDataTableSchema)

            Return objDataTable
        End Function

        ''' <summary>
        ''' Returns created relations in the window with both end objects' names and classes. DATA,
        ''' SCHEMA or BOTH choose which table sets are queried, and BOTH merges the schema rows
        ''' after the data rows. It returns Nothing only when peQueryTable is none of these values.
        ''' </summary>
        Protected Function GetCreatedRelations(peQueryTable As QueryTable, pstrUserName As String, pstrRelDefUIDList As String,
                    pstrCreationStartDate As String, pstrCreationEndDate As String, pstrOBJDEFUID1List As String, pstrOBJDEFUID2List As String) As DataTable
            Dim objSPFSQL As New SPFSQL
            Dim objDataTable As DataTable = Nothing

            ' The non-short-circuit Or is harmless here, because both sides only compare enum
            ' values.
            If peQueryTable = QueryTable.BOTH Or peQueryTable = QueryTable.DATA Then
                objSPFSQL.AppendLine(GetRelationAndObjectSelect())
                objSPFSQL.AppendLine("FROM DATAREL r, DATAOBJ o, DATAOBJ o2")
                objSPFSQL.AppendLine(" WHERE ")
                objSPFSQL.AppendLine(" r.CREATIONDATE > '" & EscapeSQLValue(pstrCreationStartDate) & "' AND r.CREATIONDATE < '" & EscapeSQLValue(pstrCreationEndDate) & "'")
                objSPFSQL.AppendLine(" AND r.UID1 = o.OBJUID AND r.UID2 = o2.OBJUID ")
                If Not String.IsNullOrEmpty(pstrUserName) Then
                    objSPFSQL.AppendLine(" AND " & GetUserCriteria("r", "CREATIONUSER", pstrUserName))
                End If
                ' The configuration set is computed once per call and reused for the End1 and End2
                ' filters below.
                Dim strConfigUIDSet As String = GetConfigUIDSet()
                If Not String.IsNullOrEmpty(pstrRelDefUIDList) Then
                    ' The two factory relation types are matched by exact string, so they must be
                    ' passed alone. MMSFactoryPrograms restricts End1 to a configuration level
                    ' UID, and MMSUserFactory restricts End2.
                    If pstrRelDefUIDList = "MMSFactoryPrograms" Then
                        objSPFSQL.AppendLine(" AND r.DEFUID = 'MMSFactoryPrograms' ")
                        If Not String.IsNullOrEmpty(strConfigUIDSet) Then
                            objSPFSQL.AppendLine(" AND o.OBJUID IN (" & strConfigUIDSet & ") ")
                        End If
                    ElseIf pstrRelDefUIDList = "MMSUserFactory" Then
                        objSPFSQL.AppendLine(" AND r.DEFUID = 'MMSUserFactory' ")
                        If Not String.IsNullOrEmpty(strConfigUIDSet) Then
                            objSPFSQL.AppendLine(" AND o2.OBJUID IN (" & strConfigUIDSet & ") ")
                        End If
                    Else
                        ' Any other value, including a single unrelated type, is treated as a
                        ' comma list and quoted element by element.
                        objSPFSQL.AppendLine(" AND r.DEFUID IN (" & ConvertListStringToStringList(pstrRelDefUIDList) & ")")
                    End If
                End If


                If Not String.IsNullOrEmpty(pstrOBJDEFUID1List) Then
                    objSPFSQL.AppendLine(" AND o.OBJDEFUID IN (" & ConvertListStringToStringList(pstrOBJDEFUID1List) & ")")
                End If

                ' The End1 object must belong to a configuration level or have no configuration.
                ' The same rule follows for End2, so a relation needs both ends in scope.
                If Not String.IsNullOrEmpty(strConfigUIDSet) Then
                    objSPFSQL.AppendLine(" AND (o.CONFIG IN (" & strConfigUIDSet & ")")
                    objSPFSQL.Append(" OR (o.CONFIG = '' OR o.CONFIG IS NULL))")
                End If

                If Not String.IsNullOrEmpty(pstrOBJDEFUID2List) Then
                    objSPFSQL.AppendLine(" AND o2.OBJDEFUID IN (" & ConvertListStringToStringList(pstrOBJDEFUID2List) & ")")
                End If

                If Not String.IsNullOrEmpty(strConfigUIDSet) Then
                    objSPFSQL.AppendLine(" AND (o2.CONFIG IN (" & strConfigUIDSet & ")")
                    objSPFSQL.Append(" OR (o2.CONFIG = '' OR o2.CONFIG IS NULL))")
                End If

                ' This branch runs ExecuteDataTable directly, so its SQL is not traced, unlike the
                ' schema branch below.
                objDataTable = ExecuteDataTable(objSPFSQL)
            End If

            ' The schema side applies no configuration filter and has no factory special cases.
            If peQueryTable = QueryTable.BOTH Or peQueryTable = QueryTable.SCHEMA Then
                objSPFSQL = New SPFSQL
                objSPFSQL.AppendLine(GetRelationAndObjectSelect())
                objSPFSQL.AppendLine("FROM SCHEMAREL r, SCHEMAOBJ o, SCHEMAOBJ o2")
                objSPFSQL.AppendLine(" WHERE ")
                objSPFSQL.AppendLine(" r.CREATIONDATE > '" & EscapeSQLValue(pstrCreationStartDate) & "' AND r.CREATIONDATE < '" & EscapeSQLValue(pstrCreationEndDate) & "'")
                objSPFSQL.AppendLine(" AND r.UID1 = o.OBJUID AND r.UID2 = o2.OBJUID ")

                If Not String.IsNullOrEmpty(pstrUserName) Then
                    objSPFSQL.AppendLine(" AND " & GetUserCriteria("r", "CREATIONUSER", pstrUserName))
                End If

                If Not String.IsNullOrEmpty(pstrRelDefUIDList) Then
                    objSPFSQL.AppendLine(" AND r.DEFUID IN (" & ConvertListStringToStringList(pstrRelDefUIDList) & ")")
                End If

                If Not String.IsNullOrEmpty(pstrOBJDEFUID1List) Then
                    objSPFSQL.AppendLine(" AND o.OBJDEFUID IN (" & ConvertListStringToStringList(pstrOBJDEFUID1List) & ")")
                End If

                If Not String.IsNullOrEmpty(pstrOBJDEFUID2List) Then
                    objSPFSQL.AppendLine(" AND o2.OBJDEFUID IN (" & ConvertListStringToStringList(pstrOBJDEFUID2List) & ")")
                End If

                ' When only SCHEMA is requested, objDataTable is still Nothing and the schema
                ' result becomes the table. Otherwise the schema result is merged into it.
                If objDataTable Is Nothing Then
                    objDataTable = OnExecuteDataTable(objSPFSQL)
                Else
                    objDataTable.Merge(OnExecuteDataTable(objSPFSQL))
                End If
            End If

            Return objDataTable
        End Function

        ''' <summary>
        ''' Convenience overload with no End1 or End2 class filter.
        ''' </summary>
        Protected Function GetCreatedRelations(peQueryTable As QueryTable, pstrUserName As String, pstrRelDefUIDList As String,
                    pstrCreationStartDate As String, pstrCreationEndDate As String) As DataTable
            Return GetCreatedRelations(peQueryTable, pstrUserName, pstrRelDefUIDList, pstrCreationStartDate, pstrCreationEndDate, "", "")
        End Function

        ''' <summary>
        ''' Appends terminated-object activities, then terminated relations from both data and
        ''' schema tables, then terminated SPFFileComposition relations ending at an MMSProgram.
        ''' Terminations are attributed through TERMINATIONUSER in each query.
        ''' </summary>
        Protected Sub GetTerminatedActivities(pobjActivityList As List(Of IMMSActivityBase), pstrUserName As String,
              pstrClassesList As String, pstrRelDefUIDList As String, pstrTerminationStartDate As String, pstrTerminationEndDate As String)

            'Get terminated objects
            Dim objDataTable As DataTable = GetTerminatedObjects(pstrUserName, pstrClassesList,
                    pstrTerminationStartDate, pstrTerminationEndDate)
            Dim objActivities As List(Of IMMSActivityBase) = ConvertDataTable(MMSActvityTypes.TerminatedObject, objDataTable)
            If objActivities IsNot Nothing AndAlso objActivities.Count > 0 Then
                pobjActivityList.AddRange(objActivities)
            End If


            'Get terminated relations
            objDataTable = GetTerminatedRelations(QueryTable.BOTH, pstrUserName, pstrRelDefUIDList, pstrTerminationStartDate, pstrTerminationEndDate)
            objActivities = ConvertDataTable(MMSActvityTypes.TerminatedRelation, objDataTable)
            If objActivities IsNot Nothing AndAlso objActivities.Count > 0 Then
                pobjActivityList.AddRange(objActivities)
            End If

            'And terminated relations between MMSprogram and SPFFileComposition
            objDataTable = GetTerminatedRelations(QueryTable.DATA, pstrUserName, "SPFFileComposition",
                                pstrTerminationStartDate, pstrTerminationEndDate, "", "MMSProgram")
            objActivities = ConvertDataTable(MMSActvityTypes.TerminatedRelation, objDataTable)
            If objActivities IsNot Nothing AndAlso objActivities.Count > 0 Then
                pobjActivityList.AddRange(objActivities)
            End If
        End Sub

        ''' <summary>
        ''' Mirror of GetCreatedObjects using TERMINATIONDATE and TERMINATIONUSER. Data rows are
        ''' limited to the configuration levels or unconfigured rows, and schema rows are not
        ''' limited by configuration. The two results are merged.
        ''' </summary>
        Protected Function GetTerminatedObjects(pstrUserName As String, pstrClassesList As String,
                pstrTerminationStartDate As String, pstrTerminationEndDate As String) As DataTable

            'Get all instance objects terminated from odf files
            Dim objSPFSQL As New SPFSQL()
            objSPFSQL.AppendLine(GetObjectsSelectFrom("DATAOBJ", "o"))
            objSPFSQL.AppendLine(" WHERE ")
            objSPFSQL.AppendLine(" o.TERMINATIONDATE > '" & EscapeSQLValue(pstrTerminationStartDate) & "' AND o.TERMINATIONDATE < '" & EscapeSQLValue(pstrTerminationEndDate) & "'")
            If Not String.IsNullOrEmpty(pstrUserName) Then
                objSPFSQL.AppendLine(" AND " & GetUserCriteria("o", "TERMINATIONUSER", pstrUserName))
            End If
            If Not String.IsNullOrEmpty(pstrClassesList) Then
                objSPFSQL.AppendLine(" AND o.OBJDEFUID IN (" & ConvertListStringToStringList(pstrClassesList) & ")")
            End If
            Dim strConfigUIDSet As String = GetConfigUIDSet()
            If Not String.IsNullOrEmpty(strConfigUIDSet) Then
                objSPFSQL.AppendLine(" AND (o.CONFIG IN (" & strConfigUIDSet & ")")
                objSPFSQL.Append(" OR (o.CONFIG = '' OR o.CONFIG IS NULL))")
            End If
            Dim objDataTable As DataTable = OnExecuteDataTable(objSPFSQL)

            'Get all the schema objects terminated from odf files
            objSPFSQL = New SPFSQL
            objSPFSQL.AppendLine(GetObjectsSelectFrom("SCHEMAOBJ", "o"))
            objSPFSQL.AppendLine(" WHERE ")
            objSPFSQL.AppendLine(" o.TERMINATIONDATE > '" & EscapeSQLValue(pstrTerminationStartDate) & "' AND o.TERMINATIONDATE < '" & EscapeSQLValue(pstrTerminationEndDate) & "'")

            If Not String.IsNullOrEmpty(pstrUserName) Then
                objSPFSQL.AppendLine(" AND " & GetUserCriteria("o", "TERMINATIONUSER", pstrUserName))
            End If

            If Not String.IsNullOrEmpty(pstrClassesList) Then
                objSPFSQL.AppendLine(" AND o.OBJDEFUID IN (" & ConvertListStringToStringList(pstrClassesList) & ")")
            End If
            Dim objDataTableSchema As DataTable = OnExecuteDataTable(objSPFSQL)
            objDataTable.Merge(objDataTableSchema)

            Return objDataTable
        End Function

        ''' <summary>
        ''' Mirror of GetCreatedRelations using termination columns, without the MMSFactoryPrograms
        ''' and MMSUserFactory special cases. Every relation list is quoted element by element, and
        ''' both branches run through OnExecuteDataTable.
        ''' </summary>
        Protected Function GetTerminatedRelations(peQueryTable As QueryTable, pstrUserName As String, pstrRelDefUIDList As String,
                    pstrTerminationStartDate As String, pstrTerminationEndDate As String, pstrOBJDEFUID1List As String, pstrOBJDEFUID2List As String) As DataTable

            Dim objSPFSQL As New SPFSQL
            Dim objDataTable As DataTable = Nothing

            If peQueryTable = QueryTable.BOTH Or peQueryTable = QueryTable.DATA Then
                objSPFSQL.AppendLine(GetRelationAndObjectSelect())
                objSPFSQL.AppendLine("FROM DATAREL r, DATAOBJ o, DATAOBJ o2")
                objSPFSQL.AppendLine(" WHERE ")
                objSPFSQL.AppendLine(" r.TERMINATIONDATE > '" & EscapeSQLValue(pstrTerminationStartDate) & "' AND r.TERMINATIONDATE < '" & EscapeSQLValue(pstrTerminationEndDate) & "'")
                objSPFSQL.AppendLine(" AND r.UID1 = o.OBJUID AND r.UID2 = o2.OBJUID ")

                If Not String.IsNullOrEmpty(pstrUserName) Then
                    objSPFSQL.AppendLine(" AND " & GetUserCriteria("r", "TERMINATIONUSER", pstrUserName))
                End If

                If Not String.IsNullOrEmpty(pstrRelDefUIDList) Then
                    objSPFSQL.AppendLine(" AND r.DEFUID IN (" & ConvertListStringToStringList(pstrRelDefUIDList) & ")")
                End If

                If Not String.IsNullOrEmpty(pstrOBJDEFUID1List) Then
                    objSPFSQL.AppendLine(" AND o.OBJDEFUID IN (" & ConvertListStringToStringList(pstrOBJDEFUID1List) & ")")
                End If

                Dim strConfigUIDSet As String = GetConfigUIDSet()

                If Not String.IsNullOrEmpty(strConfigUIDSet) Then
                    objSPFSQL.AppendLine(" AND (o.CONFIG IN (" & strConfigUIDSet & ")")
                    objSPFSQL.Append(" OR (o.CONFIG = '' OR o.CONFIG IS NULL))")
                End If

                If Not String.IsNullOrEmpty(pstrOBJDEFUID2List) Then
                    objSPFSQL.AppendLine(" AND o2.OBJDEFUID IN (" & ConvertListStringToStringList(pstrOBJDEFUID2List) & ")")
                End If

                If Not String.IsNullOrEmpty(strConfigUIDSet) Then
                    objSPFSQL.AppendLine(" AND (o2.CONFIG IN (" & strConfigUIDSet & ")")
                    objSPFSQL.Append(" OR (o2.CONFIG = '' OR o2.CONFIG IS NULL))")
                End If

                objDataTable = OnExecuteDataTable(objSPFSQL)
            End If

            If peQueryTable = QueryTable.BOTH Or peQueryTable = QueryTable.SCHEMA Then
                objSPFSQL = New SPFSQL
                objSPFSQL.AppendLine(GetRelationAndObjectSelect())
                objSPFSQL.AppendLine("FROM SCHEMAREL r, SCHEMAOBJ o, SCHEMAOBJ o2")
                objSPFSQL.AppendLine(" WHERE ")
                objSPFSQL.AppendLine(" r.TERMINATIONDATE > '" & EscapeSQLValue(pstrTerminationStartDate) & "' AND r.TERMINATIONDATE < '" & EscapeSQLValue(pstrTerminationEndDate) & "'")
                objSPFSQL.AppendLine(" AND r.UID1 = o.OBJUID AND r.UID2 = o2.OBJUID ")

                If Not String.IsNullOrEmpty(pstrUserName) Then
                    objSPFSQL.AppendLine(" AND " & GetUserCriteria("r", "TERMINATIONUSER", pstrUserName))
                End If

                If Not String.IsNullOrEmpty(pstrRelDefUIDList) Then
                    objSPFSQL.AppendLine(" AND r.DEFUID IN (" & ConvertListStringToStringList(pstrRelDefUIDList) & ")")
                End If

                If Not String.IsNullOrEmpty(pstrOBJDEFUID1List) Then
                    objSPFSQL.AppendLine(" AND o.OBJDEFUID IN (" & ConvertListStringToStringList(pstrOBJDEFUID1List) & ")")
                End If

                If Not String.IsNullOrEmpty(pstrOBJDEFUID2List) Then
                    objSPFSQL.AppendLine(" AND o2.OBJDEFUID IN (" & ConvertListStringToStringList(pstrOBJDEFUID2List) & ")")
                End If

                If objDataTable Is Nothing Then
                    objDataTable = OnExecuteDataTable(objSPFSQL)
                Else
                    objDataTable.Merge(OnExecuteDataTable(objSPFSQL))
                End If
            End If

            Return objDataTable
        End Function

        ''' <summary>
        ''' Convenience overload with no End1 or End2 class filter.
        ''' </summary>
        Protected Function GetTerminatedRelations(peQueryTable As QueryTable, pstrUserName As String, pstrRelDefUIDList As String,
                    pstrTerminationStartDate As String, pstrTerminationEndDate As String) As DataTable
            Return GetTerminatedRelations(peQueryTable, pstrUserName, pstrRelDefUIDList, pstrTerminationStartDate, pstrTerminationEndDate, "", "")
        End Function

        ''' <summary>
        ''' Reports only property values written in the window, as UpdatedValueCreated activities.
        ''' Values terminated in the window are not added by this method.
        ''' </summary>
        Protected Sub GetUpdatedActivities(pobjActivityList As List(Of IMMSActivityBase), pstrUserName As String, pstrClassesList As String,
                        pstrUpdatedStartDate As String, pstrUpdatedEndDate As String)

            Dim objDataTable As DataTable = Nothing
            Dim objActivities As List(Of IMMSActivityBase) = Nothing

            'get updated objects new values
            objDataTable = GetUpdatedObjectsForNewProperties(pstrUserName, pstrClassesList, pstrUpdatedStartDate, pstrUpdatedEndDate)
            objActivities = ConvertDataTable(MMSActvityTypes.UpdatedValueCreated, objDataTable)
            If objActivities IsNot Nothing AndAlso objActivities.Count > 0 Then
                pobjActivityList.AddRange(objActivities)
            End If
        End Sub

        ''' <summary>
        ''' Finds property rows written to live objects in the window. The query joins each object
        ''' to its interfaces and their properties, and keeps only properties created strictly after
        ''' the object itself. This separates later edits from the values written when the object
        ''' was made. Data rows follow the configuration rule, and schema rows do not.
        ''' </summary>
        Protected Function GetUpdatedObjectsForNewProperties(pstrUserName As String, pstrClassesList As String,
                    pstrUpdatedStartDate As String, pstrUpdatedEndDate As String) As DataTable
            'Get all instance objects updated from odf files
            Dim objSPFSQL As New SPFSQL()
            objSPFSQL.AppendLine(GetObjectPropertiesSelectFrom("DATAOBJ", "o", "i", "p"))
            objSPFSQL.AppendLine(" RIGHT OUTER JOIN ")
            objSPFSQL.AppendLine(" DATAOBJIF i ON o.OBID = i.OBJOBID LEFT OUTER JOIN ")
            objSPFSQL.AppendLine(" DATAOBJPR p ON i.OBID = p.INTERFACEOBID AND i.OBJOBID = p.OBJOBID ")
            ' Only objects whose TERMINATIONDATE equals the fixed open-ended literal are
            ' considered, so edits on later deleted objects are not reported.
            objSPFSQL.AppendLine(" WHERE o.TERMINATIONDATE = '9999/12/31-23:59:59:999'")
            If Not String.IsNullOrEmpty(pstrClassesList) Then
                objSPFSQL.AppendLine(" AND o.OBJDEFUID IN (" & ConvertListStringToStringList(pstrClassesList) & ")")
            End If
            ' Example: an object created at 10:00 whose property row is written at 10:00 is
            ' excluded, while a row written at 10:05 is included if 10:05 lies in the window.
            objSPFSQL.AppendLine(" AND o.CREATIONDATE < p.CREATIONDATE")
            If Not String.IsNullOrEmpty(pstrUserName) Then
                objSPFSQL.AppendLine(" AND " & GetUserCriteria("p", "CREATIONUSER", pstrUserName))
            End If
            Dim strConfigUIDSet As String = GetConfigUIDSet()
            If Not String.IsNullOrEmpty(strConfigUIDSet) Then
                objSPFSQL.AppendLine(" AND (o.CONFIG IN (" & strConfigUIDSet & ")")
                objSPFSQL.Append(" OR (o.CONFIG = '' OR o.CONFIG IS NULL))")
            End If
            ' The window applies to the property row's creation date, not the object's.
            objSPFSQL.AppendLine(" AND p.CREATIONDATE > '" & EscapeSQLValue(pstrUpdatedStartDate) & "' AND p.CREATIONDATE < '" & EscapeSQLValue(pstrUpdatedEndDate) & "'")
            Dim objDataTable As DataTable = OnExecuteDataTable(objSPFSQL)

            'Get all the schema objects updated from odf files (based on properties updated)
            objSPFSQL = New SPFSQL
            objSPFSQL.AppendLine(GetObjectPropertiesSelectFrom("SCHEMAOBJ", "o", "i", "p"))
            objSPFSQL.AppendLine(" RIGHT OUTER JOIN ")
            objSPFSQL.AppendLine(" SCHEMAOBJIF i ON o.OBID = i.OBJOBID LEFT OUTER JOIN ")
            objSPFSQL.AppendLine(" SCHEMAOBJPR p ON i.OBID = p.INTERFACEOBID AND i.OBJOBID = p.OBJOBID ")
            objSPFSQL.AppendLine(" WHERE o.TERMINATIONDATE = '9999/12/31-23:59:59:999'")
            If Not String.IsNullOrEmpty(pstrClassesList) Then
                objSPFSQL.AppendLine(" AND o.OBJDEFUID IN (" & ConvertListStringToStringList(pstrClassesList) & ")")
            End If
            objSPFSQL.AppendLine(" AND o.CREATIONDATE < p.CREATIONDATE")

            If Not String.IsNullOrEmpty(pstrUserName) Then
                objSPFSQL.AppendLine(" AND " & GetUserCriteria("p", "CREATIONUSER", pstrUserName))
            End If
            objSPFSQL.AppendLine(" AND p.CREATIONDATE > '" & EscapeSQLValue(pstrUpdatedStartDate) & "' AND p.CREATIONDATE < '" & EscapeSQLValue(pstrUpdatedEndDate) & "'")
            ' Schema property updates are appended to the same table, so the caller converts both
            ' in one pass.
            objDataTable.Merge(OnExecuteDataTable(objSPFSQL))

            Return objDataTable
        End Function

        ''' <summary>
        ''' Counterpart of GetUpdatedObjectsForNewProperties that finds property rows terminated
        ''' within the window on live objects, keeping only terminations after the object's
        ''' creation. The user filter still reads the property's CREATIONUSER.
        ''' </summary>
        Protected Function GetUpdatedObjectsForDeletedProperties(pstrUserName As String, pstrClassesList As String,
                    pstrUpdatedStartDate As String, pstrUpdatedEndDate As String) As DataTable
            'Get all instance objects updated from odf files
            Dim objSPFSQL As New SPFSQL()
            objSPFSQL.AppendLine(GetObjectPropertiesSelectFrom("DATAOBJ", "o", "i", "p"))

            objSPFSQL.AppendLine(" RIGHT OUTER JOIN ")
            objSPFSQL.AppendLine(" DATAOBJIF i ON o.OBID = i.OBJOBID LEFT OUTER JOIN ")
            objSPFSQL.AppendLine(" DATAOBJPR p ON i.OBID = p.INTERFACEOBID AND i.OBJOBID = p.OBJOBID ")
            objSPFSQL.AppendLine(" WHERE o.TERMINATIONDATE = '9999/12/31-23:59:59:999'")
            If Not String.IsNullOrEmpty(pstrClassesList) Then
                objSPFSQL.AppendLine(" AND o.OBJDEFUID IN (" & ConvertListStringToStringList(pstrClassesList) & ")")
            End If
            ' Property terminations at or before the object's creation are excluded, which keeps
            ' values replaced during creation out of the result.
            objSPFSQL.AppendLine(" AND o.CREATIONDATE < p.TERMINATIONDATE")
            If Not String.IsNullOrEmpty(pstrUserName) Then
                objSPFSQL.AppendLine(" AND " & GetUserCriteria("p", "CREATIONUSER", pstrUserName))
            End If
            Dim strConfigUIDSet As String = GetConfigUIDSet()
            If Not String.IsNullOrEmpty(strConfigUIDSet) Then
                objSPFSQL.AppendLine(" AND (o.CONFIG IN (" & strConfigUIDSet & ")")
                objSPFSQL.Append(" OR (o.CONFIG = '' OR o.CONFIG IS NULL))")
            End If
            objSPFSQL.AppendLine(" AND p.TERMINATIONDATE > '" & EscapeSQLValue(pstrUpdatedStartDate) & "' AND p.TERMINATIONDATE < '" & EscapeSQLValue(pstrUpdatedEndDate) & "'")
            Dim objDataTable As DataTable = OnExecuteDataTable(objSPFSQL)

            'Get all the schema objects updated from odf files (based on properties updated)
            objSPFSQL = New SPFSQL
            objSPFSQL.AppendLine(GetObjectPropertiesSelectFrom("SCHEMAOBJ", "o", "i", "p"))
            objSPFSQL.AppendLine(" RIGHT OUTER JOIN ")
            objSPFSQL.AppendLine(" SCHEMAOBJIF i ON o.OBID = i.OBJOBID LEFT OUTER JOIN ")
            objSPFSQL.AppendLine(" SCHEMAOBJPR p ON i.OBID = p.INTERFACEOBID AND i.OBJOBID = p.OBJOBID ")
            objSPFSQL.AppendLine(" WHERE o.TERMINATIONDATE = '9999/12/31-23:59:59:999'")
            If Not String.IsNullOrEmpty(pstrClassesList) Then
                objSPFSQL.AppendLine(" AND o.OBJDEFUID IN (" & ConvertListStringToStringList(pstrClassesList) & ")")
            End If
            objSPFSQL.AppendLine(" AND o.CREATIONDATE < p.TERMINATIONDATE")
            If Not String.IsNullOrEmpty(pstrUserName) Then
                objSPFSQL.AppendLine(" AND " & GetUserCriteria("p", "CREATIONUSER", pstrUserName))
            End If
            objSPFSQL.AppendLine(" AND p.TERMINATIONDATE > '" & EscapeSQLValue(pstrUpdatedStartDate) & "' AND p.TERMINATIONDATE < '" & EscapeSQLValue(pstrUpdatedEndDate) & "'")
            objDataTable.Merge(OnExecuteDataTable(objSPFSQL))

            Return objDataTable
        End Function

        ''' <summary>
        ''' Writes every activity in mobjAllActivities under the given node, in the sorted order.
        ''' Nothing is written when no entry point has run yet.
        ''' </summary>
        Public Overridable Sub Serialize(pobjActivitiesNode As XmlNode)
            If mobjAllActivities IsNot Nothing Then
                For Each objActivity As IMMSActivityBase In mobjAllActivities
                    Serialize(pobjActivitiesNode, objActivity)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Dispatches on ActivityType to the concrete class's own Serialize. The cast matches the
        ''' class that ConvertDataTable and the record converters create for each type, and activity
        ''' types not listed are skipped silently.
        ''' </summary>
        Private Sub Serialize(pobjActivitiesNode As XmlNode, pobjActivity As IMMSActivityBase)
            Select Case pobjActivity.ActivityType
                Case MMSActvityTypes.CreatedObject, MMSActvityTypes.TerminatedObject
                    CType(pobjActivity, MMSActivityObject).Serialize(pobjActivitiesNode)
                Case MMSActvityTypes.CreatedRelation, MMSActvityTypes.TerminatedRelation
                    CType(pobjActivity, MMSActivityRelation).Serialize(pobjActivitiesNode)
                Case MMSActvityTypes.UpdatedValueTerminated, MMSActvityTypes.UpdatedValueCreated
                    CType(pobjActivity, MMSActivityProperty).Serialize(pobjActivitiesNode)
                Case MMSActvityTypes.UserLogin, MMSActvityTypes.UserLogout
                    CType(pobjActivity, MMSActivityUserLoginLogout).Serialize(pobjActivitiesNode)
                Case MMSActvityTypes.MachineUserLogin
                    CType(pobjActivity, MMSActivityLogin).Serialize(pobjActivitiesNode)
                Case MMSActvityTypes.MachineUserLogout
                    CType(pobjActivity, MMSActivityLogout).Serialize(pobjActivitiesNode)
                Case MMSActvityTypes.MachineStartExecute
                    CType(pobjActivity, MMSActivityStartExecute).Serialize(pobjActivitiesNode)
                Case MMSActvityTypes.MachineEndExecute
                    CType(pobjActivity, MMSActivityEndExecute).Serialize(pobjActivitiesNode)
                Case MMSActvityTypes.MachineCreateReport
                    CType(pobjActivity, MMSActivityCreateReport).Serialize(pobjActivitiesNode)
            End Select
        End Sub

#End Region 'Activity Methods

#Region " BuildSelectStatement "

        ''' <summary>
        ''' Object column list shared by every object query. ConvertFromDataRow on the object
        ''' activity reads these columns, so renaming or reordering here affects every object
        ''' result.
        ''' </summary>
        Private Function GetObjectsSelect(pstrTableAlias As String) As String
            Return "SELECT " & pstrTableAlias & ".OBJNAME, " & pstrTableAlias & ".OBJDEFUID, " & pstrTableAlias & ".CREATIONDATE, " & pstrTableAlias & ".TERMINATIONDATE, " & pstrTableAlias & ".CREATIONUSER, " & pstrTableAlias & ".TERMINATIONUSER "
        End Function

        ''' <summary>
        ''' Produces "SELECT … FROM table alias", which is why callers append " WHERE " next.
        ''' </summary>
        Private Function GetObjectsSelectFrom(pstrTable As String, pstrTableAlias As String) As String
            Return GetObjectsSelect(pstrTableAlias) & "FROM " & pstrTable & " " & pstrTableAlias
        End Function

        ''' <summary>
        ''' Plain relation columns without end-object names, for a single relation table.
        ''' </summary>
        Private Function GetRelationSelect(pstrTableAlias As String) As String
            Return "SELECT " & pstrTableAlias & ".OBJUID, " & pstrTableAlias & ".UID1, " & pstrTableAlias & ".UID2, " & pstrTableAlias & ".DEFUID, " & pstrTableAlias & ".CREATIONDATE, " & pstrTableAlias & ".TERMINATIONDATE, " & pstrTableAlias & ".CREATIONUSER, " & pstrTableAlias & ".TERMINATIONUSER "
        End Function

        ''' <summary>
        ''' Hard-wired to aliases r, o and o2, so every FROM clause that uses it must declare
        ''' exactly those aliases. The End1 and End2 names and classes come back as
        ''' OBJNAME1/OBJDEFUID1 and OBJNAME2/OBJDEFUID2.
        ''' </summary>
        Private Function GetRelationAndObjectSelect() As String
            Return "SELECT r.OBJUID, r.UID1, r.UID2, r.DEFUID, r.CREATIONDATE, r.TERMINATIONDATE," & " o.OBJNAME OBJNAME1, o.OBJDEFUID OBJDEFUID1, o2.OBJNAME OBJNAME2, o2.OBJDEFUID OBJDEFUID2, r.CREATIONUSER, r.TERMINATIONUSER "
        End Function

        ''' <summary>
        ''' Produces "SELECT … FROM table alias" for relation rows without joins.
        ''' </summary>
        Private Function GetRelationSelectFrom(pstrTable As String, pstrTableAlias As String) As String
            Return GetRelationSelect(pstrTableAlias) & "FROM " & pstrTable & " " & pstrTableAlias
        End Function

        ''' <summary>
        ''' Selects both the object's and the property's CREATIONDATE and TERMINATIONDATE under the
        ''' same column names, along with the property's definition, value and users.
        ''' </summary>
        Private Function GetObjectPropertiesSelect(pstrObjectAlias As String, pstrInterfaceAlias As String, pstrPropertyAlias As String) As String
            Return "SELECT " & pstrObjectAlias & ".OBJNAME, " & pstrObjectAlias & ".OBJDEFUID, " & pstrObjectAlias & ".CREATIONDATE, " & pstrObjectAlias & ".TERMINATIONDATE, " & pstrPropertyAlias & ".PROPERTYDEFUID, " & pstrPropertyAlias & ".STRVALUE, " & pstrPropertyAlias & ".CREATIONDATE, " & pstrPropertyAlias & ".TERMINATIONDATE, " & pstrPropertyAlias & ".CREATIONUSER, " & pstrPropertyAlias & ".TERMINATIONUSER "
        End Function

        ''' <summary>
        ''' Leaves the FROM clause open after the object alias, so callers must append the interface
        ''' and property joins directly.
        ''' </summary>
        Private Function GetObjectPropertiesSelectFrom(pstrTable As String, pstrObjectAlias As String, pstrInterfaceAlias As String, pstrPropertyAlias As String) As String
            Return GetObjectPropertiesSelect(pstrObjectAlias, pstrInterfaceAlias, pstrPropertyAlias) & "FROM " & pstrTable & " " & pstrObjectAlias
        End Function

        ''' <summary>
        ''' Builds a SQL condition on the given column from a comma list of users. For example,
        ''' ("p", "CREATIONUSER", "ann,bob") gives "p.CREATIONUSER IN ('ann','bob') ". An empty user
        ''' gives an empty string, but every caller checks for that first.
        ''' </summary>
        Private Function GetUserCriteria(pstrAlias As String, pstrColumn As String, pstrUser As String) As String
            Dim strUserCriteria As String = ""

            If Not String.IsNullOrEmpty(pstrUser) Then
                ' Split always yields at least one element, so a single name also takes the IN
                ' form, for example "IN ('ann')".
                If pstrUser.Split(CChar(",")).Count > 0 Then
                    strUserCriteria = pstrAlias & "." & pstrColumn & " IN (" & ConvertListStringToStringList(pstrUser) & ") "
                Else
                    strUserCriteria = pstrAlias & "." & pstrColumn & " = '" & EscapeSQLValue(pstrUser) & "' "
                End If
            End If
            Return strUserCriteria
        End Function

#End Region 'BuildSelectStatement

#Region " Get Class List by Type "

        ''' <summary>
        ''' Overload that uses the full class list, including SPFSchedulerTask, for the default
        ''' branch.
        ''' </summary>
        Private Function GetClassDefList(pstrType As String) As String
            Return GetClassDefList(pstrType, False)
        End Function

        ''' <summary>
        ''' Maps a category word, case-insensitively, to a comma list of class definition UIDs.
        ''' LOGIN gives login records, WEB a web set, and MACHINE_END2 only MMSBatchProgram. Every
        ''' other word, such as "Machine" or "All", gives the default set.
        ''' </summary>
        Private Function GetClassDefList(pstrType As String, pbForUpdate As Boolean) As String
            Dim strClassDef As String = String.Empty

            If pstrType.ToUpper = "LOGIN" Then
                strClassDef = "MMSLoginKindRecord"
            ElseIf pstrType.ToUpper = "WEB" Then
                strClassDef = "SPFLoginUser,SPFSchedulerTask,SPFPlant,MMSSubFactory," &
                                "MMSCategory,MMSLoginKindRecord,MMSMachine,MMSProgram"
            ElseIf pstrType.ToUpper = "MACHINE_END2" Then
                strClassDef = "MMSBatchProgram"
            Else
                strClassDef = "SPFLoginUser,SPFPlant,MMSSubFactory,MMSBatchProgram," &
                            "MMSCategory,MMSMachine,MMSProgram,MMSInfoNotify"
                ' The update pass leaves SPFSchedulerTask out of the default list, while creation
                ' and termination passes include it.
                If Not pbForUpdate Then
                    strClassDef = strClassDef & ",SPFSchedulerTask"
                End If
            End If

            Return strClassDef
        End Function

        ''' <summary>
        ''' Maps a category word, case-insensitively, to a comma list of relation definition UIDs.
        ''' MACHINE and MACHINE_END2 share the batch-program pair, and pbIncludeFactory appends
        ''' factory relation types to the WEB and default lists. Every call in this class passes
        ''' False.
        ''' </summary>
        Private Function GetRelDefUIDList(pstrType As String, pbIncludeFactory As Boolean) As String
            Dim strRelDefUIDList As String = String.Empty

            If pstrType.ToUpper = "MACHINE" Or pstrType.ToUpper = "MACHINE_END2" Then
                strRelDefUIDList = "MMSBatchProgramComposition,MMSMachineBatchProgram"
            ElseIf pstrType.ToUpper = "WEB" Then
                strRelDefUIDList = "MMSCategoryPrograms,MMSFactoryMachines," &
                                    "MMSSubFactoryMachines,MMSMachinePrograms"
                If pbIncludeFactory Then
                    strRelDefUIDList = strRelDefUIDList & ",MMSFactoryPrograms,MMSUserFactory," &
                                        "MMSSubFactorySubFactories,MMSFactorySubFactories"
                End If
            Else
                strRelDefUIDList = "MMSBatchProgramComposition,MMSCategoryPrograms," &
                        "MMSMachineBatchProgram,MMSFactoryMachines," &
                        "MMSSubFactoryMachines,MMSMachinePrograms,MMSSubFactorySubFactories"
                If pbIncludeFactory Then
                    strRelDefUIDList = strRelDefUIDList & ",MMSFactoryPrograms,MMSUserFactory"
                End If
            End If

            Return strRelDefUIDList
        End Function

#End Region 'Get Class List by Type

#Region " Data Table Conversion Methods "

        ''' <summary>
        ''' Turns "A,B" into "'A','B'" with each element's quotes doubled. Elements are not trimmed,
        ''' so "A, B" gives "'A',' B'", and an empty input gives one empty literal.
        ''' </summary>
        Private Function ConvertListStringToStringList(pstrListString As String) As String
            Dim pStrStringList As String = String.Empty
            ' A Nothing argument would fail here, so callers must pass a string. Every caller in
            ' this class passes a literal or a value already checked with IsNullOrEmpty.
            Dim arrStrings As String() = pstrListString.Split(","c)
            For Each strTemp As String In arrStrings

                ' The first element opens the list without a leading comma. Because even an empty
                ' first element produces the two-character literal, later elements always take the
                ' comma branch.
                If String.IsNullOrEmpty(pStrStringList) Then
                    pStrStringList = "'" & EscapeSQLValue(strTemp) & "'"
                Else
                    pStrStringList = pStrStringList & ",'" & EscapeSQLValue(strTemp) & "'"
                End If
            Next
            Return pStrStringList
        End Function

        ''' <summary>
        ''' Converts each row into a new activity object of the class matching the type, filled by
        ''' its ConvertFromDataRow. It returns Nothing for a Nothing or empty table, which is why
        ''' every caller checks before AddRange. The machine name reaches only the machine-specific
        ''' classes.
        ''' </summary>
        Private Function ConvertDataTable(peActivityType As MMSActvityTypes, pobjDataTable As DataTable, pstrMachineName As String) As List(Of IMMSActivityBase)
            Dim lActivities As List(Of IMMSActivityBase) = Nothing

            ' An empty table yields Nothing rather than an empty list.
            If pobjDataTable IsNot Nothing AndAlso pobjDataTable.Rows.Count > 0 Then
                lActivities = New List(Of IMMSActivityBase)

                Dim objEnumerator As IEnumerator

                objEnumerator = pobjDataTable.Rows.GetEnumerator()
                Do While objEnumerator.MoveNext
                    Dim objDataRow As DataRow = CType(objEnumerator.Current, DataRow)
                    Dim objActivity As IMMSActivityBase = Nothing

                    If peActivityType = MMSActvityTypes.CreatedObject Or peActivityType = MMSActvityTypes.TerminatedObject Then
                        objActivity = New MMSActivityObject(peActivityType)
                    ElseIf peActivityType = MMSActvityTypes.CreatedRelation Or peActivityType = MMSActvityTypes.TerminatedRelation Then
                        objActivity = New MMSActivityRelation(peActivityType)
                    ElseIf peActivityType = MMSActvityTypes.UpdatedValueCreated Or peActivityType = MMSActvityTypes.UpdatedValueTerminated Then
                        objActivity = New MMSActivityProperty(peActivityType)
                    ElseIf peActivityType = MMSActvityTypes.UserLogin Or peActivityType = MMSActvityTypes.UserLogout Then
                        objActivity = New MMSActivityUserLoginLogout(peActivityType)
                    ElseIf peActivityType = MMSActvityTypes.MachineUserLogin Then
                        objActivity = New MMSActivityLogin(pstrMachineName, peActivityType)
                    ElseIf peActivityType = MMSActvityTypes.MachineUserLogout Then
                        objActivity = New MMSActivityLogout(pstrMachineName, peActivityType)
                    ElseIf peActivityType = MMSActvityTypes.MachineStartExecute Then
                        objActivity = New MMSActivityStartExecute(pstrMachineName, peActivityType)
                    ElseIf peActivityType = MMSActvityTypes.MachineEndExecute Then
                        objActivity = New MMSActivityEndExecute(pstrMachineName, peActivityType)
                    ElseIf peActivityType = MMSActvityTypes.MachineCreateReport Then
                        objActivity = New MMSActivityCreateReport(pstrMachineName, peActivityType)
                    End If

                    ' A type with no branch above leaves objActivity Nothing, and that row is
                    ' skipped.
                    If objActivity IsNot Nothing Then
                        objActivity.ConvertFromDataRow(objDataRow)
                        lActivities.Add(objActivity)
                    End If
                Loop
            End If

            Return lActivities
        End Function

        ''' <summary>
        ''' Overload for non-machine activities, passing an empty machine name.
        ''' </summary>
        Private Function ConvertDataTable(peActivityType As MMSActvityTypes, pobjDataTable As DataTable) As List(Of IMMSActivityBase)
            Return ConvertDataTable(peActivityType, pobjDataTable, String.Empty)
        End Function
#End Region 'Data Table Conversion Methods

#Region " Other Methods "

        ''' <summary>
        ''' Decides whether a category section runs. With no keywords, every section runs. Otherwise
        ''' the section runs when the keyword text contains the category name, ignoring case. For
        ''' example, keywords "Create,Update" enable "Create" and "Update" but not "Login" or
        ''' "Delete".
        ''' </summary>
        Private Function CheckActivityContinue(pstrActivityType As String) As Boolean
            Dim bContinue As Boolean = True
            If Not String.IsNullOrEmpty(mstrActivityKeyWords) Then
                ' This is a substring test on the whole keyword string, so any separator works and
                ' partial words embedded in longer text also match.
                bContinue = mstrActivityKeyWords.ToUpper.Contains(pstrActivityType.ToUpper)
            End If

            Return bContinue
        End Function

        ''' <summary>
        ''' Builds a quoted, comma-separated list of the UIDs of the current query configuration
        ''' levels, for example "'F1','F2'". It returns an empty string when there are no levels,
        ''' and callers then omit the CONFIG filter entirely.
        ''' </summary>
        Private Function GetConfigUIDSet() As String
            Dim strConfUIDSet As String = String.Empty
            Dim objItem As IObjectEnumerator
            With SPFRequestContext.Instance
                objItem = CType(.QueryConfiguration.Levels, IObjectDictionary).GetEnumerator
                Do While objItem.MoveNext()
                    If String.IsNullOrEmpty(strConfUIDSet) Then
                        strConfUIDSet = "'" & objItem.Value.UID & "'"
                    Else
                        strConfUIDSet = strConfUIDSet & ",'" & objItem.Value.UID & "'"
                    End If
                Loop
                objItem = Nothing
            End With

            Return strConfUIDSet
        End Function

        ''' <summary>
        ''' Doubles single quotes so a value can sit inside a quoted SQL literal. For example,
        ''' O'Neil becomes O''Neil. Nothing is returned unchanged.
        ''' </summary>
        Private Function EscapeSQLValue(pstrValue As String) As String
            If pstrValue Is Nothing Then
                Return pstrValue
            End If
            Return pstrValue.Replace("'", "''")
        End Function
#End Region 'Other Methods

    End Class
End Namespace
