Imports SPF.Common
Imports SPF.Diagnostics
Imports SPF.Server.Components.Core
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Components.Workflow.Interfaces.Generated
Imports SPF.Server.Context
Imports SPF.Server.Interfaces.Workflow
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities

Namespace Components.Workflow.APIs
    ''' <summary>
    ''' This api is used by Pumps and Turbines Overview Dashboard to retrieve All overdue tasks.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class MMSAllOverdueSteps
        Inherits ServerAPI

#Region "Private Variables"

        ' Graph to query overdue workflows
        Private mstrMMSOverdueStepsGraph As String = "DGD_MMSOverdueSteps"

        ' An ObjectDictionary to  store the overdue steps
        Private mobjDicOverdueSteps As ObjectDictionary = Nothing

        'contains all the workflows
        Private mobjOverDueStepsResult As StructuredObjectCollection = Nothing

#End Region

#Region "Protected"

        ''' <summary>
        ''' OnDeSerialize
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDeSerialize()

        End Sub

        ''' <summary>
        ''' Load the overdue steps and get the root objects.
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub OnHandlerBody()

            ' Only workflows whose SPFWorkflowStatus is not WF-C are queried. The filter goes on
            ' the shared query request, so it must be added before RunByAdvancedQuery.
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("ISPFObjectWorkflow", "SPFWorkflowStatus", "!= WF-C")

            ' Run the query above
            Dim objDicWorkflows As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()

            'get the overdue steps and stored them in an objectdictionnary
            If objDicWorkflows.Count > 0 Then

                Dim Iterator As IObjectEnumerator = objDicWorkflows.GetEnumerator
                While Iterator.MoveNext
                    'get the overdue steps in the workflow
                    Dim objWorkflow As ISPFObjectWorkflow = CType(Iterator.Value.ToInterface("ISPFObjectWorkflow"), ISPFObjectWorkflow)
                    ' An object that does not expose ISPFObjectWorkflow is skipped instead of
                    ' failing the request.
                    If Not objWorkflow Is Nothing Then

                        Dim objOverdueDicStep As IObjectDictionary = objWorkflow.GetOverDueSteps

                        Dim IteratorOverdue As IObjectEnumerator = objOverdueDicStep.GetEnumerator
                        While IteratorOverdue.MoveNext

                            ' now stored them in  an objectDictionnary 
                            If mobjDicOverdueSteps Is Nothing Then
                                ' The dictionary is created only when the first overdue step is
                                ' found. It stays Nothing when there are none, and the check
                                ' before the expand relies on that.
                                mobjDicOverdueSteps = New ObjectDictionary
                            End If

                            mobjDicOverdueSteps.Add(IteratorOverdue.Value)

                        End While
                    End If
                End While

            End If

            'Expand the graph  ( need to use the ObjDiccontroller to get all steps ) on the objOverduewf root
            If Not (mobjDicOverdueSteps Is Nothing) AndAlso mobjDicOverdueSteps.Count > 0 Then

                ' The expand only runs when at least one overdue step exists. Otherwise
                ' mobjOverDueStepsResult stays Nothing and OnSerialize writes an empty Reply.
                Tracing.Info(TracingTypes.Focus, "Expand graphdef " & mstrMMSOverdueStepsGraph & " for overdue steps, count=" & mobjDicOverdueSteps.Count.ToString)
                Dim objColl As New StructuredObjectCollection
                objColl.AddRange(mobjDicOverdueSteps)
                ' The overdue steps become the roots of the expansion, so they must be registered
                ' before RunByExpandGraphDefNew.
                SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(objColl)

                'Expand the graph  on the objOverduewf root. 
                mobjOverDueStepsResult = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(mstrMMSOverdueStepsGraph, False)

            End If

        End Sub

        ''' <summary>
        ''' Gets all the overdue tasks.
        ''' Add the result of the expand graph into the response document
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub OnSerialize()

            Dim objReply As System.Xml.XmlNode
            ' Reply is always written, even with no results, so callers get an empty element
            ' rather than none.
            objReply = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

            If Not mobjOverDueStepsResult Is Nothing AndAlso mobjOverDueStepsResult.Count > 0 Then

                objReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode( _
                                     SPFRequestContext.Instance.Serializer.Serialize(mobjOverDueStepsResult,
                                     New ExpandGraphSerializationWriter), True))

            End If

        End Sub

#End Region

    End Class
End Namespace
