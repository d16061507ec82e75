' Loads execute records from uploaded XML into the model, either opening a new execute record or
' closing an existing one. OnProcessExecuteRecordNode validates the node and picks one path from
' whichever of StartRecord or EndRecord carries a time; each path runs inside one request
' transaction that is rolled back on any exception. The start path creates the record and its
' relations with OnStartExecute and then links a task with OnStartExecutePost. The end path
' updates the record with OnEndExectue, creates reports when the node has them, and then updates
' the linked MES task status with OnEndExecutePost. Both paths move the linked-in record of the
' login through different fixed MP state values, and temporary report files are removed at the
' end.
Imports System
Imports SPF.Common
Imports System.Xml
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Collections
Imports System.IO
Imports SPF.Server.AppLayer.Services.BusinessLogic.Person.User.Current.Class

Imports SPF.Server.Layer.Base.DataLayer

Namespace Utilities
Partial Public Class MMSDataLoadingUtilities

    ''' <summary>
    ''' Entry point for one execute record node. It validates the GUID, requires exactly one of a
    ''' start time or an end time, and then either creates a new record or closes an existing one. A
    ''' start node creates a record whose UID is that GUID, so a later end node with the same GUID
    ''' finds it through RunByUID. pobjReferencedFiles lists files that must survive the cleanup in
    ''' Finally.
    ''' </summary>
    Private Sub OnProcessExecuteRecordNode(ByVal pobjMMSDataContainer As ContainerDictionary, ByVal pobjExecuteRecordNode As XmlNode, ByVal pstrFilePath As String, ByRef pobjReferencedFiles As System.Collections.Generic.List(Of FileInfo), ByVal pobjMMSMachines As IObjectDictionary)
        Dim strRoutineName As String = String.Empty
        Dim strStartTime As String = String.Empty
        Dim strEndTime As String = String.Empty
        Dim objNode As XmlNode = Nothing
        Dim lstReportInfos As List(Of MMSReportInfo) = Nothing

        Try


            Dim strGUID As String
            strGUID = ""
            ' Each element read here must carry its attribute. GetNamedItem returns Nothing when
            ' the attribute is absent, and reading .Value then throws instead of producing the
            ' descriptive errors below.
            objNode = pobjExecuteRecordNode.SelectSingleNode("GUID")
            If Not objNode Is Nothing Then
                strGUID = objNode.Attributes.GetNamedItem("Value").Value
            End If

            If String.IsNullOrEmpty(strGUID) Then
                Dim objException As New Exception("GUID value is required but is not given in execute record.")
                SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.ApplicationLayer, objException)
                Throw objException
            End If

            objNode = pobjExecuteRecordNode.SelectSingleNode("StartRecord")
            If Not objNode Is Nothing Then
                strStartTime = objNode.Attributes.GetNamedItem("Time").Value
            End If

            objNode = pobjExecuteRecordNode.SelectSingleNode("EndRecord")
            If Not objNode Is Nothing Then
                strEndTime = objNode.Attributes.GetNamedItem("Time").Value
            End If

            ' StartRecord/Time and EndRecord/Time must be exclusive. Both empty or both set is
            ' rejected, so the branch below can treat a non-empty start time as meaning "start"
            ' and anything else as meaning "end".
            If String.IsNullOrEmpty(strStartTime) AndAlso String.IsNullOrEmpty(strEndTime) Then
                Dim objException As New Exception("Neither start time, nor end time is given for execute record.")
                SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.ApplicationLayer, objException)
                Throw objException
            End If

            If Not String.IsNullOrEmpty(strStartTime) AndAlso Not String.IsNullOrEmpty(strEndTime) Then
                Dim objException As New Exception("Both start time and end time are given for execute record, therefore not sure this is a start record or end record.")
                SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.ApplicationLayer, objException)
                Throw objException
            End If

            ' The start path needs a routine name and a login GUID. The login GUID must resolve to
            ' an object whose class is MMSLoginKindRecord.
            If Not String.IsNullOrEmpty(strStartTime) Then
                objNode = pobjExecuteRecordNode.SelectSingleNode("Routine")
                If Not objNode Is Nothing Then
                    strRoutineName = objNode.Attributes.GetNamedItem("Name").Value
                End If
                If String.IsNullOrEmpty(strRoutineName) = True Then
                    Dim objException As New Exception("Routine is not given for a start execute record.")
                    SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.ApplicationLayer, objException)
                    Throw objException
                End If

                Dim strLoginGUID As String = ""
                objNode = pobjExecuteRecordNode.SelectSingleNode("Login")
                If Not objNode Is Nothing Then
                    strLoginGUID = objNode.Attributes.GetNamedItem("GUID").Value
                End If
                If String.IsNullOrEmpty(strLoginGUID) = True Then
                    Dim objException As New Exception("Login GUID is required, but is not given for start execute record.")
                    SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.ApplicationLayer, objException)
                    Throw objException
                End If

                Dim objLoginKindRecord As IObject = Nothing
                ' RunByUID can return several objects. Only the first one is used, and its class
                ' definition is checked next.
                Dim objMMSLoginKindDictionary = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.RunByUID(strLoginGUID)
                If objMMSLoginKindDictionary.Count = 0 Then
                    Dim objException As New Exception("Cann't find Machine Login Record with UID=" & strLoginGUID)
                    SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.ApplicationLayer, objException)
                    Throw objException
                End If
                objLoginKindRecord = objMMSLoginKindDictionary.Item(0)

                If objLoginKindRecord.ClassDefinitionUID <> "MMSLoginKindRecord" Then
                    Dim objException As New Exception("The UID given is not for MMSLoginKindRecord. UID=" & strLoginGUID & " ClassDefUID=" & objLoginKindRecord.ClassDefinitionUID)
                    SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.ApplicationLayer, objException)
                    Throw objException
                End If

                ' validate MMS machines
                If pobjMMSMachines Is Nothing OrElse pobjMMSMachines.Count = 0 Then
                    Throw New Exception("Unable to find one or more valid MMS Machines for execute record.")
                End If

                'execute record in transaction
                OnSetCreationUser(objLoginKindRecord.CreationUser)
                ' The creation user is taken from the login record before the transaction opens.
                ' Every object created in the transaction is then attributed to that user, not to
                ' the request caller.
                SPF.Server.Context.SPFRequestContext.Instance.Transaction.Begin()

                'create execute record
                Dim objExecuteRecord As IObject = OnStartExecute(pobjMMSDataContainer, pobjMMSMachines.Item(0), strRoutineName, strGUID, strStartTime, objLoginKindRecord, pobjMMSMachines, Nothing, Nothing)

                ' post processing
                OnStartExecutePost(pobjMMSDataContainer, objExecuteRecord, pobjExecuteRecordNode)

                'commit transaction
                SPF.Server.Context.SPFRequestContext.Instance.Transaction.Commit()
            Else
                ' The end path starts here. objMMSProgramDef begins as Nothing and is only filled
                ' in below if the name fallbacks reach the MMSExecuteProgram relation.
                Dim objExecuteRecord As IObject = Nothing
                Dim objMMSProgramDef As IObject = Nothing

                ' Find existing execute record
                'try query the existing processing record
                Dim objExecuteRecLst = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.RunByUID(strGUID)

                ' The end node must refer to an execute record that a start node created earlier
                ' under the same GUID. Without one, nothing can be closed.
                If objExecuteRecLst.Count = 0 Then
                    Dim objException As New Exception("Can't find Machine execute Record with UID=" & strGUID)
                    SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.ApplicationLayer, objException)
                    Throw objException
                End If

                objExecuteRecord = objExecuteRecLst(0)

                If objExecuteRecord.ClassDefinitionUID <> "MMSExecuteRecord" Then
                    Dim objException As New Exception("The UID given is not for MMSExecuteRecord. UID=" & strGUID & " ClassDefUID=" & objExecuteRecord.ClassDefinitionUID)
                    SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.ApplicationLayer, objException)
                    Throw objException
                End If
                ' validate MMS machines
                Dim objMMSMachineDictionary As IObjectDictionary = pobjMMSMachines
                ' Machines passed by the caller take precedence. If there are none, the machines
                ' related to the record through MMSExecuteMachine at start time are used, so an
                ' end node can omit them.
                If objMMSMachineDictionary Is Nothing OrElse objMMSMachineDictionary.Count = 0 Then
                    objMMSMachineDictionary = objExecuteRecord.GetEnd1Relationships.GetRels("MMSExecuteMachine").GetEnd2s
                End If

                If objMMSMachineDictionary Is Nothing OrElse objMMSMachineDictionary.Count = 0 Then
                    Throw New Exception("Unable to find one or more valid MMS Machines for execute record using UID=" & strGUID)
                End If

                ' Objects created while closing are attributed to the user who created the execute
                ' record.
                OnSetCreationUser(objExecuteRecord.CreationUser)
                'creation/updates in transaction
                SPF.Server.Context.SPFRequestContext.Instance.Transaction.Begin()

                'update execute record
                Call OnEndExectue(pobjExecuteRecordNode, objMMSMachineDictionary.Item(0), objExecuteRecord, strEndTime, objMMSProgramDef, Nothing)

                'process reports
                objNode = pobjExecuteRecordNode.SelectSingleNode("Reports")
                ' Reports are only created when the node has a Reports child. The program name
                ' passed to OnCreateReports is resolved in this order: program def, then the
                ' stored routine name, then the first MMSExecuteProgram relation, and "Unknown"
                ' when all three are empty.
                If Not objNode Is Nothing Then
                    'get program name
                    Dim strProgramName As String = String.Empty

                    If objMMSProgramDef IsNot Nothing Then
                        strProgramName = objMMSProgramDef.Name
                    End If
                    If String.IsNullOrEmpty(strProgramName) = True Then
                        Dim objInterface = objExecuteRecord.Interfaces.Item("IMMSExecuteRecord")
                        If objInterface.Properties.Item("MMSExecuteRecordRoutineName") IsNot Nothing Then
                            strProgramName = objInterface.Properties.Item("MMSExecuteRecordRoutineName").ToDisplayValue()
                        End If
                        If String.IsNullOrEmpty(strProgramName) = True Then
                            Dim objPrograms As IObjectDictionary = objExecuteRecord.GetEnd1Relationships.GetRels("MMSExecuteProgram").GetEnd2s
                            If objPrograms.Count > 0 Then
                                objMMSProgramDef = objPrograms.Item(0)
                                strProgramName = objMMSProgramDef.Name
                            Else
                                strProgramName = "Unknown"
                            End If
                        End If
                    End If
                    SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.ApplicationLayer, "Routine Name: '" & strProgramName & "'")

                    ' OnCreateReports gets the current record, so the MMSExecuteReport relations
                    ' it creates are visible to OnEndExecutePost below. Its result is kept for
                    ' file cleanup in Finally.
                    lstReportInfos = OnCreateReports(pobjMMSDataContainer, objMMSMachineDictionary, strProgramName, objExecuteRecord, pobjExecuteRecordNode, objExecuteRecord.CreationUser, pstrFilePath, pobjReferencedFiles)
                End If

                ' Task status is updated after the reports exist, because OnEndExecutePost counts
                ' the record's MMSExecuteReport relations.
                OnEndExecutePost(objExecuteRecord)

                'commit transaction
                SPF.Server.Context.SPFRequestContext.Instance.Transaction.Commit()
            End If
        Catch ex As Exception

            'rollback transaction
            If SPF.Server.Context.SPFRequestContext.Instance.Transaction.InTransaction Then
                ' Rollback runs only if a transaction is open. Exceptions thrown during
                ' validation, before Begin, are rethrown without touching the transaction.
                SPF.Server.Context.SPFRequestContext.Instance.Transaction.Rollback()
            End If

            Throw ex
        Finally
            ' Runs on success and on failure alike. lstReportInfos is set only when
            ' OnCreateReports returned, so a failure before or inside that call deletes nothing.
            If lstReportInfos IsNot Nothing Then
                For Each objReportFileInfo As MMSReportInfo In lstReportInfos
                    If Not String.IsNullOrEmpty(objReportFileInfo.ReportFileNameFullPath) Then
                        If File.Exists(objReportFileInfo.ReportFileNameFullPath) Then
                            ' A report file is kept when its name matches, ignoring case, the file
                            ' name of any referenced file. For example, C:\tmp\r1.pdf is kept if
                            ' pobjReferencedFiles holds R1.PDF. Only the file name is compared,
                            ' not the directory.
                            Dim blnDoDelete As Boolean = True
                            If (pobjReferencedFiles IsNot Nothing) Then
                                For Each objMMSFileInfo As FileInfo In pobjReferencedFiles
                                    If objMMSFileInfo.Name.ToUpper = System.IO.Path.GetFileName(objReportFileInfo.ReportFileNameFullPath).ToUpper() Then
                                        blnDoDelete = False
                                        Exit For
                                    End If
                                Next
                            End If
                            If (blnDoDelete = True) Then

                                ' Delete failures are swallowed so that cleanup can never replace
                                ' the exception being propagated or fail a successful load.
                                Try
                                    File.Delete(objReportFileInfo.ReportFileNameFullPath)
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    End If
                Next
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Creates the MMSExecuteRecord under the given UID and finishes its creation. It then relates
    ''' the record to every machine, the program def, the login record and an optional grouped login
    ''' record, and updates the linked-in record for the login. It returns the new record.
    ''' pobjMMSMachine becomes the first MMSExecuteMachine relation, and the rest of pobjMMSMachines
    ''' is added after it.
    ''' </summary>
    Private Function OnStartExecute(ByVal pobjMMSDataContainer As ContainerDictionary, ByVal pobjMMSMachine As IObject, ByVal pstrProgramName As String, ByVal pstrUID As String, ByVal pstrStartExecuteTime As String, ByVal pobjLoginKindRecord As IObject, ByVal pobjMMSMachines As IObjectDictionary, ByVal pobjRoutine As IObject, ByVal pobjLinkedIn As IObject) As IObject
        Dim strExecuteRecordName As String = "Run " & pstrProgramName & " at " & pstrStartExecuteTime
        Dim objExecuteRecord As IObject = pobjMMSDataContainer.CreateObject("MMSExecuteRecord", strExecuteRecordName, "", "", pstrUID)
        Dim objInterface = objExecuteRecord.Interfaces.Item("IMMSExecuteRecord")

        Dim strTime As String = SPFDate.CreateServer(pstrStartExecuteTime).ToServerString()
        objInterface.Properties.Item("MMSExecuteRecordStartTime").SetValue(strTime)

        Dim strEndTime As String = SPFDate.CreateServer("").ToServerString()
        objInterface.Properties.Item("MMSExecuteRecordEndTime").SetValue(strEndTime)

        ' The routine name is stored on the record. The end path reads it back as a fallback
        ' program name when it creates reports.
        objInterface.Properties.Item("MMSExecuteRecordRoutineName").SetValue(pstrProgramName)

        'finish creation
        objExecuteRecord.GetClassDefinition.FinishCreate(objExecuteRecord)

        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.ApplicationLayer, "Creating execute record = '" & strExecuteRecordName & "'")

        'by default, create the execute record using this commonly used machine
        Dim objRel As IObject = pobjMMSDataContainer.CreateRelation("MMSExecuteMachine", objExecuteRecord, pobjMMSMachine)
        ' Each relation created in the container needs its own FinishCreate, just like the record
        ' itself.
        objRel.GetClassDefinition.FinishCreate(objRel)
        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.ApplicationLayer, "Related execute record = '" & objExecuteRecord.Name & "' with machine '" & pobjMMSMachine.Name & "'")


        'now try to find out if the execute record is for a different machine
        'if so, add this relationship too
        If pobjMMSMachines IsNot Nothing AndAlso pobjMMSMachines.Count > 1 Then
            ' Only machines whose UID differs from the primary get a relation, so the primary is
            ' not related twice. With machines A, B, C and primary A, the relations are A, then B,
            ' then C. A list holding the same machine twice would still get two relations for it.
            Dim objMachineEnumerator As IObjectEnumerator = pobjMMSMachines.GetEnumerator()
            While objMachineEnumerator.MoveNext()
                If objMachineEnumerator.Value.UID <> pobjMMSMachine.UID Then
                    Dim objMMSMachineRel As IObject = pobjMMSDataContainer.CreateRelation("MMSExecuteMachine", objExecuteRecord, objMachineEnumerator.Value)
                    objMMSMachineRel.GetClassDefinition.FinishCreate(objMMSMachineRel)
                End If
            End While
            objMachineEnumerator = Nothing
        End If


        'create rel to MMSProgramDef
        Dim objProgramDef As IObject = Nothing
        ' An explicit routine object wins. Otherwise the first object named like the program that
        ' carries IMMSProgram is used. With neither, no MMSExecuteProgram relation is created.
        If pobjRoutine IsNot Nothing Then
            objProgramDef = pobjRoutine
        ElseIf String.IsNullOrEmpty(pstrProgramName) = False Then
            SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSProgram")
            Dim objValues = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.RunByName(pstrProgramName)
            If objValues.Count > 0 Then
                objProgramDef = objValues.Item(0)
            End If
        End If

        If objProgramDef IsNot Nothing Then
            Dim objRelProgramDef As IObject = pobjMMSDataContainer.CreateRelation("MMSExecuteProgram", objExecuteRecord, objProgramDef)
            objRelProgramDef.GetClassDefinition.FinishCreate(objRelProgramDef)
            SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.ApplicationLayer, "Related execute record = '" & objExecuteRecord.Name & "' with Routine = '" & objProgramDef.Name & "'")
        End If

        'create rel to login record
        If pobjLoginKindRecord IsNot Nothing Then
            ' The relation runs from the login record to the execute record. OnEndExectue later
            ' uses this direction to find the login again.
            Dim objRelProgramDef As IObject = pobjMMSDataContainer.CreateRelation("MMSLoginRecordExecuteRecord", pobjLoginKindRecord, objExecuteRecord)
            objRelProgramDef.GetClassDefinition.FinishCreate(objRelProgramDef)
            SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.ApplicationLayer, "Related execute record = '" & objExecuteRecord.Name & "' with login record = '" & pobjLoginKindRecord.Name & "'")


            ' A login that carries IMMSLoginMachineGroup names a second login record through
            ' MMSUserLoginUID. That record is also related to this execute record, so the run
            ' shows under both logins.
            If pobjLoginKindRecord.Interfaces.Contains("IMMSLoginMachineGroup") Then
                Dim strObjUID As String = pobjLoginKindRecord.Interfaces.Item("IMMSLoginMachineGroup").Properties.Item("MMSUserLoginUID").ToDisplayValue
                If Not String.IsNullOrEmpty(strObjUID) Then
                    Dim objLoginKindRecord2 As IObject = MMSCommonUtilities.GetObjectByUID(strObjUID, "MMSLoginKindRecord", "")
                    If objLoginKindRecord2 IsNot Nothing Then
                        Dim objRelProgramDef2 As IObject = pobjMMSDataContainer.CreateRelation("MMSLoginRecordExecuteRecord", objLoginKindRecord2, objExecuteRecord)
                        objRelProgramDef2.GetClassDefinition.FinishCreate(objRelProgramDef2)
                    End If
                End If
            End If
        End If

        'update the linked-in record
        Dim objLinkedIn As IObject = pobjLinkedIn
        ' Without an explicit linked-in record, the one found for the login is updated. When none
        ' is found, only a warning is traced and the record is still returned.
        If objLinkedIn Is Nothing Then
            objLinkedIn = MMSCommonUtilities.GetLinkedInForLogin(pobjLoginKindRecord)
        End If
        If Not objLinkedIn Is Nothing Then
            objLinkedIn.BeginUpdate()

            Dim objLinkedInInterface = objLinkedIn.Interfaces.Item("IMMSLinkedIn")
            ' Marks the linked-in record with the fixed MP state used while a routine runs.
            ' OnEndExectue replaces it with a different fixed value and clears the start time and
            ' routine name written here.
            objLinkedInInterface.Properties.Item("MMSLinkedInMPState").SetValue("{EBF0419E-36A5-47F9-972D-7B0AC4864566}")
            'start time
            Dim strLinkedInStartTime As String = SPFDate.CreateServer(pstrStartExecuteTime).ToServerString()
            objLinkedInInterface.Properties.Item("MMSLinkedInExecuteStartTime").SetValue(strLinkedInStartTime)

            objLinkedInInterface.Properties.Item("MMSLinkedInRoutineName").SetValue(pstrProgramName)

            objLinkedIn.FinishUpdate()

            ' Reconciles the MMSLinkedInProgram relations so that the linked-in record points to
            ' the current program. Relations to other programs are deleted until one that already
            ' points to objProgramDef is found.
            If objProgramDef IsNot Nothing Then
                Dim blnFoundNewProgram As Boolean = False
                ' what if there are some ie exist rel from linked-in to an old program def
                ' first we need to delete them
                Dim objLinkedInProgramRels As IRelDictionary = objLinkedIn.GetEnd1Relationships.GetRels("MMSLinkedInProgram")
                SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.ApplicationLayer, "Existing Rel Count for MMSLinkedInProgram is: " & objLinkedInProgramRels.Count)

                Dim objRelEnumerator As IObjectEnumerator = objLinkedInProgramRels.GetEnumerator()
                While objRelEnumerator.MoveNext()
                    Dim objLinkedInRel As IObject = objRelEnumerator.Value
                    Dim objEnd2Obj As IObject = CType(objLinkedInRel.Interfaces.Item("IRel"), IRel).GetEnd2
                    ' The loop stops at the first matching relation, so any relations enumerated
                    ' after it are left as they are and no duplicate is created.
                    If objEnd2Obj.UID = objProgramDef.UID Then
                        'no need to recreate
                        blnFoundNewProgram = True
                        Exit While
                    Else
                        objLinkedInRel.BeginUpdate()
                        objLinkedInRel.Delete()
                        objLinkedInRel.FinishUpdate()
                    End If
                End While
                objRelEnumerator = Nothing

                ' A new relation is created only when no existing one points to this program. All
                ' non-matching relations seen before that point have been deleted.
                If blnFoundNewProgram = False Then
                    'create rel from linked-in to MMSprogramDef
                    Dim objRelLinkedInProgramDef As IObject = pobjMMSDataContainer.CreateRelation("MMSLinkedInProgram", objLinkedIn, objProgramDef)
                    objRelLinkedInProgramDef.GetClassDefinition.FinishCreate(objRelLinkedInProgramDef)
                    SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.ApplicationLayer, "Create Rel MMSLinkedInProgram for routine = '" & objProgramDef.Name & "'")
                End If
            End If

        Else
            SPF.Diagnostics.Tracing.Warning(SPF.Diagnostics.TracingTypes.ApplicationLayer, "Failed to find linked-in record from login record")
        End If

        'finally return execute record
        Return objExecuteRecord
    End Function
    ''' <summary>
    ''' Closes a run. It resets the linked-in record of the login, deletes its MMSLinkedInProgram
    ''' relations, and writes the end time once. The login is found through the execute record, so
    ''' the caller only needs the record itself. Exceptions are rethrown to the caller, which rolls
    ''' back the transaction.
    ''' </summary>
    Private Sub OnEndExectue(ByVal pobjExecuteRecordNode As XmlNode, ByVal pobjMMSMachine As IObject, ByVal pobjExecuteRecord As IObject, ByVal pstrEndExecuteTime As String, ByVal pobjRoutine As IObject, ByVal pobjLinkedIn As IObject)

        Try
            '*** update the linked-in record
            Dim objLoginKindRecord As IObject = Nothing
            ' This finds the login that OnStartExecute related to the record through
            ' MMSLoginRecordExecuteRecord.
            objLoginKindRecord = MMSCommonUtilities.GetLoginKindRecordFromExecuteRecord(pobjExecuteRecord)

            Dim objLinkedIn As IObject = Nothing
            objLinkedIn = pobjLinkedIn
            If objLinkedIn Is Nothing Then
                objLinkedIn = MMSCommonUtilities.GetLinkedInForLogin(objLoginKindRecord)
            End If

            If Not objLinkedIn Is Nothing Then
                ' This fixed MP state marks the linked-in record as no longer running a routine.
                ' Start time and routine name are cleared to match.
                Dim strMPState As String = "{970BF40D-A4A9-49D4-B2CE-3D46F36F07E1}"

                objLinkedIn.BeginUpdate()
                Dim objLinkedInInterface = objLinkedIn.Interfaces.Item("IMMSLinkedIn")
                objLinkedInInterface.Properties.Item("MMSLinkedInMPState").SetValue(strMPState)
                objLinkedInInterface.Properties.Item("MMSLinkedInExecuteStartTime").SetValue("")
                objLinkedInInterface.Properties.Item("MMSLinkedInRoutineName").SetValue("")
                objLinkedIn.FinishUpdate()

                ' delete existing MMSLinkedInProgram rel
                Dim aobjRels As IRelDictionary = objLinkedIn.GetEnd1Relationships.GetRels("MMSLinkedInProgram")
                SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.ApplicationLayer, "Rel Count for MMSLinkedInProgram is: " & aobjRels.Count)

                ' Every MMSLinkedInProgram relation is deleted here, with no program check, unlike
                ' the reconciliation in OnStartExecute. pobjRoutine is a ByVal parameter, so
                ' assigning the far end here has no effect outside this method.
                Dim objRelEnumerator As IObjectEnumerator = aobjRels.GetEnumerator()
                Dim objRelItem As IObject
                While objRelEnumerator.MoveNext()
                    objRelItem = objRelEnumerator.Value
                    pobjRoutine = CType(objRelItem.Interfaces.Item("IRel"), IRel).GetEnd2
                    objRelItem.BeginUpdate()
                    objRelItem.Delete()
                    objRelItem.FinishUpdate()
                End While
                objRelEnumerator = Nothing
            End If


            ' The end time is normalized with SPFDate the same way the start time is in
            ' OnStartExecute.
            Dim strEndTime As String = SPFDate.CreateServer(pstrEndExecuteTime).ToServerString()
            If Not pobjExecuteRecord Is Nothing Then
                ' The end time is written only if the record has none yet. A second end node for
                ' the same GUID therefore keeps the first end time, although the linked-in record
                ' is still reset.
                If MMSCommonUtilities.RecordHasEndingTime(pobjExecuteRecord) = False Then
                    pobjExecuteRecord.BeginUpdate()
                    Dim objInterface = pobjExecuteRecord.Interfaces.Item("IMMSExecuteRecord")
                    objInterface.Properties.Item("MMSExecuteRecordEndTime").SetValue(strEndTime)

                    pobjExecuteRecord.FinishUpdate()
                End If
            End If

        Catch ex As Exception
            Throw (ex)

        End Try

    End Sub

    ''' <summary>
    ''' Processes post-run logic for the MES task update and business validations.
    ''' The task is processed when the current gage loop count reaches MESTaskLoopNo and the task reports are within tolerance.
    ''' </summary>
    ''' <param name="pobjExecuteRecord">Current execute record</param>
    ''' <remarks></remarks>
    Private Sub OnEndExecutePost(ByVal pobjExecuteRecord As IObject)
        ' The method returns quietly when the MESExecuteTask definition is absent from the process
        ' cache. Without it, no task relations can exist.
        Try

            '' Process Workflow logic for MES
            Dim objProcessTaskDef As IObject = SPF.Server.Context.SPFRequestContext.Instance.ProcessCache(QueryTypes.Objects_Definitions, "MESExecuteTask")
            If objProcessTaskDef Is Nothing Then '' Not MES project
                Exit Sub
            End If

            ' The tasks were linked at start time by OnStartExecutePost through the MESExecuteTask
            ' relation.
            Dim objTasks As IObjectDictionary = pobjExecuteRecord.GetEnd1Relationships.GetRels("MESExecuteTask").GetEnd2s


            If objTasks.Count = 0 Then
                SPF.Diagnostics.Tracing.Warning(SPF.Diagnostics.TracingTypes.ApplicationLayer, "MES: No related tasks found for this execute record: " & pobjExecuteRecord.Name)
                Exit Sub
            End If


            'Create or Update task status
            Dim objTaskEnumerator As IObjectEnumerator = objTasks.GetEnumerator()
            ' Only the first related task is updated, because the loop ends with Exit While after
            ' one pass.
            While objTaskEnumerator.MoveNext()
                Dim objTask As IObject = objTaskEnumerator.Value
                Dim strTaskType As String = GetTaskToolType(objTask)

                Dim strLoopNo As String = objTask.Interfaces.Item("IMESTask").Properties.Item("MESTaskLoopNo").ToDisplayValue

                ' The task is opened for update before the report check. The early exit below
                ' therefore calls FinishUpdate so that the update is not left open.
                objTask.BeginUpdate()

                Dim objReports = pobjExecuteRecord.GetEnd1Relationships().GetRels("MMSExecuteReport").GetEnd2s
                If objReports.Count = 0 Then
                    SPF.Diagnostics.Tracing.Warning(SPF.Diagnostics.TracingTypes.ApplicationLayer, "MES: No related report found for this execute record: " & pobjExecuteRecord.Name)
                    objTask.FinishUpdate()
                    Exit Sub
                End If

                ' The gage loop counts reports rather than runs. With a stored value of "", which
                ' is treated as "0", and 3 reports on this record, the stored value becomes 3. A
                ' non-numeric stored value is left unchanged.
                Dim intCurrentGageLoop As Integer = -1
                Dim strCurrentGageLoop As String = objTask.Interfaces.Item("IMESTask").Properties.Item("MESTaskCurrentGageLoop").ToDisplayValue
                If strCurrentGageLoop = "" Then
                    strCurrentGageLoop = "0"
                End If
                If Integer.TryParse(strCurrentGageLoop, intCurrentGageLoop) Then
                    intCurrentGageLoop = intCurrentGageLoop + objReports.Count
                    objTask.Interfaces.Item("IMESTask").Properties.Item("MESTaskCurrentGageLoop").SetValue(intCurrentGageLoop)
                End If

                ' A status is only decided once the gage loop has reached MESTaskLoopNo and every
                ' report across the task's execute records qualifies. With a loop number of 5 and
                ' a gage loop of 3, the task stays "Processing".
                If IsLoopCountReached(objTask.Interfaces.Item("IMESTask").Properties.Item("MESTaskCurrentGageLoop").ToDisplayValue, strLoopNo) AndAlso IsTaskReportsQualified(objTask, pobjExecuteRecord, objReports) Then 'The reports qualified
                    ' Task type "2" completes as soon as the conditions above hold. Type "12" also
                    ' requires MESTaskCurrentLoop to reach the loop number. Any other type keeps
                    ' its status when the conditions hold.
                    If strTaskType = "2" Then '' Process Task
                        objTask.Interfaces.Item("IMESTask").Properties.Item("MESTaskStatus").SetValue("Processed")
                    ElseIf strTaskType = "12" Then  'GageRR
                        If IsLoopCountReached(objTask.Interfaces.Item("IMESTask").Properties.Item("MESTaskCurrentLoop").ToDisplayValue, strLoopNo) Then
                            objTask.Interfaces.Item("IMESTask").Properties.Item("MESTaskStatus").SetValue("Processed")
                        Else
                            objTask.Interfaces.Item("IMESTask").Properties.Item("MESTaskStatus").SetValue("Processing")
                        End If
                    End If
                Else
                    ' Whenever the loop count is not reached or any report fails the tolerance
                    ' check, the task is set back to "Processing", whatever its type.
                    objTask.Interfaces.Item("IMESTask").Properties.Item("MESTaskStatus").SetValue("Processing")
                End If

                objTask.FinishUpdate()
                Exit While
            End While
            objTaskEnumerator = Nothing

        Catch ex As Exception
            SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.ApplicationLayer, ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Compares a loop count with the required loop number, numerically when both are numbers.
    ''' </summary>
    Private Function IsLoopCountReached(ByVal pstrCurrentLoop As String, ByVal pstrLoopNo As String) As Boolean
        ' Both values are compared as integers when both parse. For example, "10" against "9"
        ' gives True.
        Dim intCurrentLoop As Integer
        Dim intLoopNo As Integer
        If Integer.TryParse(pstrCurrentLoop, intCurrentLoop) AndAlso Integer.TryParse(pstrLoopNo, intLoopNo) Then
            Return intCurrentLoop >= intLoopNo
        End If
        ' When either value fails to parse, the method falls back to VB string comparison. An
        ' empty current loop against "2" compares "" >= "2", which is False.
        Return pstrCurrentLoop >= pstrLoopNo
    End Function

    ''' <summary>
    ''' Links a newly created execute record to the task given in the uploaded XML.
    ''' </summary>
    ''' <param name="pobjMMSDataContainer">Current container</param>
    ''' <param name="pobjExecuteRecord">Newly created execute record</param>
    ''' <param name="pobjExecuteRecordNode">XML node from the uploaded XML file</param>
    ''' <remarks></remarks>
    Private Sub OnStartExecutePost(ByVal pobjMMSDataContainer As ContainerDictionary, ByVal pobjExecuteRecord As IObject, ByVal pobjExecuteRecordNode As XmlNode)

        ' Runs in the same transaction as OnStartExecute, after it. It relates the new record to
        ' the task named in the node's Task element.
        Dim strTaskGUID As String = String.Empty

        'link the execute record to a task if it's given
        Dim objNode As XmlNode = pobjExecuteRecordNode.SelectSingleNode("Task")
        ' The Task element is optional. When it is present it must have a GUID attribute, or
        ' reading .Value throws.
        If Not objNode Is Nothing Then
            strTaskGUID = objNode.Attributes.GetNamedItem("GUID").Value

            If Not String.IsNullOrEmpty(strTaskGUID) = True Then
                ' Linking only happens when the MESExecuteTask definition exists, which is the
                ' same check OnEndExecutePost uses to skip MES processing.
                Dim objProcessTaskDef As IObject = SPF.Server.Context.SPFRequestContext.Instance.ProcessCache(QueryTypes.Objects_Definitions, "MESExecuteTask")

                If objProcessTaskDef IsNot Nothing Then
                    ' The task is looked up by UID and class. An unknown GUID leaves the record
                    ' unlinked without raising an error.
                    Dim objTask As IObject = MMSCommonUtilities.GetObjectByUID(strTaskGUID, "MESExecuteTask", "")

                    'create rel from execute record to task
                    If objTask IsNot Nothing Then
                        Dim objRel As IObject = pobjMMSDataContainer.CreateRelation("MESExecuteTask", pobjExecuteRecord, objTask)
                        objRel.GetClassDefinition.FinishCreate(objRel)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Judges whether the reports of the task are qualified: none of the reports of the task's execute records may be out of tolerance.
    ''' Uses the report status when it is given, otherwise the positive and negative tolerance counts.
    ''' </summary>
    ''' <param name="pobjTask">Process Task</param>
    ''' <returns>whether the task is ready to complete</returns>
    ''' <remarks></remarks>
    Private Function IsTaskReportsQualified(ByVal pobjTask As IObject, ByVal pobjExecuteRecord As IObject, ByVal pobjReports As IObjectDictionary) _
    As Boolean
        ' Task and execute records are linked from execute record to task, so the task reaches all
        ' its records through its End2 side.
        Dim objExecuteRecords As IObjectDictionary = pobjTask.GetEnd2Relationships.GetRels("MESExecuteTask").GetEnd1s()

        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.ApplicationLayer, "Execute Records count for this Task: " & pobjTask.Name & " is: " & objExecuteRecords.Count())

        ' A new dictionary is built so that the caller's report collection is not changed by
        ' AddRange.
        Dim objAllReports As IObjectDictionary = New ObjectDictionary
        objAllReports.AddRange(pobjReports)

        Dim objEREnumerator As IObjectEnumerator = objExecuteRecords.GetEnumerator()
        While objEREnumerator.MoveNext()
            ' The current record is skipped because its reports are already in pobjReports. Adding
            ' them again would list each one twice.
            If objEREnumerator.Value.UID <> pobjExecuteRecord.UID Then
                objAllReports.AddRange(objEREnumerator.Value.GetEnd1Relationships.GetRels("MMSExecuteReport").GetEnd2s())
            End If
        End While
        objEREnumerator = Nothing

        ' A task with no reports at all is never qualified.
        If objAllReports.Count = 0 Then
            Return False
        Else
            Dim objReportEnumerator As IObjectEnumerator = objAllReports.GetEnumerator()
            While objReportEnumerator.MoveNext()
                Dim objReport As IObject = objReportEnumerator.Value
                Dim fileUtils As MMSReportFileUtils
                ' Objects without IMMSReport are skipped and cannot make the result False.
                If objReport.Interfaces.Contains("IMMSReport") Then
                    fileUtils = New MMSReportFileUtils(objReport)
                    Dim strNegTolCount As String = fileUtils.NegativeTolCount
                    Dim strPosTolCount As String = fileUtils.PositiveTolCount

                    ' Integer.TryParse sets its output to 0 when parsing fails. An unparsable
                    ' count therefore ends up as 0, not -1, and does not count as out of
                    ' tolerance; only a warning is traced.
                    Dim intNegTolCount As Integer = -1
                    Dim intPosTolCount As Integer = -1

                    If Not Integer.TryParse(strNegTolCount, intNegTolCount) Then
                        SPF.Diagnostics.Tracing.Warning(SPF.Diagnostics.TracingTypes.ApplicationLayer, "Invalid value for MMSReportNegativeToleranceCount, value=" & strNegTolCount)
                    End If

                    If Not Integer.TryParse(strPosTolCount, intPosTolCount) Then
                        SPF.Diagnostics.Tracing.Warning(SPF.Diagnostics.TracingTypes.ApplicationLayer, "Invalid value for MMSReportPositiveToleranceCount, value=" & strPosTolCount)
                    End If
                    Dim strReportStatus As String = String.Empty
                    If objReport.Interfaces.Item("IMMSReport").Properties.Item("MMSReportStatus") IsNot Nothing Then
                        strReportStatus = objReport.Interfaces.Item("IMMSReport").Properties.Item("MMSReportStatus").ToDisplayValue()
                    End If

                    ' A non-empty MMSReportStatus overrides the counts, and only "Outoftol" fails.
                    ' Without a status, any positive count fails. Negative 0 and positive 2, for
                    ' example, returns False.
                    If String.IsNullOrEmpty(strReportStatus) Then
                        If intNegTolCount > 0 OrElse intPosTolCount > 0 Then
                            Return False
                        End If
                    Else
                        If strReportStatus = "Outoftol" Then
                            Return False
                        End If
                    End If
                End If
            End While
            objReportEnumerator = Nothing
            ' True means every examined report passed. The first failing report ends the scan
            ' early with False.
            Return True
        End If
    End Function

    ''' <summary>
    ''' Creates an MMSExecuteIdleRecord under the given UID, relates it to an existing execute
    ''' record through MMSExecuteExecuteIdle, and sets the linked-in record to a fixed idle MP
    ''' state. It returns the new idle record.
    ''' </summary>
    Private Function OnStartExecuteIdle(ByVal pobjMMSDataContainer As ContainerDictionary, ByVal pobjMMSMachine As IObject, ByVal pstrUID As String, ByVal pobjExecuteRecord As IObject, ByVal pstrStartTime As String, ByVal pobjLinkedIn As IObject) As IObject
        Dim strExecuteIdleRecordName As String = "Execute Idle  at " & pstrStartTime
        Dim objExecuteIdleRecord As IObject = pobjMMSDataContainer.CreateObject("MMSExecuteIdleRecord", strExecuteIdleRecordName, "", "", pstrUID)
        ' The start time is stored as given. OnStartExecute passes its start time through SPFDate
        ' first, but this method does not.
        objExecuteIdleRecord.Interfaces.Item("IMMSExecuteIdleRecord").Properties.Item("MMSExecuteIdleStartTime").SetValue(pstrStartTime)

        ' Like the execute record, the idle record's end time is seeded from an empty date input
        ' when it is created.
        Dim strTime As String = SPFDate.CreateServer("").ToServerString()
        objExecuteIdleRecord.Interfaces.Item("IMMSExecuteIdleRecord").Properties.Item("MMSExecuteIdleEndTime").SetValue(strTime)


        'finish creation
        objExecuteIdleRecord.GetClassDefinition.FinishCreate(objExecuteIdleRecord)

        'create rel from the execute record to the execute idle record
        Dim objRel As IObject = pobjMMSDataContainer.CreateRelation("MMSExecuteExecuteIdle", pobjExecuteRecord, objExecuteIdleRecord)
        ' The relation runs from the execute record to the idle record, so the idle period is
        ' reached from its run.
        objRel.GetClassDefinition.FinishCreate(objRel)

        'update the linked-in record
        If Not pobjLinkedIn Is Nothing Then
            ' The linked-in record is only updated when the caller passes it. Unlike
            ' OnStartExecute, this method does not look it up from a login.
            pobjLinkedIn.BeginUpdate()
            pobjLinkedIn.Interfaces.Item("IMMSLinkedIn").Properties.Item("MMSLinkedInMPState").SetValue("{CE073288-CB59-4308-BED7-7DAE6924578F}")

            pobjLinkedIn.FinishUpdate()

        End If

        Return objExecuteIdleRecord

    End Function

End Class
End Namespace
