' Stand-in for the engineering-data server: the server's own layers for its interfaces, which the
' project's *Default1 classes extend. Typed members read and write the object's properties.
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Namespace SPF.Server.Schema.Interface.Default

    ''' <summary>The IRel layer of a relationship object.</summary>
    Public Class IRelDefault
        Inherits InterfaceBase
        Implements IRel

        Private mobjEnd1 As IObject
        Private mobjEnd2 As IObject

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("IRel", pblnInstantiateRequiredItems)
        End Sub

        Public Property DefUID As String Implements IRel.DefUID
            Get
                Return GetText("DefUID")
            End Get
            Set(value As String)
                Properties.Item("DefUID").Value = value
            End Set
        End Property

        Public Property OBID1 As String Implements IRel.OBID1
            Get
                Return GetText("OBID1")
            End Get
            Set(value As String)
                Properties.Item("OBID1").Value = value
            End Set
        End Property

        Public Property OBID2 As String Implements IRel.OBID2
            Get
                Return GetText("OBID2")
            End Get
            Set(value As String)
                Properties.Item("OBID2").Value = value
            End Set
        End Property

        Public Property UID1 As String Implements IRel.UID1
            Get
                Return GetText("UID1")
            End Get
            Set(value As String)
                Properties.Item("UID1").Value = value
            End Set
        End Property

        Public Property UID2 As String Implements IRel.UID2
            Get
                Return GetText("UID2")
            End Get
            Set(value As String)
                Properties.Item("UID2").Value = value
            End Set
        End Property

        Public Property DomainUID1 As String Implements IRel.DomainUID1
            Get
                Return GetText("DomainUID1")
            End Get
            Set(value As String)
                Properties.Item("DomainUID1").Value = value
            End Set
        End Property

        Public Property DomainUID2 As String Implements IRel.DomainUID2
            Get
                Return GetText("DomainUID2")
            End Get
            Set(value As String)
                Properties.Item("DomainUID2").Value = value
            End Set
        End Property

        ''' <summary>Joins the two objects: records the ends and their UIDs.</summary>
        Friend Sub SetEnds(ByVal pobjEnd1 As IObject, ByVal pobjEnd2 As IObject)
            mobjEnd1 = pobjEnd1
            mobjEnd2 = pobjEnd2
            UID1 = pobjEnd1.UID
            UID2 = pobjEnd2.UID
            OBID1 = pobjEnd1.OBID
            OBID2 = pobjEnd2.OBID
            DomainUID1 = pobjEnd1.DomainUID
            DomainUID2 = pobjEnd2.DomainUID
        End Sub

        ''' <summary>End 1: the object joined, or (for a relationship read from the store) the object of OBID1 or UID1.</summary>
        Public Function GetEnd1() As IObject Implements IRel.GetEnd1
            If mobjEnd1 Is Nothing AndAlso SPF.Server.DataAccess.SPFStore.IsOpen Then mobjEnd1 = SPF.Server.DataAccess.SPFStore.Current.GetEnd(OBID1, UID1, DomainUID1)
            Return mobjEnd1
        End Function

        ''' <summary>End 2: the object joined, or (for a relationship read from the store) the object of OBID2 or UID2.</summary>
        Public Function GetEnd2() As IObject Implements IRel.GetEnd2
            If mobjEnd2 Is Nothing AndAlso SPF.Server.DataAccess.SPFStore.IsOpen Then mobjEnd2 = SPF.Server.DataAccess.SPFStore.Current.GetEnd(OBID2, UID2, DomainUID2)
            Return mobjEnd2
        End Function
    End Class

    ''' <summary>The ISPFFile layer of a file object.</summary>
    Public Class ISPFFileDefault
        Inherits InterfaceBase
        Implements ISPFFile

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFFile", pblnInstantiateRequiredItems)
        End Sub

        Public Property SPFLocalFileName As String Implements ISPFFile.SPFLocalFileName
            Get
                Return GetText("SPFLocalFileName")
            End Get
            Set(value As String)
                Properties.Item("SPFLocalFileName").Value = value
            End Set
        End Property

        Public Property SPFRemoteFileName As String Implements ISPFFile.SPFRemoteFileName
            Get
                Return GetText("SPFRemoteFileName")
            End Get
            Set(value As String)
                Properties.Item("SPFRemoteFileName").Value = value
            End Set
        End Property

        Public Property SPFLocalDirectory As String Implements ISPFFile.SPFLocalDirectory
            Get
                Return GetText("SPFLocalDirectory")
            End Get
            Set(value As String)
                Properties.Item("SPFLocalDirectory").Value = value
            End Set
        End Property

        Public Property SPFLocalHostName As String Implements ISPFFile.SPFLocalHostName
            Get
                Return GetText("SPFLocalHostName")
            End Get
            Set(value As String)
                Properties.Item("SPFLocalHostName").Value = value
            End Set
        End Property

        Public Property SPFFileVaultLocalPath As String Implements ISPFFile.SPFFileVaultLocalPath
            Get
                Return GetText("SPFFileVaultLocalPath")
            End Get
            Set(value As String)
                Properties.Item("SPFFileVaultLocalPath").Value = value
            End Set
        End Property

        Public Property SPFVaultHostName As String Implements ISPFFile.SPFVaultHostName
            Get
                Return GetText("SPFVaultHostName")
            End Get
            Set(value As String)
                Properties.Item("SPFVaultHostName").Value = value
            End Set
        End Property

        ''' <summary>The vault holding the file (End 2 of its SPFFileVault relationship).</summary>
        Public Function GetVault() As ISPFVault Implements ISPFFile.GetVault
            Dim lobjRel As IRel = GetEnd1Relationships().GetRel("SPFFileVault")
            If lobjRel Is Nothing OrElse lobjRel.GetEnd2() Is Nothing Then Return Nothing
            Return TryCast(lobjRel.GetEnd2().ToInterface("ISPFVault"), ISPFVault)
        End Function

        Public Function GetNewVault(ByVal pobjAttachedObject As IObject) As ISPFVault Implements ISPFFile.GetNewVault
            Return SPF.Server.Components.FileService.SPFVaults.GetNewVault(pobjAttachedObject)
        End Function

        Public Sub MoveFileToVault(ByVal pobjVault As ISPFVault) Implements ISPFFile.MoveFileToVault
            SPF.Server.Components.FileService.SPFVaults.MoveFileToVault(Me, pobjVault)
        End Sub

        ''' <summary>The object holding the file (End 2 of its SPFFileComposition relationship).</summary>
        Public Function GetParentBusinessItem() As IObject Implements ISPFFile.GetParentBusinessItem
            Dim lobjRel As IRel = GetEnd1Relationships().GetRel("SPFFileComposition")
            Return If(lobjRel Is Nothing, Nothing, lobjRel.GetEnd2())
        End Function
    End Class

    ''' <summary>The ISPFFileComposition layer of an object that holds files.</summary>
    Public Class ISPFFileCompositionDefault
        Inherits InterfaceBase

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFFileComposition", pblnInstantiateRequiredItems)
        End Sub

        ''' <summary>True keeps the vault from taking new copies of the object's files.</summary>
        Public Property SPFDoNotRevault As Boolean
            Get
                Dim lobjProperty As IProperty = Properties.Item("SPFDoNotRevault", False)
                Return lobjProperty IsNot Nothing AndAlso lobjProperty.Value IsNot Nothing AndAlso CBool(lobjProperty.Value)
            End Get
            Set(value As Boolean)
                Properties.Item("SPFDoNotRevault").Value = value
            End Set
        End Property
    End Class

    ''' <summary>The ISPFLoginUser layer of a user.</summary>
    Public Class ISPFLoginUserDefault
        Inherits InterfaceBase
        Implements ISPFLoginUser

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFLoginUser", pblnInstantiateRequiredItems)
        End Sub

        Public Property SPFLoginName As String Implements ISPFLoginUser.SPFLoginName
            Get
                Return GetText("SPFLoginName")
            End Get
            Set(value As String)
                Properties.Item("SPFLoginName").Value = value
            End Set
        End Property

        Public Property SPFPassword As String Implements ISPFLoginUser.SPFPassword
            Get
                Return GetText("SPFPassword")
            End Get
            Set(value As String)
                Properties.Item("SPFPassword").Value = value
            End Set
        End Property

        Public Property SPFEmailAddress As String Implements ISPFLoginUser.SPFEmailAddress
            Get
                Return GetText("SPFEmailAddress")
            End Get
            Set(value As String)
                Properties.Item("SPFEmailAddress").Value = value
            End Set
        End Property

        ''' <summary>Replaces the user's password, given the present one (else the server refuses).</summary>
        Public Sub ChangeUserPassword(ByVal pstrOldPassword As String, ByVal pstrNewPassword As String) Implements ISPFLoginUser.ChangeUserPassword
            If Not SPF.Utilities.SecurityUtilities.VerifyPassword(pstrOldPassword, SPFPassword) Then
                Throw New InvalidOperationException("The present password of " & SPFLoginName & " is not the one given.")
            End If
            BeginUpdate()
            SPFPassword = pstrNewPassword
            FinishUpdate()
        End Sub

        ''' <summary>The user's default roles (SPFLoginUserDefaultRole).</summary>
        Public Function GetDefaultRoles() As IObjectDictionary Implements ISPFLoginUser.GetDefaultRoles
            Return GetEnd1Relationships().GetRels("SPFLoginUserDefaultRole").GetEnd2s()
        End Function


        ''' <summary>The workflow steps waiting on this user at the step status given.</summary>
        Public Overridable Function GetWorkflowStepsAtStatus(ByVal pstrStepStatus As String, ByVal pblnConfigFiltering As Boolean, ByVal pblnFilterOutOnHoldWorkflows As Boolean) As StructuredObjectCollection
            Return SPF.Server.Classes.Workflow.WorkflowEngine.StepsOfUserAtStatus(Core.Head, pstrStepStatus)
        End Function
    End Class

    ''' <summary>The ISPFScheduler layer of a scheduler. The stand-in polls on demand and runs due tasks one at a time.</summary>
    Public Class ISPFSchedulerDefault
        Inherits InterfaceBase
        Implements ISPFScheduler

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFScheduler", pblnInstantiateRequiredItems)
        End Sub

        ''' <summary>The shortest time between polls, in milliseconds (none: the stand-in polls when asked).</summary>
        Public Overridable ReadOnly Property SPFSchPollIntervalMinimumValue As Integer
            Get
                Return 0
            End Get
        End Property

        ''' <summary>How many tasks run at once.</summary>
        Public Overridable Function MaxTaskThreads() As Integer
            Return 1
        End Function

        ''' <summary>
        ''' The tasks due on this scheduler, at most the number given (all when it is 0): live tasks
        ''' ready (e1SchdReady), not locked, whose start date has come, and which this scheduler runs:
        ''' the first of their interfaces handled by a scheduler names it, else the one handling
        ''' ISPFSchedulerTask does. Tasks are looked for in every configuration.
        ''' </summary>
        Public Overridable Function GetScheduledTasks(ByVal pintNumberOfTasksToPull As Integer) As IObjectDictionary
            Dim lcolTasks As New ObjectDictionary()
            Dim lobjContext As SPF.Server.Context.SPFRequestContext = SPF.Server.Context.SPFRequestContext.Instance
            Dim lblnIgnoreConfiguration As Boolean = lobjContext.IgnoreConfiguration
            lobjContext.IgnoreConfiguration = True
            Try
                Dim lobjQuery As New SPF.Server.QueryEngine.QueryRequest()
                lobjQuery.AddQueryInterface("ISPFSchedulerTask")
                lobjQuery.AddQueryProperty("ISPFSchedulerTask", "SPFSchTskStatus", "=e1SchdReady")
                lobjQuery.AddQueryProperty("ISPFSchedulerTask", "SPFSchTskStartDate", "<=" & SPF.SPFDate.CreateServer(Date.UtcNow).ToServerString())
                Dim lobjDefault As ISPFScheduler = HandledBy("ISPFSchedulerTask")
                For Each lobjTask As IObject In lobjQuery.RunByAdvancedQuery()
                    If DirectCast(lobjTask.ToInterface("ISPFSchedulerTask"), ISPFSchedulerTask).SPFSchTskLocked Then Continue For
                    Dim lobjScheduler As ISPFScheduler = Nothing
                    For Each lobjLayer As IInterface In lobjTask.Interfaces
                        lobjScheduler = HandledBy(lobjLayer.InterfaceDefinitionUID)
                        If lobjScheduler IsNot Nothing Then Exit For
                    Next
                    If lobjScheduler Is Nothing Then lobjScheduler = lobjDefault
                    If lobjScheduler IsNot Nothing AndAlso lobjScheduler.OBID = OBID Then lcolTasks.Add(lobjTask)
                    If pintNumberOfTasksToPull > 0 AndAlso lcolTasks.Count >= pintNumberOfTasksToPull Then Exit For
                Next
            Finally
                lobjContext.IgnoreConfiguration = lblnIgnoreConfiguration
            End Try
            Return lcolTasks
        End Function

        ''' <summary>The scheduler the interface def names as handling its tasks.</summary>
        Private Shared Function HandledBy(ByVal pstrInterfaceDefUID As String) As ISPFScheduler
            Dim lobjInterfaceDef As IObject = SPF.Server.Context.SPFRequestContext.Instance.ProcessCache(pstrInterfaceDefUID, "SCHEMA")
            If lobjInterfaceDef Is Nothing OrElse lobjInterfaceDef.ToInterface("IInterfaceDef") Is Nothing Then Return Nothing
            Return DirectCast(lobjInterfaceDef.ToInterface("IInterfaceDef"), IInterfaceDef).GetHandledByScheduler()
        End Function
    End Class

    ''' <summary>The ISPFWorkflowTemplate layer of a workflow template (what a template does is the workflow service's, not here).</summary>
    Public Class ISPFWorkflowTemplateDefault
        Inherits InterfaceBase
        Implements ISPFWorkflowTemplate

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFWorkflowTemplate", pblnInstantiateRequiredItems)
        End Sub
    End Class

End Namespace
