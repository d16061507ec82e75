' Presents a scheduler-task object through the IMMSVirtualFactoryRunningTask interface, and keeps
' no state of its own. MMSTaskFactoryUID is read from and written to the object's own property
' collection. Every other property is routed to the ISPFSchedulerTask interface found in the
' object's Interfaces collection. Parent and child tasks are reached through the
' SPFSchedulerTaskTasks relationship. Every method in the Methods region passes its call to the
' next ISPFSchedulerTask or IObject implementation returned by MyNext, so a derived class can
' override one member, add its own work and still continue the chain through MyBase.
Imports System
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections

Namespace Schema.Interface.Generated
    ''' <summary>
    ''' Declared MustInherit, so it is only created through a derived class. It declares no fields.
    ''' Everything it reads or writes lives in the property collection, the Interfaces collection
    ''' and the relationships it reaches through members inherited from InterfaceBase.
    ''' </summary>
    Public MustInherit Class IMMSVirtualFactoryRunningTaskBase
        Inherits InterfaceBase
        Implements IMMSVirtualFactoryRunningTask

#Region "Constructors and Copy Method"

        ' Instantiate a new object.
        Protected Sub New(ByVal pblnInstantiateRequiredItems As Boolean)

            ' The name passed to the base constructor is the same interface name as in the
            ' Implements clause. The Boolean is forwarded unchanged, so the base constructor
            ' decides whether required items are created.
            MyBase.New("IMMSVirtualFactoryRunningTask", pblnInstantiateRequiredItems)

        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' This is the only Overridable property in the class, so a derived class can change how
        ''' the factory UID is read or stored. The scheduler-task properties below cannot be changed
        ''' this way.
        ''' </summary>
        Public Overridable Property MMSTaskFactoryUID As String Implements IMMSVirtualFactoryRunningTask.MMSTaskFactoryUID
            Get

                ' The lookup passes False as its second argument, and the result is then tested
                ' for Nothing. An absent property is therefore treated as an unset value and never
                ' reaches the Value access.
                Dim objProperty As IProperty = Me.Properties.Item("MMSTaskFactoryUID", False)

                If objProperty Is Nothing Then

                    ' A missing property entry gives Nothing rather than failing, so reading this
                    ' property works even on objects that do not carry it.
                    Return Nothing

                End If

                ' CStr converts the stored Value with Visual Basic conversion rules. A value that
                ' cannot be converted to String raises an InvalidCastException here instead of
                ' returning Nothing.
                Return CStr(objProperty.Value)

            End Get
            Set(ByVal Value As String)

                ' Writing goes through the default indexer, without the False argument and without
                ' a Nothing check. A write therefore relies on the indexer returning a property
                ' entry, while reads tolerate a missing one.
                Me.Properties("MMSTaskFactoryUID").Value = Value

            End Set
        End Property

        ''' <summary>
        ''' Holds no value of its own. The getter looks up the ISPFSchedulerTask interface of the
        ''' same object on every call and returns its value. The setter writes straight through to
        ''' that interface, so reads and writes here are the ones made on ISPFSchedulerTask.
        ''' </summary>
        Public Property SPFSchTskDoNotProcessSubTasksOnFailure As Boolean Implements IMMSVirtualFactoryRunningTask.SPFSchTskDoNotProcessSubTasksOnFailure
            Get

                ' DirectCast lets Nothing through, so a missing interface reaches the test below
                ' as Nothing. An entry of some other type would raise an InvalidCastException here
                ' instead.
                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    ' The value comes from the scheduler-task interface as it is when read; it is
                    ' not cached, so a later change through that interface shows up on the next
                    ' read.
                    Return objTask.SPFSchTskDoNotProcessSubTasksOnFailure

                End If

                'still here
                Return False

            End Get
            Set(ByVal Value As Boolean)

                ' Unlike the getter, the setter has no Nothing guard. If the lookup yields
                ' Nothing, the assignment raises a NullReferenceException rather than being
                ' ignored, so the ISPFSchedulerTask interface has to be present before writing.
                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskDoNotProcessSubTasksOnFailure = Value

            End Set
        End Property
        ''' <summary>
        ''' When the scheduler-task interface is missing, the getter returns Nothing. That is the
        ''' same result as a present interface whose value is Nothing, so a caller cannot tell the
        ''' two cases apart.
        ''' </summary>
        Public Property SPFSchTskContextCreateConfig As ObjectsType Implements IMMSVirtualFactoryRunningTask.SPFSchTskContextCreateConfig
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskContextCreateConfig

                End If

                'still here
                Return Nothing

            End Get
            Set(ByVal Value As ObjectsType)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextCreateConfig = Value

            End Set
        End Property
        ''' <summary>
        ''' With no scheduler-task interface, Return Nothing gives the default value of DateTimeType
        ''' rather than a date read from the task.
        ''' </summary>
        Public Property SPFSchTskContextEffectivityDate As DateTimeType Implements IMMSVirtualFactoryRunningTask.SPFSchTskContextEffectivityDate
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskContextEffectivityDate

                End If

                'still here
                Return Nothing

            End Get
            Set(ByVal Value As DateTimeType)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextEffectivityDate = Value

            End Set
        End Property
        ''' <summary>
        ''' Worked case: on an object without the ISPFSchedulerTask interface the getter returns
        ''' False. A task whose flag is stored as False gives the same answer.
        ''' </summary>
        Public Property SPFSchTskContextIncludeHigherConfig As Boolean Implements IMMSVirtualFactoryRunningTask.SPFSchTskContextIncludeHigherConfig
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskContextIncludeHigherConfig

                End If

                'still here
                Return False

            End Get
            Set(ByVal Value As Boolean)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextIncludeHigherConfig = Value

            End Set
        End Property
        ''' <summary>
        ''' Same delegation as the other configuration properties. The ObjectsType value is handed
        ''' back as the scheduler-task interface returns it, and Nothing is returned when that
        ''' interface is missing.
        ''' </summary>
        Public Property SPFSchTskContextQueryConfig As ObjectsType Implements IMMSVirtualFactoryRunningTask.SPFSchTskContextQueryConfig
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskContextQueryConfig

                End If

                'still here
                Return Nothing

            End Get
            Set(ByVal Value As ObjectsType)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextQueryConfig = Value

            End Set
        End Property
        ''' <summary>
        ''' The roles value is whatever the scheduler-task interface returns, unchanged. A missing
        ''' interface gives Nothing, never an empty ObjectsType.
        ''' </summary>
        Public Property SPFSchTskContextRoles As ObjectsType Implements IMMSVirtualFactoryRunningTask.SPFSchTskContextRoles
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskContextRoles

                End If

                'still here
                Return Nothing

            End Get
            Set(ByVal Value As ObjectsType)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextRoles = Value

            End Set
        End Property
        ''' <summary>
        ''' A missing scheduler-task interface makes the user read as Nothing, not as an empty
        ''' string, so string checks on the result must allow for Nothing.
        ''' </summary>
        Public Property SPFSchTskContextUser As String Implements IMMSVirtualFactoryRunningTask.SPFSchTskContextUser
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskContextUser

                End If

                'still here
                Return Nothing

            End Get
            Set(ByVal Value As String)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextUser = Value

            End Set
        End Property
        ''' <summary>
        ''' An object without the scheduler-task interface reads as not enabled (False), but
        ''' assigning True to it raises a NullReferenceException in the setter.
        ''' </summary>
        Public Property SPFSchTskEnabled As Boolean Implements IMMSVirtualFactoryRunningTask.SPFSchTskEnabled
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskEnabled

                End If

                'still here
                Return False

            End Get
            Set(ByVal Value As Boolean)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskEnabled = Value

            End Set
        End Property
        ''' <summary>
        ''' The failure message is stored only on the scheduler-task interface. Writing it here is
        ''' the same as writing it there, and reading gives Nothing when that interface is absent.
        ''' </summary>
        Public Property SPFSchTskFailureMsg As String Implements IMMSVirtualFactoryRunningTask.SPFSchTskFailureMsg
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskFailureMsg

                End If

                'still here
                Return Nothing

            End Get
            Set(ByVal Value As String)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskFailureMsg = Value

            End Set
        End Property
        ''' <summary>
        ''' The fallback of 0 matches a stored frequency of 0, so a reader cannot use this value
        ''' alone to tell whether the interface exists.
        ''' </summary>
        Public Property SPFSchTskFrequency As Integer Implements IMMSVirtualFactoryRunningTask.SPFSchTskFrequency
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskFrequency

                End If

                'still here
                Return 0

            End Get
            Set(ByVal Value As Integer)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskFrequency = Value

            End Set
        End Property
        ''' <summary>
        ''' The interval is read from and written to the scheduler-task interface. Zero is returned
        ''' when that interface is missing.
        ''' </summary>
        Public Property SPFSchTskInterval As Integer Implements IMMSVirtualFactoryRunningTask.SPFSchTskInterval
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskInterval

                End If

                'still here
                Return 0

            End Get
            Set(ByVal Value As Integer)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskInterval = Value

            End Set
        End Property
        ''' <summary>
        ''' Like the limit below, the count falls back to 0 when the scheduler-task interface is
        ''' missing.
        ''' </summary>
        Public Property SPFSchTskRetryCount As Integer Implements IMMSVirtualFactoryRunningTask.SPFSchTskRetryCount
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskRetryCount

                End If

                'still here
                Return 0

            End Get
            Set(ByVal Value As Integer)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskRetryCount = Value

            End Set
        End Property
        ''' <summary>
        ''' Worked case: with the interface absent, SPFSchTskRetryCount and SPFSchTskRetryLimit both
        ''' read 0. A caller comparing the two then sees the count as already equal to the limit.
        ''' </summary>
        Public Property SPFSchTskRetryLimit As Integer Implements IMMSVirtualFactoryRunningTask.SPFSchTskRetryLimit
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskRetryLimit

                End If

                'still here
                Return 0

            End Get
            Set(ByVal Value As Integer)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskRetryLimit = Value

            End Set
        End Property
        ''' <summary>
        ''' The start date falls back to the default of DateTimeType when the scheduler-task
        ''' interface is missing, exactly as the end date below does.
        ''' </summary>
        Public Property SPFSchTskStartDate As DateTimeType Implements IMMSVirtualFactoryRunningTask.SPFSchTskStartDate
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskStartDate

                End If

                'still here
                Return Nothing

            End Get
            Set(ByVal Value As DateTimeType)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskStartDate = Value

            End Set
        End Property
        ''' <summary>
        ''' End date uses the same delegation as the start date. Both values are held on the
        ''' scheduler-task interface, not on this class.
        ''' </summary>
        Public Property SPFSchTskEndDate As DateTimeType Implements IMMSVirtualFactoryRunningTask.SPFSchTskEndDate
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskEndDate

                End If

                'still here
                Return Nothing

            End Get
            Set(ByVal Value As DateTimeType)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskEndDate = Value

            End Set
        End Property
        ''' <summary>
        ''' The status string is read from and written to the scheduler-task interface, with Nothing
        ''' as the fallback when that interface is absent.
        ''' </summary>
        Public Property SPFSchTskStatus As String Implements IMMSVirtualFactoryRunningTask.SPFSchTskStatus
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskStatus

                End If

                'still here
                Return Nothing

            End Get
            Set(ByVal Value As String)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskStatus = Value

            End Set
        End Property
        ''' <summary>
        ''' The submitter is delegated like the other string properties. Nothing is returned when
        ''' the scheduler-task interface is missing.
        ''' </summary>
        Public Property SPFSchTskSubmitter As String Implements IMMSVirtualFactoryRunningTask.SPFSchTskSubmitter
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskSubmitter

                End If

                'still here
                Return Nothing

            End Get
            Set(ByVal Value As String)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskSubmitter = Value

            End Set
        End Property
        ''' <summary>
        ''' The tag goes through the same read-through and write-through path, with Nothing as the
        ''' fallback.
        ''' </summary>
        Public Property SPFSchTskTag As String Implements IMMSVirtualFactoryRunningTask.SPFSchTskTag
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskTag

                End If

                'still here
                Return Nothing

            End Get
            Set(ByVal Value As String)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskTag = Value

            End Set
        End Property
        ''' <summary>
        ''' Delegated to the same flag on ISPFSchedulerTask. A missing interface reads as False.
        ''' </summary>
        Public Property SPFSchTskFailOnSubTaskFailure As Boolean Implements IMMSVirtualFactoryRunningTask.SPFSchTskFailOnSubTaskFailure
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskFailOnSubTaskFailure

                End If

                'still here
                Return False

            End Get
            Set(ByVal Value As Boolean)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskFailOnSubTaskFailure = Value

            End Set
        End Property
        ''' <summary>
        ''' The notify-user string is kept on the scheduler-task interface, and Nothing is returned
        ''' when that interface is missing.
        ''' </summary>
        Public Property SPFSchTskNotifyUser As String Implements IMMSVirtualFactoryRunningTask.SPFSchTskNotifyUser
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskNotifyUser

                End If

                'still here
                Return Nothing

            End Get
            Set(ByVal Value As String)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskNotifyUser = Value

            End Set
        End Property
        ''' <summary>
        ''' A task without the scheduler-task interface reads as unlocked (False). Setting the flag
        ''' on such an object raises a NullReferenceException.
        ''' </summary>
        Public Property SPFSchTskLocked As Boolean Implements IMMSVirtualFactoryRunningTask.SPFSchTskLocked
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskLocked

                End If

                'still here
                Return False

            End Get
            Set(ByVal Value As Boolean)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskLocked = Value

            End Set
        End Property
        ''' <summary>
        ''' Although its name lacks the SchTsk part, this property is routed to
        ''' ISPFSchedulerTask.SPFAllowRetry like the others, with False as the fallback.
        ''' </summary>
        Public Property SPFAllowRetry As Boolean Implements IMMSVirtualFactoryRunningTask.SPFAllowRetry
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFAllowRetry

                End If

                'still here
                Return False

            End Get
            Set(ByVal Value As Boolean)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFAllowRetry = Value

            End Set
        End Property

