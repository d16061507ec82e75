' Server API that runs one MMS routine per request. OnHandlerBody runs TestMachineCalibration,
' which loads a calibration task by a fixed UID and hands it to CalibrationUtilities; errors are
' traced and any open transaction is rolled back without rethrowing. OnSerialize picks the reply
' by the TestFunction request value: GetReportData expands a machine's report graph into the
' reply, and otherwise BaseDictionary is serialized when it holds objects. The remaining private
' routines each drive one MMS utility against objects looked up by fixed UIDs or by request
' values.
Imports System.Xml
Imports SPF.Server.Components.Core
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.DataAccess
Imports SPF.Server.DataAccess.Delegates
Imports SPF.Server.Diagnostics
Imports SPF.Server.QueryClasses
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities
Imports SPF.Diagnostics
Imports Common.Configuration
Imports Common.Data
Imports SPF.Server.Components.Analytic.Utilities

Namespace APIs
Public Class TestMMSServerAPI
    Inherits ServerAPI
    Private mstrUserUID As String
    Private mstrConfigUID As String
    ''' <summary>
    ''' Read from the ObjectUID request node; TestMachineStatus uses it to find its machine.
    ''' </summary>
    Private mstrObjectUID As String
    ''' <summary>
    ''' Read from the TestFunction request node and compared case-sensitively in OnSerialize.
    ''' </summary>
    Private mstrTestFunction As String

    Protected Overrides Sub OnDeSerialize()
        Dim pxmlRequestHelper As New XMLRequestHelper
        mstrTestFunction = pxmlRequestHelper.XMLSelectSingleNodeValue("TestFunction")

        mstrObjectUID = pxmlRequestHelper.XMLSelectSingleNodeValue("ObjectUID")
    End Sub
    Protected Overrides Sub OnHandlerBody()
        ' Restoring this in Finally undoes any IgnoreConfiguration change made by the routine, as
        ' MMSGetRels makes.
        Dim pbOldIgnoreConfig As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
        Try
            TestMachineCalibration()
        Catch ex As Exception
            Tracing.Error(TracingTypes.MMS, ex)
            ' Errors are traced and rolled back but not rethrown, so OnSerialize still runs and
            ' writes a reply.
            If (SPFRequestContext.Instance.Transaction.InTransaction) Then SPFRequestContext.Instance.Transaction.Rollback()
        Finally
            SPFRequestContext.Instance.IgnoreConfiguration = pbOldIgnoreConfig
        End Try

    End Sub

    Private Sub TestMachineCalibration()
        Dim putilities As New CalibrationUtilities
        ' The task is looked up by a fixed UID, and the first object returned is the one
        ' processed.
        Dim pdicTask As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID("MMSMachineCalibrationTestTask")
        putilities.OnProcessCalibtationTask(pdicTask.Item(0))
    End Sub

    Protected Overrides Sub OnSerialize()
        Dim pnodReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
        
        ' Only the exact string "GetReportData" selects the report branch; "getreportdata" falls
        ' through to the BaseDictionary branch.
        If mstrTestFunction = "GetReportData" Then
            GetReportData(pnodReply)
        Else
            ' BaseDictionary holds objects only if a routine such as MMSGetRels filled it;
            ' otherwise the reply is an empty Reply element.
            If BaseDictionary IsNot Nothing AndAlso (BaseDictionary.Count > 0) Then
                pnodReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(SPFRequestContext.Instance.Serializer.Serialize(BaseDictionary, New EFXmlSerializationWriter), True))
            End If
        End If
            
    End Sub

    Private Sub GetLoginRecordForMachine()
        Dim pDicObjMach As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID("MCH_Beijing_Plant_myTestMachine")
        ' The count check keeps Item(0) from running on an empty result.
        If (pDicObjMach.Count > 0) Then
            MMSCommonUtilities.GetCurrentlyLoginRecord(pDicObjMach.Item(0))
        End If
    End Sub

    ''' <summary>
    ''' Queries MMSMachineBatchProgram relationships expanded in both directions with all properties
    ''' and stores them in BaseDictionary, which OnSerialize then serializes. IgnoreConfiguration is
    ''' set here and not reset, so the handler's Finally block restores it.
    ''' </summary>
    Private Sub MMSGetRels()
        SPFRequestContext.Instance.IgnoreConfiguration = True
        SPFRequestContext.Instance.QueryRequest.ExpandRelationDirection = SPF.Server.DataAccess.ExpandRelationDirection.Both
        SPFRequestContext.Instance.QueryRequest.AddQueryRelProperty("IRel", "DefUID", "MMSMachineBatchProgram")
        BaseDictionary = SPFRequestContext.Instance.QueryRequest.QueryForRelationship(SPF.Server.DataAccess.QueryType.AllProperties, "")
    End Sub

    ''' <summary>
    ''' Times the fetch and serialization of MMSLoginKindRecord chart data for one machine and
    ''' traces the elapsed time.
    ''' </summary>
    Private Sub MMSPieChartDataGraphExpand(ByVal pnodReply As XmlNode)
        Dim pstopWatch As New System.Timers.StopWatch
        pstopWatch.Start()

        Dim pxmlReply As XmlElement
        Dim pputlity As New MMSChartUtilities
        Dim pobjMachine As IObject = SPFRequestContext.Instance.QueryRequest.GetObject(GetObjType.UID, "MCH_Beijing_Plant_192.168.17.133")
        Dim pdicMachines As IObjectDictionary = New ObjectDictionary()
        pdicMachines.Add(pobjMachine)
        Dim psoRecords As StructuredObjectCollection = pputlity.MMSGetMachineUsingReportData("MMSLoginKindRecord", pdicMachines, "", "", False)
        pxmlReply = SPFRequestContext.Instance.Serializer.Serialize(psoRecords, New ExpandGraphSerializationWriter)
        pnodReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(pxmlReply, True))

        pstopWatch.Stop()
        Tracing.Info(TracingTypes.MMS, "MMSPieChartDataGraphExpand: " & pstopWatch.ToString)
    End Sub

    Private Sub TestMachineStatus()
        Dim putilities As New MMSMachineStatusUtilities
        Dim pobjMachine As IObject = SPFRequestContext.Instance.QueryRequest.GetObject(GetObjType.UID, mstrObjectUID)
        ' The machine named by ObjectUID has its login session processed as expired by the
        ' scheduler.
        putilities.ProcessExpiredLoginSession(pobjMachine, ExpirationType.ExpiredScheduler)
    End Sub

    ''' <summary>
    ''' Reads MachineUID from the request, finds that machine in MMSCore and expands
    ''' DGD_MMSMachineReportGraph from it. The expansion is appended to the reply and also returned.
    ''' </summary>
    Private Function GetReportData(ByVal pnodReply As XmlNode) As StructuredObjectCollection
        Dim putility As New XMLRequestHelper
        Dim pstrStartDate As String = putility.XMLSelectSingleNodeValue("StartDate")
        Dim pstrEndDate As String = putility.XMLSelectSingleNodeValue("EndDate")
        Dim pobjMachine As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain(putility.XMLSelectSingleNodeValue("MachineUID"), "MMSCore")
        Dim psoMachines As New StructuredObjectCollection()
        psoMachines.Add(pobjMachine)
        ' The machine must be registered as the expansion start before RunByExpandGraphDefNew
        ' runs.
        SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(psoMachines)
        Dim psoResults As StructuredObjectCollection = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew("DGD_MMSMachineReportGraph", True)
        Dim pxmlReply As XmlElement
        pxmlReply = SPFRequestContext.Instance.Serializer.Serialize(psoResults, New ExpandGraphSerializationWriter)
        pnodReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(pxmlReply, True))
        Return psoResults
    End Function

    ''' <summary>
    ''' Calls each MMSCommonUtilities lookup against fixed machine and program objects. Each result
    ''' replaces the previous one in the same variable, so the routine only exercises the calls.
    ''' </summary>
    Private Sub TestMMSCommonUtilities()

        Dim pobjDieStorageMachine As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain("97471dd7-6ce6-4cc0-bcd8-cf1c5027de5a", "MMSCore")
        Dim pobjMMSFile As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain("ee0bafe3-43ed-488c-83f1-27a152a16c35", "MMSCore")
        Dim pobjLodingUnloadMachine As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain("a0400388-fdd7-4a86-b0d9-8c12d37caf20", "MMSCore")
        Dim pobjMMSChillerTank As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain("f3a879cf-c590-44ca-bac5-837787cb0fc4", "MMSCore")
        Dim pobjMMSDispensingRobot As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain("2d78f6ea-71de-4985-96c2-abd4d75b04a1", "MMSCore")
        Dim pobjMMSValveManifold As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain("ce9524e9-0bb4-45ab-a476-d21f71f86c0a", "MMSCore")
        Dim pobjMMSHumidifier As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain("91bcec7f-4a2a-459c-a53b-fce6c851d619", "MMSCore")
        Dim pobjMMSForcedAirOven As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain("fbf882db-10fb-4f32-8dcf-f3cf498e4b19", "MMSCore")

        Dim pobjMachinePN0909 As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain("MCH_Beijing_Plant_0909.01.02.03.04", "MMSCore")
        Dim pobjProgramPN0909 As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain("PRG_TEST0909-Program", "MMSCore")

        Dim pdicExecuteRecords As IObjectDictionary
        Dim pobjExecuteRecord As IObject
        ' This lookup and the next take the machine and program names, not the objects themselves.
        pdicExecuteRecords = MMSCommonUtilities.FindExecuteRecordsWithMachineAndProgram(pobjMachinePN0909.Name, pobjProgramPN0909.Name)
        pobjExecuteRecord = MMSCommonUtilities.FindExecuteRecordWithStartTimeAndProgram("2013/09/09-15:36:38:433", pobjMachinePN0909.Name, pobjProgramPN0909.Name)

        pdicExecuteRecords = MMSCommonUtilities.GetNoEndingExecuteRecordsForMachine(pobjMachinePN0909)
        
        pdicExecuteRecords = MMSCommonUtilities.GetNoEndingLoginKindRecordsForMachine(pobjMachinePN0909)

        Dim pobjLoginRecord As IObject
        pobjLoginRecord = MMSCommonUtilities.GetNoEndingLoginKindRecordForMachine(pobjMachinePN0909.Name)

        
        pobjLoginRecord = MMSCommonUtilities.GetLoginKindRecordFromExecuteRecord(pobjMMSChillerTank)

        
        pobjLoginRecord = MMSCommonUtilities.GetLoginRecordWithStartTimeForMachine("2013/09/09-15:38:18:620", pobjMachinePN0909.Name)
        pobjLoginRecord = MMSCommonUtilities.GetLinkedInForMachine(pobjMachinePN0909)

        pobjLoginRecord = MMSCommonUtilities.GetLinkedInForMachine(pobjMachinePN0909)
        
        Dim pobjException As IObject
        pobjException = MMSCommonUtilities.FindExceptionWithStartTimeAndDescription("2013/09/09-15:39:54:886", pobjMachinePN0909, "0909 Exception Detail")

        
        pobjException = MMSCommonUtilities.FindExceptionForExecuteRecord(pobjMMSChillerTank, "2013/09/09-15:48:12:620", "0909Exception Execute")

        
        Dim pobjService As IObject
        pobjService = MMSCommonUtilities.FindInServiceWithStartTimeAndDescription("2013/09/09-15:49:18:683", pobjMachinePN0909.Name, "0909 Service Detail")
        
    End Sub

    Private Sub TestMMSDataLoader()
        Dim putilities As New MMSDataLoadingUtilities
        putilities.MMSDataLoading()
    End Sub

    Private Sub TestHistoricalData()
        Dim pobjMMSFile As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain("eca69d7a-8091-47a8-b641-d172dcceb0e6", "MMSCore")
        Dim pputility As New GeneralQuery
        ' Gets the history object for the file by its OBID.
        Dim pobjOldObj As IObject = pputility.GetObjHistoryByOBID(pobjMMSFile.OBID)
        ' The count check keeps index 1 in range; the second value of MMSLinkedInMPState is
        ' printed only when at least two exist.
        If pobjOldObj.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState").PropertyValues.Count > 1 Then
            Debug.Print(pobjOldObj.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState").PropertyValues(1).Value.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Finds MMSBatchProgram objects related to a fixed machine and composed of a fixed program,
    ''' then terminates just the composition relationships that point at that program.
    ''' </summary>
    Private Sub TestBatchProgramForProgramRemoval()
        Dim pstrMachineUID As String = "MCH_Beijing_Plant_10.135.1.63"
        Dim pstrProgramUID As String = "PRG_SampleTest2"
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSBatchProgram")
        ' Each comparison string has the form interface~property~operator~value, applied to the
        ' object at the given end of the relationship.
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSMachineBatchProgram", SPF.Server.DataAccess.ExpandRelationDirection.End1, "IObject~UID~=~" & pstrMachineUID)
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSBatchProgramComposition", SPF.Server.DataAccess.ExpandRelationDirection.End2, "IObject~UID~=~" & pstrProgramUID)
        Dim pdicBatchPrograms As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
        If pdicBatchPrograms.Count > 0 Then
            ' Takes the MMSBatchProgramComposition relationships in which the matched batch
            ' programs are end 1.
            Dim pdicComposition As IRelDictionary = pdicBatchPrograms.GetEnd1Relationships.GetRels("MMSBatchProgramComposition")
            Dim pobjCompositeEnum As IObjectEnumerator = pdicComposition.GetEnumerator
            While pobjCompositeEnum.MoveNext
                Dim pRelComposition As IRel = pobjCompositeEnum.Value.Interfaces("IRel")
                ' A batch program can have several compositions, so only the relationship whose
                ' UID2 equals the program UID is terminated.
                If pRelComposition.UID2 = pstrProgramUID Then
                    ' Terminate is wrapped in BeginUpdate and FinishUpdate, in that order.
                    pobjCompositeEnum.Value.BeginUpdate()
                    pobjCompositeEnum.Value.Terminate()
                    pobjCompositeEnum.Value.FinishUpdate()
                End If
            End While
            pobjCompositeEnum = Nothing
        End If
    End Sub

End Class

End Namespace
