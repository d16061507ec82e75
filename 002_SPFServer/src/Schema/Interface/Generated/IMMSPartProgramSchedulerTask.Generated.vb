' Provides the abstract base for part-program scheduler task objects, built from two forwarding
' patterns. Each scheduler-task property reads or writes its value through the ISPFSchedulerTask
' object found by name in Me.Interfaces, so this class keeps no property values of its own. Each
' behavioural method, from ISPFSchedulerTask or IObject, hands the call to the object MyNext
' returns for that interface name, so a subclass can override a member while the chain supplies
' the default. The child and parent helpers walk the SPFSchedulerTaskTasks relationship: this task
' is end 1 when reading its children and end 2 when reading its parent.
Namespace Schema.Interface.Generated

  ''' <summary>
  ''' Because the class is MustInherit, only subclasses are ever created. Its members implement
  ''' ISPFSchedulerTask and IObject members by name, and that is how the declared
  ''' IMMSPartProgramSchedulerTask contract is met.
  ''' </summary>
  Public MustInherit Class IMMSPartProgramSchedulerTaskBase
    Inherits SPF.Server.Schema.Model.InterfaceBase
    Implements IMMSPartProgramSchedulerTask

    ''' <summary>
    ''' Protected because only a subclass constructor can call it.
    ''' </summary>
    Protected Sub New(ByVal pblnInstantiateRequiredItems As Boolean)

      ' Gives InterfaceBase the literal interface name as this object's identity and passes the
      ' Boolean on unchanged, so whatever the flag does happens entirely in the base constructor.
      MyBase.New("IMMSPartProgramSchedulerTask", pblnInstantiateRequiredItems)

    End Sub

    ''' <summary>
    ''' True indicates that the subtasks should not be processed if the processing
    ''' of this task fails
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SPFSchTskDoNotProcessSubTasksOnFailure() As Boolean Implements ISPFSchedulerTask.SPFSchTskDoNotProcessSubTasksOnFailure

      Get

        ' Every getter in this class takes the same steps: fetch the ISPFSchedulerTask object by
        ' name, return its value if the lookup found one, and otherwise fall back to Nothing.
        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          Return pifceV.SPFSchTskDoNotProcessSubTasksOnFailure

        End If

        ' Nothing converted to Boolean is False, so a missing interface reads exactly like a
        ' stored False; this property alone cannot tell the two apart.
        Return Nothing

      End Get

      Set(ByVal Value As Boolean)

        ' The setter has no Nothing check, so it needs the ISPFSchedulerTask interface to be
        ' present; writing while the lookup yields Nothing raises NullReferenceException instead
        ' of silently dropping the value.
        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskDoNotProcessSubTasksOnFailure = Value

      End Set

    End Property

    ''' <summary>
    ''' Used by the RunAs subsystem.
    ''' Specifies the objects to be used to create the contexts (configuration, effectivity date, etc.) in which the context user should be run.
    ''' These objects are expected to be ISPFContextQuery (or ISPFConfigurationItem) objects.  If a ConfigurationItem object is specified,
    ''' then the Configuration property will be driven by this or if an SPFContextQuery is provided then the specified Configurations will be used
    ''' when running the query.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SPFSchTskContextCreateConfig() As Schema.Model.PropertyTypes.ObjectsType Implements ISPFSchedulerTask.SPFSchTskContextCreateConfig

      Get

        ' Returns the same ObjectsType instance the interface object holds; no copy is made here,
        ' so changes made to it through the result act on that instance.
        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          Return pifceV.SPFSchTskContextCreateConfig

        End If

        ' Nothing gives the ObjectsType default, so a caller that walks the returned objects has
        ' to test for that case first.
        Return Nothing

      End Get

      Set(ByVal Value As Schema.Model.PropertyTypes.ObjectsType)

        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextCreateConfig = Value

      End Set

    End Property

    ''' <summary>
    ''' Used by the RunAs subsystem.
    ''' Specifies the effectivity date stamp to be used in conjunction with the update configurations to create the context in which the context user should be run
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SPFSchTskContextEffectivityDate() As Schema.Model.PropertyTypes.DateTimeType Implements ISPFSchedulerTask.SPFSchTskContextEffectivityDate

      Get

        ' The effectivity date comes straight from the interface object, with no conversion or
        ' time-zone handling in this class.
        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          Return pifceV.SPFSchTskContextEffectivityDate

        End If

        ' A missing interface yields the DateTimeType default rather than any sentinel date.
        Return Nothing

      End Get

      Set(ByVal Value As Schema.Model.PropertyTypes.DateTimeType)

        ' Any DateTimeType value, including Nothing, is passed on to the interface object without
        ' validation.
        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextEffectivityDate = Value

      End Set

    End Property

    ''' <summary>
    ''' Used by the RunAs subsystem.
    ''' Specifies whether a query or config used in specifying the Context for the update should automatically include
    ''' higher configurations.  (Obviously, this is an issue for the query operator.)  When objects are returned by the query
    ''' and these objects specify updates to other objects, (i.e., the query returns configurations or children of configurations) 
    ''' then the "IncludeHigherConfigurations" flag allows the query creator to specify whether the query should automatically include
    ''' higher configurations that have connections to the objects returned by the query.  
    ''' 
    ''' My expectation is that my pure RunAs queries (that is: queries that exist solely to specify the context for an update and not to
    ''' specify the items to be updated) always return ALL configurations necessary to produce the desired context.    If this is true, then
    ''' specifying the "IncludeHigherConfigurations" flag should be redundant.   HOWEVER, there may be cases where a future developer wants to 
    ''' specify a context (based upon some type of specific query) and then update some specifed set of objects within this context.   That is
    ''' the reason this flag exists, in this case.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SPFSchTskContextIncludeHigherConfig() As Boolean Implements ISPFSchedulerTask.SPFSchTskContextIncludeHigherConfig

      Get

        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          ' This flag and SPFSchTskContextQueryConfig are stored separately; nothing here ties the
          ' flag to whether a query or config has actually been set.
          Return pifceV.SPFSchTskContextIncludeHigherConfig

        End If

        Return Nothing

      End Get

      Set(ByVal Value As Boolean)

        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextIncludeHigherConfig = Value

      End Set

    End Property

    ''' <summary>
    ''' Used by the RunAs subsystem.
    ''' Specifies the query to be used to create the contexts (configuration, effectivity date, etc.) in which the context user should be run.
    ''' The query is expected to be an ISPFContextQuery object
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SPFSchTskContextQueryConfig() As Schema.Model.PropertyTypes.ObjectsType Implements ISPFSchedulerTask.SPFSchTskContextQueryConfig

      Get

        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          Return pifceV.SPFSchTskContextQueryConfig

        End If

        Return Nothing

      End Get

      Set(ByVal Value As Schema.Model.PropertyTypes.ObjectsType)

        ' Shares the ObjectsType kind with SPFSchTskContextCreateConfig, but the two are separate
        ' values on the interface object, and setting one leaves the other unchanged.
        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextQueryConfig = Value

      End Set

    End Property

    ''' <summary>
    ''' Used by the RunAs subsystem.
    ''' Specifies the roles to be considered during the RunAs
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SPFSchTskContextRoles() As Schema.Model.PropertyTypes.ObjectsType Implements ISPFSchedulerTask.SPFSchTskContextRoles

      Get

        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          ' The roles collection is returned as the interface object holds it, with no filtering
          ' applied in this class.
          Return pifceV.SPFSchTskContextRoles

        End If

        Return Nothing

      End Get

      Set(ByVal Value As Schema.Model.PropertyTypes.ObjectsType)

        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextRoles = Value

      End Set

    End Property

    ''' <summary>    
    ''' Used by the RunAs subsystem.
    ''' Specifies the user who should be the context for the task
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SPFSchTskContextUser() As String Implements ISPFSchedulerTask.SPFSchTskContextUser

      Get

        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          Return pifceV.SPFSchTskContextUser

        End If

        ' A missing interface yields a null String, not an empty one, so calling String methods on
        ' the result without a guard throws.
        Return Nothing

      End Get

      Set(ByVal Value As String)

        ' The user name is stored exactly as given, with no trimming or existence check.
        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextUser = Value

      End Set

    End Property

    ''' <summary>    
    ''' Specify whether this task is enabled. If disabled, it will not be processed
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SPFSchTskEnabled() As Boolean Implements ISPFSchedulerTask.SPFSchTskEnabled

      Get

        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          Return pifceV.SPFSchTskEnabled

        End If

        ' With no interface the getter reads False, which by this property's own meaning reports
        ' the task as disabled.
        Return Nothing

      End Get

      Set(ByVal Value As Boolean)

        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskEnabled = Value

      End Set

    End Property

    ''' <summary>
    ''' Contains the failure message, in the event that the processing of the task fails
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SPFSchTskFailureMsg() As String Implements ISPFSchedulerTask.SPFSchTskFailureMsg

      Get

        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          ' The failure message is whatever the interface object last stored; the getter neither
          ' clears nor formats it.
          Return pifceV.SPFSchTskFailureMsg

        End If

        Return Nothing

      End Get

      Set(ByVal Value As String)

        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskFailureMsg = Value

      End Set

    End Property

    ''' <summary>
    ''' Values currently support are:
    ''' Once - Only run once
    ''' Daily - Run once per day
    ''' Hourly - Run once per hour
    ''' Specifies how often the task should be run.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SPFSchTskFrequency() As Integer Implements ISPFSchedulerTask.SPFSchTskFrequency

      Get

        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          Return pifceV.SPFSchTskFrequency

        End If

        ' Nothing becomes 0 for Integer, so an absent interface cannot be told apart from a stored
        ' frequency of 0.
        Return Nothing

      End Get

      Set(ByVal Value As Integer)

        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskFrequency = Value

      End Set

    End Property

    ''' <summary>
    ''' Interval is a plain Integer stored next to Frequency on the same interface object; this
    ''' class does no range check, so negative or zero values pass straight through.
    ''' </summary>
    Public Property SPFSchTskInterval() As Integer Implements ISPFSchedulerTask.SPFSchTskInterval

      Get

        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          Return pifceV.SPFSchTskInterval

        End If

        Return Nothing

      End Get

      Set(ByVal Value As Integer)

        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskInterval = Value

      End Set

    End Property

    ''' <summary>
    ''' The number of times that this task has been retried.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SPFSchTskRetryCount() As Integer Implements ISPFSchedulerTask.SPFSchTskRetryCount

      Get

        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          Return pifceV.SPFSchTskRetryCount

        End If

        ' An absent interface reports a retry count of 0.
        Return Nothing

      End Get

      Set(ByVal Value As Integer)

        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskRetryCount = Value

      End Set

    End Property

    ''' <summary>
    ''' The maximum # of times that a given task should be retried.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SPFSchTskRetryLimit() As Integer Implements ISPFSchedulerTask.SPFSchTskRetryLimit

      Get

        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          ' RetryCount and RetryLimit are independent values: nothing here compares them, so a
          ' count above the limit can be written and read back.
          Return pifceV.SPFSchTskRetryLimit

        End If

        Return Nothing

      End Get

      Set(ByVal Value As Integer)

        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskRetryLimit = Value

      End Set

    End Property

    ''' <summary>
    ''' The date and time at which this task was "claimed" by a processing thread
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SPFSchTskStartDate() As Schema.Model.PropertyTypes.DateTimeType Implements ISPFSchedulerTask.SPFSchTskStartDate

      Get

        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          ' Only reads back whatever start date the interface object holds; no claim or lock is
          ' taken in this class.
          Return pifceV.SPFSchTskStartDate

        End If

        Return Nothing

      End Get

      Set(ByVal Value As Schema.Model.PropertyTypes.DateTimeType)

        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskStartDate = Value

      End Set

    End Property

    ''' <summary>
    ''' Stored the same way as the start date; this class does not require the end date to come
    ''' after the start date.
    ''' </summary>
    Public Property SPFSchTskEndDate() As Schema.Model.PropertyTypes.DateTimeType Implements ISPFSchedulerTask.SPFSchTskEndDate

      Get

        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          Return pifceV.SPFSchTskEndDate

        End If

        Return Nothing

      End Get

      Set(ByVal Value As Schema.Model.PropertyTypes.DateTimeType)

        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskEndDate = Value

      End Set

    End Property

    ''' <summary>
    ''' Status is free text at this level; the setter accepts any String, including Nothing.
    ''' </summary>
    Public Property SPFSchTskStatus() As String Implements ISPFSchedulerTask.SPFSchTskStatus

      Get

        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          Return pifceV.SPFSchTskStatus

        End If

        Return Nothing

      End Get

      Set(ByVal Value As String)

        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskStatus = Value

      End Set

    End Property

    ''' <summary>
    ''' The submitter is a plain String; nothing here ties it to SPFSchTskContextUser or
    ''' SPFSchTskNotifyUser.
    ''' </summary>
    Public Property SPFSchTskSubmitter() As String Implements ISPFSchedulerTask.SPFSchTskSubmitter

      Get

        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          Return pifceV.SPFSchTskSubmitter

        End If

        Return Nothing

      End Get

      Set(ByVal Value As String)

        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskSubmitter = Value

      End Set

    End Property

    ''' <summary>
    ''' Tagging mechanism to facilitate finding SPFSchedulerTasks
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SPFSchTskTag() As String Implements ISPFSchedulerTask.SPFSchTskTag

      Get

        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          ' A tag is returned as stored; any search by tag happens outside this class.
          Return pifceV.SPFSchTskTag

        End If

        Return Nothing

      End Get

      Set(ByVal Value As String)

        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskTag = Value

      End Set

    End Property

    ''' <summary>
    ''' This flag and SPFSchTskDoNotProcessSubTasksOnFailure are separate Booleans, and each can be
    ''' set without changing the other.
    ''' </summary>
    Public Property SPFSchTskFailOnSubTaskFailure() As Boolean Implements ISPFSchedulerTask.SPFSchTskFailOnSubTaskFailure

      Get
        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          Return pifceV.SPFSchTskFailOnSubTaskFailure

        End If

        Return Nothing
      End Get
      Set(ByVal Value As Boolean)
        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskFailOnSubTaskFailure = Value
      End Set
    End Property

    ''' <summary>
    ''' Same read-through pattern as the other String properties; a missing interface yields
    ''' Nothing.
    ''' </summary>
    Public Property SPFSchTskNotifyUser() As String Implements ISPFSchedulerTask.SPFSchTskNotifyUser

      Get
        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          Return pifceV.SPFSchTskNotifyUser

        End If

        Return Nothing
      End Get
      Set(ByVal Value As String)
        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskNotifyUser = Value
      End Set
    End Property

    ''' <summary>
    ''' A missing interface reads as False, the same value as an unlocked task.
    ''' </summary>
    Public Property SPFSchTskLocked() As Boolean Implements ISPFSchedulerTask.SPFSchTskLocked

      Get

        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          Return pifceV.SPFSchTskLocked

        End If

        Return Nothing
      End Get
      Set(ByVal value As Boolean)

        ' The empty parentheses after the property name are ordinary property syntax; this is a
        ' plain assignment.
        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskLocked() = value
      End Set
    End Property

    ''' <summary>
    ''' Despite the different name prefix, this follows the same read-through and write-through
    ''' pattern as every SPFSchTsk property.
    ''' </summary>
    Public Property SPFAllowRetry() As Boolean Implements ISPFSchedulerTask.SPFAllowRetry

      Get

        Dim pifceV As ISPFSchedulerTask = Me.Interfaces("ISPFSchedulerTask")

        If Not pifceV Is Nothing Then

          Return pifceV.SPFAllowRetry

        End If

        Return Nothing
      End Get
      Set(ByVal value As Boolean)

        CType(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFAllowRetry() = value
      End Set
    End Property


    ''Child Task Relationship
    Public Function GetChildTasks() As Collections.IObjectDictionary Implements ISPFSchedulerTask.GetChildTasks

      ' The parameterless overload always passes False, so both ways of calling reach the same
      ' relationship query.
      Return GetChildTasks(False)

    End Function

    Public Function GetChildTasks(pblnCacheOnly As Boolean) As Collections.IObjectDictionary Implements ISPFSchedulerTask.GetChildTasks

      ' This task is end 1 of each SPFSchedulerTaskTasks relationship and its children are the
      ' end-2 objects; the dictionary holds plain objects, so callers convert each entry to
      ' ISPFSchedulerTask themselves.
      Return Me.GetEnd1Relationships.GetRels("SPFSchedulerTaskTasks", pblnCacheOnly).GetEnd2s

    End Function


    Public Function GetParentTask() As ISPFSchedulerTask Implements ISPFSchedulerTask.GetParentTask

      ' As with GetChildTasks, the short form fixes the cache flag to False.
      Return GetParentTask(False)

    End Function

    Public Function GetParentTask(pblnCacheOnly As Boolean) As ISPFSchedulerTask Implements ISPFSchedulerTask.GetParentTask

      ' Reads the same relationship from the other side, with this task as end 2; GetRel returns a
      ' single relationship, so only one parent is ever reported.
      Dim prel As IRel = GetEnd2Relationships.GetRel("SPFSchedulerTaskTasks", pblnCacheOnly)
      If Not prel Is Nothing Then

        ' ToInterface gives the end-1 object's ISPFSchedulerTask view by name; CType only sets the
        ' static type of that result.
        Return CType(prel.GetEnd1.ToInterface("ISPFSchedulerTask"), ISPFSchedulerTask)

      End If
      ' With no parent relationship the result is Nothing, which is how a top-level task shows up.
      Return Nothing

    End Function


#Region "Interface ISPFSchedulerTask - Private implementation"

    ''' <summary>
    ''' Specify whether this task is synchronous or asynchronous. If synchronous, no entry will be made in the SchedulerTask table.
    ''' If asynchronous, entries can be made in the SchedulerTask table. A new thread will be spawned.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DebuggerStepThrough()> _
    Public Overridable Function IsAsynchronous() As Boolean Implements ISPFSchedulerTask.IsAsynchronous

      ' Every member in this region forwards to the ISPFSchedulerTask object that MyNext returns.
      ' An override in a subclass replaces the forward unless it calls MyBase, which forwards in
      ' turn. DebuggerStepThrough keeps the debugger from stopping inside these forwarders. If
      ' MyNext yields Nothing, the call raises NullReferenceException.
      Return CType(Me.MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).IsAsynchronous

    End Function

    ''' <summary>
    ''' Default entry point for testing if task is ready to be processed
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DebuggerStepThrough()> _
    Public Overridable Function IsReady() As Boolean Implements ISPFSchedulerTask.IsReady

      ' The readiness decision is made entirely by the next implementation; this base adds no
      ' check of SPFSchTskEnabled or the dates.
      Return CType(Me.MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).IsReady

    End Function


    ''' <summary>
    ''' A task that is created needs to be polled and executed in order for the data in the task to be processed. In some cases the 
    ''' task is executed immediately after creation. This flag helps determine if a polling request should be sent or not.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DebuggerStepThrough()> _
    Public Overridable Function SendPollRequestAfterCreation() As Boolean Implements ISPFSchedulerTask.SendPollRequestAfterCreation

      ' Returns the next implementation's answer unchanged; no default is chosen here.
      Return CType(Me.MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).SendPollRequestAfterCreation

    End Function

    <DebuggerStepThrough()> _
    Public Overridable Sub FailTaskAfterServerFailure() Implements ISPFSchedulerTask.FailTaskAfterServerFailure

      ' Forwards with no arguments; it does not call the OnProcessFailed overload that takes
      ' pblnAfterServerFailure, so those two paths stay separate at this level.
      CType(Me.MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).FailTaskAfterServerFailure()

    End Sub
    <DebuggerStepThrough()> _
    Public Overridable Function GetAdditionalDomains() As System.Collections.Generic.List(Of String) Implements ISPFSchedulerTask.GetAdditionalDomains

      ' The List(Of String) is handed back as the next implementation returned it, so a caller
      ' that changes the list changes that same instance.
      Return CType(Me.MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).GetAdditionalDomains

    End Function
    ''' <summary>
    ''' Used by the scheduler to invoke the processing of this task
    ''' </summary>
    ''' <remarks></remarks>
    <DebuggerStepThrough()> _
    Public Overridable Sub Process() Implements ISPFSchedulerTask.Process

      ' Process and OnProcess are forwarded separately, and this base never calls one from the
      ' other, so any order between them comes from the next implementation.
      CType(Me.MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).Process()

    End Sub

    ''' <summary>
    ''' Called by Process method which invokes additional business logic.
    ''' </summary>
    ''' <remarks></remarks>
    <DebuggerStepThrough()> _
    Public Overridable Sub OnProcess() Implements ISPFSchedulerTask.OnProcess

      ' Overriding OnProcess here affects only direct calls to OnProcess; it does not change what
      ' Process forwards.
      CType(Me.MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcess()

    End Sub

    ''' <summary>
    ''' Same as the Process method of ISPFSchedulerTask, except that this
    ''' method is always run asynchronously, regardless of the asynchronous value
    ''' of IsAsynchronous
    ''' </summary>
    ''' <remarks></remarks>
    <DebuggerStepThrough()> _
    Public Overridable Sub OnProcessAsync() Implements ISPFSchedulerTask.OnProcessAsync

      ' The async entry point is forwarded like the others; this base starts no thread itself.
      CType(Me.MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessAsync()

    End Sub

    ''' <summary>
    ''' Invoked by default inside of the OnProcessAsync call in the event that the OnProcessAsync method
    ''' raised an exception. This allows the task to clean up the processed data.
    ''' </summary>
    ''' <remarks></remarks>
    <DebuggerStepThrough()> _
    Public Overridable Sub OnProcessAsyncFailed() Implements ISPFSchedulerTask.OnProcessAsyncFailed

      ' Forwarded on its own; no try/catch here links it to OnProcessAsync.
      CType(Me.MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessAsyncFailed()

    End Sub
    <DebuggerStepThrough()> _
    Public Overridable Sub OnProcessed() Implements ISPFSchedulerTask.OnProcessed

      ' OnProcessed, OnProcessedAsync and OnProcessedSubTasks are three separate forwards, none of
      ' which calls another.
      CType(Me.MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessed()

    End Sub

    <DebuggerStepThrough()> _
    Public Overridable Sub OnProcessedAsync() Implements ISPFSchedulerTask.OnProcessedAsync

      CType(Me.MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessedAsync()

    End Sub

    <DebuggerStepThrough()> _
    Public Overridable Sub OnProcessedSubTasks() Implements ISPFSchedulerTask.OnProcessedSubTasks

      ' Any sub-task handling happens in the next implementation; nothing here reads
      ' SPFSchTskDoNotProcessSubTasksOnFailure or SPFSchTskFailOnSubTaskFailure.
      CType(Me.MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessedSubTasks()

    End Sub


    <DebuggerStepThrough()> _
    Public Overridable Sub OnProcessFailed() Implements ISPFSchedulerTask.OnProcessFailed

      ' Each OnProcessFailed overload forwards to its own counterpart; the parameterless one
      ' supplies no default for the flag, so overriding one leaves calls to the other unaffected.
      CType(Me.MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessFailed()

    End Sub

    <DebuggerStepThrough()> _
    Public Overridable Sub OnProcessFailed(ByVal pblnAfterServerFailure As Boolean) Implements ISPFSchedulerTask.OnProcessFailed

      ' The server-failure flag is passed through unchanged.
      CType(Me.MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessFailed(pblnAfterServerFailure)

    End Sub

    <DebuggerStepThrough()> _
    Public Overridable Sub OnReInserting() Implements ISPFSchedulerTask.OnReInserting

      ' Forwarded without arguments; nothing in this class resets properties such as
      ' SPFSchTskRetryCount before reinsertion.
      CType(Me.MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnReInserting()

    End Sub
    ''' <summary>
    ''' Indicates that the task and its subtasks should be deleted following a successful completion
    ''' of the processing.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DebuggerStepThrough()> _
    Public Overridable Function DeleteMeWhenSuccessfullyProcessed() As Boolean Implements ISPFSchedulerTask.DeleteMeWhenSuccessfullyProcessed

      ' The delete decision comes from the next implementation; nothing here deletes anything.
      Return CType(Me.MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).DeleteMeWhenSuccessfullyProcessed

    End Function

#End Region
#Region "Interface IObject - Private implementation"

    <DebuggerStepThrough()> _
    Public Overrides Sub Commit() Implements IObject.Commit

      ' Members in this region are Overrides of InterfaceBase members and also implement IObject.
      ' Each forwards to MyNext("IObject") rather than to MyBase, so the InterfaceBase versions
      ' are not reached from here.
      CType(Me.MyNext("IObject"), IObject).Commit()

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Function Validate() As Boolean Implements IObject.Validate

      ' Validate and OnValidate forward separately; this base does not call OnValidate from
      ' Validate.
      Return CType(Me.MyNext("IObject"), IObject).Validate

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Sub OnValidate(ByVal e As Model.ValidateEventArgs) Implements IObject.OnValidate

      ' The event-args object is passed through as is, so anything the next implementation records
      ' on it is what the caller sees.
      CType(Me.MyNext("IObject"), IObject).OnValidate(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub Delete() Implements IObject.Delete

      ' Delete() and Delete(pblnSuppressEvents) each forward to their matching overload; neither
      ' calls the other, so the overload the caller chose is kept down the chain.
      CType(Me.MyNext("IObject"), IObject).Delete()

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub OnDeleting(ByVal e As Schema.Model.CancelEventArgs) Implements IObject.OnDeleting

      CType(Me.MyNext("IObject"), IObject).OnDeleting(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub OnDeleted(ByVal e As Model.SuppressibleEventArgs) Implements IObject.OnDeleted

      ' OnDeleting, OnDelete and OnDeleted are forwarded one by one; any order among them belongs
      ' to the next implementation.
      CType(Me.MyNext("IObject"), IObject).OnDeleted(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub OnDelete(ByVal e As Model.SuppressibleEventArgs) Implements IObject.OnDelete

      CType(Me.MyNext("IObject"), IObject).OnDelete(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub Delete(ByVal pblnSuppressEvents As Boolean) Implements IObject.Delete

      CType(Me.MyNext("IObject"), IObject).Delete(pblnSuppressEvents)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub Terminate() Implements IObject.Terminate

      ' The Terminate overloads follow the same rule as Delete: each keeps its own signature down
      ' the chain.
      CType(Me.MyNext("IObject"), IObject).Terminate()

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub OnTerminated(ByVal e As Model.SuppressibleEventArgs) Implements IObject.OnTerminated

      CType(Me.MyNext("IObject"), IObject).OnTerminated(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub OnTerminate(ByVal e As Model.SuppressibleEventArgs) Implements IObject.OnTerminate

      CType(Me.MyNext("IObject"), IObject).OnTerminate(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub OnTerminating(ByVal e As Model.CancelEventArgs) Implements IObject.OnTerminating

      CType(Me.MyNext("IObject"), IObject).OnTerminating(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub Terminate(ByVal pblnSuppressEvents As Boolean) Implements IObject.Terminate

      CType(Me.MyNext("IObject"), IObject).Terminate(pblnSuppressEvents)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub DoDelete() Implements IObject.DoDelete

      ' DoDelete is forwarded directly and does not go through Delete or its events here.
      CType(Me.MyNext("IObject"), IObject).DoDelete()

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub BeginUpdate() Implements IObject.BeginUpdate

      ' The three BeginUpdate overloads forward separately, each with its own arguments, so the
      ' claim and event flags are never filled in with defaults at this level.
      CType(Me.MyNext("IObject"), IObject).BeginUpdate()

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub OnUpdated(ByVal e As Model.SuppressibleEventArgs) Implements IObject.OnUpdated

      CType(Me.MyNext("IObject"), IObject).OnUpdated(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub OnUpdating(ByVal e As Model.CancelEventArgs) Implements IObject.OnUpdating

      CType(Me.MyNext("IObject"), IObject).OnUpdating(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub OnUpdatingValidation(ByVal e As Model.CancelEventArgs) Implements IObject.OnUpdatingValidation

      CType(Me.MyNext("IObject"), IObject).OnUpdatingValidation(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub OnUpdate(ByVal e As Model.UpdateEventArgs) Implements IObject.OnUpdate

      CType(Me.MyNext("IObject"), IObject).OnUpdate(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub OnCreated(ByVal e As Model.SuppressibleEventArgs) Implements IObject.OnCreated

      CType(Me.MyNext("IObject"), IObject).OnCreated(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Function GetMethodsForConfig(ByVal e As Model.GetMethodsArgs) As Collections.IObjectDictionary Implements IObject.GetMethodsForConfig

      Return CType(Me.MyNext("IObject"), IObject).GetMethodsForConfig(e)

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Sub OnGetMethodsForConfig(ByVal e As Model.GetMethodsArgs) Implements IObject.OnGetMethodsForConfig

      CType(Me.MyNext("IObject"), IObject).OnGetMethodsForConfig(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub RollBack() Implements IObject.RollBack

      ' RollBack and Commit are both plain forwards; this class keeps no transaction state.
      CType(Me.MyNext("IObject"), IObject).RollBack()

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Function GetEdgeDefsForRealizedInterfacesForRole(ByVal pobjConfig As ISPFConfigurationItem) As Collections.IObjectDictionary Implements IObject.GetEdgeDefsForRealizedInterfacesForRole

      Return CType(Me.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfacesForRole(pobjConfig)

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Function GetEdgeDefsForRealizedInterfaces() As Collections.IObjectDictionary Implements IObject.GetEdgeDefsForRealizedInterfaces

      Return CType(Me.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces()

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Function GetEdgeDefsForRealizedInterfaces(ByVal pblnForRole As Boolean, ByVal pobjConfig As ISPFConfigurationItem) As Collections.IObjectDictionary Implements IObject.GetEdgeDefsForRealizedInterfaces

      Return CType(Me.MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces(pblnForRole, pobjConfig)

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Sub OnCreatingValidation(ByVal e As Schema.Model.CancelEventArgs) Implements IObject.OnCreatingValidation

      CType(Me.MyNext("IObject"), IObject).OnCreatingValidation(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub OnCreating(ByVal e As Schema.Model.CancelEventArgs) Implements IObject.OnCreating

      CType(Me.MyNext("IObject"), IObject).OnCreating(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Function Copy(ByVal pobjObjectGraph As Collections.IObjectDictionary) As IObject Implements IObject.Copy

      ' The four Copy overloads each forward to the matching signature, and the returned IObject
      ' is whatever the next implementation creates.
      Return CType(Me.MyNext("IObject"), IObject).Copy(pobjObjectGraph)

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Sub FinishUpdate() Implements IObject.FinishUpdate

      ' FinishUpdate is not paired with BeginUpdate here; matching the two calls is left to the
      ' caller and the next implementation.
      CType(Me.MyNext("IObject"), IObject).FinishUpdate()

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Function Copy() As IObject Implements IObject.Copy

      Return CType(Me.MyNext("IObject"), IObject).Copy()

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Sub OnCopying(ByVal e As Schema.Model.CancelEventArgs) Implements IObject.OnCopying

      CType(Me.MyNext("IObject"), IObject).OnCopying(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub OnCopied(ByVal e As Model.CopyEventArgs) Implements IObject.OnCopied

      CType(Me.MyNext("IObject"), IObject).OnCopied(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub OnCopy(ByVal e As Model.CopyEventArgs) Implements IObject.OnCopy

      CType(Me.MyNext("IObject"), IObject).OnCopy(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean) Implements IObject.BeginUpdate

      CType(Me.MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub BeginUpdate(ByVal pblnValidateClaim As Boolean, ByVal pblnSuppressEvents As Boolean) Implements IObject.BeginUpdate

      CType(Me.MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim, pblnSuppressEvents)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Function IsInterfaceToBeCopied(ByVal pstrInterfaceDefUID As String) As Boolean Implements IObject.IsInterfaceToBeCopied

      ' Copy filtering by interface and by property is decided by the next implementation; the
      ' definition UID is passed through unchanged.
      Return CType(Me.MyNext("IObject"), IObject).IsInterfaceToBeCopied(pstrInterfaceDefUID)

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Sub OnCreate(ByVal e As Model.CreateEventArgs) Implements IObject.OnCreate

      CType(Me.MyNext("IObject"), IObject).OnCreate(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Function GetRels(ByVal pstrEdgeDefUID As String) As Collections.IRelDictionary Implements IObject.GetRels

      ' This IObject.GetRels takes an edge definition UID and is a separate member from the
      ' GetEnd1Relationships.GetRels call that GetChildTasks uses.
      Return CType(Me.MyNext("IObject"), IObject).GetRels(pstrEdgeDefUID)

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Function IsPropertyToBeCopied(ByVal pstrPropertyDefUID As String) As Boolean Implements IObject.IsPropertyToBeCopied

      Return CType(Me.MyNext("IObject"), IObject).IsPropertyToBeCopied(pstrPropertyDefUID)

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Sub SetValueOnCopy(ByVal pobjNewProperty As Model.IProperty, ByVal pobjProperty As Model.IProperty) Implements IObject.SetValueOnCopy

      CType(Me.MyNext("IObject"), IObject).SetValueOnCopy(pobjNewProperty, pobjProperty)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub SetUIDOnCopy(ByVal pobjNewObject As IObject, ByVal pobjObject As IObject) Implements IObject.SetUIDOnCopy

      CType(Me.MyNext("IObject"), IObject).SetUIDOnCopy(pobjNewObject, pobjObject)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Function GetRelDefsForDragDrop(ByVal pobjSourceObject As IObject, ByVal pobjUserAccessGroups As Collections.IObjectDictionary, ByRef pobjGRDDArgs As Model.GetRelDefsForDragDropArgs) As Model.StructuredObjectCollection Implements IObject.GetRelDefsForDragDrop

      ' pobjGRDDArgs is ByRef and passed on ByRef, so if the next implementation replaces the args
      ' object, the caller's variable sees the replacement.
      Return CType(Me.MyNext("IObject"), IObject).GetRelDefsForDragDrop(pobjSourceObject, pobjUserAccessGroups, pobjGRDDArgs)

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Sub OnRelationshipRemoved(ByVal e As Model.RelEventArgs) Implements IObject.OnRelationshipRemoved

      CType(Me.MyNext("IObject"), IObject).OnRelationshipRemoved(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub OnRelationshipRemoving(ByVal e As Model.RelEventArgs) Implements IObject.OnRelationshipRemoving

      CType(Me.MyNext("IObject"), IObject).OnRelationshipRemoving(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub OnRelationshipAdded(ByVal e As Model.RelEventArgs) Implements IObject.OnRelationshipAdded

      CType(Me.MyNext("IObject"), IObject).OnRelationshipAdded(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Function GetMethodsForRHMConsideration(ByVal pobjValidRoles As Collections.IObjectDictionary, ByVal e As Model.GetMethodsArgs) As Collections.IObjectDictionary Implements IObject.GetMethodsForRHMConsideration

      Return CType(Me.MyNext("IObject"), IObject).GetMethodsForRHMConsideration(pobjValidRoles, e)

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Function IsDeletedObj() As Boolean Implements IObject.IsDeletedObj

      ' IsDeletedObj and IsTerminated return the next implementation's answers; this class keeps
      ' no deleted or terminated flag.
      Return CType(Me.MyNext("IObject"), IObject).IsDeletedObj

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Function IsTerminated() As Boolean Implements IObject.IsTerminated

      Return CType(Me.MyNext("IObject"), IObject).IsTerminated

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Sub OnRelationshipAdd(ByVal e As Model.RelEventArgs) Implements IObject.OnRelationshipAdd

      CType(Me.MyNext("IObject"), IObject).OnRelationshipAdd(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Sub OnRelationshipAdding(ByVal e As Model.RelEventArgs) Implements IObject.OnRelationshipAdding

      CType(Me.MyNext("IObject"), IObject).OnRelationshipAdding(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Function GetEdgeCount(ByVal pstrDefUID As String) As Integer Implements IObject.GetEdgeCount

      ' Edge counting is forwarded with the definition UID unchanged.
      Return CType(Me.MyNext("IObject"), IObject).GetEdgeCount(pstrDefUID)

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Function Copy(ByVal pobjContainer As Collections.IContainer) As IObject Implements IObject.Copy

      Return CType(Me.MyNext("IObject"), IObject).Copy(pobjContainer)

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Function Copy(ByVal pobjObjectGraph As Collections.IObjectDictionary, ByVal pobjContainer As Collections.IContainer, ByVal pblnSuppressEvents As Boolean) As IObject Implements IObject.Copy

      Return CType(Me.MyNext("IObject"), IObject).Copy(pobjObjectGraph, pobjContainer, pblnSuppressEvents)

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Sub OnRelationshipUpdating(ByVal e As Model.RelEventArgs) Implements IObject.OnRelationshipUpdating

      CType(Me.MyNext("IObject"), IObject).OnRelationshipUpdating(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Function GetIconName() As String Implements IObject.GetIconName

      ' GetIconName, OnGetIconNamePrefix and OnGetIconNameSuffix forward separately; this base
      ' does not build the name from the prefix and suffix.
      Return CType(Me.MyNext("IObject"), IObject).GetIconName()

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Function OnGetIconNamePrefix() As String Implements IObject.OnGetIconNamePrefix

      Return CType(Me.MyNext("IObject"), IObject).OnGetIconNamePrefix()

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Function OnGetIconNameSuffix() As String Implements IObject.OnGetIconNameSuffix

      Return CType(Me.MyNext("IObject"), IObject).OnGetIconNameSuffix()

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Function ResolveConflicts(ByVal pobjChanges As Model.CompareObjectsResult) As IObject Implements IObject.ResolveConflicts

      ' The resolved object is returned as the next implementation gives it, which may differ from
      ' Me.
      Return CType(Me.MyNext("IObject"), IObject).ResolveConflicts(pobjChanges)

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Function GetConfig() As ISPFConfigurationItem Implements IObject.GetConfig

      Return CType(Me.MyNext("IObject"), IObject).GetConfig

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Function GetDomain() As ISPFDomain Implements IObject.GetDomain

      Return CType(Me.MyNext("IObject"), IObject).GetDomain

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Function GetEquivalentUIDinParentConfig() As String Implements IObject.GetEquivalentUIDinParentConfig

      ' Visual Basic names are case-insensitive, so the different capitalisation still calls
      ' GetEquivalentUIDinParentConfig on the next object.
      Return CType(Me.MyNext("IObject"), IObject).GetEquivalentUIDInParentConfig

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Sub CompareObjectToParentConfig(ByVal pobjRefObj As IObject, ByVal pobjHighObj As IObject, ByRef phshprocessedObjects As System.Collections.Hashtable, ByRef pobjResult As Model.CompareObjectsResult, ByVal pobjMode As APIs.ConfigManagement.CompareObjsToHigherConfig.Mode) Implements IObject.CompareObjectToParentConfig

      ' phshprocessedObjects and pobjResult are ByRef and passed on ByRef, so a replacement made
      ' further down the chain reaches the caller.
      CType(Me.MyNext("IObject"), IObject).CompareObjectToParentConfig(pobjRefObj, pobjHighObj, phshprocessedObjects, pobjResult, pobjMode)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Function GetMostSpecializedViewDefs() As Collections.IObjectDictionary Implements IObject.GetMostSpecializedViewDefs

      Return CType(Me.MyNext("IObject"), IObject).GetMostSpecializedViewDefs()

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Function GetIncludesObjects() As Collections.IObjectDictionary Implements IObject.GetIncludesObjects

      Return CType(Me.MyNext("IObject"), IObject).GetIncludesObjects()

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Sub UniqueKeyValidation(ByRef e As Model.CancelEventArgs) Implements IObject.UniqueKeyValidation

      ' e is ByRef, so a new args object assigned by the next implementation replaces the
      ' caller's.
      CType(Me.MyNext("IObject"), IObject).UniqueKeyValidation(e)

    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Function IsUniqueKeyUniqueInConfig() As Boolean Implements IObject.IsUniqueKeyUniqueInConfig

      Return CType(Me.MyNext("IObject"), IObject).IsUniqueKeyUniqueInConfig()

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Function IsUniqueKeyUnique() As Boolean Implements IObject.IsUniqueKeyUnique

      Return CType(Me.MyNext("IObject"), IObject).IsUniqueKeyUnique()

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Function IsUniqueChecksOnOBIDandUpdateState(ByVal parrOBIDs As System.Collections.ArrayList) As Boolean Implements IObject.IsUniqueChecksOnOBIDAndUpdateState

      ' The method name differs only in case from the interface member it implements and calls,
      ' which Visual Basic treats as the same name.
      Return CType(Me.MyNext("IObject"), IObject).IsUniqueChecksOnOBIDAndUpdateState(parrOBIDs)

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As Model.ValidateForClaimEventArgs) As Boolean Implements IObject.IsObjectBeingClaimedOrPreviouslyClaimed

      ' The claim-check args are ByRef for the same reason as in UniqueKeyValidation.
      Return CType(Me.MyNext("IObject"), IObject).IsObjectBeingClaimedOrPreviouslyClaimed(e)

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pstrRemovedInterfaceUIDs As IEnumerable(Of String), ByVal pstrRemovedPropertyUIDs As IEnumerable(Of String), ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject Implements IObject.ChangeClassDefinition

      ' Both ChangeClassDefinition overloads forward to their own counterparts; the shorter one
      ' does not fill in empty removal lists at this level.
      Return CType(Me.MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pstrRemovedInterfaceUIDs, pstrRemovedPropertyUIDs, pcolRelUidsToExclude)

    End Function

    <DebuggerStepThrough()> _
    Public Overrides Function ChangeClassDefinition(ByVal pstrTargetClassDefName As String, ByVal pstrDomainUID As String, ByVal pcolRelUidsToExclude As IEnumerable(Of String)) As IObject Implements IObject.ChangeClassDefinition

      Return CType(Me.MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pcolRelUidsToExclude)

    End Function

#End Region

  End Class

End Namespace