#End Region

#Region "Relationships"
        ''' <summary>
        ''' Convenience overload that passes False as pblnCacheOnly to the overload below.
        ''' </summary>
        Public Function GetChildTasks() As IObjectDictionary Implements IMMSVirtualFactoryRunningTask.GetChildTasks
            Return Me.GetChildTasks(False)
        End Function
        Public Function GetChildTasks(pblnCacheOnly As Boolean) As IObjectDictionary Implements IMMSVirtualFactoryRunningTask.GetChildTasks
            ' This object is taken as end 1 of SPFSchedulerTaskTasks, so its children are the
            ' end-2 objects of those relationships. They come back as a dictionary of objects and
            ' are not cast to ISPFSchedulerTask.
            Return GetEnd1Relationships().GetRels("SPFSchedulerTaskTasks", pblnCacheOnly).GetEnd2s()
        End Function
        ''' <summary>
        ''' Convenience overload that passes False as pblnCacheOnly to the overload below.
        ''' </summary>
        Public Function GetParentTask() As ISPFSchedulerTask Implements IMMSVirtualFactoryRunningTask.GetParentTask
            Return GetParentTask(False)
        End Function
        Public Function GetParentTask(pblnCacheOnly As Boolean) As ISPFSchedulerTask Implements IMMSVirtualFactoryRunningTask.GetParentTask
            ' Here the object is looked for at end 2 of the same relationship, the mirror of
            ' GetChildTasks. GetRel returns a single relationship, so only one parent is read.
            Dim objRel As IRel = GetEnd2Relationships().GetRel("SPFSchedulerTaskTasks", pblnCacheOnly)
            ' No relationship at end 2 means the task has no parent, and Nothing is returned.
            If objRel IsNot Nothing Then
                ' Worked case: if task A is end 1 and this task is end 2, the result is A seen
                ' through ToInterface as ISPFSchedulerTask, and A.GetChildTasks would include this
                ' task. A Nothing from ToInterface passes through DirectCast unchanged.
                Return DirectCast(objRel.GetEnd1().ToInterface("ISPFSchedulerTask"), ISPFSchedulerTask)
            End If

            Return Nothing
        End Function
