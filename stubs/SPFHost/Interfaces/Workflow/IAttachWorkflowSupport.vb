' Stand-in for the engineering-data server: the workflow service that attaches workflows to objects
' (offered to the project through MEF).
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Interfaces.Workflow

    Public Interface IAttachWorkflowSupport
        ''' <summary>Attaches a workflow made from the template to the objects; pblnAltered: the template is a changed copy of the unaltered one.</summary>
        Function AttachWorkflow(ByVal pobjNotification As IObject, ByVal pcolObjects As IEnumerable(Of IObject), ByVal pobjTemplate As ISPFWorkflowTemplate, ByVal pblnAltered As Boolean, ByVal pobjUnalteredTemplate As IObject) As ISPFObjectWorkflow
        Function GenerateNotificationName(ByVal pstrConfigName As String) As String
        Function GenerateNotificationDescription(ByVal pstrConfigName As String) As String
        Function CreateWorkflowNotification(ByVal pstrName As String, ByVal pstrDescription As String, ByVal plngCount As Long) As IObject
    End Interface

End Namespace
