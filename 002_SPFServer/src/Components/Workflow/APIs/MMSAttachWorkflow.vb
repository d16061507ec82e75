Imports SPF.Server.Context
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Namespace Components.Workflow.APIs
    ''' <summary>
    ''' Runs the base attach after first making sure the target object carries ISPFWorkflowItem.
    ''' </summary>
    Public Class MMSAttachWorkflow
        Inherits SPFAttachWorkflow

#Region "Protected Methods"

        ''' <summary>
        ''' Attempt to attach the workflow
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub OnHandlerBody()

            Try

                ' Check if the ISPFWorkflowItem interface exists on this object
                Dim objWorkflowItem As IObject = ObjectItem.GetObject
                If Not objWorkflowItem.Interfaces.Contains("ISPFWorkflowItem") Then

                    ' Update this object to add the interface
                    SPFRequestContext.Instance.Transaction.Begin()
                    ' The interface is added and committed in its own transaction before the base
                    ' attach runs, so the attach works on the updated object.
                    objWorkflowItem.BeginUpdate()
                    Dim objInterface As IInterface = objWorkflowItem.Interfaces.Item("ISPFWorkflowItem", True)
                    objWorkflowItem.FinishUpdate()
                    SPFRequestContext.Instance.Transaction.Commit()

                End If

                ' Attempt to attach the workflow
                MyBase.OnHandlerBody()

            Catch ex As Exception
                If SPFRequestContext.Instance.Transaction.InTransaction Then SPFRequestContext.Instance.Transaction.Rollback()
                ' A failure in either step rolls back any open transaction and is rethrown as
                ' SPFException 1329.
                Throw New SPFException(1329L, "There was an error updating the database", ex)

            End Try

        End Sub

#End Region

    End Class
End Namespace
