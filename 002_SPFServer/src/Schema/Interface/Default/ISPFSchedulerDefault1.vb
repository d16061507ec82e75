' Customises scheduler behaviour for the schedulers whose UIDs are MMSScheduler and
' CalibrationScheduler, and leaves all others to the base implementation. For those two, the
' minimum poll interval and the thread count are fixed. Polling collects every scheduled task
' whose interface definition this scheduler handles, working out that set from the interface
' definitions implied by ISPFSchedulerTask. Unlocked tasks in a listed status are returned. The
' rest go through a self-correction step that unlocks repeating tasks left locked for more than
' two hours, so a later poll can pick them up.
Imports SPF.Common.DataAccessLayer
Imports SPF.Diagnostics
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities
Imports System.Collections.Specialized
Imports System.Data.SqlClient

Namespace Schema.Interface.Default
    Public Class ISPFSchedulerDefault1
        Inherits ISPFSchedulerDefault

#Region "ISPFScheduler Class"

#Region "Constructors"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region

#Region "MMS Overrides"

        '----------------------------------------------------------------------
        ' Override SPFSchPollIntervalMinimumValue property
        '----------------------------------------------------------------------
        '<summary>
        ' this property allows you to set different minimum poll time for different schedulers
        '</summary>
        Public Overrides ReadOnly Property SPFSchPollIntervalMinimumValue() As Integer
            Get
                ' UID matching is exact and case-sensitive, so any other scheduler keeps the base
                ' minimum.
                If Me.UID.Equals("MMSScheduler") Then
                    Return 600000 'default 10 minutes
                ElseIf Me.UID.Equals("CalibrationScheduler") Then
                    Return 600000 'default 10 minutes
                Else
                    Return MyBase.SPFSchPollIntervalMinimumValue
                End If
            End Get
        End Property

        ''' <summary>
        ''' Caps concurrent task threads at 3 for MMSScheduler and 10 for CalibrationScheduler;
        ''' other schedulers keep the base value.
        ''' </summary>
        Public Overrides Function MaxTaskThreads() As Integer
            If Me.UID.Equals("MMSScheduler") Then
                Return 3
            ElseIf Me.UID.Equals("CalibrationScheduler") Then
                Return 10
            Else
                Return MyBase.MaxTaskThreads()
            End If
        End Function

        '----------------------------------------------------------------------
        ' GetScheduledTasks
        '----------------------------------------------------------------------
        '<summary>
        ' This method overrides the GetSCheduledTasks method of ISPFScheduler Extended class
        ' to override What Type of tasks to poll for each Scheduler object
        '</summary>
        Public Overrides Function GetScheduledTasks(ByVal pintNumberOfTasksToPull As Integer) As IObjectDictionary
            Dim objTaskList As IObjectDictionary = Nothing

            ' For these two schedulers the list is built from scratch on each poll, from all tasks
            ' of the handled interface definitions.
            If Me.UID.Equals("MMSScheduler") OrElse Me.UID.Equals("CalibrationScheduler") Then
                objTaskList = New ObjectDictionary()

                Tracing.Info(TracingTypes.Scheduler, "ISPFSchedulerDefault1.GetScheduledTasks: Start building the query of polling the queue for Scheduler " + Me.Name + " at " + System.DateTime.Now.ToString())
                Dim strInterfaceDefUIDs As StringCollection = OnGetInterfaceDefToQuery()

                Dim objMMSDBQueryUtilities1 As New MMSDBQueryUtilities
                ' Tasks are read into the request's process cache container.
                Dim objRetrievedScheduledTasks As IObjectDictionary = objMMSDBQueryUtilities1.GetAllScheduledTasks(strInterfaceDefUIDs, SPFRequestContext.Instance.ProcessCacheContainer)
                Tracing.Info(TracingTypes.Scheduler, "Number of tasks for " + Me.Name + " from GetAllScheduledTask: " + CStr(objRetrievedScheduledTasks.Count))

                If objRetrievedScheduledTasks.Count > 0 Then
                    Dim strRetrievedScheduledTask As String = String.Empty
                    For Each objScheduledTask As IObject In objRetrievedScheduledTasks
                        Tracing.Info(TracingTypes.Scheduler, "Found Task: " + objScheduledTask.Name)
                        If String.IsNullOrEmpty(strRetrievedScheduledTask) = True Then
                            strRetrievedScheduledTask = "'" + objScheduledTask.OBID + "'"
                        Else
                            strRetrievedScheduledTask = strRetrievedScheduledTask + "," + "'" + objScheduledTask.OBID + "'"
                        End If
                        Dim objInterfaceSchedulerTask As ISPFSchedulerTask = CType(objScheduledTask.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)
                        Dim strSPFSchTskStatus As String = (objScheduledTask.Interfaces("ISPFSchedulerTask").Properties("SPFSchTskStatus").Value).ToString()
                        ' A task is returned only when it is unlocked and in one of the five
                        ' listed statuses; for example, an unlocked task at e1SchdProcessFailed is
                        ' returned. A locked task, or an unlocked one in any other status, goes to
                        ' SchedulerTaskSelfCorrection instead and is not returned on this poll.
                        If Not objInterfaceSchedulerTask.SPFSchTskLocked AndAlso (strSPFSchTskStatus = "e1SchdReady" OrElse strSPFSchTskStatus = "e1SchdProcessedAsync" OrElse strSPFSchTskStatus = "e1SchdProcessAsyncFailed" OrElse strSPFSchTskStatus = "e1SchdProcessedSubTasks" OrElse strSPFSchTskStatus = "e1SchdProcessFailed") Then
                            objTaskList.Add(objScheduledTask)
                        Else
                            ' Self-correction changes only locked tasks, so an unlocked task in
                            ' another status is left as it is and stays out of the list.
                            SchedulerTaskSelfCorrection(objInterfaceSchedulerTask)
                        End If

                    Next

                End If

            Else
                objTaskList = MyBase.GetScheduledTasks(pintNumberOfTasksToPull)
            End If

            Return objTaskList
        End Function

        Private Function ShouldDoCleanup() As Boolean
            Dim blnShouldDoCleanup As Boolean
            blnShouldDoCleanup = False
            If Date.UtcNow.DayOfWeek = DayOfWeek.Sunday Or Date.UtcNow.DayOfWeek = DayOfWeek.Saturday Then
                If Date.UtcNow.Hour > 1 And Date.UtcNow.Hour < 3 Then
                    If Date.UtcNow.Minute > 10 And Date.UtcNow.Minute < 40 Then
                        blnShouldDoCleanup = True
                    End If
                End If
            End If
            Return blnShouldDoCleanup
        End Function

        ''' <summary>
        ''' Resets a stuck task in its own transaction. Any failure rolls back an open transaction
        ''' and is logged rather than thrown, so one bad task does not end the poll.
        ''' </summary>
        Private Sub SchedulerTaskSelfCorrection(ByVal pobjTask As ISPFSchedulerTask)
            Try
                If pobjTask.SPFSchTskLocked = True Then
                    'Only repeating or undefined-frequency scheduled tasks will be reset if they terminate abnormally
                    If pobjTask.SPFSchTskFrequency > 1 OrElse pobjTask.SPFSchTskFrequency = -1 Then
                        'Check if this task has been locked for more than two hours
                        Dim lngTicksDuration As Long = Date.UtcNow.Ticks - CType(pobjTask, IObject).LastUpdatedDate.Date.Ticks
                        Dim objDuration As New TimeSpan(lngTicksDuration)
                        If objDuration.TotalMinutes > 120 Then
                            SPFRequestContext.Instance.Transaction.Begin()
                            CType(pobjTask, IObject).BeginUpdate()
                            ' Unlocking the task and setting e1SchdReady makes it pass the status
                            ' filter in GetScheduledTasks on the next poll.
                            CType(pobjTask, IObject).Interfaces("ISPFSchedulerTask").Properties("SPFSchTskLocked").SetValue("False")
                            CType(pobjTask, IObject).Interfaces("ISPFSchedulerTask").Properties("SPFSchTskStatus").SetValue("e1SchdReady")
                            ' The failure message is cleared only when the property exists and
                            ' holds text, so a task without it is still reset.
                            If CType(pobjTask, IObject).Interfaces("ISPFSchedulerTask").Properties("SPFSchTskFailureMsg") IsNot Nothing Then
                                If CType(pobjTask, IObject).Interfaces("ISPFSchedulerTask").Properties("SPFSchTskFailureMsg").ToDisplayValue <> "" Then
                                    CType(pobjTask, IObject).Interfaces("ISPFSchedulerTask").Properties("SPFSchTskFailureMsg").SetValue("")
                                End If
                            End If
                            CType(pobjTask, IObject).FinishUpdate()
                            SPFRequestContext.Instance.Transaction.Commit()
                        End If
                    End If
                End If
            Catch ex As Exception
                If SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Rollback()
                End If
                Tracing.Error(TracingTypes.Scheduler, ex)
            End Try
        End Sub