#End Region

#Region "Methods"

        ''' <summary>
        ''' DebuggerStepThrough makes the debugger step over this forwarding body.
        ''' MyNext("ISPFSchedulerTask") supplies the next implementation in the chain, and its
        ''' answer is returned unchanged.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Function IsAsynchronous() As Boolean Implements IMMSVirtualFactoryRunningTask.IsAsynchronous

            Return DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).IsAsynchronous()

        End Function

        ''' <summary>
        ''' Overridable, so a derived class can answer readiness itself and still reach the next
        ''' implementation through MyBase.IsReady.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Function IsReady() As Boolean Implements IMMSVirtualFactoryRunningTask.IsReady

            Return DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).IsReady()

        End Function

        ''' <summary>
        ''' As with every member in this region, MyNext's result is cast and called without a
        ''' Nothing check. The chain must therefore contain a next ISPFSchedulerTask implementation.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Function SendPollRequestAfterCreation() As Boolean Implements IMMSVirtualFactoryRunningTask.SendPollRequestAfterCreation

            Return DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).SendPollRequestAfterCreation()

        End Function

        ''' <summary>
        ''' The failure handling is carried out entirely by the next scheduler-task implementation.
        ''' This class adds no step before or after it.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Sub FailTaskAfterServerFailure() Implements IMMSVirtualFactoryRunningTask.FailTaskAfterServerFailure

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).FailTaskAfterServerFailure()

        End Sub

        ''' <summary>
        ''' The list object returned by the next implementation is passed back as it is, so changes
        ''' a caller makes to it are made to that same list.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Function GetAdditionalDomains() As System.Collections.Generic.List(Of String) Implements IMMSVirtualFactoryRunningTask.GetAdditionalDomains

            Return DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).GetAdditionalDomains()

        End Function

        ''' <summary>
        ''' Process and the On... members below are each forwarded separately, with nothing added
        ''' between them. Any ordering among them is set by the next implementation or by its
        ''' callers.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Sub Process() Implements IMMSVirtualFactoryRunningTask.Process

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).Process()

        End Sub

        <DebuggerStepThrough()>
        Public Overridable Sub OnProcess() Implements IMMSVirtualFactoryRunningTask.OnProcess

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcess()

        End Sub

        ''' <summary>
        ''' The asynchronous processing hook is forwarded unchanged, like its synchronous
        ''' counterpart above.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Sub OnProcessAsync() Implements IMMSVirtualFactoryRunningTask.OnProcessAsync

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessAsync()

        End Sub

        ''' <summary>
        ''' The asynchronous failure hook is forwarded without adding any handling of its own.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Sub OnProcessAsyncFailed() Implements IMMSVirtualFactoryRunningTask.OnProcessAsyncFailed

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessAsyncFailed()

        End Sub

        ''' <summary>
        ''' The Boolean is passed on as received. This overload and the parameterless
        ''' OnProcessFailed further down each go to their own matching member on the next
        ''' implementation and are not mapped onto each other.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Sub OnProcessFailed(ByVal pblnAfterServerFailure As Boolean) Implements IMMSVirtualFactoryRunningTask.OnProcessFailed

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessFailed(pblnAfterServerFailure)

        End Sub

        ''' <summary>
        ''' Forwards the completion hook. The asynchronous and sub-task completion hooks that follow
        ''' are separate calls with their own forwarding.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Sub OnProcessed() Implements IMMSVirtualFactoryRunningTask.OnProcessed

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessed()

        End Sub

        <DebuggerStepThrough()>
        Public Overridable Sub OnProcessedAsync() Implements IMMSVirtualFactoryRunningTask.OnProcessedAsync

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessedAsync()

        End Sub

        ''' <summary>
        ''' The sub-task completion hook is forwarded as is; this class does not visit the child
        ''' tasks itself.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Sub OnProcessedSubTasks() Implements IMMSVirtualFactoryRunningTask.OnProcessedSubTasks

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessedSubTasks()

        End Sub

        <DebuggerStepThrough()>
        Public Overridable Sub OnProcessFailed() Implements IMMSVirtualFactoryRunningTask.OnProcessFailed

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessFailed()

        End Sub

        ''' <summary>
        ''' The re-insert hook is forwarded without any local work.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Sub OnReInserting() Implements IMMSVirtualFactoryRunningTask.OnReInserting

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnReInserting()

        End Sub

        ''' <summary>
        ''' The decision to delete after success is made entirely by the next implementation and
        ''' returned unchanged.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Function DeleteMeWhenSuccessfullyProcessed() As Boolean Implements IMMSVirtualFactoryRunningTask.DeleteMeWhenSuccessfullyProcessed

            Return DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).DeleteMeWhenSuccessfullyProcessed()

        End Function

        ''' <summary>
        ''' From here on, members override InterfaceBase and go to MyNext("IObject") rather than the
        ''' scheduler-task chain. Object-level behaviour such as commit, validation, deletion,
        ''' update and copy is therefore decided by the next IObject implementation.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Sub Commit()

            DirectCast(MyNext("IObject"), IObject).Commit()

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function Validate() As Boolean

            ' The validation result is returned exactly as the next IObject implementation gives
            ' it.
            Return DirectCast(MyNext("IObject"), IObject).Validate()

        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnValidate(e As ValidateEventArgs)

            ' The same event-args object is passed on, so anything the next implementation sets on
            ' e is seen by this method's caller.
            DirectCast(MyNext("IObject"), IObject).OnValidate(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub Delete()

            ' The Delete overloads are forwarded separately. This one and
            ' Delete(pblnSuppressEvents) below each call the matching overload on the next
            ' implementation.
            DirectCast(MyNext("IObject"), IObject).Delete()

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnDeleting(e As CancelEventArgs)

            ' Passing the CancelEventArgs along lets the next implementation cancel the delete,
            ' and that cancellation is visible to the caller on the same object.
            DirectCast(MyNext("IObject"), IObject).OnDeleting(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnDeleted(e As SuppressibleEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnDeleted(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnDelete(e As SuppressibleEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnDelete(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub Delete(pblnSuppressEvents As Boolean)

            DirectCast(MyNext("IObject"), IObject).Delete(pblnSuppressEvents)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub Terminate()

            ' Both Terminate overloads, like the On...Terminat... hooks around them, go straight
            ' to the next IObject implementation.
            DirectCast(MyNext("IObject"), IObject).Terminate()

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnTerminated(e As SuppressibleEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnTerminated(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnTerminate(e As SuppressibleEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnTerminate(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnTerminating(e As CancelEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnTerminating(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub Terminate(pblnSuppressEvents As Boolean)

            DirectCast(MyNext("IObject"), IObject).Terminate(pblnSuppressEvents)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub DoDelete()

            DirectCast(MyNext("IObject"), IObject).DoDelete()

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub BeginUpdate()

            ' Each of the three BeginUpdate overloads calls the overload with the same parameters
            ' on the next implementation. Adding a parameter to one does not change the others.
            DirectCast(MyNext("IObject"), IObject).BeginUpdate()

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnUpdated(e As SuppressibleEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnUpdated(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnUpdating(e As CancelEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnUpdating(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnUpdatingValidation(e As CancelEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnUpdatingValidation(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnUpdate(e As UpdateEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnUpdate(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnCreated(e As SuppressibleEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnCreated(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetMethodsForConfig(e As GetMethodsArgs) As IObjectDictionary

            Return DirectCast(MyNext("IObject"), IObject).GetMethodsForConfig(e)

        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnGetMethodsForConfig(e As GetMethodsArgs)

            DirectCast(MyNext("IObject"), IObject).OnGetMethodsForConfig(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub RollBack()

            ' The rollback is carried out entirely by the next IObject implementation.
            DirectCast(MyNext("IObject"), IObject).RollBack()

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetEdgeDefsForRealizedInterfacesForRole(pobjConfig As ISPFConfigurationItem) As IObjectDictionary

            Return DirectCast(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfacesForRole(pobjConfig)

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function GetEdgeDefsForRealizedInterfaces() As IObjectDictionary

            Return DirectCast(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces()

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function GetEdgeDefsForRealizedInterfaces(pblnForRole As Boolean, pobjConfig As ISPFConfigurationItem) As IObjectDictionary

            Return DirectCast(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces(pblnForRole, pobjConfig)

        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnCreatingValidation(e As CancelEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnCreatingValidation(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnCreating(e As CancelEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnCreating(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function Copy(pobjObjectGraph As IObjectDictionary) As IObject

            ' Each of the four Copy overloads in this region goes to the overload with the same
            ' signature on the next implementation. The object graph, container and event flag are
            ' passed on unchanged.
            Return DirectCast(MyNext("IObject"), IObject).Copy(pobjObjectGraph)

        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub FinishUpdate()

            DirectCast(MyNext("IObject"), IObject).FinishUpdate()

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function Copy() As IObject

            Return DirectCast(MyNext("IObject"), IObject).Copy()

        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnCopying(e As CancelEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnCopying(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnCopied(e As CopyEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnCopied(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnCopy(e As CopyEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnCopy(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub BeginUpdate(pblnValidateClaim As Boolean)

            DirectCast(MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub BeginUpdate(pblnValidateClaim As Boolean, pblnSuppressEvents As Boolean)

            DirectCast(MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim, pblnSuppressEvents)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function IsInterfaceToBeCopied(pstrInterfaceDefUID As String) As Boolean

            ' Whether an interface is copied is decided by the next implementation. A derived
            ' class can override this to narrow what Copy takes along.
            Return DirectCast(MyNext("IObject"), IObject).IsInterfaceToBeCopied(pstrInterfaceDefUID)

        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnCreate(e As CreateEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnCreate(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetRels(pstrEdgeDefUID As String) As IRelDictionary

            Return DirectCast(MyNext("IObject"), IObject).GetRels(pstrEdgeDefUID)

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsPropertyToBeCopied(pstrPropertyDefUID As String) As Boolean

            ' Per-property copy decisions are likewise passed to the next implementation.
            Return DirectCast(MyNext("IObject"), IObject).IsPropertyToBeCopied(pstrPropertyDefUID)

        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub SetValueOnCopy(pobjNewProperty As IProperty, pobjProperty As IProperty)

            DirectCast(MyNext("IObject"), IObject).SetValueOnCopy(pobjNewProperty, pobjProperty)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub SetUIDOnCopy(pobjNewObject As IObject, pobjObject As IObject)

            DirectCast(MyNext("IObject"), IObject).SetUIDOnCopy(pobjNewObject, pobjObject)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetRelDefsForDragDrop(pobjSourceObject As IObject, pobjUserAccessGroups As IObjectDictionary, ByRef pobjGRDDArgs As GetRelDefsForDragDropArgs) As StructuredObjectCollection

            ' The ByRef argument is handed straight on. If the next implementation also takes it
            ' ByRef, a replacement object it assigns reaches this method's caller.
            Return DirectCast(MyNext("IObject"), IObject).GetRelDefsForDragDrop(pobjSourceObject, pobjUserAccessGroups, pobjGRDDArgs)

        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnRelationshipRemoved(e As RelEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnRelationshipRemoved(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnRelationshipRemoving(e As RelEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnRelationshipRemoving(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnRelationshipAdded(e As RelEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnRelationshipAdded(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetMethodsForRHMConsideration(pobjValidRoles As IObjectDictionary, e As GetMethodsArgs) As IObjectDictionary

            Return DirectCast(MyNext("IObject"), IObject).GetMethodsForRHMConsideration(pobjValidRoles, e)

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsDeletedObj() As Boolean

            ' The deleted and terminated state checks read the answer from the next IObject
            ' implementation, not from any field here.
            Return DirectCast(MyNext("IObject"), IObject).IsDeletedObj()

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsTerminated() As Boolean

            Return DirectCast(MyNext("IObject"), IObject).IsTerminated()

        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnRelationshipAdd(e As RelEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnRelationshipAdd(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnRelationshipAdding(e As RelEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnRelationshipAdding(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetEdgeCount(pstrDefUID As String) As Integer

            ' The edge count for the given definition UID comes back unchanged from the next
            ' implementation.
            Return DirectCast(MyNext("IObject"), IObject).GetEdgeCount(pstrDefUID)

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function Copy(pobjContainer As IContainer) As IObject

            Return DirectCast(MyNext("IObject"), IObject).Copy(pobjContainer)

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function Copy(pobjObjectGraph As IObjectDictionary, pobjContainer As IContainer, pblnSuppressEvents As Boolean) As IObject

            Return DirectCast(MyNext("IObject"), IObject).Copy(pobjObjectGraph, pobjContainer, pblnSuppressEvents)

        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnRelationshipUpdating(e As RelEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnRelationshipUpdating(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetIconName() As String

            ' Icon name and its prefix and suffix hooks are all forwarded separately, so
            ' overriding one does not affect the others.
            Return DirectCast(MyNext("IObject"), IObject).GetIconName()

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function OnGetIconNamePrefix() As String

            Return DirectCast(MyNext("IObject"), IObject).OnGetIconNamePrefix()

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function OnGetIconNameSuffix() As String

            Return DirectCast(MyNext("IObject"), IObject).OnGetIconNameSuffix()

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function ResolveConflicts(pobjChanges As CompareObjectsResult) As IObject

            ' The conflict result object is produced by the next implementation and returned as
            ' is.
            Return DirectCast(MyNext("IObject"), IObject).ResolveConflicts(pobjChanges)

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function GetConfig() As ISPFConfigurationItem

            ' Configuration and domain lookups are answered by the next IObject implementation.
            Return DirectCast(MyNext("IObject"), IObject).GetConfig()

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function GetDomain() As ISPFDomain

            Return DirectCast(MyNext("IObject"), IObject).GetDomain()

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function GetEquivalentUIDinParentConfig() As String

            ' Visual Basic names are case-insensitive, so calling GetEquivalentUIDInParentConfig
            ' reaches the same member this method overrides as GetEquivalentUIDinParentConfig.
            Return DirectCast(MyNext("IObject"), IObject).GetEquivalentUIDInParentConfig()

        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub CompareObjectToParentConfig(pobjRefObj As IObject, pobjHighObj As IObject, ByRef phshprocessedObjects As System.Collections.Hashtable, ByRef pobjResult As CompareObjectsResult, pobjMode As SPF.Server.APIs.ConfigManagement.CompareObjsToHigherConfig.Mode)

            ' The hashtable and the result are ByRef and are passed straight on. Objects the next
            ' implementation records in them, or replacements it assigns, come back to the caller.
            DirectCast(MyNext("IObject"), IObject).CompareObjectToParentConfig(pobjRefObj, pobjHighObj, phshprocessedObjects, pobjResult, pobjMode)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function GetMostSpecializedViewDefs() As IObjectDictionary

            Return DirectCast(MyNext("IObject"), IObject).GetMostSpecializedViewDefs()

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function GetIncludesObjects() As IObjectDictionary

            Return DirectCast(MyNext("IObject"), IObject).GetIncludesObjects()

        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub UniqueKeyValidation(ByRef e As CancelEventArgs)

            ' The ByRef event args are forwarded, so a cancellation set by the next implementation
            ' is seen by the caller.
            DirectCast(MyNext("IObject"), IObject).UniqueKeyValidation(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Function IsUniqueKeyUniqueInConfig() As Boolean

            Return DirectCast(MyNext("IObject"), IObject).IsUniqueKeyUniqueInConfig()

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsUniqueKeyUnique() As Boolean

            Return DirectCast(MyNext("IObject"), IObject).IsUniqueKeyUnique()

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsUniqueChecksOnOBIDandUpdateState(parrOBIDs As System.Collections.ArrayList) As Boolean

            ' The casing differs from the overridden name, but Visual Basic matches names
            ' case-insensitively, so this calls the same member on the next implementation.
            Return DirectCast(MyNext("IObject"), IObject).IsUniqueChecksOnOBIDAndUpdateState(parrOBIDs)

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As ValidateForClaimEventArgs) As Boolean

            ' The ByRef claim arguments are handed on, so updates the next implementation makes to
            ' them flow back to the caller.
            Return DirectCast(MyNext("IObject"), IObject).IsObjectBeingClaimedOrPreviouslyClaimed(e)

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function ChangeClassDefinition(pstrTargetClassDefName As String, pstrDomainUID As String, pstrRemovedInterfaceUIDs As System.Collections.Generic.IEnumerable(Of String), pstrRemovedPropertyUIDs As System.Collections.Generic.IEnumerable(Of String), pcolRelUidsToExclude As System.Collections.Generic.IEnumerable(Of String)) As IObject

            ' The fuller ChangeClassDefinition overload forwards its removed interface and
            ' property UIDs. The shorter overload below has none to pass, and each goes to its own
            ' matching overload.
            Return DirectCast(MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pstrRemovedInterfaceUIDs, pstrRemovedPropertyUIDs, pcolRelUidsToExclude)

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function ChangeClassDefinition(pstrTargetClassDefName As String, pstrDomainUID As String, pcolRelUidsToExclude As System.Collections.Generic.IEnumerable(Of String)) As IObject

            ' The returned object is whatever the next implementation produces for the new class
            ' definition, passed back unchanged.
            Return DirectCast(MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pcolRelUidsToExclude)

        End Function

#End Region

    End Class
End Namespace
