' Stand-in for the engineering-data server: the server's layer for ISPFSchedulerTask, the last task
' layer of a scheduler task (the project's task layers pass their task members on to it). Its
' values are the object's properties. Process is the scheduler's run of the task: OnProcess runs
' through every layer (OnProcessed after it, or OnProcessFailed when it throws), then a repeating
' task is re-inserted: OnReInserting runs through every layer, and this layer, at the end of the
' chain, moves the start date on by the interval.
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Model.PropertyTypes

Namespace SPF.Server.Schema.Interface.Default

    Public Class ISPFSchedulerTaskDefault
        Inherits InterfaceBase
        Implements ISPFSchedulerTask

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFSchedulerTask", pblnInstantiateRequiredItems)
        End Sub

#Region "Values"

        Private Function GetValue(ByVal pstrPropertyDefUID As String) As Object
            Dim lobjProperty As IProperty = Properties.Item(pstrPropertyDefUID, False)
            Return If(lobjProperty Is Nothing, Nothing, lobjProperty.Value)
        End Function

        Private Sub SetValue(ByVal pstrPropertyDefUID As String, ByVal pobjValue As Object)
            Properties.Item(pstrPropertyDefUID).SetValue(pobjValue)
        End Sub

        Public Property SPFSchTskDoNotProcessSubTasksOnFailure As Boolean Implements ISPFSchedulerTask.SPFSchTskDoNotProcessSubTasksOnFailure
            Get
                Return CBool(If(GetValue("SPFSchTskDoNotProcessSubTasksOnFailure"), False))
            End Get
            Set(value As Boolean)
                SetValue("SPFSchTskDoNotProcessSubTasksOnFailure", value)
            End Set
        End Property

        Public Property SPFSchTskContextCreateConfig As ObjectsType Implements ISPFSchedulerTask.SPFSchTskContextCreateConfig
            Get
                Return New ObjectsType(CStr(GetValue("SPFSchTskContextCreateConfig")))
            End Get
            Set(value As ObjectsType)
                SetValue("SPFSchTskContextCreateConfig", If(value Is Nothing, Nothing, value.ToString()))
            End Set
        End Property

        Public Property SPFSchTskContextEffectivityDate As DateTimeType Implements ISPFSchedulerTask.SPFSchTskContextEffectivityDate
            Get
                Return CType(GetValue("SPFSchTskContextEffectivityDate"), DateTimeType)
            End Get
            Set(value As DateTimeType)
                SetValue("SPFSchTskContextEffectivityDate", value)
            End Set
        End Property

        Public Property SPFSchTskContextIncludeHigherConfig As Boolean Implements ISPFSchedulerTask.SPFSchTskContextIncludeHigherConfig
            Get
                Return CBool(If(GetValue("SPFSchTskContextIncludeHigherConfig"), False))
            End Get
            Set(value As Boolean)
                SetValue("SPFSchTskContextIncludeHigherConfig", value)
            End Set
        End Property

        Public Property SPFSchTskContextQueryConfig As ObjectsType Implements ISPFSchedulerTask.SPFSchTskContextQueryConfig
            Get
                Return New ObjectsType(CStr(GetValue("SPFSchTskContextQueryConfig")))
            End Get
            Set(value As ObjectsType)
                SetValue("SPFSchTskContextQueryConfig", If(value Is Nothing, Nothing, value.ToString()))
            End Set
        End Property

        Public Property SPFSchTskContextRoles As ObjectsType Implements ISPFSchedulerTask.SPFSchTskContextRoles
            Get
                Return New ObjectsType(CStr(GetValue("SPFSchTskContextRoles")))
            End Get
            Set(value As ObjectsType)
                SetValue("SPFSchTskContextRoles", If(value Is Nothing, Nothing, value.ToString()))
            End Set
        End Property

        Public Property SPFSchTskContextUser As String Implements ISPFSchedulerTask.SPFSchTskContextUser
            Get
                Return CStr(GetValue("SPFSchTskContextUser"))
            End Get
            Set(value As String)
                SetValue("SPFSchTskContextUser", value)
            End Set
        End Property

        Public Property SPFSchTskEnabled As Boolean Implements ISPFSchedulerTask.SPFSchTskEnabled
            Get
                Return CBool(If(GetValue("SPFSchTskEnabled"), False))
            End Get
            Set(value As Boolean)
                SetValue("SPFSchTskEnabled", value)
            End Set
        End Property

        Public Property SPFSchTskFailureMsg As String Implements ISPFSchedulerTask.SPFSchTskFailureMsg
            Get
                Return CStr(GetValue("SPFSchTskFailureMsg"))
            End Get
            Set(value As String)
                SetValue("SPFSchTskFailureMsg", value)
            End Set
        End Property

        ''' <summary>How many more times the task runs: 0 and 1 mean once, more than 1 that it repeats, -1 that it repeats without end.</summary>
        Public Property SPFSchTskFrequency As Integer Implements ISPFSchedulerTask.SPFSchTskFrequency
            Get
                Return CInt(If(GetValue("SPFSchTskFrequency"), 0))
            End Get
            Set(value As Integer)
                SetValue("SPFSchTskFrequency", value)
            End Set
        End Property

        ''' <summary>The time between two runs, in milliseconds.</summary>
        Public Property SPFSchTskInterval As Integer Implements ISPFSchedulerTask.SPFSchTskInterval
            Get
                Return CInt(If(GetValue("SPFSchTskInterval"), 0))
            End Get
            Set(value As Integer)
                SetValue("SPFSchTskInterval", value)
            End Set
        End Property

        Public Property SPFSchTskRetryCount As Integer Implements ISPFSchedulerTask.SPFSchTskRetryCount
            Get
                Return CInt(If(GetValue("SPFSchTskRetryCount"), 0))
            End Get
            Set(value As Integer)
                SetValue("SPFSchTskRetryCount", value)
            End Set
        End Property

        Public Property SPFSchTskRetryLimit As Integer Implements ISPFSchedulerTask.SPFSchTskRetryLimit
            Get
                Return CInt(If(GetValue("SPFSchTskRetryLimit"), 0))
            End Get
            Set(value As Integer)
                SetValue("SPFSchTskRetryLimit", value)
            End Set
        End Property

        Public Property SPFSchTskStartDate As DateTimeType Implements ISPFSchedulerTask.SPFSchTskStartDate
            Get
                Return CType(GetValue("SPFSchTskStartDate"), DateTimeType)
            End Get
            Set(value As DateTimeType)
                SetValue("SPFSchTskStartDate", value)
            End Set
        End Property

        Public Property SPFSchTskEndDate As DateTimeType Implements ISPFSchedulerTask.SPFSchTskEndDate
            Get
                Return CType(GetValue("SPFSchTskEndDate"), DateTimeType)
            End Get
            Set(value As DateTimeType)
                SetValue("SPFSchTskEndDate", value)
            End Set
        End Property

        Public Property SPFSchTskStatus As String Implements ISPFSchedulerTask.SPFSchTskStatus
            Get
                Return CStr(GetValue("SPFSchTskStatus"))
            End Get
            Set(value As String)
                SetValue("SPFSchTskStatus", value)
            End Set
        End Property

        Public Property SPFSchTskSubmitter As String Implements ISPFSchedulerTask.SPFSchTskSubmitter
            Get
                Return CStr(GetValue("SPFSchTskSubmitter"))
            End Get
            Set(value As String)
                SetValue("SPFSchTskSubmitter", value)
            End Set
        End Property

        Public Property SPFSchTskTag As String Implements ISPFSchedulerTask.SPFSchTskTag
            Get
                Return CStr(GetValue("SPFSchTskTag"))
            End Get
            Set(value As String)
                SetValue("SPFSchTskTag", value)
            End Set
        End Property

        Public Property SPFSchTskFailOnSubTaskFailure As Boolean Implements ISPFSchedulerTask.SPFSchTskFailOnSubTaskFailure
            Get
                Return CBool(If(GetValue("SPFSchTskFailOnSubTaskFailure"), False))
            End Get
            Set(value As Boolean)
                SetValue("SPFSchTskFailOnSubTaskFailure", value)
            End Set
        End Property

        Public Property SPFSchTskNotifyUser As String Implements ISPFSchedulerTask.SPFSchTskNotifyUser
            Get
                Return CStr(GetValue("SPFSchTskNotifyUser"))
            End Get
            Set(value As String)
                SetValue("SPFSchTskNotifyUser", value)
            End Set
        End Property

        Public Property SPFSchTskLocked As Boolean Implements ISPFSchedulerTask.SPFSchTskLocked
            Get
                Return CBool(If(GetValue("SPFSchTskLocked"), False))
            End Get
            Set(value As Boolean)
                SetValue("SPFSchTskLocked", value)
            End Set
        End Property

        Public Property SPFAllowRetry As Boolean Implements ISPFSchedulerTask.SPFAllowRetry
            Get
                Return CBool(If(GetValue("SPFAllowRetry"), False))
            End Get
            Set(value As Boolean)
                SetValue("SPFAllowRetry", value)
            End Set
        End Property