#End Region

#Region "MMS protected Methods"
        '----------------------------------------------------------------------
        ' Get the interface definitions to query for this scheduler
        '----------------------------------------------------------------------
        '<summary>
        ' This method builds the list of scheduler task interface definitions handled by this scheduler.
        ' An interface definition without a scheduler of its own uses the default scheduler,
        ' the one that handles ISPFSchedulerTask
        '</summary>

        Private Function OnGetInterfaceDefToQuery() As StringCollection


            ' The ISPFSchedulerTask interface definition is taken from the SCHEMA process cache;
            ' its handling scheduler becomes the fallback for every variant that names none.
            Dim objSchedulerObject As IObject = SPFRequestContext.Instance.ProcessCache("ISPFSchedulerTask", "SCHEMA")
            Dim objInterfaceSchedulerTask As IInterfaceDef = CType(objSchedulerObject.ToInterface("IInterfaceDef"), IInterfaceDef)

            Tracing.Info(TracingTypes.Scheduler, "Get the Scheduler related to ISPFSchedulerTask and use it as default scheduler")
            Dim objDefaultScheduler As ISPFScheduler = objInterfaceSchedulerTask.GetHandledByScheduler()
            If objDefaultScheduler Is Nothing Then
                Tracing.Warning(TracingTypes.Scheduler, "GetHandledByScheduler Result is nothing for ISPFSchedulerTask")
            End If

            Dim objInterfaceDefUIDsStrings As New StringCollection
            For Each objInterfaceDefinitionVariant As IObject In objInterfaceSchedulerTask.GetImpliedByInterfaceDefs()
                Dim objInterfaceSchedulerTaskVariant As IInterfaceDef = CType(objInterfaceDefinitionVariant.Interfaces("IInterfaceDef"), IInterfaceDef)
                ' ISPFSchedulerTaskPrimary is never added to the list.
                If objInterfaceSchedulerTaskVariant.UID = "ISPFSchedulerTaskPrimary" Then
                    Continue For
                End If

                Dim objHandledByScheduler As ISPFScheduler = objInterfaceSchedulerTaskVariant.GetHandledByScheduler
                ' For example, take a variant with no scheduler of its own while ISPFSchedulerTask
                ' is handled by MMSScheduler: only MMSScheduler polls it. If neither has a
                ' scheduler, no scheduler polls the variant.
                If objHandledByScheduler Is Nothing Then
                    objHandledByScheduler = objDefaultScheduler
                End If
                ' Schedulers are compared by OBID, not by UID.
                If objHandledByScheduler IsNot Nothing AndAlso objHandledByScheduler.OBID = Me.OBID Then

                    objInterfaceDefUIDsStrings.Add(objInterfaceSchedulerTaskVariant.UID)
                End If
            Next

            Return objInterfaceDefUIDsStrings
        End Function 'OnGetInterfaceDefToQuery

#End Region

#End Region
    End Class
End Namespace
