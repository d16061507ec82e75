' Stand-in for the engineering-data server: the server's own schema interfaces that the project
' types its code with, with the members it calls.
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model.PropertyTypes

Namespace SPF.Server.Schema.Interface.Generated

    Public Interface ISPFConfigurationItem
        Inherits IObject
    End Interface

    Public Interface ISPFDomain
        Inherits IObject
        Function GetDomainGroup() As ISPFDomainGroup
    End Interface

    ''' <summary>A scheduler task: the scheduler runs Process, which raises the OnProcess steps.</summary>
    Public Interface ISPFSchedulerTask
        Inherits IObject
        Property SPFSchTskDoNotProcessSubTasksOnFailure As Boolean
        Property SPFSchTskContextCreateConfig As ObjectsType
        Property SPFSchTskContextEffectivityDate As DateTimeType
        Property SPFSchTskContextIncludeHigherConfig As Boolean
        Property SPFSchTskContextQueryConfig As ObjectsType
        Property SPFSchTskContextRoles As ObjectsType
        Property SPFSchTskContextUser As String
        Property SPFSchTskEnabled As Boolean
        Property SPFSchTskFailureMsg As String
        Property SPFSchTskFrequency As Integer
        Property SPFSchTskInterval As Integer
        Property SPFSchTskRetryCount As Integer
        Property SPFSchTskRetryLimit As Integer
        Property SPFSchTskStartDate As DateTimeType
        Property SPFSchTskEndDate As DateTimeType
        Property SPFSchTskStatus As String
        Property SPFSchTskSubmitter As String
        Property SPFSchTskTag As String
        Property SPFSchTskFailOnSubTaskFailure As Boolean
        Property SPFSchTskNotifyUser As String
        Property SPFSchTskLocked As Boolean
        Property SPFAllowRetry As Boolean
        Function GetChildTasks() As IObjectDictionary
        Function GetChildTasks(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        Function GetParentTask() As ISPFSchedulerTask
        Function GetParentTask(ByVal pblnCacheOnly As Boolean) As ISPFSchedulerTask
        Function IsAsynchronous() As Boolean
        Function IsReady() As Boolean
        Function SendPollRequestAfterCreation() As Boolean
        Sub FailTaskAfterServerFailure()
        Function GetAdditionalDomains() As System.Collections.Generic.List(Of String)
        Sub Process()
        Sub OnProcess()
        Sub OnProcessAsync()
        Sub OnProcessAsyncFailed()
        Sub OnProcessFailed(ByVal pblnAfterServerFailure As Boolean)
        Sub OnProcessed()
        Sub OnProcessedAsync()
        Sub OnProcessedSubTasks()
        Sub OnProcessFailed()
        Sub OnReInserting()
        Function DeleteMeWhenSuccessfullyProcessed() As Boolean
    End Interface

    Public Interface ISPFScheduler
        Inherits IObject
    End Interface

    Public Interface ISPFWorkflowTemplate
        Inherits IObject
    End Interface

    Public Interface ISPFObjectWorkflowStep
        Inherits IObject
        ReadOnly Property SPFStepStatus As String
        Function GetWorkflow() As IObject
        Sub SignOff(ByVal pstrComments As String, ByVal pstrMessageToNextStep As String, ByVal pstrPassword As String, ByVal pblnSuppressNotification As Boolean)
    End Interface

    Public Interface ISPFVault
        Inherits IObject
        ReadOnly Property SPFLocalPath As String
        Function GetHost() As ISPFHost
    End Interface

    Public Interface ISPFFile
        Inherits IObject
        Property SPFLocalFileName As String
        Property SPFRemoteFileName As String
        Property SPFLocalDirectory As String
        Property SPFLocalHostName As String
        Property SPFFileVaultLocalPath As String
        Property SPFVaultHostName As String
        Function GetVault() As ISPFVault
        Function GetNewVault(ByVal pobjAttachedObject As IObject) As ISPFVault
        Sub MoveFileToVault(ByVal pobjVault As ISPFVault)
        Function GetParentBusinessItem() As IObject
    End Interface

    Public Interface ISPFFileType
        Inherits IObject
        ReadOnly Property SPFFileExtension As String
    End Interface

    Public Interface ISPFHost
        Inherits IObject
    End Interface

    Public Interface ISPFMethod
        Inherits IObject
        ReadOnly Property SPFArgument1 As String
        ReadOnly Property SPFArgument3 As String
    End Interface

    Public Interface ISPFLoginUser
        Inherits IObject
        Property SPFLoginName As String
        Property SPFPassword As String
        Property SPFEmailAddress As String
        Sub ChangeUserPassword(ByVal pstrOldPassword As String, ByVal pstrNewPassword As String)
        Function GetDefaultRoles() As IObjectDictionary
    End Interface

    Public Interface ISPFUser
        Inherits IObject
        Function GetValidRolesForConfig(ByVal pobjConfig As ISPFConfigurationItem) As IObjectDictionary
    End Interface

    Public Interface ISPFEmailDef
        Inherits IObject
        ReadOnly Property SPFSubjectText As String
        ReadOnly Property SPFBodyText As String
    End Interface

    ''' <summary>A step of a load: the server runs Execute.</summary>
    Public Interface IInstruction
        Inherits IObject
        Property TransformRequired As Boolean
        Sub Execute()
    End Interface

    ''' <summary>An instruction naming an object by class, UID and name.</summary>
    Public Interface IRefObject
        Inherits IObject
        Property RefClass As String
        Property RefUID As String
        Property RefName As String
        Property ContainerName As String
        Function GetClassForReferenceObject() As IClassDef
        Function GetReferenceObject() As IObject
    End Interface

    ''' <summary>An instruction naming a relationship by rel def and end UIDs.</summary>
    Public Interface IRefRel
        Inherits IObject
        Property RefDefUID As String
        Property RefUID1 As String
        Property RefUID2 As String
        Function GetReferenceRelationshipDefinition() As IRelDef
        Function GetReferenceEnd1Object() As IObject
        Function GetReferenceEnd2Object() As IObject
    End Interface

    Public Interface ITransform
        Inherits IObject
    End Interface

    ''' <summary>The server's mail service.</summary>
    Public Interface ISPFEmailServer
        Function NewMessage(ByVal pblnHtml As Boolean) As ISPFEmail
        Sub SendEmail(ByVal pstrTo As String, ByVal pobjMessage As ISPFEmail)
    End Interface

    Public Interface ISPFEmail
        Property SPFSubject As String
        Property SPFBody As String
    End Interface

    Public Interface ISPFDomainGroup
        Inherits IObject
        ReadOnly Property SPFTablePrefix As String
    End Interface

    Public Interface ISPFRole
        Inherits IObject
        Function ExpandUsersInConfig(ByVal pobjConfig As IObject) As IObjectDictionary
    End Interface

    Public Interface ISPFWorkflow
        Inherits IObject
        Function GetWorkflowSteps() As IObjectDictionary
        Function GetWorkflowDetails() As SPF.Server.Schema.Model.StructuredObjectCollection
    End Interface

    Public Interface ISPFObjectWorkflow
        Inherits IObject
        Function HasUserAnyActions(ByVal pobjUser As ISPFLoginUser) As Boolean
        Function GetOverDueSteps() As IObjectDictionary
        Sub TerminateWorkflow(ByVal pstrComment As String)
    End Interface

    Public Interface ISPFWorkflowItem
        Inherits IObject
        Function GetCurrentWorkflows() As IObjectDictionary
    End Interface

    Public Interface ISPFDocumentRevision
        Inherits IObject
        Function GetDocumentVersions() As IObjectDictionary
    End Interface

    Public Interface ISPFDocumentVersion
        Inherits IObject
        Function GetDocumentRevision() As ISPFDocumentRevision
        Function GetAllFiles() As IObjectDictionary
    End Interface

    Public Interface ISPFBusinessFile
        Inherits IObject
        Property SPFViewInd As Boolean
    End Interface

    Public Interface ISPFLoader
        Inherits IObject
        Function LoadXmlDocument(ByVal pobjContainer As System.Xml.XmlNode, ByVal penuFormat As SPF.Server.SerializationHelpers.DocumentLoadFormat) As SPF.Server.SerializationHelpers.LoadReport
    End Interface

    Public Interface ICompSchema
        Inherits IObject
        Function GetComponentSchemasDomain() As ISPFDomain
    End Interface

    Public Interface IClassDef
        Inherits IObject
        Function BeginCreate() As IObject
        Sub FinishCreate(ByVal pobjObject As IObject)
    End Interface

    Public Interface IInterfaceDef
        Inherits IObject
        Function GetHandledByScheduler() As ISPFScheduler
        Function GetImpliedByInterfaceDefs() As IObjectDictionary
    End Interface

    Public Interface IRelDef
        Inherits IObject
    End Interface

    Public Interface IEdgeDef
        Inherits IObject
        Property StartInterfaceName As String
        Property PathDefn As String
        Property PropComparisons As String
    End Interface

    Public Interface IDirectedGraphDef
        Inherits IObject
    End Interface

End Namespace
