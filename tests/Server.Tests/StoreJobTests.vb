Imports System.IO
Imports SPF.Server
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities
Imports Xunit

' The store, the schema and the request context are one per process: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Rules of 002 that run when objects are created, updated and related, on the server stand-in's
''' store (a new SQLite file per test, with the core, MMS and TCInt schemas and both modules).
''' </summary>
Public Class StoreJobTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so the GUID gives every test its own SQLite file
    ''' in the temporary folder; Dispose removes it.
    ''' </summary>
    Private ReadOnly mstrStoreFile As String = Path.Combine(Path.GetTempPath(), "mms-store-" & Guid.NewGuid().ToString("N") & ".db")

    Public Sub New()
        ' CodeBase is a URI; LocalPath turns it into the folder holding the test assembly, where
        ' the module DLLs and schema files are expected to sit beside it.
        Dim strFolder As String = Path.GetDirectoryName(New Uri(GetType(StoreJobTests).Assembly.CodeBase).LocalPath)
        SPFApplicationContext.Instance.Open(mstrStoreFile,
            {Path.Combine(strFolder, "MMSServerModule.dll"), Path.Combine(strFolder, "TCIntServerModule.dll")},
            {Path.Combine(strFolder, "MMSSchema.xml"), Path.Combine(strFolder, "TCIntSchema.xml")})
        ' Every rule in the tests below runs inside this request, under the user name tester; test
        ' methods that need a fresh read begin another request.
        SPFRequestContext.BeginRequest(New RequestDocument()).UserName = "tester"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' File.Delete raises no error when the file is already gone, so a test that never wrote
        ' the store still disposes cleanly.
        File.Delete(mstrStoreFile)
    End Sub

    ''' <summary>Creates an object with the values given (interface, property, value, ...) as the data loading does.</summary>
    Private Shared Function Create(ByVal pstrClassDefUID As String, ByVal pstrName As String, ByVal ParamArray parrValues As String()) As IObject
        Dim objObject As IObject = New ContainerDictionary().CreateObject(pstrClassDefUID, pstrName, "", "", "")
        ' The values come in triples of interface, property and value, so their count must be a
        ' multiple of three; for example, ("IMMSProgram", "MMSProgramProdRevUID", "REV-1") sets
        ' one property.
        For intIndex As Integer = 0 To parrValues.Length - 1 Step 3
            objObject.Interfaces(parrValues(intIndex)).Properties(parrValues(intIndex + 1)).SetValue(parrValues(intIndex + 2))
        Next
        ' The rules of creation run at FinishCreate, so every value is set first so that those
        ' rules see it.
        objObject.GetClassDefinition().FinishCreate(objObject)
        Return objObject
    End Function

    Private Shared Function Relate(ByVal pstrRelDefUID As String, ByVal pobjEnd1 As IObject, ByVal pobjEnd2 As IObject) As IObject
        Dim objRel As IObject = New ContainerDictionary().CreateRelation(pstrRelDefUID, pobjEnd1, pobjEnd2)
        ' Both ends are already created, and the relationship rules run only at this FinishCreate.
        objRel.GetClassDefinition().FinishCreate(objRel)
        Return objRel
    End Function

    ''' <summary>A machine and an execute record on it, started at the time given and still open.</summary>
    Private Shared Function StartExecute(ByVal pobjMachine As IObject, ByVal pstrStartTime As String) As IObject
        ' The termination date as end time marks the record as still open; EndExecute later
        ' replaces it with the real end.
        Dim objRecord As IObject = Create("MMSExecuteRecord", "Run P1 at " & pstrStartTime,
            "IMMSExecuteRecord", "MMSExecuteRecordStartTime", pstrStartTime,
            "IMMSExecuteRecord", "MMSExecuteRecordEndTime", SPF.SPFDate.TerminationDateServerString)
        ' The record is end 1 and the machine is end 2 of MMSExecuteMachine.
        Relate("MMSExecuteMachine", objRecord, pobjMachine)
        Return objRecord
    End Function

    Private Shared Sub EndExecute(ByVal pobjRecord As IObject, ByVal pstrEndTime As String)
        ' The end-time change must sit between BeginUpdate and FinishUpdate, since the utilization
        ' rule runs on that update.
        pobjRecord.BeginUpdate()
        pobjRecord.Interfaces("IMMSExecuteRecord").Properties("MMSExecuteRecordEndTime").SetValue(pstrEndTime)
        pobjRecord.FinishUpdate()
    End Sub

    <Fact>
    Public Sub EachRoutineJoiningAVersionGroupCountsItsLastVersionUp()
        ' The last version starts at 1, and each related program counts it up by one, so two
        ' programs give 3.
        Dim objVersions As IObject = Create("MMSProgramVersions", "P1 versions", "IMMSProgramVersions", "MMSProgramVersionsLastVersion", "1")

        Relate("MMSProgramVersionsProgram", objVersions, Create("MMSProgram", "P1 v2", "IMMSProgram", "MMSProgramProdRevUID", "REV-1"))
        ' The next request reads the group anew, as a client's next call does.
        SPFRequestContext.BeginRequest(New RequestDocument()).UserName = "tester"
        ' Reading the group anew from the store makes the second relate count up from the stored
        ' 2, not from the first object held in memory.
        objVersions = SPFRequestContext.Instance.QueryRequest.GetObjectByOBIDAndDomain(objVersions.OBID, objVersions.DomainUID)
        Relate("MMSProgramVersionsProgram", objVersions, Create("MMSProgram", "P1 v3", "IMMSProgram", "MMSProgramProdRevUID", "REV-1"))

        ' GetPropertyValue reads the stored value as text, which is why "3" is a string.
        Assert.Equal("3", New MMSDBQueryUtilities().GetPropertyValue(objVersions.OBID, "MMSProgramVersionsLastVersion"))
    End Sub

    <Fact>
    Public Sub NewUserTakesTheOrgIDOfTheLoginUser()
        Dim objAdmin As IObject = Create("SPFLoginUser", "admin", "ISPFLoginUser", "SPFLoginName", "admin", "IMMSOrg", "MMSOrgID", "ORG-7")
        ' The new user's org ID comes from this login user, so it must be set before anna is
        ' created; anna herself carries no MMSOrgID.
        SPFRequestContext.Instance.LoginUser = DirectCast(objAdmin.ToInterface("ISPFLoginUser"), ISPFLoginUser)

        Dim objUser As IObject = Create("SPFLoginUser", "anna", "ISPFLoginUser", "SPFLoginName", "anna")

        Assert.Equal("ORG-7", New MMSDBQueryUtilities().GetPropertyValue(objUser.OBID, "MMSOrgID", "SCHEMA"))
    End Sub

    <Fact>
    Public Sub SecondUserWithATakenLoginNameIsRefused()
        Create("SPFLoginUser", "Anna Berg", "ISPFLoginUser", "SPFLoginName", "anna", "IMMSOrg", "MMSOrgID", "ORG-7", "IMMSUser", "MMSUserIsLocked", "False")
        Dim objSecond As IObject = New ContainerDictionary().CreateObject("SPFLoginUser", "Anna Bolt", "", "", "")
        objSecond.Interfaces("IMMSUser").Properties("MMSUserIsLocked").SetValue("False")
        ' "ANNA" against the stored "anna" shows that the duplicate check ignores case.
        objSecond.Interfaces("ISPFLoginUser").Properties("SPFLoginName").SetValue("ANNA")
        objSecond.Interfaces("IMMSOrg").Properties("MMSOrgID").SetValue("ORG-7")

        ' The properties are set without FinishCreate, so the refusal comes from the creation
        ' rules and not from setting a value.
        Dim objError As SPFException = Assert.Throws(Of SPFException)(Sub() objSecond.GetClassDefinition().FinishCreate(objSecond))

        Assert.Contains("already exists", objError.Message)
        ' A refused object must not stay in the process cache under its UID.
        Assert.Null(SPFRequestContext.Instance.ProcessCache(objSecond.UID))
    End Sub

    <Fact>
    Public Sub EndingAnExecuteRecordClosesItsUtilization()
        Dim objMachine As IObject = Create("MMSMachine", "CMM-1")
        Dim objRecord As IObject = StartExecute(objMachine, "2024/03/05-10:00:00:000")

        ' Here 10:00 to 11:30 is 90 minutes, 5400 seconds, all on one day, so one utilization is
        ' expected.
        EndExecute(objRecord, "2024/03/05-11:30:00:000")

        Dim colUtilizations As IObjectDictionary = objMachine.GetEnd1Relationships().GetRels("MMSMachineUtilization").GetEnd2s()
        Assert.Equal(1, colUtilizations.Count)
        Assert.Equal("20240305", colUtilizations(0).Interfaces("IMMSUtilization").Properties("MMSUtilizationDateID").ToDisplayValue())
        Assert.Equal(5400.0, colUtilizations(0).Interfaces("IMMSUtilization").Properties("TotalExecutionTime").Value)
        ' The relationship is checked in the store as well, not only on the object in memory.
        Assert.True(New MMSDBQueryUtilities().MMSGetEnd2UIDs(objMachine.UID, "MMSMachineUtilization", "MMSCore").ContainsKey(colUtilizations(0).UID))

        ' A later update of the ended record ends nothing again.
        objRecord.BeginUpdate()
        objRecord.Interfaces("IObject").Properties("Description").SetValue("checked")
        objRecord.FinishUpdate()
        ' Only a change of the end time ends the record, so a description change leaves the stored
        ' total at 5400 instead of adding it again.
        Assert.Equal("5400", New MMSDBQueryUtilities().GetPropertyValue(colUtilizations(0).OBID, "TotalExecutionTime"))
    End Sub

    <Fact>
    Public Sub ARecordOverSeveralDaysCreditsTheLastDayWhatRemains()
        Dim objMachine As IObject = Create("MMSMachine", "CMM-1")

        ' Here 22:00 on the 5th to 04:00 on the 7th is 30 hours, 108000 seconds: 7200 up to
        ' midnight, 86400 for the whole 6th, and what remains, 108000 - 7200 - 86400 = 14400, for
        ' the 7th.
        EndExecute(StartExecute(objMachine, "2024/03/05-22:00:00:000"), "2024/03/07-04:00:00:000")

        Dim colUtilizations As IObjectDictionary = objMachine.GetEnd1Relationships().GetRels("MMSMachineUtilization").GetEnd2s()
        Dim colSeconds = colUtilizations.Cast(Of IObject)().ToDictionary(
            Function(o) o.Interfaces("IMMSUtilization").Properties("MMSUtilizationDateID").ToDisplayValue(),
            Function(o) Math.Round(Double.Parse(New MMSDBQueryUtilities().GetPropertyValue(o.OBID, "TotalExecutionTime"), Globalization.CultureInfo.InvariantCulture)))
        Assert.Equal({"20240305", "20240306", "20240307"}, colSeconds.Keys.OrderBy(Function(k) k).ToArray())
        Assert.Equal({7200.0, 86400.0, 14400.0}, {colSeconds("20240305"), colSeconds("20240306"), colSeconds("20240307")})
    End Sub

    <Fact>
    Public Sub ASecondRecordOfTheDayAddsToThatDaysUtilization()
        Dim objMachine As IObject = Create("MMSMachine", "CMM-1")
        EndExecute(StartExecute(objMachine, "2024/03/05-10:00:00:000"), "2024/03/05-11:30:00:000")

        ' This adds 30 minutes, 1800 seconds, to the same day's 5400, giving one utilization of
        ' 7200.
        EndExecute(StartExecute(objMachine, "2024/03/05-13:00:00:000"), "2024/03/05-13:30:00:000")

        Dim colUtilizations As IObjectDictionary = objMachine.GetEnd1Relationships().GetRels("MMSMachineUtilization").GetEnd2s()
        Assert.Equal(1, colUtilizations.Count)
        Assert.Equal("7200", New MMSDBQueryUtilities().GetPropertyValue(colUtilizations(0).OBID, "TotalExecutionTime"))
    End Sub

    <Fact>
    Public Sub ARolledBackTransactionLeavesNoRow()
        Dim objMachine As IObject = Create("MMSMachine", "CMM-1")
        ' The transaction begins after the machine is created, so the rollback should remove the
        ' record and its relationship but keep the machine.
        SPFRequestContext.Instance.Transaction.Begin()
        Dim objRecord As IObject = StartExecute(objMachine, "2024/03/05-10:00:00:000")

        SPFRequestContext.Instance.Transaction.Rollback()

        Dim objQuery As New MMSDBQueryUtilities()
        ' A UID missing from the store gives an empty name here.
        Assert.Equal(String.Empty, objQuery.GetObjectNameByUID(objRecord.UID, "MMSExecuteRecord"))
        Assert.Equal(0, objQuery.MMSGetEnd1UIDs(objMachine.UID, "MMSExecuteMachine", "MMSCore").Count)
        Assert.Equal("CMM-1", objQuery.GetObjectNameByUID(objMachine.UID, "MMSMachine"))
    End Sub

    <Fact>
    Public Sub RelatingACalibrationTaskSetsTheMachinesNextCalibration()
        Dim objMachine As IObject = Create("MMSMachine", "CMM-1")
        ' The calibration interval is 3 with unit d, so the next calibration falls three days
        ' after the relate.
        Dim objTask As IObject = Create("MMSMachineCalibrationTask", "Calibrate CMM-1",
            "ISPFSchedulerTask", "SPFSchTskInterval", "0",
            "IMMSMachineCalibrationTask", "MMSCalibrationDayInterval", "3",
            "IMMSMachineCalibrationTask", "MMSCalibrationIntervalUnit", "d")

        Relate("MachineCalibrationSchedulerTask", objMachine, objTask)

        Dim strNext As String = New MMSDBQueryUtilities().GetPropertyValue(objMachine.OBID, "MMSMachineNextCalibration")
        ' The upper bound is taken after the rule ran, so it is at or after the stored time; the
        ' lower bound allows one minute for the run.
        Assert.InRange(SPF.SPFDate.CreateServer(strNext).ServerDate, Date.UtcNow.AddDays(3).AddMinutes(-1), Date.UtcNow.AddDays(3))
    End Sub

    <Fact>
    Public Sub ProductDocumentGoesOnlyIntoAFolderOfAProductRevision()
        Dim objFolder As IObject = Create("MMSFolder", "Drawings")
        Dim objDocument As IObject = Create("MMSProdDocument", "Drawing 1", "IMMSProdDocument", "MMSProdDocRevisionUID", "REV-1")

        Dim objError As SPFException = Assert.Throws(Of SPFException)(Sub() Relate("MMSFolderProdDocument", objFolder, objDocument))
        Assert.Equal("Folder does not belong to any Product Revision.", objError.Message)
        ' A refused relate leaves no relationship on the folder in memory.
        Assert.Equal(0, objFolder.GetEnd1Relationships().GetRels("MMSFolderProdDocument").Count)

        ' The folder becomes end 2 of a product revision first, and only after that is the same
        ' relate accepted.
        Relate("MMSProductRevisionFolder", Create("SPFDesignDocRevision", "P-100 A"), objFolder)
        Relate("MMSFolderProdDocument", objFolder, objDocument)
        Assert.Equal(1, New MMSDBQueryUtilities().MMSGetEnd2UIDs(objFolder.UID, "MMSFolderProdDocument", "MMSCore").Count)
    End Sub

End Class
