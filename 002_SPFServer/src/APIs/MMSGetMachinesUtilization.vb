Imports System.ServiceModel
Imports SPF.Server.Components.Core
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities
Imports SPF.Diagnostics
Imports SPF.Common.DataAccessLayer.DataRetrieval
Imports System.Collections.Generic
Imports System.Xml
Imports System.Globalization
Imports System.Data

Namespace APIs

    Public Class MMSGetMachinesUtilization

#Region "  Methods  "

        Inherits ServerAPI

        ''' <summary>
        ''' Requested machine UIDs as keys, each with the domain value "MMSCore"; this is the UID
        ''' list passed to GetObjectsByUIDsAndDomain. It stays Nothing when the request has no
        ''' MachineUID nodes.
        ''' </summary>
        Private mcolMachineUIDs As SortedList
        ''' <summary>
        ''' Domain list for the same lookup, holding the single entry "MMSCore" no matter how many
        ''' machines are requested.
        ''' </summary>
        Private mcolMachineDomainUIDs As SortedList = New SortedList
        ''' <summary>
        ''' Quoted, comma-joined machine UIDs used inside the SQL IN clause, for example 'A','B' for
        ''' two UIDs A and B.
        ''' </summary>
        Private mstrMachinesList As String = String.Empty
        Private mstrStartDate As String = ""
        ''' <summary>
        ''' Number of days to report on, counting the start date itself. A value of 1 queries one
        ''' exact date, and more than 1 switches the query to a date range.
        ''' </summary>
        Private mintDays As Integer = 1
        ''' <summary>
        ''' Result tree: requested machines at the top level, with their utilization objects and
        ''' cached live records as children. OnSerialize serializes it.
        ''' </summary>
        Private mcolResults As StructuredObjectCollection


        ''' <summary>
        ''' Checks the request and captures its values, and throws on the first missing or invalid
        ''' one, so the handler always runs with machine UIDs, a start date and at least one day.
        ''' </summary>
        Protected Overrides Sub OnDeSerialize()

            Dim objXMLHelper As XMLRequestHelper = New XMLRequestHelper
            Dim strDays As String

            ' GetMachines requires a machine UID to process
            If SPFRequestContext.Instance.Request.SelectNodes("/MachineUID").Count > 0 Then
                Me.mcolMachineUIDs = New SortedList
                For Each node As XmlNode In SPFRequestContext.Instance.Request.SelectNodes("/MachineUID")
                    ' SortedList.Add throws for a key it already holds, so each MachineUID in the
                    ' request has to be distinct.
                    Me.mcolMachineUIDs.Add(node.InnerText, "MMSCore")

                    If Not mcolMachineDomainUIDs.ContainsKey("MMSCore") Then
                        mcolMachineDomainUIDs.Add("MMSCore", "MMSCore")
                    End If
                    If Not String.IsNullOrEmpty(Me.mstrMachinesList) Then
                        Me.mstrMachinesList &= ","
                    End If
                    ' Any single quote in a UID is doubled so the UID stays inside its SQL string
                    ' literal when it is joined into the IN list.
                    Me.mstrMachinesList &= "'" & Replace(node.InnerText, "'", "''") & "'"
                Next
            End If
            If Me.mcolMachineUIDs Is Nothing OrElse Me.mcolMachineUIDs.Count < 1 Then
                Throw New Exception("Machine UIDs are not provided in the request for MMSGetMachinesUtilization")
            End If
            Me.mstrStartDate = objXMLHelper.XMLSelectSingleNodeValue("StartDate")
            If Me.mstrStartDate = "" Then
                Throw New Exception("Start Date is not provided in the request for MMSGetMachinesUtilization")
            End If
            strDays = objXMLHelper.XMLSelectSingleNodeValue("ReportDays")
            If strDays = "" Then
                Throw New Exception("Report Days is not provided in the request for MMSGetUsersUtilization")
            End If
            ' When the text is not numeric, TryParse sets mintDays to 0, and the check below then
            ' rejects it along with zero and negative values.
            Integer.TryParse(strDays, Me.mintDays)
            If Me.mintDays < 1 Then
                Throw New Exception("Report Days can not be less than 1 day.")
            End If
        End Sub

        ''' <summary>
        ''' Works out the optional end date, loads the requested machines, attaches their stored
        ''' utilization records and then adds cached live records, logging and rethrowing any
        ''' failure.
        ''' </summary>
        Protected Overrides Sub OnHandlerBody()

            Try
                SPFRequestContext.Instance.IgnoreConfiguration = True

                Dim strEndDate As String = String.Empty

                ' With ReportDays 1 the end date stays empty and only the start date is matched.
                ' With ReportDays 3 the end date is the start plus 2 days, so the inclusive range
                ' covers three days.
                If Me.mintDays > 1 Then
                    Dim datetimeFormat As DateTimeFormatInfo = New DateTimeFormatInfo
                    ' StartDate must be exactly in yyyyMMdd form, because ParseExact throws
                    ' otherwise. The end date is written back in the same form so both bounds
                    ' compare the same way in SQL.
                    strEndDate = DateTime.ParseExact(Me.mstrStartDate, "yyyyMMdd", datetimeFormat, DateTimeStyles.None).AddDays(Me.mintDays - 1).ToString("yyyyMMdd")
                End If

                ' Otherwise get the utilization for the IMMS objects IDs
                Dim objInputMachines As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.GetObjectsByUIDsAndDomain(Me.mcolMachineUIDs, Me.mcolMachineDomainUIDs)

                ' The machines loaded just above become the top-level entries of the result, and
                ' the comma-joined UID string limits which relationships the SQL reads.
                mcolResults = GeMachinestUtilizationData(mstrStartDate, strEndDate, objInputMachines, Me.mstrMachinesList)

                ' Has to run after mcolResults is built, because it hangs the cached records
                ' beneath those machine entries.
                GetMachinesActiveRecords()

            Catch oException As Exception
                Tracing.Error(TracingTypes.ServerAPI, oException)
                Throw oException
            End Try

        End Sub

        Protected Overrides Sub OnSerialize()

            Dim xmlReplyElement As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
            If Me.mcolResults Is Nothing Then
                Me.mcolResults = New StructuredObjectCollection
            End If

            Dim xmlElementUtilization As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(Me.mcolResults, New ExpandGraphSerializationWriter)

            xmlReplyElement.AppendChild(SPFRequestContext.Instance.Response.ImportNode(xmlElementUtilization, True))

        End Sub

        ''' <summary>
        ''' Builds one SQL query for MMSMachineUtilization relationship rows: UID1 is one of the
        ''' requested machines and UID2 is an MMSUtilization object whose IMMSUtilization date
        ''' property matches the start date, or lies in the range when an end date is given. The
        ''' UID2 objects are then loaded and attached under their machines.
        ''' </summary>
        Protected Overridable Function GeMachinestUtilizationData(ByVal pstrStartDate As String, ByVal pstrEndDate As String, ByVal pobjMachines As IObjectDictionary, ByVal pstrMachineList As String) As StructuredObjectCollection

            Dim objResult As StructuredObjectCollection = New StructuredObjectCollection
            Dim strQueryMachines As String = "(" & pstrMachineList & ")"

            Dim sqlQuery As SPFSQL = New SPFSQL
            ' Every table in the query is filtered on the same fixed TERMINATIONDATE value, so
            ' relationship, object, interface and property rows are all selected the same way.
            sqlQuery.AppendLine("SELECT UID1, UID2 FROM DATAREL WHERE TERMINATIONDATE = '9999/12/31-23:59:59:999' AND DEFUID = 'MMSMachineUtilization'")
            sqlQuery.AppendLine(" AND UID1 IN " & strQueryMachines & " AND UID2 IN (")
            sqlQuery.AppendLine("SELECT DISTINCT o.OBJUID FROM DATAOBJ o")
            ' An empty end date means one day, so STRVALUE is compared for equality. Otherwise the
            ' else branch uses an inclusive >= / <= range.
            If String.IsNullOrEmpty(pstrEndDate) Then
                sqlQuery.AppendLine(" INNER JOIN")
                sqlQuery.AppendLine(" (SELECT i.OBJOBID FROM DATAOBJIF i")
                sqlQuery.AppendLine("    INNER JOIN")
                sqlQuery.AppendLine("    (")
                sqlQuery.AppendLine("    SELECT INTERFACEOBID FROM DATAOBJPR WHERE PROPERTYDEFUID = 'MMSUtilizationDateID' AND STRVALUE  = '" & Replace(pstrStartDate, "'", "''") & "' AND TERMINATIONDATE  = '9999/12/31-23:59:59:999'")
                sqlQuery.AppendLine("    ) pi10 ON i.OBID = pi10.INTERFACEOBID WHERE i.INTERFACEDEFUID = 'IMMSUtilization' AND i.TERMINATIONDATE   = '9999/12/31-23:59:59:999'")
                sqlQuery.AppendLine("  ) i1 ON o.OBID = i1.OBJOBID")
            Else
                sqlQuery.AppendLine(" INNER JOIN")
                sqlQuery.AppendLine(" (SELECT i.OBJOBID FROM DATAOBJIF i")
                sqlQuery.AppendLine("    INNER JOIN")
                sqlQuery.AppendLine("    (")
                ' These bounds are compared as strings, which follows date order only when stored
                ' values share the fixed-width yyyyMMdd form of the bounds.
                sqlQuery.AppendLine("    SELECT INTERFACEOBID FROM DATAOBJPR WHERE PROPERTYDEFUID = 'MMSUtilizationDateID' AND STRVALUE  >= '" & Replace(pstrStartDate, "'", "''") & "' AND STRVALUE  <= '" & Replace(pstrEndDate, "'", "''") & "' AND TERMINATIONDATE  = '9999/12/31-23:59:59:999'")
                sqlQuery.AppendLine("    ) pi10 ON i.OBID = pi10.INTERFACEOBID WHERE i.INTERFACEDEFUID = 'IMMSUtilization' AND i.TERMINATIONDATE   = '9999/12/31-23:59:59:999'")
                sqlQuery.AppendLine("  ) i1 ON o.OBID = i1.OBJOBID")
            End If

            sqlQuery.AppendLine(" WHERE o.OBJDEFUID = 'MMSUtilization'")
            sqlQuery.AppendLine(" AND o.TERMINATIONDATE = '9999/12/31-23:59:59:999'")
            sqlQuery.AppendLine(")")

            ' execute the utilization relationship capture the utilization id
            Dim objUtilities As MMSDBQueryUtilities = New MMSDBQueryUtilities
            Dim utilizationDataTable As DataTable = objUtilities.MMSExecuteQuery(sqlQuery)

            Dim colMachines As IObjectDictionary
            Dim sortedListUtilization As SortedList = New SortedList
            If (utilizationDataTable IsNot Nothing) AndAlso (utilizationDataTable.Rows.Count > 0) Then

                For Each dataRow As DataRow In utilizationDataTable.Rows
                    ' Column 1 is UID2 of the relationship, the utilization object UID, and is
                    ' collected here so all such objects can be fetched in one lookup.
                    If Not (TypeOf (dataRow.Item(1)) Is DBNull) Then
                        Dim strUtilUID As String = dataRow.Item(1).ToString()
                        sortedListUtilization.Add(strUtilUID, "MMSCore")
                    End If
                Next ' Each row
            End If

            ' colMachines is set only when at least one utilization UID was found, and that can
            ' happen only when utilizationDataTable had rows. So the loop below never runs over a
            ' Nothing table.
            colMachines = Nothing
            If sortedListUtilization IsNot Nothing AndAlso sortedListUtilization.Count > 0 Then
                ' current only the IMMSUtilization relationship is being used
                Dim sortedListRelationshipDomain As SortedList = New SortedList
                sortedListRelationshipDomain.Add("MMSCore", "MMSCore")
                colMachines = SPFRequestContext.Instance.QueryRequest.GetObjectsByUIDsAndDomain(sortedListUtilization, sortedListRelationshipDomain)
            End If

            ' All requested machines appear in the result, including those without utilization
            ' rows; those have no children.
            objResult.AddRange(pobjMachines)
            If colMachines IsNot Nothing Then
                For Each dataRowMachines As DataRow In utilizationDataTable.Rows
                    If (Not TypeOf (dataRowMachines.Item(0)) Is DBNull) AndAlso (Not TypeOf (dataRowMachines.Item(1)) Is DBNull) Then
                        Dim strUtilUIDRelation As String = dataRowMachines.Item(0).ToString()
                        Dim strMachinesUIDRelation As String = dataRowMachines.Item(1).ToString()
                        ' Column 1, the utilization UID, goes in as pstrUID, and column 0, the
                        ' machine UID, goes in as pstrMachineUID, which decides the parent the
                        ' object is attached to.
                        AddDataToResult(objResult, colMachines, strMachinesUIDRelation, strUtilUIDRelation)
                    End If
                Next
            End If
            Return objResult
        End Function

        ''' <summary>
        ''' Scans the top-level entries in order and adds the utilization object keyed by pstrUID as
        ''' a child of the first entry whose UID equals pstrMachineUID. When no entry matches,
        ''' nothing is added.
        ''' </summary>
        Private Sub AddDataToResult(ByVal pobjResult As StructuredObjectCollection, ByVal pobjUtilizationData As IObjectDictionary, ByVal pstrUID As String, ByVal pstrMachineUID As String)
            For Each soParent As StructuredObject In pobjResult
                If soParent.IObject.UID = pstrMachineUID Then
                    soParent.Children.Add(pobjUtilizationData(pstrUID))
                    Exit For
                End If
            Next
        End Sub


        ''' <summary>
        ''' For each machine with a cached login record, builds this subtree: login record → execute
        ''' record → execute exception and idle records, plus using, general exception and service
        ''' records directly under the login record. Machines with no login record get nothing from
        ''' this step.
        ''' </summary>
        Private Sub GetMachinesActiveRecords()
            If Me.mcolResults Is Nothing Then
                Return
            End If
            ' Get the records in cache for current date or if it is 
            ' currently running operations then get the record from 
            ' those running operations for each machine.

            For Each objMachine As StructuredObject In Me.mcolResults

                ' Get the Machine Records from cache where we store them for
                ' Terminals which run operations.
                Dim obj As IObject
                Dim objTerminalRecord As IObject = UtilizationCache.GetLoginRecordForMachine(objMachine.IObject.UID)
                If objTerminalRecord IsNot Nothing Then
                    ' Children.Add returns the new StructuredObject node, and that node becomes
                    ' the parent for the records added below it.
                    Dim objTerminal As StructuredObject = objMachine.Children.Add(objTerminalRecord)
                    Dim objExecuteRecord As IObject = UtilizationCache.GetExecuteRecord(objMachine.IObject.UID)
                    If objExecuteRecord IsNot Nothing Then
                        ' Exception and idle records are attached only when an execute record
                        ' exists, because the execute node is their parent.
                        Dim objExecute As StructuredObject = objTerminal.Children.Add(objExecuteRecord)
                        ' Add execute child records
                        ' Add Execute exception record if any.
                        obj = UtilizationCache.GetRecordForMachine(objMachine.IObject.UID, UtilizationRecordType.ExecuteException)
                        If obj IsNot Nothing Then
                            objExecute.Children.Add(obj)
                        End If

                        ' Add Idle record if any.
                        obj = UtilizationCache.GetRecordForMachine(objMachine.IObject.UID, UtilizationRecordType.ExecuteIdle)
                        If obj IsNot Nothing Then
                            objExecute.Children.Add(obj)
                        End If
                    End If

                    ' Add using record if it is set for machine
                    obj = UtilizationCache.GetRecordForMachine(objMachine.IObject.UID, UtilizationRecordType.UsingRecord)
                    If obj IsNot Nothing Then
                        objTerminal.Children.Add(obj)
                    End If

                    ' Add UI general exception if any.
                    obj = UtilizationCache.GetRecordForMachine(objMachine.IObject.UID, UtilizationRecordType.GeneralException)
                    If obj IsNot Nothing Then
                        objTerminal.Children.Add(obj)
                    End If

                    'Add any service record if any
                    obj = UtilizationCache.GetRecordForMachine(objMachine.IObject.UID, UtilizationRecordType.ServiceRecord)
                    If obj IsNot Nothing Then
                        objTerminal.Children.Add(obj)
                    End If


                End If
            Next
        End Sub

#End Region ' Methods

    End Class

End Namespace
