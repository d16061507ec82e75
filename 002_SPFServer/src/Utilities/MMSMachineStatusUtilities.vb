' Finds linked-in objects whose session is gone or expired, closes the login, execute, exception
' and user login records still open for their machine, and then deletes the linked-in.
' ProcessExpiredLoginSessions scans every linked-in and passes the offline ones to
' ProcessExpiredLoginSession, which wraps OnProcessOfflineMachine in a transaction for one object.
' OnMachineOffline does the same work for all linked-ins of one machine inside a single
' transaction. Every end time comes from ResolveEndTime, using the last session pulse and the
' expiration type. All steps share the SPFRequestContext instance (configuration flag, query
' request, factory configuration, transaction) and MMSSessionManager's session table.
Imports System.Net.NetworkInformation
Imports System.Xml
Imports SPF.Server.DataAccess
Imports SPF.Diagnostics

Namespace Utilities
Public Class MMSMachineStatusUtilities
    Private mstrMMSMachineStatusCacheKey As String = "MMSMACHINECACHEKEY"
    Private mstrMMSMachineStatusCacheLastRunKey As String = "MMSMACHINECACHELASTRUNKEY"
    Private mobjMachineStatusCollection As Dictionary(Of String, String)
    ''' <summary>
    ''' Name of the expand graph run by GetAllOnlineMachinesByGraph. Each result is a linked-in
    ''' whose first child is taken as its machine.
    ''' </summary>
    Private mstrMMSMachineOnlineStatusGraph As String = "DGD_MMSMachineOnlineStatus"

    ''' <summary>
    ''' Runs in two passes. The first pass queries every MMSLinkedIn and keeps those whose session
    ''' ID the session state service reports as blank or as starting with "EXPIRED". The second pass
    ''' closes each kept linked-in through ProcessExpiredLoginSession. Exceptions are logged, not
    ''' rethrown.
    ''' </summary>
    Public Sub ProcessExpiredLoginSessions(peExpirationType As ExpirationType)
        ' Saves the caller's IgnoreConfiguration flag so the Finally block can restore it.
        ' ProcessExpiredLoginSession sets the flag to True and never resets it.
        Dim lblnIgnoreConfiguration = Server.Context.SPFRequestContext.Instance.IgnoreConfiguration
        Try
            Dim lobjOfflineLinkedIns As Schema.Collections.IObjectDictionary = New Schema.Collections.ObjectDictionary
            ' Turns configuration off before the query, so MMSLinkedIn objects are returned
            ' whatever the current query configuration is.
            Context.SPFRequestContext.Instance.IgnoreConfiguration = True

            Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSLinkedIn")
            ' RunByName("*") with the ObjDefUID property added above returns every MMSLinkedIn
            ' object.
            Dim lobjMMSLinkedIns = Context.SPFRequestContext.Instance.QueryRequest.RunByName("*")
            Tracing.Info(TracingTypes.MMSSpecific, "lobjMMSLinkedIns count: " & lobjMMSLinkedIns.Count)
            For Each lobjMMSLinkedIn In lobjMMSLinkedIns
                Dim lstrOfflineLinkedInSessionID = lobjMMSLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInSessionID").ToDisplayValue
                ' A linked-in without a session ID can't be checked against the session service,
                ' so it is skipped and never expired here.
                If String.IsNullOrEmpty(lstrOfflineLinkedInSessionID) Then
                    Tracing.Warning(TracingTypes.MMSSpecific, "Session ID is not found for linked-in record: " & lobjMMSLinkedIn.Name)
                    Continue For
                End If

                Dim lstrSessionState = Context.SPFApplicationContext.Instance.SessionStateService.GetSessionState(lstrOfflineLinkedInSessionID)
                ' A blank state means the service has no session for this ID. The linked-in is
                ' treated as offline, the same as an expired session.
                If String.IsNullOrWhiteSpace(lstrSessionState) Then
                    Tracing.Info(TracingTypes.MMSSpecific, "Found invalid session ID: " & lstrOfflineLinkedInSessionID)
                    lobjOfflineLinkedIns.Add(lobjMMSLinkedIn)
                ElseIf lstrSessionState.StartsWith("EXPIRED") Then
                    Tracing.Info(TracingTypes.MMSSpecific, "Found expired/Timeout session ID: " & lstrOfflineLinkedInSessionID)
                    lobjOfflineLinkedIns.Add(lobjMMSLinkedIn)
                Else
                    ' Any other state is a live session, so the linked-in is left in place.
                    Continue For
                End If
            Next
            ' All candidates are gathered before any is processed, so the deletions done in
            ' OnProcessOfflineMachine only start after the scan of the query result has finished.
            Tracing.Info(TracingTypes.MMSSpecific, "lobjExpiredLinkedIns count : " & lobjOfflineLinkedIns.Count)
            For Each lobjMMSLinkedIn In lobjOfflineLinkedIns
                ProcessExpiredLoginSession(lobjMMSLinkedIn, peExpirationType)
            Next

        Catch ex As Exception
            Tracing.Error(TracingTypes.MMSSpecific, "Failed to process expired machine sessions", ex)
        Finally
            ' Restores the flag on success and on failure alike, including the True left behind by
            ' ProcessExpiredLoginSession.
            Context.SPFRequestContext.Instance.IgnoreConfiguration = lblnIgnoreConfiguration
        End Try
    End Sub

    ''' <summary>
    ''' Closes one offline linked-in. It makes sure a session exists for the linked-in's session ID,
    ''' applies the factory's query and create configurations, then closes the machine's records
    ''' inside one transaction. It removes the session only after the commit. Nothing happens if the
    ''' linked-in has no MMSLinkedInMachine relationship. A failure rolls back and is logged, not
    ''' rethrown.
    ''' </summary>
    Public Sub ProcessExpiredLoginSession(pobjExpiredLinkedIn As Schema.Interface.Generated.IObject, peExpirationType As ExpirationType)
        If pobjExpiredLinkedIn Is Nothing Then
            Exit Sub
        End If
        ' Left at True after the method returns. Only the bulk caller restores it.
        Context.SPFRequestContext.Instance.IgnoreConfiguration = True

        Dim lstrSessionID As String = String.Empty
        If pobjExpiredLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInSessionID") IsNot Nothing Then
            lstrSessionID = pobjExpiredLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInSessionID").ToDisplayValue()
        End If

        ' Recreates a missing session under the same ID, with the stored UTC offset, but only when
        ' the linked-in has an MMSLinkedInUtcOffSet property and the session manager holds no
        ' session for that ID. This way the session lookups and removal below find a session.
        If Not String.IsNullOrEmpty(lstrSessionID) Then
            If pobjExpiredLinkedIn.Interfaces("IMMSLinkedIn").Properties.Contains("MMSLinkedInUtcOffSet") Then
                If MMSSessionManager.FindSessionBySessionID(lstrSessionID) Is Nothing Then
                    Dim lobjMMSSession = MMSSessionManager.CreateAndAddUserLoginSession(pobjExpiredLinkedIn.CreationUser, "localhost", "ProcessExpiredLoginSession", lstrSessionID)
                    lobjMMSSession.UtcOffset = pobjExpiredLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInUtcOffSet").ToDisplayValue
                End If
            End If
        End If

        ' The factory's configuration item supplies the query and create configurations for the
        ' updates and queries in OnProcessOfflineMachine. Without a factory the current
        ' configurations stay in force.
        Dim lobjMMSFactory As Schema.Interface.Generated.IObject = MMSCommonUtilities.GetFactoryForObject(pobjExpiredLinkedIn)
        If lobjMMSFactory IsNot Nothing Then
            Dim lobjConfigurationItem = CType(lobjMMSFactory.Interfaces("ISPFConfigurationItem"), Schema.Interface.Generated.ISPFConfigurationItem)
            Dim lobjQueryConfiguration = Schema.Collections.ContainerDictionary.CreateConfiguration(lobjConfigurationItem, SPFConfiguration.SPFConfigurationType.Query)
            Dim lobjCreateCofiguration = Schema.Collections.ContainerDictionary.CreateConfiguration(lobjConfigurationItem, SPFConfiguration.SPFConfigurationType.Create)
            Context.SPFRequestContext.Instance.SetCreateConfiguration(lobjCreateCofiguration)
            Context.SPFRequestContext.Instance.SetQueryConfiguration(lobjQueryConfiguration)
        End If

        Dim LobjMachines = pobjExpiredLinkedIn.GetEnd1Relationships.GetRels("MMSLinkedInMachine").GetEnd2s
        If LobjMachines.Count > 0 Then
            ' Only the first machine related to the linked-in is processed.
            Dim lobjMachine = LobjMachines.Item(0)
            Try
                ' Read before the transaction. It is empty when the session is missing or has no
                ' pulse, and ResolveEndTime then falls back to the linked-in's dates.
                Dim lstrLastPulseTime As String = GetLastPulseTime(pobjExpiredLinkedIn)
                Tracing.Info(TracingTypes.MMSSpecific, "Factory <" & If(lobjMMSFactory IsNot Nothing, lobjMMSFactory.Name, String.Empty) & "> machine <" & lobjMachine.Name & _
                             "> linked-in <" & pobjExpiredLinkedIn.Name & "> offline time <" & lstrLastPulseTime & ">")

                ' OnProcessOfflineMachine begins no transaction of its own. This Begin/Commit pair
                ' makes its record updates and the linked-in deletion commit or roll back
                ' together.
                Context.SPFRequestContext.Instance.Transaction.Begin()
                OnProcessOfflineMachine(lobjMMSFactory, lobjMachine, pobjExpiredLinkedIn, lstrLastPulseTime, peExpirationType)
                Context.SPFRequestContext.Instance.Transaction.Commit()

                ' The session is removed only after a successful commit. If the processing fails,
                ' the session stays and the linked-in remains for a later run.
                If Not String.IsNullOrEmpty(lstrSessionID) Then
                    MMSSessionManager.RemoveUserLoginSession(lstrSessionID, False)
                End If
            Catch ex As Exception
                ' Rolls back only when a transaction is open, because the exception may come from
                ' GetLastPulseTime before Begin.
                If Context.SPFRequestContext.Instance.Transaction.InTransaction Then
                    Context.SPFRequestContext.Instance.Transaction.Rollback()
                End If

                Tracing.Error(TracingTypes.MMSSpecific, "Machine: " & lobjMachine.Name & ", UID: " & lobjMachine.UID, ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Ends the open login record identified by UID and then removes its session with True, whether
    ''' or not the record needed an end time. The end time is the session's last pulse plus 5
    ''' minutes. If no pulse is known, it is the current UTC time minus 5 seconds. For example, a
    ''' pulse at 10:00 gives 10:05.
    ''' </summary>
    Friend Sub ProcessExpiredUserLogin(pstrSessionID As String, pstrUserLoginUID As String)
        Dim lstrUserLoginEndTime As String = String.Empty
        ' If no record has this UID, nothing is done, and the session is not removed either.
        Dim lobjUserLoginRec As Schema.Interface.Generated.IObject = MMSCommonUtilities.GetObjectByUID(pstrUserLoginUID, "MMSLoginKindRecord", "")
        If lobjUserLoginRec IsNot Nothing Then
            ' Supplies a user name for the update when the request has none, using the record's
            ' creation user.
            If String.IsNullOrEmpty(Context.SPFRequestContext.Instance.UserName) Then
                Context.SPFRequestContext.Instance.UserName = lobjUserLoginRec.CreationUser
            End If

            Dim lblnLoginRecIsEnded As Boolean = False
            If lobjUserLoginRec.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime") IsNot Nothing Then
                ' A record counts as ended only when its end time is neither empty nor the
                ' sentinel "9999/12/31-23:59:59:999". The code treats that sentinel as still open.
                If lobjUserLoginRec.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").ToDisplayValue <> "9999/12/31-23:59:59:999" AndAlso _
                    Not String.IsNullOrEmpty(lobjUserLoginRec.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").ToDisplayValue) Then
                    lblnLoginRecIsEnded = True
                End If
            End If

            If Not lblnLoginRecIsEnded Then
                Dim lobjMMSSession As MMSSession = MMSSessionManager.FindSessionBySessionID(pstrSessionID)
                ' Date.MinValue marks a session that never sent a pulse. In that case the current
                ' time is used instead.
                If lobjMMSSession IsNot Nothing AndAlso lobjMMSSession.PulseDate <> Date.MinValue Then
                    lstrUserLoginEndTime = SPFDate.CreateServer(lobjMMSSession.PulseDate.AddMinutes(5)).ToServerString()
                Else
                    lstrUserLoginEndTime = SPFDate.CreateServer(Date.UtcNow.AddSeconds(-5)).ToServerString()
                End If

                ' The record update runs in its own transaction. Unlike the callers of
                ' OnProcessOfflineMachine, there is no rollback on failure here.
                Context.SPFRequestContext.Instance.Transaction.Begin()
                lobjUserLoginRec.BeginUpdate()
                lobjUserLoginRec.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").SetValue(lstrUserLoginEndTime)
                lobjUserLoginRec.FinishUpdate()
                Context.SPFRequestContext.Instance.Transaction.Commit()
            End If

            MMSSessionManager.RemoveUserLoginSession(pstrSessionID, True)
        End If
    End Sub

    ''' <summary>
    ''' Returns the session's pulse date as a server date string. It returns an empty string when
    ''' the session is missing or its pulse date is Date.MinValue, and ResolveEndTime treats that as
    ''' "no pulse".
    ''' </summary>
    Private Function GetLastPulseTime(pobjExpiredLinkedIn As Schema.Interface.Generated.IObject) As String
        Dim lstrLastPulseTime As String = String.Empty
        Dim lstrSessionID As String = pobjExpiredLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInSessionID").ToDisplayValue
        Dim lobjMMSSession As MMSSession = MMSSessionManager.FindSessionBySessionID(lstrSessionID)
        If lobjMMSSession IsNot Nothing AndAlso lobjMMSSession.PulseDate <> Date.MinValue Then
            lstrLastPulseTime = SPFDate.CreateServer(lobjMMSSession.PulseDate).ToServerString()
            Tracing.Info(TracingTypes.MMSSpecific, "Found last pulse time: " & SPFDate.CreateLocal(lobjMMSSession.PulseDate).ToDateTimeDisplayString)
        End If

        Return lstrLastPulseTime
    End Function

    ''' <summary>
    ''' Closes every record left open for one linked-in and machine, then deletes the linked-in. The
    ''' caller must have begun a transaction. The branch taken depends on the linked-in's
    ''' MMSLinkedInMPState prefix. The flag lblnLoginRecordClosed makes sure the login record gets
    ''' at most one end time from the state branches, with a fallback afterwards. The pobjFactory
    ''' argument is not read here.
    ''' </summary>
    Private Sub OnProcessOfflineMachine(pobjFactory As Schema.Interface.Generated.IObject, pobjMachine As Schema.Interface.Generated.IObject, _
                                        pobjLinkedIn As Schema.Interface.Generated.IObject, pstrOfflineDateTime As String, peExpirationType As ExpirationType)
        ' Lower bound for the start-time queries below. It is 5 seconds before the Date value of
        ' the linked-in's creation date, so records started at the same moment as the linked-in
        ' still match.
        Dim lstrLoginDate As String = SPFDate.CreateServer(pobjLinkedIn.CreationDate.Date.AddSeconds(-5)).ToServerString

        Dim lobjUserLoginRecord As Schema.Interface.Generated.IObject = Nothing
        Dim llobjLoginRecords = pobjLinkedIn.GetEnd1Relationships.GetRels("MMSLinkedInLoginRecord").GetEnd2s
        ' With no related login record, searches for a login record on this machine that started
        ' since the linked-in was created and still has the sentinel open end time.
        If llobjLoginRecords.Count = 0 Then
            'retrieve login record that does not have ending time.
            Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSLoginKindRecord")
            Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordStartTime", " >= " & lstrLoginDate)
            Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordEndTime", " >= 9999/12/31-23:59:59:999")
            Context.SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSLoginRecordMachine", ExpandRelationDirection.None, "IObject~Name~=~" & pobjMachine.Name)
            llobjLoginRecords = Context.SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
        End If

        ' With several candidates, the first open one in collection order is taken. A single
        ' candidate is taken only if it is open. Otherwise lobjUserLoginRecord stays Nothing, and
        ' later steps that need a login record are skipped.
        If llobjLoginRecords.Count > 1 Then
            For Each lobjLoginRecord In llobjLoginRecords
                If lobjLoginRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime") Is Nothing OrElse _
                    lobjLoginRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").ToDisplayValue = "9999/12/31-23:59:59:999" OrElse _
                    lobjLoginRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").ToDisplayValue = String.Empty Then

                    lobjUserLoginRecord = lobjLoginRecord
                    Exit For
                End If
            Next
        ElseIf llobjLoginRecords.Count = 1 Then
            If llobjLoginRecords.Item(0).Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime") Is Nothing OrElse _
                llobjLoginRecords.Item(0).Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").ToDisplayValue = "9999/12/31-23:59:59:999" OrElse _
                llobjLoginRecords.Item(0).Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").ToDisplayValue = String.Empty Then

                lobjUserLoginRecord = llobjLoginRecords.Item(0)
            End If
        End If

        If lobjUserLoginRecord IsNot Nothing Then
            Tracing.Info(TracingTypes.MMSSpecific, "Found login record for machine - " & pobjMachine.Name & " linked in - " & pobjLinkedIn.Name & " login record - " & lobjUserLoginRecord.Name)
        Else
            Tracing.Warning(TracingTypes.MMSSpecific, "Could NOT find login record for machine " & pobjMachine.Name & " linked in: " & pobjLinkedIn.Name)
        End If
        ' Set once any branch gives the login record an end time. It stops the later steps from
        ' overwriting that end time.
        Dim lblnLoginRecordClosed As Boolean = False

        ' Without an MPState value, no state branch runs. Only the fallback login closure and the
        ' user login closure below apply.
        If pobjLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState") IsNot Nothing AndAlso _
            pobjLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState").Value IsNot Nothing Then
            Dim lstrMPState = pobjLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState").Value.ToString
            Tracing.Info(TracingTypes.MMSSpecific, "MMSLinkedInMPState=" & lstrMPState)

            ' First recognised state prefix. With related programs, this is handled as an
            ' execution error on the first program. Without programs, it is a general error on the
            ' login record.
            If lstrMPState.StartsWith("{2D66CC26-AF69-4C15-ADA5-3A8EA6FD69BF}") Then
                Tracing.Info(TracingTypes.MMSSpecific, "Processing Exception/Error/Fault Record. Now check if this is an execution error or a general error")
                Dim llobjProgramRecs = pobjLinkedIn.GetEnd1Relationships.GetRels("MMSLinkedInProgram").GetEnd2s
                Tracing.Info(TracingTypes.MMSSpecific, "Count from LinkedIn expansion to programs by MMSLinkedInProgram is: " & llobjProgramRecs.Count)
                If llobjProgramRecs.Count > 0 Then
                    'if there are programs, this is execution error
                    Tracing.Info(TracingTypes.MMSSpecific, "Retrieving the execute record and update the execute end time")
                    Dim lobjProgramRec = llobjProgramRecs.Item(0)
                    'find the execute record independently
                    Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSExecuteRecord")
                    Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordStartTime", ">=" & lstrLoginDate)
                    Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordEndTime", " >= 9999/12/31-23:59:59:999")
                    Context.SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteProgram", ExpandRelationDirection.None, "IObject~Name~=~" & lobjProgramRec.Name)
                    Context.SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteMachine", ExpandRelationDirection.None, "IObject~Name~=~" & pobjMachine.Name)
                    Dim llobjExecuteRecords = Context.SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
                    If llobjExecuteRecords.Count = 0 AndAlso lobjUserLoginRecord IsNot Nothing Then
                        llobjExecuteRecords = lobjUserLoginRecord.GetEnd1Relationships.GetRels("MMSLoginRecordExecuteRecord").GetEnd2s
                    End If
                    Tracing.Info(TracingTypes.MMSSpecific, "Execute Records count for execute exception:" & llobjExecuteRecords.Count)
                    If llobjExecuteRecords.Count > 0 Then
                        ' Newest start first, so only the most recent open execute record is
                        ' closed, and the loop exits after it.
                        llobjExecuteRecords.Sort(New Schema.Model.MMSClassComparer("IMMSExecuteRecord", "MMSExecuteRecordStartTime", Schema.Model.MMSSortOrder.Descending))
                        For Each lobjExecuteRecord In llobjExecuteRecords
                            If lobjExecuteRecord.Interfaces("IMMSExecuteRecord").Properties("MMSExecuteRecordEndTime") Is Nothing OrElse _
                                lobjExecuteRecord.Interfaces("IMMSExecuteRecord").Properties("MMSExecuteRecordEndTime").ToDisplayValue = "9999/12/31-23:59:59:999" OrElse _
                                lobjExecuteRecord.Interfaces("IMMSExecuteRecord").Properties("MMSExecuteRecordEndTime").ToDisplayValue = String.Empty Then
                                Dim lobjException As Schema.Interface.Generated.IObject = Nothing
                                Dim llobjExceptions = lobjExecuteRecord.GetEnd1Relationships.GetRels("MMSExecuteException").GetEnd2s
                                Tracing.Info(TracingTypes.MMSSpecific, "Execute Exception count: " & llobjExceptions.Count)
                                If llobjExceptions.Count > 0 Then
                                    ' Newest first again. Only the latest open exception of that
                                    ' execute record gets an end time.
                                    llobjExceptions.Sort(New Schema.Model.MMSClassComparer("IMMSException", "MMSExceptionStartTime", Schema.Model.MMSSortOrder.Descending))
                                    For Each lobjEx In llobjExceptions
                                        If lobjEx.Interfaces("IMMSException").Properties("MMSExceptionEndTime") Is Nothing OrElse _
                                            lobjEx.Interfaces("IMMSException").Properties("MMSExceptionEndTime").ToDisplayValue = "9999/12/31-23:59:59:999" OrElse _
                                            lobjEx.Interfaces("IMMSException").Properties("MMSExceptionEndTime").ToDisplayValue = String.Empty Then
                                            lobjException = lobjEx
                                            lobjException.BeginUpdate()
                                            Dim lstrEndTime = ResolveEndTime(pobjLinkedIn, lobjException, pstrOfflineDateTime, peExpirationType)
                                            lobjException.Interfaces("IMMSException").Properties("MMSExceptionEndTime").SetValue(lstrEndTime)
                                            lobjException.FinishUpdate()
                                            Exit For
                                        End If
                                    Next
                                End If

                                ' The end time is resolved against the closed exception when there
                                ' is one, or else against the execute record itself.
                                ' ResolveEndTime uses this object's creation and update dates as a
                                ' floor.
                                Dim lobjTargetObj As Schema.Interface.Generated.IObject = lobjException
                                If lobjTargetObj Is Nothing Then
                                    lobjTargetObj = lobjExecuteRecord
                                End If

                                ' The open-end check above already matched, but
                                ' RecordHasEndingTime decides whether the execute record is
                                ' actually updated.
                                If Not MMSCommonUtilities.RecordHasEndingTime(lobjExecuteRecord) Then
                                    lobjExecuteRecord.BeginUpdate()
                                    Dim lstrEndTime = ResolveEndTime(pobjLinkedIn, lobjTargetObj, pstrOfflineDateTime, peExpirationType)
                                    lobjExecuteRecord.Interfaces("IMMSExecuteRecord").Properties("MMSExecuteRecordEndTime").SetValue(lstrEndTime)
                                    lobjExecuteRecord.FinishUpdate()
                                End If

                                ' The login record is ended with the same reference object as the
                                ' execute record, so both get the same rule applied.
                                If lobjUserLoginRecord IsNot Nothing AndAlso Not lblnLoginRecordClosed AndAlso Not MMSCommonUtilities.RecordHasEndingTime(lobjUserLoginRecord) Then
                                    lobjUserLoginRecord.BeginUpdate()
                                    Dim lstrEndTime = ResolveEndTime(pobjLinkedIn, lobjTargetObj, pstrOfflineDateTime, peExpirationType)
                                    lobjUserLoginRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").SetValue(lstrEndTime)
                                    lobjUserLoginRecord.FinishUpdate()
                                    lblnLoginRecordClosed = True
                                    Tracing.Info(TracingTypes.MMSSpecific, "Updated MMSLoginKindRecordEndTime for record " & lobjUserLoginRecord.Name & " to Machine: " & pobjMachine.Name)
                                End If
                                ' Stops after the first open execute record, even when the login
                                ' record was not closed. The fallback below then handles it.
                                Exit For
                            End If
                        Next
                    End If
                Else
                    'there is not any programs, this is general error
                    Tracing.Info(TracingTypes.MMSSpecific, "Finding general exception object.")
                    ' General error case. Without a login record there is nothing to search, so no
                    ' exceptions are closed.
                    If lobjUserLoginRecord IsNot Nothing Then
                        Dim lobjEndedException As Schema.Interface.Generated.IObject = Nothing
                        Dim llobjExceptions = lobjUserLoginRecord.GetEnd1Relationships.GetRels("MMSLoginRecordException").GetEnd2s
                        Tracing.Info(TracingTypes.MMSSpecific, "Exception count: " & llobjExceptions.Count)
                        ' Unlike the execution case, every open exception under the login record
                        ' is closed, not just the newest.
                        For Each lobjException In llobjExceptions
                            If lobjException.Interfaces("IMMSException").Properties("MMSExceptionEndTime") Is Nothing OrElse _
                                lobjException.Interfaces("IMMSException").Properties("MMSExceptionEndTime").ToDisplayValue = "9999/12/31-23:59:59:999" OrElse _
                                lobjException.Interfaces("IMMSException").Properties("MMSExceptionEndTime").ToDisplayValue = String.Empty Then
                                lobjEndedException = lobjException
                                lobjException.BeginUpdate()
                                Dim lstrEndTime = ResolveEndTime(pobjLinkedIn, lobjException, pstrOfflineDateTime, peExpirationType)
                                lobjException.Interfaces("IMMSException").Properties("MMSExceptionEndTime").SetValue(lstrEndTime)
                                lobjException.FinishUpdate()
                            End If
                        Next

                        If Not lblnLoginRecordClosed Then
                            ' The login end time is resolved against the last exception closed in
                            ' the loop. If none was closed, it is resolved against the login
                            ' record itself.
                            If lobjEndedException Is Nothing Then
                                lobjEndedException = lobjUserLoginRecord
                            End If
                            If lobjUserLoginRecord IsNot Nothing AndAlso Not MMSCommonUtilities.RecordHasEndingTime(lobjUserLoginRecord) Then
                                lobjUserLoginRecord.BeginUpdate()
                                Dim lstrEndTime = ResolveEndTime(pobjLinkedIn, lobjEndedException, pstrOfflineDateTime, peExpirationType)
                                lobjUserLoginRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").SetValue(lstrEndTime)
                                lobjUserLoginRecord.FinishUpdate()
                                lblnLoginRecordClosed = True
                                Tracing.Info(TracingTypes.MMSSpecific, "Updated MMSLoginKindRecordEndTime for record " & lobjUserLoginRecord.Name & " to Machine: " & pobjMachine.Name)
                            End If
                        End If
                    End If
                End If
            ElseIf lstrMPState.StartsWith("{EBF0419E-36A5-47F9-972D-7B0AC4864566}") Then
                ' Second recognised state prefix. It closes the newest open execute record for
                ' this machine, searched the same way as in the execution-error case but without a
                ' program filter, and then the login record. Other prefixes fall through with no
                ' state-specific work.
                Tracing.Info(TracingTypes.MMSSpecific, "Processing Execute Record, update execute End Time...")
                Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSExecuteRecord")
                Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordStartTime", ">=" & lstrLoginDate)
                Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordEndTime", " >= 9999/12/31-23:59:59:999")
                Context.SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteMachine", ExpandRelationDirection.None, "IObject~Name~=~" & pobjMachine.Name)
                Dim pllobjExecuteRec = Context.SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
                ' The fallback to the login record's own execute records applies only when the
                ' query finds nothing.
                If pllobjExecuteRec.Count = 0 AndAlso lobjUserLoginRecord IsNot Nothing Then
                    pllobjExecuteRec = lobjUserLoginRecord.GetEnd1Relationships.GetRels("MMSLoginRecordExecuteRecord").GetEnd2s
                End If
                Tracing.Info(TracingTypes.MMSSpecific, "Result from MMSExecuteMachine expansion to ExecuteRecord for Machine: " & pobjMachine.Name & " is: " & pllobjExecuteRec.Count)
                If pllobjExecuteRec.Count > 0 Then
                    pllobjExecuteRec.Sort(New Schema.Model.MMSClassComparer("IMMSExecuteRecord", "MMSExecuteRecordStartTime", Schema.Model.MMSSortOrder.Descending))
                    For Each lobjExecuteRec In pllobjExecuteRec
                        If lobjExecuteRec.Interfaces("IMMSExecuteRecord").Properties("MMSExecuteRecordEndTime") Is Nothing OrElse _
                                            lobjExecuteRec.Interfaces("IMMSExecuteRecord").Properties("MMSExecuteRecordEndTime").ToDisplayValue = "9999/12/31-23:59:59:999" OrElse _
                                            lobjExecuteRec.Interfaces("IMMSExecuteRecord").Properties("MMSExecuteRecordEndTime").ToDisplayValue = String.Empty Then
                            lobjExecuteRec.BeginUpdate()
                            Dim lstrEndTime = ResolveEndTime(pobjLinkedIn, lobjExecuteRec, pstrOfflineDateTime, peExpirationType)
                            lobjExecuteRec.Interfaces("IMMSExecuteRecord").Properties("MMSExecuteRecordEndTime").SetValue(lstrEndTime)
                            lobjExecuteRec.FinishUpdate()

                            If lobjUserLoginRecord IsNot Nothing AndAlso Not lblnLoginRecordClosed AndAlso Not MMSCommonUtilities.RecordHasEndingTime(lobjUserLoginRecord) Then
                                lobjUserLoginRecord.BeginUpdate()
                                Dim lstrEndTime2 = ResolveEndTime(pobjLinkedIn, lobjExecuteRec, pstrOfflineDateTime, peExpirationType)
                                lobjUserLoginRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").SetValue(lstrEndTime2)
                                lobjUserLoginRecord.FinishUpdate()
                                lblnLoginRecordClosed = True
                                Tracing.Info(TracingTypes.MMSSpecific, "Updated MMSLoginKindRecordEndTime for record " & lobjUserLoginRecord.Name & " to Machine: " & pobjMachine.Name)
                            End If
                            Exit For
                        End If
                    Next
                End If
            ElseIf lstrMPState.StartsWith("{ACF605E6-7B99-4A59-9A3A-C23A5F01BA52}") Then
            ElseIf lstrMPState.StartsWith("{970BF40D-A4A9-49D4-B2CE-3D46F36F07E1}") Then
            ElseIf lstrMPState.StartsWith("{B4EA28DF-3F66-4B3F-8D8F-486D5978B288}") Then
            End If
        End If

        ' Fallback for every path. It ends a login record that is still open and was not ended by
        ' a state branch, using the login record itself for the date floor.
        If lobjUserLoginRecord IsNot Nothing AndAlso Not lblnLoginRecordClosed And Not MMSCommonUtilities.RecordHasEndingTime(lobjUserLoginRecord) Then
            lobjUserLoginRecord.BeginUpdate()
            Dim lstrEndTime = ResolveEndTime(pobjLinkedIn, lobjUserLoginRecord, pstrOfflineDateTime, peExpirationType)
            lobjUserLoginRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").SetValue(lstrEndTime)
            lobjUserLoginRecord.FinishUpdate()
            Tracing.Info(TracingTypes.MMSSpecific, "Updated MMSLoginKindRecordEndTime for login record " & lobjUserLoginRecord.Name & " to Machine: " & pobjMachine.Name)
        End If

        ' The login record sits at end 2 of MMSUserLoginMachineLogins. The user login records at
        ' end 1 that have no ending time are closed too.
        If lobjUserLoginRecord IsNot Nothing Then
            Dim pllobjUserLoginRec = lobjUserLoginRecord.GetEnd2Relationships.GetRels("MMSUserLoginMachineLogins").GetEnd1s
            For Each lobjUserLoginRec In pllobjUserLoginRec
                If Not MMSCommonUtilities.RecordHasEndingTime(lobjUserLoginRec) Then
                    lobjUserLoginRec.BeginUpdate()
                    ' These always use ExpiredCacheUser, so with a known pulse they end 5 minutes
                    ' after it rather than 3, whatever the caller's expiration type.
                    Dim lstrEndTime = ResolveEndTime(pobjLinkedIn, lobjUserLoginRec, pstrOfflineDateTime, ExpirationType.ExpiredCacheUser)
                    lobjUserLoginRec.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").SetValue(lstrEndTime)
                    lobjUserLoginRec.FinishUpdate()
                    Tracing.Info(TracingTypes.MMSSpecific, "Updated MMSLoginKindRecordEndTime for user login record " & lobjUserLoginRec.Name)
                End If
            Next
        End If

        ' The linked-in is deleted last, after all related records have been read and updated
        ' through its relationships.
        pobjLinkedIn.BeginUpdate()
        pobjLinkedIn.Delete()
        pobjLinkedIn.FinishUpdate()
        Tracing.Info(TracingTypes.MMSSpecific, "Removed LinkedIn Record " & pobjLinkedIn.Name & " from Machine: " & pobjMachine.Name)
    End Sub

    ''' <summary>
    ''' Asks the remote status service for one machine's last pulse. It returns the LastPulse
    ''' attribute of the reply's Machine element whose Key matches. It returns an empty string when
    ''' the machine has no name or IP, has no factory, or the reply has no matching node or
    ''' attribute.
    ''' </summary>
    Public Function GetMachineLastPulse(pobjMachine As Schema.Interface.Generated.IObject) As String
        Dim lstrLastPulseValue As String = ""
        Dim lstrMachineName As String = pobjMachine.Name
        ' When the configured unique key involves the machine IP, the cache key is built from the
        ' IP instead of the machine name. An empty IP leads to the warning branch.
        Dim lstrSearchKeyName As String = MMSCommonUtilities.GetMachineUniqueKey
        If lstrSearchKeyName.Contains("MMSMachineMachineIP") Then
            lstrMachineName = MMSCommonUtilities.GetMachineIP(pobjMachine)
        End If
        Dim lobjFactory As Schema.Interface.Generated.IObject = MMSCommonUtilities.GetFactoryForObject(pobjMachine)

        Dim lxmlDocRequest As XmlDocument = New XmlDocument()
        Dim lxmlRoot As XmlElement = lxmlDocRequest.AppendChild(lxmlDocRequest.CreateElement("Query"))
        If lstrMachineName <> "" AndAlso lobjFactory IsNot Nothing Then
            ' The key is built from the machine name or IP and the factory name. The same key must
            ' be used to locate the machine's node in the reply.
            Dim lstrCacheItemKey As String = MMSCommonUtilities.GetMachineCacheKey(lstrMachineName, lobjFactory.Name)
            Dim lxmlMachineNode As XmlNode = lxmlRoot.AppendChild(lxmlDocRequest.CreateElement("Machine"))
            Dim lxmlAttribute As XmlAttribute = lxmlDocRequest.CreateAttribute("Key")
            lxmlAttribute.InnerText = lstrCacheItemKey
            lxmlMachineNode.Attributes.SetNamedItem(lxmlAttribute)
            lxmlRoot.AppendChild(lxmlMachineNode)

            Dim strServiceURL As String = MMSCommonUtilities.GetMMSServiceURL()

            Tracing.Info(TracingTypes.MMSSpecific, "Request XML for GetMachineLastPulse: " & lxmlDocRequest.FirstChild.OuterXml)
            ' The request is the Query root holding a single Machine element with a Key attribute.
            Dim lwsMMSService As New MMSWebService(strServiceURL & "MMSWebService.asmx", 600000, Nothing)
            Dim lxmlAllMachinesStatus As XmlElement = CType(lwsMMSService.MachinesStatus(lxmlDocRequest.FirstChild), XmlElement)
            Dim lxmlDoc As XmlDocument = lxmlAllMachinesStatus.OwnerDocument
            Tracing.Info(TracingTypes.MMSSpecific, "Reply XML for GetMachineLastPulse: " & lxmlAllMachinesStatus.OuterXml)
            lxmlDoc.AppendChild(lxmlAllMachinesStatus)
            ' Searches the whole reply for the Machine element carrying the request key.
            Dim lnodMachines As XmlNode = lxmlAllMachinesStatus.SelectSingleNode(".//Machine[@Key='" & lstrCacheItemKey & "']")
            If lnodMachines IsNot Nothing Then
                If lnodMachines.Attributes.GetNamedItem("LastPulse") IsNot Nothing Then
                    lstrLastPulseValue = lnodMachines.Attributes.GetNamedItem("LastPulse").InnerText
                End If
            End If
        Else
            Tracing.Warning(TracingTypes.MMSSpecific, "Machine has no IP or its factory doesn't exist. Machine name: " & pobjMachine.Name)
        End If

        Return lstrLastPulseValue
    End Function

    ''' <summary>
    ''' Passes an empty offline time, so the last pulse time is looked up for each linked-in.
    ''' </summary>
    Public Sub OnMachineOffline(pobjMachine As Schema.Interface.Generated.IObject, peExpirationType As ExpirationType)
        OnMachineOffline(pobjMachine, String.Empty, peExpirationType)
    End Sub

    ''' <summary>
    ''' Closes every linked-in of one machine in a single transaction. Any failure rolls back the
    ''' work for all of them, and the exception is logged, not rethrown. If the machine has no
    ''' factory, no linked-in is processed, but the empty transaction still commits.
    ''' </summary>
    Public Sub OnMachineOffline(pobjMachine As Schema.Interface.Generated.IObject, pstrOfflineDateTime As String, peExpirationType As ExpirationType)
        Try
            Tracing.Info(TracingTypes.MMSSpecific, "Machine: '" & pobjMachine.Name & "', offline date time: '" & pstrOfflineDateTime & "', Expiration type: '" & peExpirationType.ToString & "'")
            ' The transaction begins before the factory lookup, so the rollback in the Catch block
            ' also covers failures in configuration setup.
            Context.SPFRequestContext.Instance.Transaction.Begin()

            Dim lobjFactory As Schema.Interface.Generated.IObject = MMSCommonUtilities.GetFactoryForObject(pobjMachine)
            If lobjFactory IsNot Nothing Then
                Dim lobjConfigurationItem = CType(lobjFactory.Interfaces("ISPFConfigurationItem"), Schema.Interface.Generated.ISPFConfigurationItem)
                Dim lobjQueryConfiguration = Schema.Collections.ContainerDictionary.CreateConfiguration(lobjConfigurationItem, SPFConfiguration.SPFConfigurationType.Query)
                Dim lobjCreateCofiguration = Schema.Collections.ContainerDictionary.CreateConfiguration(lobjConfigurationItem, SPFConfiguration.SPFConfigurationType.Create)
                Context.SPFRequestContext.Instance.SetCreateConfiguration(lobjCreateCofiguration)
                Context.SPFRequestContext.Instance.SetQueryConfiguration(lobjQueryConfiguration)

                ' Linked-ins are at end 1 of MMSLinkedInMachine, with the machine at end 2.
                Dim llobjLinkedIns = pobjMachine.GetEnd2Relationships.GetRels("MMSLinkedInMachine").GetEnd1s
                Tracing.Info(TracingTypes.MMSSpecific, "LinkedIns count for Machine: " & pobjMachine.Name & " is: " & llobjLinkedIns.Count)
                For Each lobjLinkedIn As Schema.Interface.Generated.IObject In llobjLinkedIns
                    ' A caller-supplied offline time applies to every linked-in. Only an empty
                    ' value is replaced with each linked-in's own session pulse.
                    Dim lstrOfflineDateTime = pstrOfflineDateTime
                    If String.IsNullOrEmpty(lstrOfflineDateTime) Then
                        lstrOfflineDateTime = GetLastPulseTime(lobjLinkedIn)
                    End If
                    OnProcessOfflineMachine(lobjFactory, pobjMachine, lobjLinkedIn, lstrOfflineDateTime, peExpirationType)

                    ' Sessions are removed before the final commit. If a later linked-in fails,
                    ' earlier sessions are already gone even though their records roll back.
                    Dim lstrSessionID As String = lobjLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInSessionID").ToDisplayValue
                    If Not String.IsNullOrEmpty(lstrSessionID) Then
                        MMSSessionManager.RemoveUserLoginSession(lstrSessionID, False)
                    End If
                Next
            End If

            Context.SPFRequestContext.Instance.Transaction.Commit()
        Catch ex As Exception
            If Context.SPFRequestContext.Instance.Transaction.InTransaction Then
                Context.SPFRequestContext.Instance.Transaction.Rollback()
            End If

            Tracing.Error(TracingTypes.MMSSpecific, "Machine: " & pobjMachine.Name & ", UID: " & pobjMachine.UID, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the online-status graph and returns, for each linked-in whose creation Date value plus
    ''' 5 minutes is earlier than now (UTC), its first child object. For example, a value of 09:00
    ''' gives 09:05, which is included when it is 09:07 and skipped when it is 09:04. Linked-ins
    ''' without children add nothing.
    ''' </summary>
    Private Function GetAllOnlineMachinesByGraph() As Schema.Collections.IObjectDictionary
        Dim lobjOnlineMachineList As Schema.Collections.IObjectDictionary = New Schema.Collections.ObjectDictionary
        Dim lobjStructuredObjectList = Context.SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(mstrMMSMachineOnlineStatusGraph, False)
        For Each lobjLinkedInStruct As Schema.Model.StructuredObject In lobjStructuredObjectList
            Dim lobjLinkedIn = lobjLinkedInStruct.IObject
            Dim ldtEnd As DateTime = lobjLinkedIn.CreationDate.Date
            ldtEnd = ldtEnd.AddMinutes(5)
            If ldtEnd.CompareTo(Date.UtcNow) < 0 Then
                If lobjLinkedInStruct.Children.Count > 0 Then
                    lobjOnlineMachineList.Add(lobjLinkedInStruct.Children(0).IObject)
                End If
            End If
        Next

        Return lobjOnlineMachineList
    End Function

    ''' <summary>
    ''' Queries every MMSLinkedIn, as ProcessExpiredLoginSessions does, and returns the machines at
    ''' end 2 of their MMSLinkedInMachine relationships.
    ''' </summary>
    Private Function GetAllOnlineMachines() As Schema.Collections.IObjectDictionary
        Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSLinkedIn")
        Dim lobjOnlineLinkedIns = Context.SPFRequestContext.Instance.QueryRequest.RunByName("*")
        Tracing.Info(TracingTypes.MMSSpecific, "Find LinkedIn Objects: " & lobjOnlineLinkedIns.Count)
        Dim lobjOnlinceMachines = lobjOnlineLinkedIns.GetEnd1Relationships.GetRels("MMSLinkedInMachine").GetEnd2s
        Return lobjOnlinceMachines
    End Function

    ''' <summary>
    ''' Looks up the machine's Machine element in a reply, using the same key rules as
    ''' GetMachineLastPulse. It returns True only when that element's Offline attribute is exactly
    ''' "True". A missing factory or key node gives False, and a missing node is logged with the
    ''' whole reply.
    ''' </summary>
    Private Function IsMachineOfflineFromReply(pobjMachine As Schema.Interface.Generated.IObject, pnodReply As System.Xml.XmlNode, pstrLastPulseValue As String) As Boolean
        Dim lblnOffLine As Boolean = False
        Dim pobjFactory As Schema.Interface.Generated.IObject = MMSCommonUtilities.GetFactoryForObject(pobjMachine)
        Dim strMachineName As String = pobjMachine.Name
        Dim lstrSearchKeyName As String = MMSCommonUtilities.GetMachineUniqueKey
        If lstrSearchKeyName.Contains("MMSMachineMachineIP") Then
            strMachineName = MMSCommonUtilities.GetMachineIP(pobjMachine)
        End If
        If pobjFactory IsNot Nothing Then
            Dim lstrWCFKey As String = MMSCommonUtilities.GetMachineCacheKey(strMachineName, pobjFactory.Name)
            Dim lnodMachine As XmlNode = pnodReply.SelectSingleNode(".//Machine[@Key='" & lstrWCFKey & "']")
            If lnodMachine IsNot Nothing Then
                If lnodMachine.Attributes.GetNamedItem("Offline").InnerText = "True" Then
                    lblnOffLine = True
                End If
                If lnodMachine.Attributes.GetNamedItem("LastPulse") IsNot Nothing Then
                    pstrLastPulseValue = lnodMachine.Attributes.GetNamedItem("LastPulse").InnerText
                End If
            Else
                Tracing.Warning(TracingTypes.MMSSpecific, "Can't find Key from reply, Key='" & lstrWCFKey & "', Reply=" & pnodReply.OuterXml)
            End If
        End If

        Return lblnOffLine
    End Function

    ''' <summary>
    ''' Computes a record end time. With a last pulse, it is the pulse plus 5 minutes for
    ''' ExpiredCacheUser, or plus 3 minutes for other types. Without a pulse, it is derived from the
    ''' linked-in's last update. The result is raised to the object's last update plus 5 minutes if
    ''' it is not after the object's creation. It is then capped at now minus 3 seconds (UTC) if it
    ''' is not in the past.
    ''' </summary>
    Private Function ResolveEndTime(pobjLinkedIn As Schema.Interface.Generated.IObject, pobjObject As Schema.Interface.Generated.IObject, pstrLastPulse As String, peExpirationType As ExpirationType) As String
        Dim ldtEndTime As Date

        If String.IsNullOrEmpty(pstrLastPulse) Then
            ' Scheduler expiry without a pulse starts from 29 minutes ago. For example, at 12:40
            ' that gives 12:11. If the linked-in was last updated at 12:00, 12:11 is kept.
            If peExpirationType = ExpirationType.ExpiredScheduler Then
                ldtEndTime = Date.UtcNow.AddMinutes(-29)
            Else
                ' Other expiration types without a pulse start from 5 minutes after the
                ' linked-in's last update.
                ldtEndTime = pobjLinkedIn.LastUpdatedDate.Date.AddMinutes(5)
            End If
            ' Keeps the result from falling before the linked-in's last update. For example, at
            ' 12:20 the scheduler start is 11:51, which is before a 12:00 update, so it becomes
            ' 12:05.
            If ldtEndTime.CompareTo(pobjLinkedIn.LastUpdatedDate.Date) < 0 Then
                ldtEndTime = pobjLinkedIn.LastUpdatedDate.Date.AddMinutes(5)
            End If
        Else
            If peExpirationType = ExpirationType.ExpiredCacheUser Then
                ldtEndTime = SPFDate.CreateServer(pstrLastPulse).ServerDate.AddMinutes(5)
            Else
                ldtEndTime = SPFDate.CreateServer(pstrLastPulse).ServerDate.AddMinutes(3)
            End If
        End If
        ' Example: with a pulse at 10:00 and a non-cache type, the end time is 10:03. An object
        ' created at 10:04 makes that too early, so it becomes the object's last update plus 5
        ' minutes.
        If Not ldtEndTime.CompareTo(pobjObject.CreationDate.Date) > 0 Then
            ldtEndTime = pobjObject.LastUpdatedDate.Date.AddMinutes(5)
        End If
        ' Example: a computed 10:05 while it is 10:02 becomes 10:01:57, so no end time lies in the
        ' future.
        If Not ldtEndTime.CompareTo(Date.UtcNow) < 0 Then
            ldtEndTime = Date.UtcNow.AddSeconds(-3)
        End If

        Return SPFDate.CreateServer(ldtEndTime).ToServerString()
    End Function

    ''' <summary>
    ''' Pings the address once and returns True only for an IPStatus.Success reply. The timeout is
    ''' in milliseconds, as Ping.Send defines it. Errors that Send throws, such as a PingException,
    ''' reach the caller.
    ''' </summary>
    Private Function IsMachineAlive(pstrMachineIP As String, pintOptionsTtl As Integer, pbOptionsDontFragment As Boolean, pintPingTimeout As Integer) As Boolean

        Dim lblnMachineAlive As Boolean = False

        Dim lobjOptions = New PingOptions

        lobjOptions.Ttl = pintOptionsTtl
        lobjOptions.DontFragment = pbOptionsDontFragment

        ' Create a buffer of 32 bytes of data to be transmitted. 
        Dim data As String = "aaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaa"
        ' The ASCII encoding gives one byte per character, so the 32-character string becomes the
        ' 32-byte payload.
        Dim buffer As Byte() = System.Text.Encoding.ASCII.GetBytes(data)

        Dim reply As PingReply
        Using lobjPingSender As New Ping
            reply = lobjPingSender.Send(pstrMachineIP, pintPingTimeout, buffer, lobjOptions)
        End Using
        If reply.Status = IPStatus.Success Then
            lblnMachineAlive = True
        End If

        Tracing.Info(TracingTypes.MMSSpecific, "Machine IP: " & pstrMachineIP & ", Ping reply: " & reply.Status.ToString)
        Return lblnMachineAlive
    End Function

    ''' <summary>
    ''' Default ping settings: TTL 128, don't fragment, and a 1200 millisecond timeout.
    ''' </summary>
    Private Function IsMachineAlive(pstrMachineIP As String) As Boolean
        Return IsMachineAlive(pstrMachineIP, 128, True, 1200)
    End Function

End Class
End Namespace
