' Stand-in for the engineering-data server: the workflow service that attaches workflows to objects.
Imports SPF.Server.Interfaces.Workflow
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Classes.Workflow

    ''' <summary>Offered to the APIs that import it (the start composes each API with the server's exports).</summary>
    <System.ComponentModel.Composition.Export(GetType(IAttachWorkflowSupport))>
    Public Class AttachWorkflowSupport
        Implements IAttachWorkflowSupport

        Public Function AttachWorkflow(ByVal pobjNotification As IObject, ByVal pcolObjects As IEnumerable(Of IObject), ByVal pobjTemplate As ISPFWorkflowTemplate, ByVal pblnAltered As Boolean, ByVal pobjUnalteredTemplate As IObject) As ISPFObjectWorkflow Implements IAttachWorkflowSupport.AttachWorkflow
            Return WorkflowEngine.Attach(pobjNotification, pcolObjects, pobjTemplate)
        End Function

        Public Function GenerateNotificationName(ByVal pstrConfigName As String) As String Implements IAttachWorkflowSupport.GenerateNotificationName
            Return WorkflowNotifications.NotificationName(pstrConfigName)
        End Function

        Public Function GenerateNotificationDescription(ByVal pstrConfigName As String) As String Implements IAttachWorkflowSupport.GenerateNotificationDescription
            Return WorkflowNotifications.NotificationDescription(pstrConfigName)
        End Function

        Public Function CreateWorkflowNotification(ByVal pstrName As String, ByVal pstrDescription As String, ByVal plngCount As Long) As IObject Implements IAttachWorkflowSupport.CreateWorkflowNotification
            Return WorkflowNotifications.Create(pstrName, pstrDescription, plngCount)
        End Function
    End Class

End Namespace
