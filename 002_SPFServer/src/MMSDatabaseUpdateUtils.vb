' Runs one-off maintenance jobs against MMS data held in the SPF store, chosen by name through
' Update. Every job works through the shared SPFRequestContext.Instance: its QueryRequest finds
' objects, its Transaction wraps writes, and its IgnoreConfiguration flag and factory-derived
' create/query configurations shape what later queries see. The utilization jobs read their
' parameters from the XML request, optionally delete existing utilization, expand a graph
' definition per machine or user, and turn each login, execute and exception record in the
' resulting tree into a UtilizationRecord finished by OnEndRecord. The other jobs backfill
' program-version objects, machine UIDs and report file names.
Imports SPF.Server.Utilities
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Context
Imports SPF.Server.Schema.Model

Public Class MMSDatabaseUpdateUtils

    ''' <summary>
    ''' Picks one maintenance job from its name; matching ignores case because both sides are
    ''' upper-cased, so "generatemachineutilization" and "GenerateMachineUtilization" run the same
    ''' job. A Nothing name throws on ToUpper.
    ''' </summary>
    Public Sub Update(ByVal pstrFunctionName As String)
        Select Case pstrFunctionName.ToUpper
            ' The class's own name is the key for the program-versions backfill, not a name of its
            ' own.
            Case "MMSDatabaseUpdateUtils".ToUpper
                MMSDBUpdateMMSDocumentVersions()
            ' The Generate variants take the Regenerate flag from the request, while the
            ' Regenerate variants force it to True and so always delete existing utilization
            ' first.
            Case "GenerateMachineUtilization".ToUpper
                MMSGenerateMachineUtilization()
            Case "RegenerateMachineUtilization".ToUpper
                MMSGenerateMachineUtilization(True)
            Case "GenerateUserUtilization".ToUpper
                MMSGenerateUserUtilization()
            Case "RegenerateUserUtilization".ToUpper
                MMSGenerateUserUtilization(True)
            Case "PopulateReportFileName".ToUpper
                MMSPopulateReportFileName()
            Case "UpdateMachineUIDs".ToUpper
                MMSUpdateMachineUIDs()
            ' Unknown names do nothing and raise no error.
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Clears SPFUIDDef on the object found by UID "MMSMachine", then calls UpdateDataObjectUID on
    ''' every object exposing IMMSMachine. The clear must succeed first: if it fails it is rolled
    ''' back and rethrown, so no machine is touched.
    ''' </summary>
    Private Sub MMSUpdateMachineUIDs()
        Dim lobjResult As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID("MMSMachine")
        If lobjResult.Count > 0 Then
            ' The write and its transaction are skipped when SPFUIDDef is already empty, so
            ' repeated runs only do the machine loop.
            If lobjResult(0).Interfaces("ISPFClassDefExt").Properties("SPFUIDDef").ToDisplayValue <> "" Then

                Try
                    SPFRequestContext.Instance.Transaction.Begin()
                    lobjResult(0).BeginUpdate()
                    lobjResult(0).Interfaces("ISPFClassDefExt").Properties("SPFUIDDef").SetValue("")
                    lobjResult(0).FinishUpdate()

                    ' Commit only if the transaction is still open after FinishUpdate.
                    If SPFRequestContext.Instance.Transaction.InTransaction Then

                        SPFRequestContext.Instance.Transaction.Commit()

                    End If

                Catch ex As System.Exception

                    ' On failure the partial update is rolled back, logged and rethrown to
                    ' Update's caller.
                    If SPFRequestContext.Instance.Transaction.InTransaction Then

                        SPFRequestContext.Instance.Transaction.Rollback()

                    End If
                    SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.MMS_API, ex)
                    Throw ex

                End Try

            End If
        End If

        Dim lobjQuery As New MMSDBQueryUtilities
        ' Set for the machine loop and set back to False afterwards, not to the value it held
        ' before; an exception inside the loop leaves it True.
        SPFRequestContext.Instance.IgnoreConfiguration = True
        ' The interface filter applies to the following RunByName, and the "*" name, as used for
        ' all users further down, selects every machine.
        SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSMachine")
        Dim lobjAllMachines As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName("*")
        Dim lenu As IObjectEnumerator = lobjAllMachines.GetEnumerator
        Do While lenu.MoveNext
            lobjQuery.UpdateDataObjectUID(lenu.Value)
        Loop
        lenu = Nothing
        SPFRequestContext.Instance.IgnoreConfiguration = False

    End Sub

    ''' <summary>
    ''' Gives each MMSProgram that has no MMSProgramVersions object one, named after the program and
    ''' related to it through MMSProgramVersionsProgram. Each program is handled in its own
    ''' transaction, so one failure is rolled back and logged while the loop goes on with the next
    ''' program.
    ''' </summary>
    Private Sub MMSDBUpdateMMSDocumentVersions()

        Try
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSProgram")
            Dim lobjFound As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
            Dim lrelExistsProgram As IRelDictionary = lobjFound.GetEnd2Relationships.GetRels("MMSProgramVersionsProgram")

            Dim lenu As IObjectEnumerator = lobjFound.GetEnumerator
            Do While lenu.MoveNext

                ' Programs sit at End2 of MMSProgramVersionsProgram, so the End1s are the existing
                ' versions objects; the relation created below uses the same orientation.
                Dim lobjProgramVersion As IObjectDictionary = lenu.Value.GetEnd2Relationships.GetRels("MMSProgramVersionsProgram").GetEnd1s
                ' Only programs with no versions object are touched, so running the job again
                ' creates nothing for programs already done.
                If lobjProgramVersion.Count = 0 Then
                    Try
                        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMS_API, "Start creating routine versions object for routine '" & lenu.Value.Name & "'")
                        SPFRequestContext.Instance.Transaction.Begin()

                        Dim lcolContainer As New ContainerDictionary
                        Dim lobjProgramVersions As IObject = lcolContainer.CreateObject("MMSProgramVersions", lenu.Value.Name, "", "", "")
                        ' FinishCreate completes the new object before it is used as an end of the
                        ' relation.
                        lobjProgramVersions.GetClassDefinition.FinishCreate(lobjProgramVersions)
                        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMS_API, "Creating Routine Versions with name: " & lenu.Value.Name)
                        Dim lobjRelProgramVersions As IObject = lcolContainer.CreateRelation("MMSProgramVersionsProgram", lobjProgramVersions, lenu.Value)
                        lobjRelProgramVersions.GetClassDefinition.FinishCreate(lobjRelProgramVersions)
                        SPFRequestContext.Instance.Transaction.Commit()

                        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMS_API, "Finished creating routine versions object for routine '" & lenu.Value.Name & "'")

                    Catch ex As System.Exception
                        If SPFRequestContext.Instance.Transaction.InTransaction Then
                            SPFRequestContext.Instance.Transaction.Rollback()
                        End If
                        SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.MMS_API, ex)
                    End Try
                End If
            Loop
            lenu = Nothing

        Catch ex As Exception
            ' Anything outside the per-program handling, such as a failing query, propagates to
            ' the caller.
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Boolean.TryParse accepts "True"/"False" in any case and leaves False for anything else:
    ''' "TRUE" regenerates, while "1", empty or a missing node do not.
    ''' </summary>
    Private Sub MMSGenerateMachineUtilization()
        Dim lobjRequestHelper As New XMLRequestHelper
        Dim lstrRegenerate As String = lobjRequestHelper.XMLSelectSingleNodeValue("Regenerate")
        Dim lbool As Boolean = False
        Boolean.TryParse(lstrRegenerate, lbool)
        MMSGenerateMachineUtilization(lbool)
    End Sub
    ''' <summary>
    ''' Generates machine utilization for one factory, either for all its machines or for the one
    ''' named by MachineUID. Nothing happens when FactoryUID finds no object.
    ''' </summary>
    Private Sub MMSGenerateMachineUtilization(ByVal pbRegenerate As Boolean)

        Dim lobjRequestHelper As New XMLRequestHelper
        Dim lstrFactoryUID As String = lobjRequestHelper.XMLSelectSingleNodeValue("FactoryUID")
        Dim lstrMachineUID As String = lobjRequestHelper.XMLSelectSingleNodeValue("MachineUID")

        'first generate DB object for V6
        'get factory name from request and retrieve factory object
        Dim lobjFactory As IObject = Nothing
        Dim lenuFactory As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(lstrFactoryUID)
        If lenuFactory.Count > 0 Then
            lobjFactory = lenuFactory(0)
        End If
        If lobjFactory IsNot Nothing Then
            'set queryconfiguration
            Dim lcfiFactory As ISPFConfigurationItem = lobjFactory.Interfaces("ISPFConfigurationItem")
            ' The factory's create and query configurations are put on the request context so that
            ' the later queries and the utilization records created below use the factory's
            ' configuration.
            Dim lcolConfigurationCreate As SPFConfiguration = ContainerDictionary.CreateConfiguration(lcfiFactory, SPFConfiguration.SPFConfigurationType.Create)
            Dim lcolConfiguration As SPFConfiguration = ContainerDictionary.CreateConfiguration(lcfiFactory, SPFConfiguration.SPFConfigurationType.Query)
            SPFRequestContext.Instance.SetCreateConfiguration(lcolConfigurationCreate)
            SPFRequestContext.Instance.SetQueryConfiguration(lcolConfiguration)
            'Get all machines from factory set MachineUid on root object
            Dim lcolMachine As IObjectDictionary
            ' With no MachineUID, every machine at End2 of the factory's MMSFactoryMachines
            ' relations is processed.
            If String.IsNullOrEmpty(lstrMachineUID) Then
                lcolMachine = lobjFactory.GetEnd1Relationships.GetRels("MMSFactoryMachines").GetEnd2s
            Else
                ' A given MachineUID is looked up directly and is not checked against the
                ' factory's machines.
                lcolMachine = SPFRequestContext.Instance.QueryRequest.RunByUID(lstrMachineUID)
            End If

            Dim lenuMachine As IObjectEnumerator = lcolMachine.GetEnumerator
            Do While lenuMachine.MoveNext
                'remove utillization records in DB
                If pbRegenerate Then
                    ' Deletion runs in its own committed transaction before regeneration; if it
                    ' fails the exception escapes and the remaining machines are skipped.
                    RemoveUtilizationForMachine(lenuMachine.Value)
                End If
                'get login and execute records for machine.
                SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMS_API, "Start get utilization information for machine: " & lenuMachine.Value.Name)
                Dim lobjResult As StructuredObjectCollection = MMSGetUtilizationInfoForMachine(lenuMachine.Value)
                SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMS_API, "Finish get utilization information for machine: " & lenuMachine.Value.Name)
                SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMS_API, "Start generating utilization for machine: " & lenuMachine.Value.Name)
                MMSGenerateUtilizationForMachine(lenuMachine.Value, lobjResult)
                SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMS_API, "Finish generating utilization for machine: " & lenuMachine.Value.Name)
            Loop
            lenuMachine = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Wraps the machine in a one-item StructuredObjectCollection, registers it for expansion, and
    ''' expands the machine utilization graph definition; the returned tree is what
    ''' MMSGenerateUtilizationForMachine walks.
    ''' </summary>
    Private Function MMSGetUtilizationInfoForMachine(ByVal pobjMachine As IObject) As StructuredObjectCollection
        Dim lcolMachine As New StructuredObjectCollection
        lcolMachine.Add(pobjMachine)
        SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(lcolMachine)
        Return SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew("DGD_MMSMachineUtilizationPieChartGraph", False)
    End Function
    ''' <summary>
    ''' Walks the expanded tree: below each top-level item, MMSLoginKindRecord children become login
    ''' records; their MMSExecuteRecord children become execute records, whose MMSException children
    ''' become execute exceptions; MMSException children of a login become general exceptions.
    ''' Children of any other class are ignored.
    ''' </summary>
    Private Sub MMSGenerateUtilizationForMachine(ByVal pobjMachine As IObject, ByVal pobjUtilizationInfo As StructuredObjectCollection)

        ' Every record created here receives the same one-machine dictionary.
        Dim lcolMachine As IObjectDictionary = New ObjectDictionary
        lcolMachine.Add(pobjMachine)


        'create new utilization
        For Each lsoLoginUtilization As StructuredObject In pobjUtilizationInfo
            For Each lsoLoginKindRecord As StructuredObject In lsoLoginUtilization.Children
                ' The class definition UID decides which UtilizationRecordType is built, so a
                ' record is created only for the class names listed.
                Select Case lsoLoginKindRecord.IObject.ClassDefinitionUID
                    Case "MMSLoginKindRecord"
                        'login utilization
                        Dim lobjLoginRecord As New UtilizationRecord(lsoLoginKindRecord.IObject, UtilizationRecordType.LoginRecord, lcolMachine, True)
                        ' Each record is ended right after construction, before its children are
                        ' processed.
                        lobjLoginRecord.OnEndRecord()
                        For Each lsoExecuteKindRecord As StructuredObject In lsoLoginKindRecord.Children
                            Select Case lsoExecuteKindRecord.IObject.ClassDefinitionUID
                                Case "MMSExecuteRecord"
                                    'execute utilization
                                    Dim lobjExecuteRecord As New UtilizationRecord(lsoExecuteKindRecord.IObject, UtilizationRecordType.ExecuteRecord, lcolMachine, True)
                                    lobjExecuteRecord.OnEndRecord()
                                    For Each lsoChild As StructuredObject In lsoExecuteKindRecord.Children
                                        If lsoChild.IObject.ClassDefinitionUID = "MMSException" Then
                                            Dim lobjException As New UtilizationRecord(lsoChild.IObject, UtilizationRecordType.ExecuteException, lcolMachine, True)
                                            lobjException.OnEndRecord()
                                        End If
                                    Next
                                Case "MMSException"
                                    'general exception
                                    Dim lobjException As New UtilizationRecord(lsoExecuteKindRecord.IObject, UtilizationRecordType.GeneralException, lcolMachine, True)
                                    lobjException.OnEndRecord()

                            End Select
                        Next
                End Select
            Next
        Next

    End Sub
    ''' <summary>
    ''' Deletes every object at End2 of the machine's MMSMachineUtilization relations in a single
    ''' transaction; a failure rolls back all deletions for that machine, is logged and rethrown.
    ''' </summary>
    Private Sub RemoveUtilizationForMachine(ByVal pobjMachine As IObject)
        Try
            SPFRequestContext.Instance.Transaction.Begin()
            Dim lcolUtilization As IObjectDictionary = pobjMachine.GetEnd1Relationships.GetRels("MMSMachineUtilization").GetEnd2s
            Dim leno As IObjectEnumerator = lcolUtilization.GetEnumerator
            Do While leno.MoveNext
                ' Each delete is bracketed by BeginUpdate and FinishUpdate, matching how updates
                ' elsewhere here are written.
                leno.Value.BeginUpdate()
                leno.Value.Delete()
                leno.Value.FinishUpdate()
            Loop
            leno = Nothing
            If SPFRequestContext.Instance.Transaction.InTransaction Then
                SPFRequestContext.Instance.Transaction.Commit()
            End If
        Catch ex As Exception
            If SPFRequestContext.Instance.Transaction.InTransaction Then
                SPFRequestContext.Instance.Transaction.Rollback()
            End If
            SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.MMS_API, ex)
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' Same Regenerate parsing as for machines.
    ''' </summary>
    Private Sub MMSGenerateUserUtilization()
        Dim lobjRequestHelper As New XMLRequestHelper
        Dim lstrRegenerate As String = lobjRequestHelper.XMLSelectSingleNodeValue("Regenerate")
        Dim lbool As Boolean = False
        Boolean.TryParse(lstrRegenerate, lbool)
        MMSGenerateUserUtilization(lbool)
    End Sub
    ''' <summary>
    ''' Generates utilization for the user named in the request, or for every IMMSUser when no name
    ''' is given. A failure to expand a user's graph is logged and the user is handled by walking
    ''' relationships directly instead.
    ''' </summary>
    Private Sub MMSGenerateUserUtilization(ByVal pbRegenerate As Boolean)

        Dim lobjRequestHelper As New XMLRequestHelper
        Dim lstrUserName As String = lobjRequestHelper.XMLSelectSingleNodeValue("UserName")
        If String.IsNullOrEmpty(lstrUserName) Then
            lstrUserName = "*"
        End If

        SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSUser")
        Dim lcolUsers As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName(lstrUserName)
        ' The current IgnoreConfiguration value is kept and restored after the loop, unlike the
        ' machine UID job.
        Dim lbooIgnoreConfig As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
        SPFRequestContext.Instance.IgnoreConfiguration = True
        Dim lenuUser As IObjectEnumerator = lcolUsers.GetEnumerator
        Do While lenuUser.MoveNext
            Dim lobjUser As IObject = lenuUser.Value
            If pbRegenerate Then
                ' Removal runs per user before that user's records are regenerated.
                RemoveUtilizationForUser(lobjUser)
            End If

            Dim lsocResult As StructuredObjectCollection = Nothing
            ' Only the graph expansion is guarded; a failure here sets the result to Nothing and
            ' selects the fallback below instead of stopping the loop.
            Try
                SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMS_API, "Start get utilization information for user: " & lobjUser.Name)
                lsocResult = MMSGetUtilizationInfoForUser(lobjUser)
                SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMS_API, "Finished get utilization information for user: " & lobjUser.Name)
            Catch ex As Exception
                SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.MMS_API, "Failed to get utilization information for user: " & lobjUser.Name, ex)
                lsocResult = Nothing
            End Try

            If lsocResult IsNot Nothing Then
                SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMS_API, "Start generating utilization for user: " & lobjUser.Name)
                MMSGenerateUtilizationForUser(lobjUser, lsocResult)
                SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMS_API, "Finished generating utilization for user: " & lobjUser.Name)
            Else
                'login utilization
                Dim lutlUtility As New MMSDBQueryUtilities
                Dim lcolLoginRecord As IObjectDictionary = lutlUtility.MMSGetEnd1s(lobjUser.UID, "MMSLoginRecordUser", "MMSCore")
                Dim lenuLoginRecord As IObjectEnumerator = lcolLoginRecord.GetEnumerator
                Do While lenuLoginRecord.MoveNext
                    ' This constructor takes Nothing for the machine and the user as an extra
                    ' argument.
                    Dim lobjLoginrecord As New UtilizationRecord(lenuLoginRecord.Value, UtilizationRecordType.LoginRecord, Nothing, lobjUser, True)
                    lobjLoginrecord.OnEndRecord()
                    'execute utilization
                    Dim lcolExecuteRecord As IObjectDictionary = lenuLoginRecord.Value.GetEnd1Relationships.GetRels("MMSLoginRecordExecuteRecord").GetEnd2s()
                    Dim lenuExecute As IObjectEnumerator = lcolExecuteRecord.GetEnumerator
                    Do While lenuExecute.MoveNext
                        Dim lobjExecute As New UtilizationRecord(lenuExecute.Value, UtilizationRecordType.ExecuteRecord, Nothing, lobjUser, True)
                        lobjExecute.OnEndRecord()
                    Loop
                    lenuExecute = Nothing
                Loop
                lenuLoginRecord = Nothing
            End If

        Loop
        lenuUser = Nothing
        SPFRequestContext.Instance.IgnoreConfiguration = lbooIgnoreConfig

    End Sub
    ''' <summary>
    ''' Same single-transaction delete as for machines, over End2 objects of the user's
    ''' MMSUserUserUtilization relations; failure is rolled back, logged and rethrown, ending the
    ''' user loop.
    ''' </summary>
    Private Sub RemoveUtilizationForUser(ByVal pobjUser As IObject)
        Try
            SPFRequestContext.Instance.Transaction.Begin()
            Dim lcolUtilization As IObjectDictionary = pobjUser.GetEnd1Relationships.GetRels("MMSUserUserUtilization").GetEnd2s
            Dim leno As IObjectEnumerator = lcolUtilization.GetEnumerator
            Do While leno.MoveNext
                leno.Value.BeginUpdate()
                leno.Value.Delete()
                leno.Value.FinishUpdate()
            Loop
            leno = Nothing
            If SPFRequestContext.Instance.Transaction.InTransaction Then
                SPFRequestContext.Instance.Transaction.Commit()
            End If
        Catch ex As Exception
            If SPFRequestContext.Instance.Transaction.InTransaction Then
                SPFRequestContext.Instance.Transaction.Rollback()
            End If
            SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.MMS_API, ex)
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Same expansion as for machines, using the user utilization graph definition.
    ''' </summary>
    Private Function MMSGetUtilizationInfoForUser(ByVal pobjUser As IObject) As StructuredObjectCollection
        Dim lcolUsers As New StructuredObjectCollection
        lcolUsers.Add(pobjUser)
        SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(lcolUsers)
        Return SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew("DGD_MMSUserUtilizationChartGraph", False)
    End Function
    ''' <summary>
    ''' Only two levels are read: logins and their execute records. Exception children are ignored,
    ''' unlike in the machine walk.
    ''' </summary>
    Private Sub MMSGenerateUtilizationForUser(ByVal pobjUser As IObject, ByVal pobjUtilizationInfo As StructuredObjectCollection)

        'create new utilization
        For Each lsoLoginUtilization As StructuredObject In pobjUtilizationInfo
            For Each lsoLoginKindRecord As StructuredObject In lsoLoginUtilization.Children
                Select Case lsoLoginKindRecord.IObject.ClassDefinitionUID
                    Case "MMSLoginKindRecord"
                        'login utilization
                        Dim lobjLoginRecord As New UtilizationRecord(lsoLoginKindRecord.IObject, UtilizationRecordType.LoginRecord, Nothing, pobjUser, True)
                        lobjLoginRecord.OnEndRecord()
                        For Each lsoExecuteKindRecord As StructuredObject In lsoLoginKindRecord.Children
                            Select Case lsoExecuteKindRecord.IObject.ClassDefinitionUID
                                Case "MMSExecuteRecord"
                                    'create execute utilization
                                    Dim lobjExecuteRecord As New UtilizationRecord(lsoExecuteKindRecord.IObject, UtilizationRecordType.ExecuteRecord, Nothing, pobjUser, True)
                                    lobjExecuteRecord.OnEndRecord()
                            End Select
                        Next
                End Select
            Next
        Next

    End Sub
    ''' <summary>
    ''' Copies each report's local file name into its MMSReportReportFile property for reports
    ''' reachable from the factory's configuration. All reports are updated in one transaction; any
    ''' failure rolls back every report and is logged, not rethrown.
    ''' </summary>
    Private Sub MMSPopulateReportFileName()

        Dim lobjRequestHelper As New XMLRequestHelper
        Dim lstrFactoryUID As String = lobjRequestHelper.XMLSelectSingleNodeValue("FactoryUID")

        'first generate DB object for V6
        'get factory name from request and retrieve factory object
        Dim lobjFactory As IObject = Nothing
        Dim lenuFactory As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(lstrFactoryUID)
        If lenuFactory.Count > 0 Then
            lobjFactory = lenuFactory(0)
        End If

        If lobjFactory IsNot Nothing Then
            Try
                'set queryconfiguration
                Dim lcfiFactory As ISPFConfigurationItem = lobjFactory.Interfaces("ISPFConfigurationItem")
                Dim lcolConfigurationCreate As SPFConfiguration = ContainerDictionary.CreateConfiguration(lcfiFactory, SPFConfiguration.SPFConfigurationType.Create)
                Dim lcolConfiguration As SPFConfiguration = ContainerDictionary.CreateConfiguration(lcfiFactory, SPFConfiguration.SPFConfigurationType.Query)
                SPFRequestContext.Instance.SetCreateConfiguration(lcolConfigurationCreate)
                SPFRequestContext.Instance.SetQueryConfiguration(lcolConfiguration)

                ' The transaction starts after the configurations are set, so the report query
                ' already uses the factory's configuration.
                SPFRequestContext.Instance.Transaction.Begin()

                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSReport")
                Dim lcolReports As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName("*")

                ' Reports sit at End2 of SPFFileComposition and files at End1, so each relation
                ' yields one file-report pair.
                Dim lcolRelSPFFileComposition As IRelDictionary = lcolReports.GetEnd2Relationships.GetRels("SPFFileComposition")

                Dim lintCount As Integer = 1000
                Dim lenuReportFile As IObjectEnumerator = lcolRelSPFFileComposition.GetEnumerator
                ' Reports without a composed file are left unchanged. A report with several files
                ' is written once per relation, and the value from the last relation enumerated
                ' remains.
                Do While lenuReportFile.MoveNext

                    Dim lrelFile As IRel = lenuReportFile.Value
                    Dim lobjFile As IObject = lrelFile.GetEnd1
                    Dim lstrLocalFileName As String = lobjFile.Interfaces("ISPFFile").Properties("SPFLocalFileName").ToDisplayValue
                    Dim lobjReport As IObject = lrelFile.GetEnd2
                    lobjReport.BeginUpdate()
                    lobjReport.Interfaces("IMMSReport").Properties("MMSReportReportFile").SetValue(lstrLocalFileName)
                    lobjReport.FinishUpdate()
                Loop
                lenuReportFile = Nothing

                ' Commit is called without checking InTransaction.
                SPFRequestContext.Instance.Transaction.Commit()

            Catch ex As Exception
                If SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Rollback()
                End If
                SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.MMS_API, ex)
            End Try
        End If

    End Sub

End Class
