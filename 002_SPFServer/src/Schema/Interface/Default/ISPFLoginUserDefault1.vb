' Changes how a login user's workflow steps at a given status are collected, for one kind of call.
' That call requests configuration filtering, comes from a session that is not the VB client, and
' has a current configuration. Steps are then queried for the current configuration and this
' user's valid roles. They are packed into a structured collection whose single top entry is a
' copy of the configuration, with copies of the steps as its children. Every other call uses the
' base lookup.
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities

Namespace Schema.Interface.Default
    Public Class ISPFLoginUserDefault1
        Inherits ISPFLoginUserDefault


#Region "ISPFLoginUser"

#Region "Constructors"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region

#Region "Overrides"

        Public Overrides Function GetWorkflowStepsAtStatus(ByVal pstrStepStatus As String, ByVal pblnConfigFiltering As Boolean, ByVal pblnFilterOutOnHoldWorkflows As Boolean) As StructuredObjectCollection
            Dim objCurrentSession As MMSSession = MMSSessionManager.GetCurrentSession()
            Dim objCurrentConfig As ISPFConfigurationItem = SPFRequestContext.Instance.CreateConfiguration.GetCurrentConfig
            ' CalledFrom is compared in upper case, so "vbClient" also takes the base path; a
            ' missing session or a missing current configuration also falls back to the base.
            If (pblnConfigFiltering AndAlso objCurrentSession IsNot Nothing AndAlso objCurrentSession.CalledFrom.ToUpper <> "VBCLIENT") AndAlso objCurrentConfig IsNot Nothing Then
                Return OnGetWorkflowStepsAtStatus(pstrStepStatus)
            Else
                Return MyBase.GetWorkflowStepsAtStatus(pstrStepStatus, pblnConfigFiltering, pblnFilterOutOnHoldWorkflows)
            End If
        End Function

        Private Function OnGetWorkflowStepsAtStatus(ByVal pstrStepStatus As String) As StructuredObjectCollection

            ' Keep the current IgnoreConfiguration flag to restore it afterwards
            Dim blnIgnoreConfiguration As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
            ' Configuration is ignored while the steps are queried; the saved flag is put back
            ' just before returning.
            SPFRequestContext.Instance.IgnoreConfiguration = True

            ' Implementation specific for MMS

            Dim objCurrentConfig As ISPFConfigurationItem = SPFRequestContext.Instance.CreateConfiguration.GetCurrentConfig
            Dim objAllUserRolesUID As IObjectDictionary = SPFRequestContext.Instance.ValidRoles
            Dim objResultsContainerDictionary As New ContainerDictionary(True)
            Dim objMMSDBQueryUtilities1 As New MMSDBQueryUtilities
            ' Steps are selected by the user's valid roles, this user's UID, the current
            ' configuration UID and the requested status; a fresh container dictionary is passed
            ' to the query.
            Dim objAllWorkflowSteps As IObjectDictionary = objMMSDBQueryUtilities1.GetWFStepsInFactoryAtStatus(objAllUserRolesUID, Me.UID, objCurrentConfig.UID, objResultsContainerDictionary, pstrStepStatus)
            Dim objWorkflowSteps As IObjectDictionary = objAllWorkflowSteps.GetEnd2Relationships.GetRels("SPFWorkflowWorkflowStep").GetEnd1s
            Dim objWorkflows As IObjectDictionary = objWorkflowSteps.GetEnd2Relationships.GetRels("SPFItemWorkflow").GetEnd1s

            ' Create a dictionary with one key only
            Dim dictConfigs As New Dictionary(Of String, IObject)
            ' Both dictionaries are keyed by the same configuration UID, which
            ' BuildStructuredObject relies on to pair the step list with its configuration.
            dictConfigs.Add(objCurrentConfig.UID, objCurrentConfig)

            'Create the list of workflow steps in the current config
            Dim listWorkflowSteps As New List(Of IObject)
            For Each objWorkflowStep As IObject In objAllWorkflowSteps
                listWorkflowSteps.Add(objWorkflowStep)
            Next

            ' Create the dictStepsPerConfig dictionary
            Dim dictStepsPerConfig As New Dictionary(Of String, List(Of IObject))
            dictStepsPerConfig.Add(objCurrentConfig.UID, listWorkflowSteps)

            ' Now, send the 2 dictionaries to the BuildStructuredObject method
            Dim objStructuredObjectCollection As StructuredObjectCollection = BuildStructuredObject(dictStepsPerConfig, dictConfigs)
            SPFRequestContext.Instance.IgnoreConfiguration = blnIgnoreConfiguration

            Return objStructuredObjectCollection

        End Function

        ''' <summary>
        ''' Builds one structured object per configuration key, holding a copy of the configuration
        ''' with copies of its steps as children. For example, one configuration with three steps
        ''' yields one entry with three children.
        ''' </summary>
        Private Function BuildStructuredObject(ByVal pdictStepsPerConfig As Dictionary(Of String, List(Of IObject)), ByVal pobjConfigs As Dictionary(Of String, IObject)) As StructuredObjectCollection
            Dim objResults As New StructuredObjectCollection
            'Iterate for each configuration
            For Each objDictConfig As KeyValuePair(Of String, List(Of IObject)) In pdictStepsPerConfig
                ' Need to create a whole configuration here
                Dim objRelatedConfig As IObject = pobjConfigs.Item(objDictConfig.Key)
                Dim objConfig As ISPFConfigurationItem = CType(objRelatedConfig.ToInterface("ISPFConfigurationItem"), ISPFConfigurationItem)

                Dim objConfigCreate As SPFConfiguration = ContainerDictionary.CreateConfiguration(objConfig, SPFConfiguration.SPFConfigurationType.Create)
                Dim objConfigQuery As SPFConfiguration = ContainerDictionary.CreateConfiguration(objConfig, SPFConfiguration.SPFConfigurationType.Query)
                ' The copy container uses create and query configurations built from that
                ' configuration, and the create side follows the request's
                ' IncludeHigherConfiguration setting.
                objConfigCreate.IncludeHigherConfiguration = SPFRequestContext.Instance.QueryConfiguration.IncludeHigherConfiguration
                Dim objResultContainer As New ContainerDictionary(objConfigCreate, objConfigQuery, "", False)

                ' Add the config to the container
                Dim objNewConfig As IObject = objResultContainer.AddCopy(objRelatedConfig)
                Dim objStructuredObject As StructuredObject = objResults.Add(objNewConfig)

                'For each workflow step
                For Each objWorkflowStep As IObject In objDictConfig.Value
                    Dim objNewWorkflowStep As IObject = objResultContainer.AddCopy(objWorkflowStep)
                    objStructuredObject.Children.Add(objNewWorkflowStep)
                Next
            Next
            Return objResults
        End Function

#End Region

#End Region
    End Class
End Namespace
