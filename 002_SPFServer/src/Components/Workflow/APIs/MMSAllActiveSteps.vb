' Finds workflow steps with status RS in workflows whose status is not WF-C, and returns them
' expanded through the DGD_MMSOverdueSteps graph definition. OnHandlerBody queries the workflows,
' walks each one's steps to collect matching steps into a dictionary, then expands that
' dictionary. OnSerialize writes the expansion into a Reply element. When no step matches, the
' dictionary stays Nothing, no expansion runs and the reply is an empty Reply element.
Imports System.Xml
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.DataAccess
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Diagnostics

Namespace Components.Workflow.APIs
Public Class MMSAllActiveSteps
    Inherits ServerAPI
    ''' <summary>
    ''' Name of the graph definition used to expand the collected steps.
    ''' </summary>
    Private mstrMMSActiveStepsGraph As String = "DGD_MMSOverdueSteps"
    ''' <summary>
    ''' Created only when the first matching step is found, so Nothing means no step matched.
    ''' </summary>
    Private mobjDicActiveSteps As ObjectDictionary = Nothing
    Private mobjActiveStepsResult As StructuredObjectCollection

    Protected Overrides Sub OnDeSerialize()
        'No Need
    End Sub

    Protected Overrides Sub OnHandlerBody()
        ' This criterion selects workflows whose SPFWorkflowStatus is anything other than WF-C.
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("ISPFObjectWorkflow", "SPFWorkflowStatus", "!= WF-C")
        Dim pdicActiveWorkflows As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery

        If (pdicActiveWorkflows.Count > 0) Then
            Dim penumActiveWorkflow As IObjectEnumerator = pdicActiveWorkflows.GetEnumerator
            While penumActiveWorkflow.MoveNext
                Dim pobjWorkflow As ISPFObjectWorkflow = penumActiveWorkflow.Value.ToInterface("ISPFObjectWorkflow")
                ' Objects that do not expose ISPFObjectWorkflow come back as Nothing and are
                ' skipped.
                If pobjWorkflow IsNot Nothing Then
                    'They are active, for now, there should be only one step which is active
                    Dim penumStep As IObjectEnumerator = CType(CType(pobjWorkflow, IObject).Interfaces("ISPFWorkflow"), ISPFWorkflow).GetWorkflowSteps.GetEnumerator
                    While penumStep.MoveNext
                        Dim pobjStep As ISPFObjectWorkflowStep = penumStep.Value.Interfaces("ISPFObjectWorkflowStep")
                        If pobjStep IsNot Nothing Then
                            ' Only steps whose status is exactly RS are kept; the loop does not
                            ' stop at the first match, so a workflow can add more than one step.
                            If pobjStep.SPFStepStatus IsNot Nothing AndAlso _
                            (pobjStep.SPFStepStatus = "RS") Then
                                If mobjDicActiveSteps Is Nothing Then mobjDicActiveSteps = New ObjectDictionary
                                mobjDicActiveSteps.Add(penumStep.Value)
                            End If
                        End If
                    End While
                    penumStep = Nothing
                End If
            End While
            penumActiveWorkflow = Nothing
        End If

        'Expand graph
        If mobjDicActiveSteps IsNot Nothing AndAlso mobjDicActiveSteps.Count > 0 Then
            Tracing.Info(TracingTypes.MMS, "Expand graphdef " & mstrMMSActiveStepsGraph & " for overdue steps, count=" & mobjDicActiveSteps.Count)
            Dim psoActiveSteps As New StructuredObjectCollection()
            ' The steps are copied into a StructuredObjectCollection because AddObjectsToExpand
            ' takes that type.
            psoActiveSteps.AddRange(mobjDicActiveSteps)
            SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(psoActiveSteps)
            ' The expansion result is kept in a field for OnSerialize to write out.
            mobjActiveStepsResult = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(mstrMMSActiveStepsGraph, False)
        End If
    End Sub

    Protected Overrides Sub OnSerialize()
        Dim pnodReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
        'Send back info
        If mobjActiveStepsResult IsNot Nothing AndAlso mobjActiveStepsResult.Count > 0 Then
            pnodReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(SPFRequestContext.Instance.Serializer.Serialize(mobjActiveStepsResult, New ExpandGraphSerializationWriter), True))
        End If
    End Sub

End Class
End Namespace
