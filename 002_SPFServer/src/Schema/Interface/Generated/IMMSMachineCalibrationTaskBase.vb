Imports System
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections

Namespace Schema.Interface.Generated
    ''' <summary>
    ''' Base for IMMSMachineCalibrationTask. It holds the calibration interval and unit itself,
    ''' reads the workflow template, assignees and machine through relationships, and forwards the
    ''' scheduler settings, the processing calls and the IObject members.
    ''' </summary>
    Public MustInherit Class IMMSMachineCalibrationTaskBase
        Inherits InterfaceBase
        Implements IMMSMachineCalibrationTask

#Region "Constructors and Copy Method"

        ''' <summary>
        ''' Protected because the class is MustInherit, so only a derived class can run it. The
        ''' caller's flag is handed to the base constructor unchanged, together with the interface
        ''' name.
        ''' </summary>
        Protected Sub New(ByVal pblnInstantiateRequiredItems As Boolean)

            ' The name string passed here ties this instance to IMMSMachineCalibrationTask in the
            ' base class. Sibling parts such as ISPFSchedulerTask and IObject are reached later by
            ' the same kind of name string.
            MyBase.New("IMMSMachineCalibrationTask", pblnInstantiateRequiredItems)

        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' The calibration interval is stored directly in this object's own property collection,
        ''' not on the scheduler interface. The property is Overridable, so a subclass may replace
        ''' both accessors. The scheduler properties further down are not Overridable.
        ''' </summary>
        Public Overridable Property MMSCalibrationDayInterval As Integer Implements IMMSMachineCalibrationTask.MMSCalibrationDayInterval
            Get

                ' The lookup passes False as its second argument, and the result is tested for
                ' Nothing before Value is read. A property that is not present therefore yields a
                ' fallback value instead of failing on objProperty.Value.
                Dim objProperty As IProperty = Me.Properties.Item("MMSCalibrationDayInterval", False)

                If objProperty Is Nothing Then

                    ' Nothing returned from an Integer property comes back as 0. Callers cannot
                    ' tell a missing property apart from a stored interval of 0.
                    Return Nothing

                End If

                ' CInt converts whatever the property holds. A stored "14" becomes 14, and a
                ' Double 2.5 becomes 2 under VB's round-half-to-even rule. A Nothing value becomes
                ' 0, and non-numeric text throws InvalidCastException.
                Return CInt(objProperty.Value)

            End Get
            Set(ByVal Value As Integer)

                ' The setter uses the default indexer with no second argument and writes into the
                ' returned property without a Nothing check. It relies on that indexer returning a
                ' property object for this name.
                Me.Properties("MMSCalibrationDayInterval").Value = Value

            End Set
        End Property

        ''' <summary>
        ''' The unit uses the same storage pattern as the day interval, but holds text. It is
        ''' Overridable like the interval, and nothing here checks that unit and interval fit
        ''' together.
        ''' </summary>
        Public Overridable Property MMSCalibrationIntervalUnit As String Implements IMMSMachineCalibrationTask.MMSCalibrationIntervalUnit
            Get

                Dim objProperty As IProperty = Me.Properties.Item("MMSCalibrationIntervalUnit", False)

                If objProperty Is Nothing Then

                    ' Nothing stays Nothing here because String is a reference type. A missing
                    ' unit reads as Nothing, not as an empty string.
                    Return Nothing

                End If

                ' CStr turns a non-string stored value into text, for example the number 3 into
                ' "3". A stored Nothing passes through as Nothing.
                Return CStr(objProperty.Value)

            End Get
            Set(ByVal Value As String)

                ' The unit is written exactly as given, including Nothing. No check limits it to
                ' particular values.
                Me.Properties("MMSCalibrationIntervalUnit").Value = Value

            End Set
        End Property

        ''' <summary>
        ''' Every scheduler property from here to the end of the region follows one pattern. The
        ''' value lives on this object's ISPFSchedulerTask interface, which is fetched by name on
        ''' each access, and this class only relays the read or write.
        ''' </summary>
        Public Property SPFSchTskDoNotProcessSubTasksOnFailure As Boolean Implements IMMSMachineCalibrationTask.SPFSchTskDoNotProcessSubTasksOnFailure
            Get

                ' DirectCast throws InvalidCastException if the entry found under this name is not
                ' an ISPFSchedulerTask. A Nothing entry casts to Nothing and is handled by the
                ' test below.
                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskDoNotProcessSubTasksOnFailure

                End If

                ' When no scheduler interface is present, the getter reports False instead of
                ' failing.
                Return False

            End Get
            Set(ByVal Value As Boolean)

                ' Unlike the getter, the setter does not test for Nothing. Writing therefore works
                ' only when the ISPFSchedulerTask interface is present; otherwise the member
                ' access throws NullReferenceException. The same holds for every setter in this
                ' region.
                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskDoNotProcessSubTasksOnFailure = Value

            End Set
        End Property
        ''' <summary>
        ''' This configuration object of the scheduler context is read and written through the
        ''' scheduler interface exactly like the flag above.
        ''' </summary>
        Public Property SPFSchTskContextCreateConfig As ObjectsType Implements IMMSMachineCalibrationTask.SPFSchTskContextCreateConfig
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskContextCreateConfig

                End If

                ' For this object-typed value, a missing scheduler interface yields Nothing.
                Return Nothing

            End Get
            Set(ByVal Value As ObjectsType)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextCreateConfig = Value

            End Set
        End Property
        ''' <summary>
        ''' The date value is handed between the caller and the scheduler interface with no
        ''' conversion or validation in this class.
        ''' </summary>
        Public Property SPFSchTskContextEffectivityDate As DateTimeType Implements IMMSMachineCalibrationTask.SPFSchTskContextEffectivityDate
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskContextEffectivityDate

                End If

                Return Nothing

            End Get
            Set(ByVal Value As DateTimeType)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextEffectivityDate = Value

            End Set
        End Property
        ''' <summary>
        ''' The flag falls back to False when the scheduler interface is missing, the same fallback
        ''' as the other Boolean settings.
        ''' </summary>
        Public Property SPFSchTskContextIncludeHigherConfig As Boolean Implements IMMSMachineCalibrationTask.SPFSchTskContextIncludeHigherConfig
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskContextIncludeHigherConfig

                End If

                Return False

            End Get
            Set(ByVal Value As Boolean)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextIncludeHigherConfig = Value

            End Set
        End Property
        ''' <summary>
        ''' The query configuration is the companion to the create configuration above. Both are
        ''' ObjectsType values relayed without change.
        ''' </summary>
        Public Property SPFSchTskContextQueryConfig As ObjectsType Implements IMMSMachineCalibrationTask.SPFSchTskContextQueryConfig
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskContextQueryConfig

                End If

                Return Nothing

            End Get
            Set(ByVal Value As ObjectsType)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextQueryConfig = Value

            End Set
        End Property
        ''' <summary>
        ''' The roles of the scheduler context are relayed like the two configurations above. The
        ''' getter gives Nothing when the interface is missing.
        ''' </summary>
        Public Property SPFSchTskContextRoles As ObjectsType Implements IMMSMachineCalibrationTask.SPFSchTskContextRoles
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskContextRoles

                End If

                Return Nothing

            End Get
            Set(ByVal Value As ObjectsType)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextRoles = Value

            End Set
        End Property
        ''' <summary>
        ''' The context user is a string, and a missing interface yields Nothing rather than an
        ''' empty string.
        ''' </summary>
        Public Property SPFSchTskContextUser As String Implements IMMSMachineCalibrationTask.SPFSchTskContextUser
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskContextUser

                End If

                Return Nothing

            End Get
            Set(ByVal Value As String)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextUser = Value

            End Set
        End Property
        ''' <summary>
        ''' The getter reads False when the scheduler interface is missing. A task without that
        ''' interface therefore appears disabled to callers of this getter.
        ''' </summary>
        Public Property SPFSchTskEnabled As Boolean Implements IMMSMachineCalibrationTask.SPFSchTskEnabled
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskEnabled

                End If

                Return False

            End Get
            Set(ByVal Value As Boolean)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskEnabled = Value

            End Set
        End Property
        ''' <summary>
        ''' The failure message is text relayed without trimming or length checks. A missing
        ''' interface reads as Nothing.
        ''' </summary>
        Public Property SPFSchTskFailureMsg As String Implements IMMSMachineCalibrationTask.SPFSchTskFailureMsg
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskFailureMsg

                End If

                Return Nothing

            End Get
            Set(ByVal Value As String)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskFailureMsg = Value

            End Set
        End Property
        ''' <summary>
        ''' Integer settings fall back to 0 when the interface is missing. Frequency, interval,
        ''' retry count and retry limit all share this fallback.
        ''' </summary>
        Public Property SPFSchTskFrequency As Integer Implements IMMSMachineCalibrationTask.SPFSchTskFrequency
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskFrequency

                End If

                Return 0

            End Get
            Set(ByVal Value As Integer)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskFrequency = Value

            End Set
        End Property
        ''' <summary>
        ''' This scheduler interval is separate from MMSCalibrationDayInterval above. One lives on
        ''' the scheduler interface and the other in this object's own properties, and nothing in
        ''' this class keeps the two in step.
        ''' </summary>
        Public Property SPFSchTskInterval As Integer Implements IMMSMachineCalibrationTask.SPFSchTskInterval
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskInterval

                End If

                Return 0

            End Get
            Set(ByVal Value As Integer)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskInterval = Value

            End Set
        End Property
        ''' <summary>
        ''' No relation between retry count and retry limit is checked here. A count of 5 with a
        ''' limit of 3, for example, is relayed as it is.
        ''' </summary>
        Public Property SPFSchTskRetryCount As Integer Implements IMMSMachineCalibrationTask.SPFSchTskRetryCount
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskRetryCount

                End If

                Return 0

            End Get
            Set(ByVal Value As Integer)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskRetryCount = Value

            End Set
        End Property
        Public Property SPFSchTskRetryLimit As Integer Implements IMMSMachineCalibrationTask.SPFSchTskRetryLimit
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskRetryLimit

                End If

                Return 0

            End Get
            Set(ByVal Value As Integer)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskRetryLimit = Value

            End Set
        End Property
        ''' <summary>
        ''' Start and end dates are relayed independently of each other. This class does not check
        ''' that the start comes before the end.
        ''' </summary>
        Public Property SPFSchTskStartDate As DateTimeType Implements IMMSMachineCalibrationTask.SPFSchTskStartDate
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskStartDate

                End If

                Return Nothing

            End Get
            Set(ByVal Value As DateTimeType)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskStartDate = Value

            End Set
        End Property
        Public Property SPFSchTskEndDate As DateTimeType Implements IMMSMachineCalibrationTask.SPFSchTskEndDate
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskEndDate

                End If

                Return Nothing

            End Get
            Set(ByVal Value As DateTimeType)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskEndDate = Value

            End Set
        End Property
        ''' <summary>
        ''' Status is free text at this level, and this relay enforces no allowed values.
        ''' </summary>
        Public Property SPFSchTskStatus As String Implements IMMSMachineCalibrationTask.SPFSchTskStatus
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskStatus

                End If

                Return Nothing

            End Get
            Set(ByVal Value As String)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskStatus = Value

            End Set
        End Property
        ''' <summary>
        ''' Submitter, tag and notify user are plain strings. This class does not resolve the user
        ''' names to user objects.
        ''' </summary>
        Public Property SPFSchTskSubmitter As String Implements IMMSMachineCalibrationTask.SPFSchTskSubmitter
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskSubmitter

                End If

                Return Nothing

            End Get
            Set(ByVal Value As String)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskSubmitter = Value

            End Set
        End Property
        Public Property SPFSchTskTag As String Implements IMMSMachineCalibrationTask.SPFSchTskTag
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskTag

                End If

                Return Nothing

            End Get
            Set(ByVal Value As String)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskTag = Value

            End Set
        End Property
        ''' <summary>
        ''' This flag and SPFSchTskDoNotProcessSubTasksOnFailure are stored as separate settings on
        ''' the scheduler interface. This class does not reconcile them if both are set.
        ''' </summary>
        Public Property SPFSchTskFailOnSubTaskFailure As Boolean Implements IMMSMachineCalibrationTask.SPFSchTskFailOnSubTaskFailure
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskFailOnSubTaskFailure

                End If

                Return False

            End Get
            Set(ByVal Value As Boolean)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskFailOnSubTaskFailure = Value

            End Set
        End Property
        Public Property SPFSchTskNotifyUser As String Implements IMMSMachineCalibrationTask.SPFSchTskNotifyUser
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskNotifyUser

                End If

                Return Nothing

            End Get
            Set(ByVal Value As String)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskNotifyUser = Value

            End Set
        End Property
        ''' <summary>
        ''' The lock flag is only relayed. This class does not consult it before any of its own
        ''' operations, such as the forwarded Process call.
        ''' </summary>
        Public Property SPFSchTskLocked As Boolean Implements IMMSMachineCalibrationTask.SPFSchTskLocked
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFSchTskLocked

                End If

                Return False

            End Get
            Set(ByVal Value As Boolean)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskLocked = Value

            End Set
        End Property
        ''' <summary>
        ''' This flag lacks the SPFSchTsk prefix, yet it is also held on the ISPFSchedulerTask
        ''' interface. It follows the same fallback of False.
        ''' </summary>
        Public Property SPFAllowRetry As Boolean Implements IMMSMachineCalibrationTask.SPFAllowRetry
            Get

                Dim objTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

                If objTask IsNot Nothing Then

                    Return objTask.SPFAllowRetry

                End If

                Return False

            End Get
            Set(ByVal Value As Boolean)

                DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFAllowRetry = Value

            End Set
        End Property

#End Region

#Region "Relationships"
        ''' <summary>
        ''' The parameterless overload always passes False as the cache flag.
        ''' </summary>
        Public Function GetChildTasks() As IObjectDictionary Implements IMMSMachineCalibrationTask.GetChildTasks
            Return Me.GetChildTasks(False)
        End Function
        ''' <summary>
        ''' For its children, this object sits at End 1 of SPFSchedulerTaskTasks. Its End 1
        ''' relationships are filtered by that definition, and the objects at End 2 are collected
        ''' into a dictionary.
        ''' </summary>
        Public Function GetChildTasks(pblnCacheOnly As Boolean) As IObjectDictionary Implements IMMSMachineCalibrationTask.GetChildTasks
            Return GetEnd1Relationships().GetRels("SPFSchedulerTaskTasks", pblnCacheOnly).GetEnd2s()
        End Function
        Public Function GetParentTask() As ISPFSchedulerTask Implements IMMSMachineCalibrationTask.GetParentTask
            Return GetParentTask(False)
        End Function
        ''' <summary>
        ''' The same SPFSchedulerTaskTasks definition is read from the other side. Here this object
        ''' is at End 2, and GetRel returns a single relationship, so at most one parent results.
        ''' </summary>
        Public Function GetParentTask(pblnCacheOnly As Boolean) As ISPFSchedulerTask Implements IMMSMachineCalibrationTask.GetParentTask
            Dim objRel As IRel = GetEnd2Relationships().GetRel("SPFSchedulerTaskTasks", pblnCacheOnly)
            If objRel IsNot Nothing Then
                ' The End 1 object is viewed through its ISPFSchedulerTask interface. If
                ' ToInterface returns Nothing, DirectCast also yields Nothing.
                Return DirectCast(objRel.GetEnd1().ToInterface("ISPFSchedulerTask"), ISPFSchedulerTask)
            End If

            ' When no parent relationship is found, the method returns Nothing, which callers must
            ' handle, for example for a task with no parent.
            Return Nothing
        End Function

        'Workflow template at End 2 of MMSMachineCalibrationWorkflowTemplate
        Public Function GetWorkflowtemplate() As IObject Implements IMMSMachineCalibrationTask.GetWorkflowtemplate
            ' This overload delegates with the cache flag set to False. The Overridable
            ' two-argument form is the one a subclass would replace.
            Return Me.GetWorkflowtemplate(False)
        End Function

        Public Overridable Function GetWorkflowtemplate(pblnCacheOnly As Boolean) As IObject Implements IMMSMachineCalibrationTask.GetWorkflowtemplate
            ' GetRel returns one relationship, so this method yields at most one template object.
            Dim objRel As IRel = GetEnd1Relationships().GetRel("MMSMachineCalibrationWorkflowTemplate", pblnCacheOnly)
            If objRel IsNot Nothing Then
                ' The template is returned as a plain IObject. Callers needing a more specific
                ' interface must convert it themselves.
                Return DirectCast(objRel.GetEnd2().ToInterface("IObject"), IObject)
            End If
            Return Nothing
        End Function

        'Assignees at End 2 of MMSMachineCalibrationAssignee
        Public Function GetAssignee() As IObjectDictionary Implements IMMSMachineCalibrationTask.GetAssignee
            Return Me.GetAssignee(False)
        End Function

        Public Overridable Function GetAssignee(pblnCacheOnly As Boolean) As IObjectDictionary Implements IMMSMachineCalibrationTask.GetAssignee
            ' Unlike the template, assignees are gathered with GetRels and GetEnd2s. Any number of
            ' assignees therefore comes back as a dictionary.
            Return GetEnd1Relationships().GetRels("MMSMachineCalibrationAssignee", pblnCacheOnly).GetEnd2s()
        End Function

        'Machine at End 1 of MachineCalibrationSchedulerTask
        Public Function GetMachine() As IObject Implements IMMSMachineCalibrationTask.GetMachine
            Return Me.GetMachine(False)
        End Function

        Public Overridable Function GetMachine(pblnCacheOnly As Boolean) As IObject Implements IMMSMachineCalibrationTask.GetMachine
            ' The machine relationship is read from this object's End 2 side, so the machine is
            ' the End 1 object. The side chosen here must match the side this task occupies in
            ' MachineCalibrationSchedulerTask.
            Dim objRel As IRel = GetEnd2Relationships().GetRel("MachineCalibrationSchedulerTask", pblnCacheOnly)
            If objRel IsNot Nothing Then
                ' As with the template, the machine comes back as a plain IObject.
                Return DirectCast(objRel.GetEnd1().ToInterface("IObject"), IObject)
            End If
            Return Nothing
        End Function

#End Region

#Region "Methods"

        ''' <summary>
        ''' Each scheduler method from here through DeleteMeWhenSuccessfullyProcessed passes the
        ''' call unchanged to the ISPFSchedulerTask implementation returned by MyNext. The behaviour
        ''' comes from there, and DebuggerStepThrough makes the debugger step over this relay.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Function IsAsynchronous() As Boolean Implements IMMSMachineCalibrationTask.IsAsynchronous

            ' DirectCast throws if MyNext returns an object that is not an ISPFSchedulerTask. A
            ' Nothing result makes the call throw NullReferenceException.
            Return DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).IsAsynchronous()

        End Function

        ''' <summary>
        ''' The method is Overridable, so a subclass can decide readiness itself and still reach the
        ''' forwarded logic through MyBase.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Function IsReady() As Boolean Implements IMMSMachineCalibrationTask.IsReady

            Return DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).IsReady()

        End Function

        ''' <summary>
        ''' Like the other scheduler queries, the answer comes from the next implementation. This
        ''' class declares no fields of its own that could influence it.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Function SendPollRequestAfterCreation() As Boolean Implements IMMSMachineCalibrationTask.SendPollRequestAfterCreation

            Return DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).SendPollRequestAfterCreation()

        End Function

        <DebuggerStepThrough()>
        Public Overridable Sub FailTaskAfterServerFailure() Implements IMMSMachineCalibrationTask.FailTaskAfterServerFailure

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).FailTaskAfterServerFailure()

        End Sub

        ''' <summary>
        ''' The list returned is whatever the next implementation returns. This relay adds no
        ''' domains of its own.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Function GetAdditionalDomains() As System.Collections.Generic.List(Of String) Implements IMMSMachineCalibrationTask.GetAdditionalDomains

            Return DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).GetAdditionalDomains()

        End Function

        ''' <summary>
        ''' Process and the On callbacks below are each relayed individually. Overriding one of them
        ''' in a subclass changes only that step, while the others still reach the next
        ''' implementation.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Sub Process() Implements IMMSMachineCalibrationTask.Process

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).Process()

        End Sub

        <DebuggerStepThrough()>
        Public Overridable Sub OnProcess() Implements IMMSMachineCalibrationTask.OnProcess

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcess()

        End Sub

        ''' <summary>
        ''' Synchronous and asynchronous processing callbacks are separate members here. This class
        ''' does not choose between them.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Sub OnProcessAsync() Implements IMMSMachineCalibrationTask.OnProcessAsync

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessAsync()

        End Sub

        <DebuggerStepThrough()>
        Public Overridable Sub OnProcessAsyncFailed() Implements IMMSMachineCalibrationTask.OnProcessAsyncFailed

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessAsyncFailed()

        End Sub

        ''' <summary>
        ''' The Boolean argument is passed through unchanged. The parameterless OnProcessFailed
        ''' further down is a separate overload relayed on its own.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Sub OnProcessFailed(ByVal pblnAfterServerFailure As Boolean) Implements IMMSMachineCalibrationTask.OnProcessFailed

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessFailed(pblnAfterServerFailure)

        End Sub

        <DebuggerStepThrough()>
        Public Overridable Sub OnProcessed() Implements IMMSMachineCalibrationTask.OnProcessed

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessed()

        End Sub

        <DebuggerStepThrough()>
        Public Overridable Sub OnProcessedAsync() Implements IMMSMachineCalibrationTask.OnProcessedAsync

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessedAsync()

        End Sub

        ''' <summary>
        ''' The sub-task callback is relayed without looking at child tasks. GetChildTasks above is
        ''' not consulted here.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Sub OnProcessedSubTasks() Implements IMMSMachineCalibrationTask.OnProcessedSubTasks

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessedSubTasks()

        End Sub

        <DebuggerStepThrough()>
        Public Overridable Sub OnProcessFailed() Implements IMMSMachineCalibrationTask.OnProcessFailed

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessFailed()

        End Sub

        <DebuggerStepThrough()>
        Public Overridable Sub OnReInserting() Implements IMMSMachineCalibrationTask.OnReInserting

            DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnReInserting()

        End Sub

        ''' <summary>
        ''' The returned flag comes entirely from the next ISPFSchedulerTask implementation.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overridable Function DeleteMeWhenSuccessfullyProcessed() As Boolean Implements IMMSMachineCalibrationTask.DeleteMeWhenSuccessfullyProcessed

            Return DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).DeleteMeWhenSuccessfullyProcessed()

        End Function

        ''' <summary>
        ''' From here to the end, the IObject members override InterfaceBase. They forward to the
        ''' next IObject implementation through the same MyNext lookup, using the name "IObject"
        ''' instead of the scheduler name.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Sub Commit()

            DirectCast(MyNext("IObject"), IObject).Commit()

        End Sub

        ''' <summary>
        ''' The validation result is whatever the next IObject implementation returns. This class
        ''' adds no checks on the calibration interval or unit.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Function Validate() As Boolean

            Return DirectCast(MyNext("IObject"), IObject).Validate()

        End Function

        ''' <summary>
        ''' The same e is handed on, and this class neither reads nor changes it around the call.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Sub OnValidate(e As ValidateEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnValidate(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub Delete()

            DirectCast(MyNext("IObject"), IObject).Delete()

        End Sub

        ''' <summary>
        ''' The deleting, updating, creating and copying handlers take CancelEventArgs. This relay
        ''' reads nothing from e after the call, so any decision stays with the next implementation
        ''' and the caller.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Sub OnDeleting(e As CancelEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnDeleting(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnDeleted(e As SuppressibleEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnDeleted(e)

        End Sub

        ''' <summary>
        ''' OnDelete and OnDeleted are distinct members, and each is relayed to the member of the
        ''' same name.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Sub OnDelete(e As SuppressibleEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnDelete(e)

        End Sub

        ''' <summary>
        ''' The suppress flag is forwarded unchanged. The parameterless Delete above is relayed
        ''' separately, so each overload reaches the next implementation on its own.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Sub Delete(pblnSuppressEvents As Boolean)

            DirectCast(MyNext("IObject"), IObject).Delete(pblnSuppressEvents)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub Terminate()

            DirectCast(MyNext("IObject"), IObject).Terminate()

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnTerminated(e As SuppressibleEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnTerminated(e)

        End Sub

        ''' <summary>
        ''' OnTerminate, OnTerminated and OnTerminating are likewise relayed one to one, with their
        ''' own argument types.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Sub OnTerminate(e As SuppressibleEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnTerminate(e)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub OnTerminating(e As CancelEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnTerminating(e)

        End Sub

        ''' <summary>
        ''' This Terminate overload passes the suppress flag through, mirroring the two Delete
        ''' overloads.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Sub Terminate(pblnSuppressEvents As Boolean)

            DirectCast(MyNext("IObject"), IObject).Terminate(pblnSuppressEvents)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub DoDelete()

            DirectCast(MyNext("IObject"), IObject).DoDelete()

        End Sub

        ''' <summary>
        ''' BeginUpdate has three overloads in this class, and each is relayed separately with its
        ''' own arguments.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Sub BeginUpdate()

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

        ''' <summary>
        ''' The validation step for updates is forwarded apart from OnUpdating, so a subclass can
        ''' override either one alone.
        ''' </summary>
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

        ''' <summary>
        ''' RollBack is forwarded without local work, since this class declares no fields of its own
        ''' to restore.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Sub RollBack()

            DirectCast(MyNext("IObject"), IObject).RollBack()

        End Sub

        ''' <summary>
        ''' The role-specific edge definition query and the two GetEdgeDefsForRealizedInterfaces
        ''' overloads below are relayed independently.
        ''' </summary>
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

        ''' <summary>
        ''' Copy has four overloads here. Each is relayed with its own arguments, so an override of
        ''' one does not affect the others.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Function Copy(pobjObjectGraph As IObjectDictionary) As IObject

            Return DirectCast(MyNext("IObject"), IObject).Copy(pobjObjectGraph)

        End Function

        ''' <summary>
        ''' FinishUpdate pairs with the BeginUpdate overloads above. This relay does not track
        ''' whether an update is open.
        ''' </summary>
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

        ''' <summary>
        ''' The interface and property copy filters are answered by the next implementation. This
        ''' class does not exclude its own calibration properties from copying.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Function IsInterfaceToBeCopied(pstrInterfaceDefUID As String) As Boolean

            Return DirectCast(MyNext("IObject"), IObject).IsInterfaceToBeCopied(pstrInterfaceDefUID)

        End Function

        <DebuggerStepThrough()>
        Public Overrides Sub OnCreate(e As CreateEventArgs)

            DirectCast(MyNext("IObject"), IObject).OnCreate(e)

        End Sub

        ''' <summary>
        ''' GetRels is relayed to the next IObject. The relationship methods above use
        ''' GetEnd1Relationships and GetEnd2Relationships instead of this method.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Function GetRels(pstrEdgeDefUID As String) As IRelDictionary

            Return DirectCast(MyNext("IObject"), IObject).GetRels(pstrEdgeDefUID)

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsPropertyToBeCopied(pstrPropertyDefUID As String) As Boolean

            Return DirectCast(MyNext("IObject"), IObject).IsPropertyToBeCopied(pstrPropertyDefUID)

        End Function

        ''' <summary>
        ''' SetValueOnCopy and SetUIDOnCopy below forward the new and the source item in the same
        ''' order they receive them.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Sub SetValueOnCopy(pobjNewProperty As IProperty, pobjProperty As IProperty)

            DirectCast(MyNext("IObject"), IObject).SetValueOnCopy(pobjNewProperty, pobjProperty)

        End Sub

        <DebuggerStepThrough()>
        Public Overrides Sub SetUIDOnCopy(pobjNewObject As IObject, pobjObject As IObject)

            DirectCast(MyNext("IObject"), IObject).SetUIDOnCopy(pobjNewObject, pobjObject)

        End Sub

        ''' <summary>
        ''' pobjGRDDArgs is declared ByRef. When the called method also takes it by reference, a
        ''' replacement object it assigns reaches this method's caller.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Function GetRelDefsForDragDrop(pobjSourceObject As IObject, pobjUserAccessGroups As IObjectDictionary, ByRef pobjGRDDArgs As GetRelDefsForDragDropArgs) As StructuredObjectCollection

            Return DirectCast(MyNext("IObject"), IObject).GetRelDefsForDragDrop(pobjSourceObject, pobjUserAccessGroups, pobjGRDDArgs)

        End Function

        ''' <summary>
        ''' The relationship event handlers from here on relay each event to the member of the same
        ''' name, passing the same e.
        ''' </summary>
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

        ''' <summary>
        ''' IsDeletedObj and IsTerminated report state held by the next implementation. This class
        ''' keeps no flag of its own.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Function IsDeletedObj() As Boolean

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

        ''' <summary>
        ''' The edge count is computed by the next implementation for the definition UID given.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Function GetEdgeCount(pstrDefUID As String) As Integer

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

        ''' <summary>
        ''' The icon name and its prefix and suffix hooks are three separate relays. A subclass
        ''' overriding only the prefix still gets the forwarded GetIconName.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Function GetIconName() As String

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

            Return DirectCast(MyNext("IObject"), IObject).ResolveConflicts(pobjChanges)

        End Function

        ''' <summary>
        ''' GetConfig and GetDomain return whatever the next implementation reports, with no caching
        ''' here.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Function GetConfig() As ISPFConfigurationItem

            Return DirectCast(MyNext("IObject"), IObject).GetConfig()

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function GetDomain() As ISPFDomain

            Return DirectCast(MyNext("IObject"), IObject).GetDomain()

        End Function

        ''' <summary>
        ''' The override is spelled GetEquivalentUIDinParentConfig while the call uses
        ''' GetEquivalentUIDInParentConfig. VB identifiers are not case-sensitive, so both name the
        ''' same member.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Function GetEquivalentUIDinParentConfig() As String

            Return DirectCast(MyNext("IObject"), IObject).GetEquivalentUIDInParentConfig()

        End Function

        ''' <summary>
        ''' phshprocessedObjects and pobjResult are declared ByRef. When the called method also
        ''' takes them by reference, replacements it assigns reach the caller.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Sub CompareObjectToParentConfig(pobjRefObj As IObject, pobjHighObj As IObject, ByRef phshprocessedObjects As System.Collections.Hashtable, ByRef pobjResult As CompareObjectsResult, pobjMode As SPF.Server.APIs.ConfigManagement.CompareObjsToHigherConfig.Mode)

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

        ''' <summary>
        ''' e is ByRef here too, so a new arguments object assigned by a by-reference callee is seen
        ''' by the caller.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Sub UniqueKeyValidation(ByRef e As CancelEventArgs)

            DirectCast(MyNext("IObject"), IObject).UniqueKeyValidation(e)

        End Sub

        ''' <summary>
        ''' The two uniqueness queries are separate relays, one scoped to the configuration by name,
        ''' and both answers come from the next implementation.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Function IsUniqueKeyUniqueInConfig() As Boolean

            Return DirectCast(MyNext("IObject"), IObject).IsUniqueKeyUniqueInConfig()

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsUniqueKeyUnique() As Boolean

            Return DirectCast(MyNext("IObject"), IObject).IsUniqueKeyUnique()

        End Function

        ''' <summary>
        ''' The override and the call again differ only in letter case ("and" versus "And"), which
        ''' VB treats as the same name.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Function IsUniqueChecksOnOBIDandUpdateState(parrOBIDs As System.Collections.ArrayList) As Boolean

            Return DirectCast(MyNext("IObject"), IObject).IsUniqueChecksOnOBIDAndUpdateState(parrOBIDs)

        End Function

        <DebuggerStepThrough()>
        Public Overrides Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As ValidateForClaimEventArgs) As Boolean

            Return DirectCast(MyNext("IObject"), IObject).IsObjectBeingClaimedOrPreviouslyClaimed(e)

        End Function

        ''' <summary>
        ''' This longer overload also takes the removed interface and property UIDs. Both
        ''' ChangeClassDefinition overloads forward their arguments in the order received.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Function ChangeClassDefinition(pstrTargetClassDefName As String, pstrDomainUID As String, pstrRemovedInterfaceUIDs As System.Collections.Generic.IEnumerable(Of String), pstrRemovedPropertyUIDs As System.Collections.Generic.IEnumerable(Of String), pcolRelUidsToExclude As System.Collections.Generic.IEnumerable(Of String)) As IObject

            Return DirectCast(MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pstrRemovedInterfaceUIDs, pstrRemovedPropertyUIDs, pcolRelUidsToExclude)

        End Function

        ''' <summary>
        ''' The shorter overload passes only the target class, domain and excluded relationship UIDs
        ''' on to the matching overload of the next implementation.
        ''' </summary>
        <DebuggerStepThrough()>
        Public Overrides Function ChangeClassDefinition(pstrTargetClassDefName As String, pstrDomainUID As String, pcolRelUidsToExclude As System.Collections.Generic.IEnumerable(Of String)) As IObject

            Return DirectCast(MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pcolRelUidsToExclude)

        End Function

#End Region

    End Class
End Namespace