#End Region

#Region "Tasks"

        ''' <summary>The sub-tasks (End 2 of SPFSchedulerTaskTasks).</summary>
        Public Function GetChildTasks() As IObjectDictionary Implements ISPFSchedulerTask.GetChildTasks
            Return GetEnd1Relationships().GetRels("SPFSchedulerTaskTasks").GetEnd2s()
        End Function

        Public Function GetChildTasks(ByVal pblnCacheOnly As Boolean) As IObjectDictionary Implements ISPFSchedulerTask.GetChildTasks
            Return GetChildTasks()
        End Function

        ''' <summary>The task this one is a sub-task of (End 1 of SPFSchedulerTaskTasks), if any.</summary>
        Public Function GetParentTask() As ISPFSchedulerTask Implements ISPFSchedulerTask.GetParentTask
            Dim lobjRel As IRel = GetEnd2Relationships().GetRel("SPFSchedulerTaskTasks")
            If lobjRel Is Nothing OrElse lobjRel.GetEnd1() Is Nothing Then Return Nothing
            Return TryCast(lobjRel.GetEnd1().ToInterface("ISPFSchedulerTask"), ISPFSchedulerTask)
        End Function

        Public Function GetParentTask(ByVal pblnCacheOnly As Boolean) As ISPFSchedulerTask Implements ISPFSchedulerTask.GetParentTask
            Return GetParentTask()
        End Function

        ''' <summary>The stand-in runs every task within its poll.</summary>
        Public Function IsAsynchronous() As Boolean Implements ISPFSchedulerTask.IsAsynchronous
            Return False
        End Function

        ''' <summary>Whether the task may run now: enabled, unlocked and started.</summary>
        Public Function IsReady() As Boolean Implements ISPFSchedulerTask.IsReady
            Return Not SPFSchTskLocked AndAlso (SPFSchTskStartDate Is Nothing OrElse SPFSchTskStartDate.Date <= Date.UtcNow)
        End Function

        Public Function SendPollRequestAfterCreation() As Boolean Implements ISPFSchedulerTask.SendPollRequestAfterCreation
            Return False
        End Function

        Public Sub FailTaskAfterServerFailure() Implements ISPFSchedulerTask.FailTaskAfterServerFailure
            FirstTaskLayer().OnProcessFailed(True)
        End Sub

        Public Function GetAdditionalDomains() As List(Of String) Implements ISPFSchedulerTask.GetAdditionalDomains
            Return New List(Of String)
        End Function

        Public Function DeleteMeWhenSuccessfullyProcessed() As Boolean Implements ISPFSchedulerTask.DeleteMeWhenSuccessfullyProcessed
            Return False
        End Function

        ''' <summary>The first layer of the task that is a task layer: the task's events start there.</summary>
        Private Function FirstTaskLayer() As ISPFSchedulerTask
            For Each lobjLayer As IInterface In Interfaces
                If TypeOf lobjLayer Is ISPFSchedulerTask Then Return DirectCast(lobjLayer, ISPFSchedulerTask)
            Next
            Return Me
        End Function

        ''' <summary>Runs the task: OnProcess, then OnProcessed (OnProcessFailed if it throws); a repeating task is then re-inserted (OnReInserting) and, when its run succeeded, ready again; a last run that succeeded is marked processed.</summary>
        Public Sub Process() Implements ISPFSchedulerTask.Process
            Dim lobjTask As ISPFSchedulerTask = FirstTaskLayer()
            Dim lblnProcessed As Boolean = False
            Try
                lobjTask.OnProcess()
                lobjTask.OnProcessed()
                lblnProcessed = True
            Catch ex As Exception
                SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.Scheduler, "Task " & Name & " failed", ex)
                lobjTask.OnProcessFailed(False)
            End Try
            Dim lblnRepeats As Boolean = SPFSchTskFrequency > 1 OrElse SPFSchTskFrequency = -1
            If lblnRepeats Then lobjTask.OnReInserting()
            If lblnProcessed Then
                BeginUpdate()
                SPFSchTskStatus = If(lblnRepeats, "e1SchdReady", "e1SchdProcessed")
                FinishUpdate()
            End If
        End Sub

        Public Overridable Sub OnProcess() Implements ISPFSchedulerTask.OnProcess
            ' The end of the chain: the server's layer adds nothing to this event.
        End Sub

        Public Overridable Sub OnProcessAsync() Implements ISPFSchedulerTask.OnProcessAsync
            ' The end of the chain: the server's layer adds nothing to this event.
        End Sub

        Public Overridable Sub OnProcessAsyncFailed() Implements ISPFSchedulerTask.OnProcessAsyncFailed
            ' The end of the chain: the server's layer adds nothing to this event.
        End Sub

        Public Overridable Sub OnProcessFailed(ByVal pblnAfterServerFailure As Boolean) Implements ISPFSchedulerTask.OnProcessFailed
            ' The end of the chain: the server's layer adds nothing to this event.
        End Sub

        Public Overridable Sub OnProcessed() Implements ISPFSchedulerTask.OnProcessed
            ' The end of the chain: the server's layer adds nothing to this event.
        End Sub

        Public Overridable Sub OnProcessedAsync() Implements ISPFSchedulerTask.OnProcessedAsync
            ' The end of the chain: the server's layer adds nothing to this event.
        End Sub

        Public Overridable Sub OnProcessedSubTasks() Implements ISPFSchedulerTask.OnProcessedSubTasks
            ' The end of the chain: the server's layer adds nothing to this event.
        End Sub

        Public Overridable Sub OnProcessFailed() Implements ISPFSchedulerTask.OnProcessFailed
            OnProcessFailed(False)
        End Sub

        ''' <summary>The end of the re-insert: the next run is one interval (when there is one) after this start, and one run fewer remains (a task repeating without end keeps -1).</summary>
        Public Overridable Sub OnReInserting() Implements ISPFSchedulerTask.OnReInserting
            BeginUpdate()
            If SPFSchTskInterval > 0 AndAlso SPFSchTskStartDate IsNot Nothing Then SPFSchTskStartDate = New DateTimeType(SPFSchTskStartDate.Date.AddMilliseconds(SPFSchTskInterval))
            If SPFSchTskFrequency > 1 Then SPFSchTskFrequency = SPFSchTskFrequency - 1
            FinishUpdate()
        End Sub

#End Region

    End Class

End Namespace
