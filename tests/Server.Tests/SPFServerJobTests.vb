Imports SPF.Server.APIs
Imports SPF.Server.Context
Imports SPF.Server.Schema.Interface.Default
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Utilities
Imports Xunit

''' <summary>
''' Jobs of 002 that need no store, run on the server stand-in.
''' </summary>
Public Class SPFServerJobTests

    ''' <summary>Runs an API as the server does: a request of the session, then its three steps.</summary>
    Private Shared Sub RunApi(ByVal pobjApi As SPF.Server.Components.Core.APIs.ServerAPI, ByVal pstrSessionID As String)
        ' The request body is a bare Query. The session ID set on the context that BeginRequest
        ' opens is what ties the call to a session.
        Dim objRequest As New RequestDocument()
        objRequest.LoadXml("<Query/>")
        SPFRequestContext.BeginRequest(objRequest).SessionID = pstrSessionID
        pobjApi.Execute()
    End Sub

    ''' <summary>
    ''' Two sessions are added to the shared session manager. Only the one named by the request may
    ''' get a pulse time, and the pulse writes no reply.
    ''' </summary>
    <Fact>
    Public Sub ClientPulseMarksOnlyTheSessionOfTheRequest()
        Dim strSessionID As String = Guid.NewGuid().ToString("N")
        Dim strOtherID As String = Guid.NewGuid().ToString("N")
        Dim objSession As MMSSession = MMSSessionManager.CreateAndAddUserLoginSession("anna", "CMM-PC1", "MMSThickClient", strSessionID)
        Dim objOther As MMSSession = MMSSessionManager.CreateAndAddUserLoginSession("ben", "CMM-PC2", "MMSThickClient", strOtherID)
        ' This is taken before the call, so the pulse time can be bounded by this time and the
        ' time read after the call.
        Dim datBefore As Date = Date.UtcNow

        RunApi(New MMSInspectPulse(), strSessionID)

        Assert.InRange(objSession.PulseDate, datBefore, Date.UtcNow)
        ' Date.MinValue is the value of a session that has never had a pulse.
        Assert.Equal(Date.MinValue, objOther.PulseDate)
        ' The response document has no root element, so the pulse answers with nothing.
        Assert.Null(SPFRequestContext.Instance.Response.DocumentElement)
    End Sub

    ''' <summary>An object of the class with the one interface layer the rule reads.</summary>
    Private Shared Function NewRecord(ByVal pstrClassDefUID As String, ByVal pstrInterfaceDefUID As String) As IObject
        ' Links a plain interface carrying the end-time property to the default IObject layer of
        ' the given class. The rule can then find the interface by its UID.
        Return InterfaceBase.Link({New PlainInterface(pstrInterfaceDefUID), New IObjectDefault(pstrClassDefUID)})
    End Function

    ''' <summary>
    ''' Each row pairs a record class with its interface and the name of its end-time property. The
    ''' property names follow no single pattern, so each one is listed.
    ''' </summary>
    <Theory>
    <InlineData("MMSExecuteRecord", "IMMSExecuteRecord", "MMSExecuteRecordEndTime")>
    <InlineData("MMSLoginKindRecord", "IMMSLoginKindRecord", "MMSLoginKindRecordEndTime")>
    <InlineData("MMSUsingRecord", "IMMSUsingRecord", "MMSUsingEndTime")>
    <InlineData("MMSInService", "IMMSInService", "MMSInServiceEndTime")>
    Public Sub OnlyARealEndTimeEndsARecord(ByVal pstrClassDefUID As String, ByVal pstrInterfaceDefUID As String, ByVal pstrEndTime As String)
        Dim objOpen As IObject = NewRecord(pstrClassDefUID, pstrInterfaceDefUID)
        ' A record whose end time is the termination date still counts as open.
        objOpen.Interfaces(pstrInterfaceDefUID).Properties(pstrEndTime).Value = New DateTimeType(SPF.SPFDate.TerminationDateServerString)
        Dim objEnded As IObject = NewRecord(pstrClassDefUID, pstrInterfaceDefUID)
        objEnded.Interfaces(pstrInterfaceDefUID).Properties(pstrEndTime).Value = New DateTimeType("2024/03/05-14:30:00:000")

        Assert.False(MMSCommonUtilities.RecordHasEndingTime(objOpen))
        Assert.True(MMSCommonUtilities.RecordHasEndingTime(objEnded))
        ' A record whose end time was never set also counts as open.
        Assert.False(MMSCommonUtilities.RecordHasEndingTime(NewRecord(pstrClassDefUID, pstrInterfaceDefUID)))
    End Sub

    ''' <summary>The CAD and compression jobs run their tools so; a tool filling its error pipe still ends.</summary>
    <Fact>
    Public Sub ExecuteCommandGivesTheExitCodeOfAToolWritingMuchOutput()
        ' Runs on a worker task, so a hang shows up as a timeout instead of blocking the test. The
        ' shell writes 200000 bytes to standard error, more than a common 64 KiB pipe buffer
        ' holds, then exits with 3.
        Dim objRun As Task(Of Integer) = Task.Run(Function() MMSCommonUtilities.ExecuteCommand("/bin/sh", IO.Path.GetTempPath(), "-c ""head -c 200000 /dev/zero >&2; exit 3"""))

        ' Sixty seconds bound the wait. A tool blocked on a full error pipe would never end.
        Assert.True(objRun.Wait(60000), "The command did not end.")
        Assert.Equal(3, objRun.Result)
    End Sub

End Class
