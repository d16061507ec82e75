Option Strict On
Option Explicit On
Option Infer On

Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections

Namespace SPF.Server.Schema.Interface.Generated

''' <summary>
''' Base for the IMMSPLMXMLPullingTask interface. It has no properties of its own: scheduler
''' settings are read and written on the ISPFSchedulerTask layer, and Process/OnProcess and the
''' IObject members go on to the next layer.
''' </summary>
Public MustInherit Class IMMSPLMXMLPullingTaskBase
    Inherits InterfaceBase
    Implements IMMSPLMXMLPullingTask

    ''' <summary>
    ''' The constructor is Protected because the class is MustInherit, so only a concrete subclass
    ''' can call it. It passes the literal interface name "IMMSPLMXMLPullingTask" and the caller's
    ''' flag to InterfaceBase unchanged and does no other work of its own.
    ''' </summary>
    Protected Sub New(pblnInstantiateRequiredItems As Boolean)
        MyBase.New("IMMSPLMXMLPullingTask", pblnInstantiateRequiredItems)
    End Sub

    ''' <summary>
    ''' Each scheduler property in this class uses the same two-path pattern. The getter looks the
    ''' interface up by name in Me.Interfaces. DirectCast passes Nothing through unchanged but
    ''' throws InvalidCastException if the entry is some other type. A missing entry makes the
    ''' getter return Nothing, which for a Boolean is False, so a missing interface reads the same
    ''' as a stored False.
    ''' </summary>
    Public Property SPFSchTskDoNotProcessSubTasksOnFailure() As Boolean Implements ISPFSchedulerTask.SPFSchTskDoNotProcessSubTasksOnFailure
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            ' Only the getter guards against a missing interface. A read therefore never fails for
            ' lack of the entry; it just yields the type's default value.
            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskDoNotProcessSubTasksOnFailure
            Else
                Return Nothing
            End If

        End Get
        Set(value As Boolean)
            ' The setter has no guard. If Me.Interfaces("ISPFSchedulerTask") yields Nothing, the
            ' member access throws NullReferenceException. Writing any of these properties
            ' therefore requires the ISPFSchedulerTask interface to be present, although reading
            ' does not.
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskDoNotProcessSubTasksOnFailure = Value
        End Set
    End Property

    ''' <summary>
    ''' Same lookup as the Boolean properties. Here a missing interface makes the getter return
    ''' Nothing converted to ObjectsType, that type's default. Callers cannot tell that apart from a
    ''' stored empty value.
    ''' </summary>
    Public Property SPFSchTskContextCreateConfig() As ObjectsType Implements ISPFSchedulerTask.SPFSchTskContextCreateConfig
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskContextCreateConfig
            Else
                Return Nothing
            End If

        End Get
        Set(value As ObjectsType)
            ' Assigns straight through to the ISPFSchedulerTask entry. This class keeps no copy of
            ' the value, so the next read goes back to the same entry.
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextCreateConfig = Value
        End Set
    End Property

    ''' <summary>
    ''' For DateTimeType the fallback is likewise that type's default. A caller reading a date from
    ''' an object that lacks the interface gets the default rather than an exception.
    ''' </summary>
    Public Property SPFSchTskContextEffectivityDate() As DateTimeType Implements ISPFSchedulerTask.SPFSchTskContextEffectivityDate
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskContextEffectivityDate
            Else
                Return Nothing
            End If

        End Get
        Set(value As DateTimeType)
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextEffectivityDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Boolean again, so a missing interface reads as False. That is the same answer as a task
    ''' explicitly set not to include higher configuration.
    ''' </summary>
    Public Property SPFSchTskContextIncludeHigherConfig() As Boolean Implements ISPFSchedulerTask.SPFSchTskContextIncludeHigherConfig
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskContextIncludeHigherConfig
            Else
                Return Nothing
            End If

        End Get
        Set(value As Boolean)
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextIncludeHigherConfig = Value
        End Set
    End Property

    ''' <summary>
    ''' ObjectsType once more, with the same default-on-missing read and throw-on-missing write.
    ''' </summary>
    Public Property SPFSchTskContextQueryConfig() As ObjectsType Implements ISPFSchedulerTask.SPFSchTskContextQueryConfig
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskContextQueryConfig
            Else
                Return Nothing
            End If

        End Get
        Set(value As ObjectsType)
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextQueryConfig = Value
        End Set
    End Property

    ''' <summary>
    ''' The roles collection follows the same rule. Whatever the ISPFSchedulerTask entry holds is
    ''' returned as is; this class neither filters nor copies it.
    ''' </summary>
    Public Property SPFSchTskContextRoles() As ObjectsType Implements ISPFSchedulerTask.SPFSchTskContextRoles
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskContextRoles
            Else
                Return Nothing
            End If

        End Get
        Set(value As ObjectsType)
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextRoles = Value
        End Set
    End Property

    ''' <summary>
    ''' For a String property, returning Nothing gives a null reference, not an empty string. Code
    ''' that calls instance methods such as Length or Trim on the result must handle Nothing.
    ''' </summary>
    Public Property SPFSchTskContextUser() As String Implements ISPFSchedulerTask.SPFSchTskContextUser
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskContextUser
            Else
                Return Nothing
            End If

        End Get
        Set(value As String)
            ' The written string goes to the ISPFSchedulerTask entry unmodified. No trimming or
            ' validation happens at this layer.
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskContextUser = Value
        End Set
    End Property

    ''' <summary>
    ''' Because a missing interface reads as False, a task object without the ISPFSchedulerTask
    ''' entry looks disabled to any caller that checks this property.
    ''' </summary>
    Public Property SPFSchTskEnabled() As Boolean Implements ISPFSchedulerTask.SPFSchTskEnabled
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskEnabled
            Else
                Return Nothing
            End If

        End Get
        Set(value As Boolean)
            ' Setting Enabled needs the entry just like every other setter. On an object without
            ' it, the assignment throws before anything is stored.
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskEnabled = Value
        End Set
    End Property

    Public Property SPFSchTskFailureMsg() As String Implements ISPFSchedulerTask.SPFSchTskFailureMsg
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskFailureMsg
            Else
                Return Nothing
            End If

        End Get
        Set(value As String)
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskFailureMsg = Value
        End Set
    End Property

    ''' <summary>
    ''' For Integer properties, Nothing converts to 0. With the interface missing,
    ''' SPFSchTskFrequency reads 0 exactly as if 0 had been stored.
    ''' </summary>
    Public Property SPFSchTskFrequency() As Integer Implements ISPFSchedulerTask.SPFSchTskFrequency
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskFrequency
            Else
                Return Nothing
            End If

        End Get
        Set(value As Integer)
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskFrequency = Value
        End Set
    End Property

    ''' <summary>
    ''' The interval also falls back to 0 on a missing interface. A read value of 0 alone does not
    ''' show whether the entry exists.
    ''' </summary>
    Public Property SPFSchTskInterval() As Integer Implements ISPFSchedulerTask.SPFSchTskInterval
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskInterval
            Else
                Return Nothing
            End If

        End Get
        Set(value As Integer)
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskInterval = Value
        End Set
    End Property

    ''' <summary>
    ''' Retry count and retry limit both read 0 when the interface is missing. For example,
    ''' RetryCount 0 and RetryLimit 0 compare as equal even though neither was ever set.
    ''' </summary>
    Public Property SPFSchTskRetryCount() As Integer Implements ISPFSchedulerTask.SPFSchTskRetryCount
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskRetryCount
            Else
                Return Nothing
            End If

        End Get
        Set(value As Integer)
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskRetryCount = Value
        End Set
    End Property

    ''' <summary>
    ''' The limit has the same fallback as the count above. Both come from the same
    ''' ISPFSchedulerTask entry, so they are present or absent together.
    ''' </summary>
    Public Property SPFSchTskRetryLimit() As Integer Implements ISPFSchedulerTask.SPFSchTskRetryLimit
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskRetryLimit
            Else
                Return Nothing
            End If

        End Get
        Set(value As Integer)
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskRetryLimit = Value
        End Set
    End Property

    ''' <summary>
    ''' Start date follows the DateTimeType pattern, returning that type's default when the entry is
    ''' missing.
    ''' </summary>
    Public Property SPFSchTskStartDate() As DateTimeType Implements ISPFSchedulerTask.SPFSchTskStartDate
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskStartDate
            Else
                Return Nothing
            End If

        End Get
        Set(value As DateTimeType)
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskStartDate = Value
        End Set
    End Property

    ''' <summary>
    ''' The end date comes from the same entry as the start date. Neither property is checked
    ''' against the other at this layer.
    ''' </summary>
    Public Property SPFSchTskEndDate() As DateTimeType Implements ISPFSchedulerTask.SPFSchTskEndDate
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskEndDate
            Else
                Return Nothing
            End If

        End Get
        Set(value As DateTimeType)
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskEndDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Status is a String, so a missing interface returns Nothing. Null-safe comparison is needed
    ''' wherever the status is tested.
    ''' </summary>
    Public Property SPFSchTskStatus() As String Implements ISPFSchedulerTask.SPFSchTskStatus
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskStatus
            Else
                Return Nothing
            End If

        End Get
        Set(value As String)
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Submitter follows the same String rule, returning Nothing when the interface is absent.
    ''' </summary>
    Public Property SPFSchTskSubmitter() As String Implements ISPFSchedulerTask.SPFSchTskSubmitter
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskSubmitter
            Else
                Return Nothing
            End If

        End Get
        Set(value As String)
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskSubmitter = Value
        End Set
    End Property

    ''' <summary>
    ''' Tag follows the same String rule, returning Nothing when the interface is absent.
    ''' </summary>
    Public Property SPFSchTskTag() As String Implements ISPFSchedulerTask.SPFSchTskTag
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskTag
            Else
                Return Nothing
            End If

        End Get
        Set(value As String)
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskTag = Value
        End Set
    End Property

    ''' <summary>
    ''' Another Boolean that reads False without the interface. It is independent of
    ''' SPFSchTskDoNotProcessSubTasksOnFailure; each flag has its own entry member.
    ''' </summary>
    Public Property SPFSchTskFailOnSubTaskFailure() As Boolean Implements ISPFSchedulerTask.SPFSchTskFailOnSubTaskFailure
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskFailOnSubTaskFailure
            Else
                Return Nothing
            End If

        End Get
        Set(value As Boolean)
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskFailOnSubTaskFailure = Value
        End Set
    End Property

    ''' <summary>
    ''' The notify-user string is returned as stored, or Nothing when the interface is missing.
    ''' </summary>
    Public Property SPFSchTskNotifyUser() As String Implements ISPFSchedulerTask.SPFSchTskNotifyUser
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskNotifyUser
            Else
                Return Nothing
            End If

        End Get
        Set(value As String)
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskNotifyUser = Value
        End Set
    End Property

    ''' <summary>
    ''' A missing interface makes the task read as not locked (False).
    ''' </summary>
    Public Property SPFSchTskLocked() As Boolean Implements ISPFSchedulerTask.SPFSchTskLocked
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFSchTskLocked
            Else
                Return Nothing
            End If

        End Get
        Set(value As Boolean)
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskLocked = Value
        End Set
    End Property

    ''' <summary>
    ''' Without the interface this reads False, the same as a task that disallows retry.
    ''' </summary>
    Public Property SPFAllowRetry() As Boolean Implements ISPFSchedulerTask.SPFAllowRetry
        Get
            Dim objSPFSchedulerTask As ISPFSchedulerTask = DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask)

            If objSPFSchedulerTask IsNot Nothing Then
                Return objSPFSchedulerTask.SPFAllowRetry
            Else
                Return Nothing
            End If

        End Get
        Set(value As Boolean)
            DirectCast(Me.Interfaces("ISPFSchedulerTask"), ISPFSchedulerTask).SPFAllowRetry = Value
        End Set
    End Property

    ''' <summary>
    ''' From here on, the scheduler methods take a different route from the properties. They call
    ''' MyNext("ISPFSchedulerTask") rather than Me.Interfaces. If MyNext yields Nothing, the call
    ''' throws NullReferenceException instead of falling back to a default. DebuggerStepThrough
    ''' makes the debugger step over these forwarding bodies.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overridable Function IsAsynchronous() As Boolean _
        Implements ISPFSchedulerTask.IsAsynchronous
        Return DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).IsAsynchronous()
    End Function

    ''' <summary>
    ''' The result is whatever the next layer returns. Being Overridable, a subclass can replace the
    ''' answer without touching the next layer.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overridable Function IsReady() As Boolean _
        Implements ISPFSchedulerTask.IsReady
        Return DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).IsReady()
    End Function

    ''' <summary>
    ''' This method only forwards; nothing at this layer decides whether a poll request is sent.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Overridable Function SendPollRequestAfterCreation() As Boolean _
        Implements ISPFSchedulerTask.SendPollRequestAfterCreation
        Return DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).SendPollRequestAfterCreation()
    End Function

    ''' <summary>
    ''' This overload passes False for pblnCacheOnly. A plain call therefore behaves like
    ''' GetChildTasks(False), whatever GetRels does with that flag.
    ''' </summary>
    Public Function GetChildTasks() As IObjectDictionary _
        Implements ISPFSchedulerTask.GetChildTasks
        Return Me.GetChildTasks(False)
    End Function

    ''' <summary>
    ''' Unlike the forwarders, this method computes its result here and is neither Overridable nor
    ''' step-through. It takes the "SPFSchedulerTaskTasks" relationships in which this task is End1
    ''' and collects their End2 objects. GetParentTask reads the same relationship from the other
    ''' end. So if task A is End1 and task B is End2, A's children include B and B's parent is A.
    ''' </summary>
    Public Function GetChildTasks(pblnCacheOnly As Boolean) As IObjectDictionary _
        Implements ISPFSchedulerTask.GetChildTasks
        Return Me.GetEnd1Relationships.GetRels("SPFSchedulerTaskTasks", pblnCacheOnly).GetEnd2s
    End Function

    ''' <summary>
    ''' This overload likewise fixes pblnCacheOnly to False before delegating to the one-argument
    ''' form.
    ''' </summary>
    Public Function GetParentTask() As ISPFSchedulerTask _
        Implements ISPFSchedulerTask.GetParentTask
        Return Me.GetParentTask(False)
    End Function

    Public Function GetParentTask(pblnCacheOnly As Boolean) As ISPFSchedulerTask _
        Implements ISPFSchedulerTask.GetParentTask
        ' A task is looked up as the End2 side of a single "SPFSchedulerTaskTasks" relationship.
        ' GetRel is called in the singular here, whereas GetChildTasks uses GetRels, so at most
        ' one parent is returned.
        Dim objRelationship As IRel = Me.GetEnd2Relationships.GetRel("SPFSchedulerTaskTasks", pblnCacheOnly)
        If objRelationship IsNot Nothing Then
            ' The End1 object is converted with ToInterface before the cast. DirectCast then
            ' throws InvalidCastException if what comes back is not an ISPFSchedulerTask.
            Return DirectCast(objRelationship.GetEnd1.ToInterface("ISPFSchedulerTask"), ISPFSchedulerTask)
        Else
            ' With no relationship found, the task is treated as having no parent and Nothing is
            ' returned. Callers must check for Nothing before using the result.
            Return Nothing
        End If
    End Function

    <DebuggerStepThrough()>
    Public Overridable Sub FailTaskAfterServerFailure() _
        Implements ISPFSchedulerTask.FailTaskAfterServerFailure
        ' This forwards with no local bookkeeping. None of the properties above is touched at this
        ' layer when a task is failed after a server failure.
        DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).FailTaskAfterServerFailure()
    End Sub

    <DebuggerStepThrough()>
    Public Overridable Function GetAdditionalDomains() As List(Of String) _
        Implements ISPFSchedulerTask.GetAdditionalDomains
        ' The list object returned by the next layer is handed back as is. Any change a caller
        ' makes to it acts on that same object.
        Return DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).GetAdditionalDomains()
    End Function

    <DebuggerStepThrough()>
    Public Overridable Sub Process() _
        Implements ISPFSchedulerTask.Process
        ' The entry point for running the task is forwarded unchanged. Any ordering among Process
        ' and the On* callbacks is decided by the layer MyNext returns, not here.
        DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).Process()
    End Sub

    <DebuggerStepThrough()>
    Public Overridable Sub OnProcess() _
        Implements ISPFSchedulerTask.OnProcess
        ' A subclass that overrides OnProcess replaces this forward entirely. It must call
        ' MyBase.OnProcess if the next layer's OnProcess should still run.
        DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcess()
    End Sub

    <DebuggerStepThrough()>
    Public Overridable Sub OnProcessAsync() _
        Implements ISPFSchedulerTask.OnProcessAsync
        ' The asynchronous variant is forwarded separately. Overriding OnProcess does not affect
        ' this method, and overriding this one does not affect OnProcess.
        DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessAsync()
    End Sub

    <DebuggerStepThrough()>
    Public Overridable Sub OnProcessAsyncFailed() _
        Implements ISPFSchedulerTask.OnProcessAsyncFailed
        ' The async-failure callback is forwarded to its own counterpart on the next layer.
        DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessAsyncFailed()
    End Sub

    <DebuggerStepThrough()>
    Public Overridable Sub OnProcessFailed(pblnAfterServerFailure As Boolean) _
        Implements ISPFSchedulerTask.OnProcessFailed
        ' The Boolean is passed on unchanged. This overload maps only to OnProcessFailed(Boolean)
        ' on the next layer; it does not route through the parameterless OnProcessFailed.
        DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessFailed(pblnAfterServerFailure)
    End Sub

    <DebuggerStepThrough()>
    Public Overridable Sub OnProcessed() _
        Implements ISPFSchedulerTask.OnProcessed
        ' The completion callback is forwarded with no state change at this layer.
        DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessed()
    End Sub

    <DebuggerStepThrough()>
    Public Overridable Sub OnProcessedAsync() _
        Implements ISPFSchedulerTask.OnProcessedAsync
        ' The async completion callback is forwarded to its own counterpart on the next layer.
        DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessedAsync()
    End Sub

    <DebuggerStepThrough()>
    Public Overridable Sub OnProcessedSubTasks() _
        Implements ISPFSchedulerTask.OnProcessedSubTasks
        ' The sub-task completion callback is forwarded to its own counterpart on the next layer.
        DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessedSubTasks()
    End Sub

    <DebuggerStepThrough()>
    Public Overridable Sub OnProcessFailed() _
        Implements ISPFSchedulerTask.OnProcessFailed
        ' The parameterless OnProcessFailed is a separate overload forwarded on its own. A
        ' subclass overriding only one of the two OnProcessFailed overloads leaves the other
        ' forwarding as written here.
        DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnProcessFailed()
    End Sub

    <DebuggerStepThrough()>
    Public Overridable Sub OnReInserting() _
        Implements ISPFSchedulerTask.OnReInserting
        ' The re-insert callback is forwarded unchanged.
        DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).OnReInserting()
    End Sub

    <DebuggerStepThrough()>
    Public Overridable Function DeleteMeWhenSuccessfullyProcessed() As Boolean _
        Implements ISPFSchedulerTask.DeleteMeWhenSuccessfullyProcessed
        ' The delete-on-success decision is taken entirely by the next layer; this base adds no
        ' condition of its own.
        Return DirectCast(MyNext("ISPFSchedulerTask"), ISPFSchedulerTask).DeleteMeWhenSuccessfullyProcessed()
    End Function

    <DebuggerStepThrough()>
    Public Overrides Sub Commit() _
        Implements IObject.Commit
        ' The IObject members from here on are Overrides, so InterfaceBase declares them
        ' overridable. They forward through MyNext("IObject") rather than "ISPFSchedulerTask",
        ' reaching whatever layer MyNext returns for that name.
        DirectCast(MyNext("IObject"), IObject).Commit()
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Function Validate() As Boolean _
        Implements IObject.Validate
        ' The Boolean result of the next layer's Validate is returned without change.
        Return DirectCast(MyNext("IObject"), IObject).Validate()
    End Function

    <DebuggerStepThrough()>
    Public Overrides Sub OnValidate(e As ValidateEventArgs) _
        Implements IObject.OnValidate
        ' The event args object is forwarded as received, so anything the next layer sets on it is
        ' visible to the caller afterwards.
        DirectCast(MyNext("IObject"), IObject).OnValidate(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub Delete() _
        Implements IObject.Delete
        ' Delete() does not call Delete(False) at this layer. Each overload maps to its own
        ' counterpart, so overriding one does not redirect the other.
        DirectCast(MyNext("IObject"), IObject).Delete()
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub OnDeleting(e As CancelEventArgs) _
        Implements IObject.OnDeleting
        ' The pre-delete callback's CancelEventArgs reaches the next layer unchanged.
        DirectCast(MyNext("IObject"), IObject).OnDeleting(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub OnDeleted(e As SuppressibleEventArgs) _
        Implements IObject.OnDeleted
        DirectCast(MyNext("IObject"), IObject).OnDeleted(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub OnDelete(e As SuppressibleEventArgs) _
        Implements IObject.OnDelete
        DirectCast(MyNext("IObject"), IObject).OnDelete(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub Delete(ByVal pblnSuppressEvents As Boolean) _
        Implements IObject.Delete
        ' The suppress-events flag is passed through untouched. Whether events fire is decided by
        ' the next layer.
        DirectCast(MyNext("IObject"), IObject).Delete(pblnSuppressEvents)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub Terminate() _
        Implements IObject.Terminate
        ' Like Delete, the parameterless Terminate is forwarded on its own and is not rewritten as
        ' Terminate(False).
        DirectCast(MyNext("IObject"), IObject).Terminate()
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub OnTerminated(e As SuppressibleEventArgs) _
        Implements IObject.OnTerminated
        DirectCast(MyNext("IObject"), IObject).OnTerminated(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub OnTerminate(e As SuppressibleEventArgs) _
        Implements IObject.OnTerminate
        DirectCast(MyNext("IObject"), IObject).OnTerminate(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub OnTerminating(e As CancelEventArgs) _
        Implements IObject.OnTerminating
        ' The CancelEventArgs reaches the next layer unchanged, so any cancel decision is made
        ' there.
        DirectCast(MyNext("IObject"), IObject).OnTerminating(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub Terminate(ByVal pblnSuppressEvents As Boolean) _
        Implements IObject.Terminate
        ' This is the flagged Terminate overload. The flag is forwarded as is.
        DirectCast(MyNext("IObject"), IObject).Terminate(pblnSuppressEvents)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub DoDelete() _
        Implements IObject.DoDelete
        ' DoDelete is forwarded separately from Delete and its overloads. An override of Delete
        ' does not intercept calls made directly to DoDelete.
        DirectCast(MyNext("IObject"), IObject).DoDelete()
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub BeginUpdate() _
        Implements IObject.BeginUpdate
        ' BeginUpdate has three overloads, each forwarded to its own counterpart. This
        ' parameterless one does not supply default flag values at this layer.
        DirectCast(MyNext("IObject"), IObject).BeginUpdate()
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub OnUpdated(e As SuppressibleEventArgs) _
        Implements IObject.OnUpdated
        DirectCast(MyNext("IObject"), IObject).OnUpdated(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub OnUpdating(e As CancelEventArgs) _
        Implements IObject.OnUpdating
        DirectCast(MyNext("IObject"), IObject).OnUpdating(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub OnUpdatingValidation(e As CancelEventArgs) _
        Implements IObject.OnUpdatingValidation
        DirectCast(MyNext("IObject"), IObject).OnUpdatingValidation(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub OnUpdate(e As UpdateEventArgs) _
        Implements IObject.OnUpdate
        ' UpdateEventArgs is passed straight through to the next layer.
        DirectCast(MyNext("IObject"), IObject).OnUpdate(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub OnCreated(e As SuppressibleEventArgs) _
        Implements IObject.OnCreated
        DirectCast(MyNext("IObject"), IObject).OnCreated(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Function GetMethodsForConfig(e As GetMethodsArgs) As IObjectDictionary _
        Implements IObject.GetMethodsForConfig
        ' The returned dictionary is the next layer's object, not a copy.
        Return DirectCast(MyNext("IObject"), IObject).GetMethodsForConfig(e)
    End Function

    <DebuggerStepThrough()>
    Public Overrides Sub OnGetMethodsForConfig(e As GetMethodsArgs) _
        Implements IObject.OnGetMethodsForConfig
        DirectCast(MyNext("IObject"), IObject).OnGetMethodsForConfig(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub RollBack() _
        Implements IObject.RollBack
        ' RollBack is forwarded with nothing undone locally, because this class holds no state of
        ' its own to reset.
        DirectCast(MyNext("IObject"), IObject).RollBack()
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Function GetEdgeDefsForRealizedInterfacesForRole(pobjConfig As ISPFConfigurationItem) As IObjectDictionary _
        Implements IObject.GetEdgeDefsForRealizedInterfacesForRole
        Return DirectCast(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfacesForRole(pobjConfig)
    End Function

    <DebuggerStepThrough()>
    Public Overrides Function GetEdgeDefsForRealizedInterfaces() As IObjectDictionary _
        Implements IObject.GetEdgeDefsForRealizedInterfaces
        Return DirectCast(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces()
    End Function

    <DebuggerStepThrough()>
    Public Overrides Function GetEdgeDefsForRealizedInterfaces(pblnForRole As Boolean, pobjConfig As ISPFConfigurationItem) As IObjectDictionary _
        Implements IObject.GetEdgeDefsForRealizedInterfaces
        ' Both GetEdgeDefsForRealizedInterfaces overloads forward independently. The parameterless
        ' one is not expressed through this two-argument form here.
        Return DirectCast(MyNext("IObject"), IObject).GetEdgeDefsForRealizedInterfaces(pblnForRole, pobjConfig)
    End Function

    <DebuggerStepThrough()>
    Public Overrides Sub OnCreatingValidation(e As CancelEventArgs) _
        Implements IObject.OnCreatingValidation
        DirectCast(MyNext("IObject"), IObject).OnCreatingValidation(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub OnCreating(e As CancelEventArgs) _
        Implements IObject.OnCreating
        DirectCast(MyNext("IObject"), IObject).OnCreating(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Function Copy(pobjObjectGraph As IObjectDictionary) As IObject _
        Implements IObject.Copy
        ' Copy has four overloads. Each is forwarded to the matching overload on the next layer,
        ' with no defaults filled in at this layer.
        Return DirectCast(MyNext("IObject"), IObject).Copy(pobjObjectGraph)
    End Function

    <DebuggerStepThrough()>
    Public Overrides Sub FinishUpdate() _
        Implements IObject.FinishUpdate
        DirectCast(MyNext("IObject"), IObject).FinishUpdate()
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Function Copy() As IObject _
        Implements IObject.Copy
        Return DirectCast(MyNext("IObject"), IObject).Copy()
    End Function

    <DebuggerStepThrough()>
    Public Overrides Sub OnCopying(e As CancelEventArgs) _
        Implements IObject.OnCopying
        DirectCast(MyNext("IObject"), IObject).OnCopying(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub OnCopied(e As CopyEventArgs) _
        Implements IObject.OnCopied
        DirectCast(MyNext("IObject"), IObject).OnCopied(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub OnCopy(e As CopyEventArgs) _
        Implements IObject.OnCopy
        DirectCast(MyNext("IObject"), IObject).OnCopy(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub BeginUpdate(pblnValidateClaim As Boolean) _
        Implements IObject.BeginUpdate
        ' The claim-validation flag is forwarded; the matching overload on the next layer receives
        ' it.
        DirectCast(MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub BeginUpdate(pblnValidateClaim As Boolean, pblnSuppressEvents As Boolean) _
        Implements IObject.BeginUpdate
        ' Both flags go to the two-argument BeginUpdate on the next layer in the same order.
        DirectCast(MyNext("IObject"), IObject).BeginUpdate(pblnValidateClaim, pblnSuppressEvents)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Function IsInterfaceToBeCopied(pstrInterfaceDefUID As String) As Boolean _
        Implements IObject.IsInterfaceToBeCopied
        ' The interface UID string is forwarded unchanged for the next layer to judge.
        Return DirectCast(MyNext("IObject"), IObject).IsInterfaceToBeCopied(pstrInterfaceDefUID)
    End Function

    <DebuggerStepThrough()>
    Public Overrides Sub OnCreate(e As CreateEventArgs) _
        Implements IObject.OnCreate
        DirectCast(MyNext("IObject"), IObject).OnCreate(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Function GetRels(pstrEdgeDefUID As String) As IRelDictionary _
        Implements IObject.GetRels
        ' This GetRels takes only an edge def UID. It is the IObject member, distinct from the
        ' relationship-collection GetRels that GetChildTasks calls.
        Return DirectCast(MyNext("IObject"), IObject).GetRels(pstrEdgeDefUID)
    End Function

    <DebuggerStepThrough()>
    Public Overrides Function IsPropertyToBeCopied(pstrPropertyDefUID As String) As Boolean _
        Implements IObject.IsPropertyToBeCopied
        Return DirectCast(MyNext("IObject"), IObject).IsPropertyToBeCopied(pstrPropertyDefUID)
    End Function

    <DebuggerStepThrough()>
    Public Overrides Sub SetValueOnCopy(ByVal pobjNewProperty As IProperty, ByVal pobjProperty As IProperty) _
        Implements IObject.SetValueOnCopy
        ' New and source properties are passed in the same order they were received.
        DirectCast(MyNext("IObject"), IObject).SetValueOnCopy(pobjNewProperty, pobjProperty)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub SetUIDOnCopy(ByVal pobjNewObject As IObject, ByVal pobjObject As IObject) _
        Implements IObject.SetUIDOnCopy
        DirectCast(MyNext("IObject"), IObject).SetUIDOnCopy(pobjNewObject, pobjObject)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Function GetRelDefsForDragDrop(pobjSourceObject As IObject, ByVal pobjUserAccessGroups As IObjectDictionary, ByRef pobjGRDDArgs As GetRelDefsForDragDropArgs) As StructuredObjectCollection _
        Implements IObject.GetRelDefsForDragDrop
        ' pobjGRDDArgs is ByRef here and passed to a ByRef parameter. If the next layer assigns a
        ' new args object, the caller's variable receives it.
        Return DirectCast(MyNext("IObject"), IObject).GetRelDefsForDragDrop(pobjSourceObject, pobjUserAccessGroups, pobjGRDDArgs)
    End Function

    <DebuggerStepThrough()>
    Public Overrides Sub OnRelationshipRemoved(e As RelEventArgs) _
        Implements IObject.OnRelationshipRemoved
        DirectCast(MyNext("IObject"), IObject).OnRelationshipRemoved(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub OnRelationshipRemoving(e As RelEventArgs) _
        Implements IObject.OnRelationshipRemoving
        DirectCast(MyNext("IObject"), IObject).OnRelationshipRemoving(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub OnRelationshipAdded(e As RelEventArgs) _
        Implements IObject.OnRelationshipAdded
        DirectCast(MyNext("IObject"), IObject).OnRelationshipAdded(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Function GetMethodsForRHMConsideration(ByVal pobjValidRoles As IObjectDictionary, e As GetMethodsArgs) As IObjectDictionary _
        Implements IObject.GetMethodsForRHMConsideration
        Return DirectCast(MyNext("IObject"), IObject).GetMethodsForRHMConsideration(pobjValidRoles, e)
    End Function

    <DebuggerStepThrough()>
    Public Overrides Function IsDeletedObj() As Boolean _
        Implements IObject.IsDeletedObj
        ' The deleted check is answered entirely by the next layer.
        Return DirectCast(MyNext("IObject"), IObject).IsDeletedObj()
    End Function

    <DebuggerStepThrough()>
    Public Overrides Function IsTerminated() As Boolean _
        Implements IObject.IsTerminated
        Return DirectCast(MyNext("IObject"), IObject).IsTerminated()
    End Function

    <DebuggerStepThrough()>
    Public Overrides Sub OnRelationshipAdd(e As RelEventArgs) _
        Implements IObject.OnRelationshipAdd
        DirectCast(MyNext("IObject"), IObject).OnRelationshipAdd(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Sub OnRelationshipAdding(e As RelEventArgs) _
        Implements IObject.OnRelationshipAdding
        DirectCast(MyNext("IObject"), IObject).OnRelationshipAdding(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Function GetEdgeCount(pstrDefUID As String) As Integer _
        Implements IObject.GetEdgeCount
        ' The count comes from the next layer for the given def UID. Nothing is cached here, so
        ' every call asks again.
        Return DirectCast(MyNext("IObject"), IObject).GetEdgeCount(pstrDefUID)
    End Function

    <DebuggerStepThrough()>
    Public Overrides Function Copy(pobjContainer As IContainer) As IObject _
        Implements IObject.Copy
        Return DirectCast(MyNext("IObject"), IObject).Copy(pobjContainer)
    End Function

    <DebuggerStepThrough()>
    Public Overrides Function Copy(pobjObjectGraph As IObjectDictionary, pobjContainer As IContainer, pblnSuppressEvents As Boolean) As IObject _
        Implements IObject.Copy
        ' The suppress-events flag and container travel with the object graph to the four-argument
        ' counterpart. The shorter Copy overloads do not route through this one at this layer.
        Return DirectCast(MyNext("IObject"), IObject).Copy(pobjObjectGraph, pobjContainer, pblnSuppressEvents)
    End Function

    <DebuggerStepThrough()>
    Public Overrides Sub OnRelationshipUpdating(e As RelEventArgs) _
        Implements IObject.OnRelationshipUpdating
        DirectCast(MyNext("IObject"), IObject).OnRelationshipUpdating(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Function GetIconName() As String _
        Implements IObject.GetIconName
        Return DirectCast(MyNext("IObject"), IObject).GetIconName()
    End Function

    <DebuggerStepThrough()>
    Public Overrides Function OnGetIconNamePrefix() As String _
        Implements IObject.OnGetIconNamePrefix
        Return DirectCast(MyNext("IObject"), IObject).OnGetIconNamePrefix()
    End Function

    <DebuggerStepThrough()>
    Public Overrides Function OnGetIconNameSuffix() As String _
        Implements IObject.OnGetIconNameSuffix
        Return DirectCast(MyNext("IObject"), IObject).OnGetIconNameSuffix()
    End Function

    <DebuggerStepThrough()>
    Public Overrides Function ResolveConflicts(pobjChanges As CompareObjectsResult) As IObject _
        Implements IObject.ResolveConflicts
        ' The conflict result object is forwarded, and the IObject the next layer returns is
        ' handed back directly.
        Return DirectCast(MyNext("IObject"), IObject).ResolveConflicts(pobjChanges)
    End Function

    <DebuggerStepThrough()>
    Public Overrides Function GetConfig() As ISPFConfigurationItem _
        Implements IObject.GetConfig
        Return DirectCast(MyNext("IObject"), IObject).GetConfig()
    End Function

    <DebuggerStepThrough()>
    Public Overrides Function GetDomain() As ISPFDomain _
        Implements IObject.GetDomain
        Return DirectCast(MyNext("IObject"), IObject).GetDomain()
    End Function

    <DebuggerStepThrough()>
    Public Overrides Function GetEquivalentUIDinParentConfig() As String _
        Implements IObject.GetEquivalentUIDinParentConfig
        ' The called name differs in letter case from the declared one. Visual Basic identifiers
        ' are case-insensitive, so it binds to the same member.
        Return DirectCast(MyNext("IObject"), IObject).GetEquivalentUIDInParentConfig()
    End Function

    <DebuggerStepThrough()>
    Public Overrides Sub CompareObjectToParentConfig(pobjRefObj As IObject, pobjHighObj As IObject, ByRef phshprocessedObjects As Hashtable, ByRef pobjResult As CompareObjectsResult, pobjMode As SPF.Server.APIs.ConfigManagement.CompareObjsToHigherConfig.Mode) _
        Implements IObject.CompareObjectToParentConfig
        ' phshprocessedObjects and pobjResult are ByRef and are forwarded as ByRef. A new
        ' Hashtable or result assigned by the next layer replaces the caller's variable, not just
        ' a local copy.
        DirectCast(MyNext("IObject"), IObject).CompareObjectToParentConfig(pobjRefObj, pobjHighObj, phshprocessedObjects, pobjResult, pobjMode)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Function GetMostSpecializedViewDefs() As IObjectDictionary _
        Implements IObject.GetMostSpecializedViewDefs
        Return DirectCast(MyNext("IObject"), IObject).GetMostSpecializedViewDefs()
    End Function

    <DebuggerStepThrough()>
    Public Overrides Function GetIncludesObjects() As IObjectDictionary _
        Implements IObject.GetIncludesObjects
        Return DirectCast(MyNext("IObject"), IObject).GetIncludesObjects()
    End Function

    <DebuggerStepThrough()>
    Public Overrides Sub UniqueKeyValidation(ByRef e As CancelEventArgs) _
        Implements IObject.UniqueKeyValidation
        ' e is ByRef, so a replacement CancelEventArgs assigned by the next layer reaches the
        ' caller.
        DirectCast(MyNext("IObject"), IObject).UniqueKeyValidation(e)
    End Sub

    <DebuggerStepThrough()>
    Public Overrides Function IsUniqueKeyUniqueInConfig() As Boolean _
        Implements IObject.IsUniqueKeyUniqueInConfig
        Return DirectCast(MyNext("IObject"), IObject).IsUniqueKeyUniqueInConfig()
    End Function

    <DebuggerStepThrough()>
    Public Overrides Function IsUniqueKeyUnique() As Boolean _
        Implements IObject.IsUniqueKeyUnique
        Return DirectCast(MyNext("IObject"), IObject).IsUniqueKeyUnique()
    End Function

    <DebuggerStepThrough()>
    Public Overrides Function IsUniqueChecksOnOBIDandUpdateState(parrOBIDs As ArrayList) As Boolean _
        Implements IObject.IsUniqueChecksOnOBIDandUpdateState
        ' As with the UID lookup above, only letter case differs from the declared name, so the
        ' call binds to the same member.
        Return DirectCast(MyNext("IObject"), IObject).IsUniqueChecksOnOBIDAndUpdateState(parrOBIDs)
    End Function

    <DebuggerStepThrough()>
    Public Overrides Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As ValidateForClaimEventArgs) As Boolean _
        Implements IObject.IsObjectBeingClaimedOrPreviouslyClaimed
        ' The ByRef event args are forwarded the same way. The caller sees any reassignment
        ' together with the Boolean result.
        Return DirectCast(MyNext("IObject"), IObject).IsObjectBeingClaimedOrPreviouslyClaimed(e)
    End Function

    <DebuggerStepThrough()>
    Public Overrides Function ChangeClassDefinition(pstrTargetClassDefName As String, pstrDomainUID As String, pstrRemovedInterfaceUIDs As IEnumerable(Of String), pstrRemovedPropertyUIDs As IEnumerable(Of String), pcolRelUidsToExclude As IEnumerable(Of String)) As IObject _
        Implements IObject.ChangeClassDefinition
        ' The five-argument form carries the lists of removed interface and property UIDs along
        ' with the target class def and domain.
        Return DirectCast(MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pstrRemovedInterfaceUIDs, pstrRemovedPropertyUIDs, pcolRelUidsToExclude)
    End Function

    <DebuggerStepThrough()>
    Public Overrides Function ChangeClassDefinition(pstrTargetClassDefName As String, pstrDomainUID As String, pcolRelUidsToExclude As IEnumerable(Of String)) As IObject _
        Implements IObject.ChangeClassDefinition
        ' The three-argument overload is forwarded to its own counterpart on the next layer. It
        ' does not supply removed-interface or removed-property lists at this layer.
        Return DirectCast(MyNext("IObject"), IObject).ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pcolRelUidsToExclude)
    End Function

End Class

End Namespace
