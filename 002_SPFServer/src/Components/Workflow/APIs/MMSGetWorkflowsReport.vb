Imports SPF.Diagnostics
Imports SPF.Server.Components.Core
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities
Imports System.Xml

Namespace Components.Workflow.APIs
    ''' <summary>
    ''' Returns workflows matching a name and a completion date range, expanded through
    ''' DGD_MMSWorkflowStatusReportGraph.
    ''' </summary>
    Public Class MMSGetWorkflowsReport
        Inherits ServerAPI

#Region "Private Variables"

        'graph to expand on the workflow objects
        Private mstrWorkflowReportGraph As String = "DGD_MMSWorkflowStatusReportGraph"
        'Final result of the queried objects
        Private mobjWorkflowsReportResult As StructuredObjectCollection

        Private mstrWorkflowName As String = String.Empty
        Private mstrCompletedStartDate As String = String.Empty
        Private mstrCompletedEndDate As String = String.Empty

#End Region

#Region "Protected"

        Protected Overrides Sub OnDeSerialize()
            Dim objRequest As New XMLRequestHelper
            ' The dates stay strings and go to GetWorkflowsForReport as given. No format check
            ' happens here.
            mstrCompletedStartDate = objRequest.XMLSelectSingleNodeValue("CompletedStartDate")
            mstrCompletedEndDate = objRequest.XMLSelectSingleNodeValue("CompletedEndDate")
            mstrWorkflowName = objRequest.XMLSelectSingleNodeValue("WorkflowName")
        End Sub

        Protected Overrides Sub OnHandlerBody()
            ' Effectivity is switched off for the query and restored in Finally. The rest of the
            ' request therefore sees the caller's setting, even if the query throws.
            Dim blnCurrentIgnoreEffectivity As Boolean = SPFRequestContext.Instance.IgnoreEffectivity
            Try
                SPFRequestContext.Instance.IgnoreEffectivity = True
                Dim objUtil As New MMSDBQueryUtilities
                Dim objWorkflowsForReport As IObjectDictionary = objUtil.GetWorkflowsForReport(mstrWorkflowName, mstrCompletedStartDate, mstrCompletedEndDate)
                If Not objWorkflowsForReport Is Nothing AndAlso objWorkflowsForReport.Count > 0 Then


                    Dim objColl As New StructuredObjectCollection
                    objColl.AddRange(objWorkflowsForReport)
                    SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(objColl)

                    'Expand the graph. 
                    mobjWorkflowsReportResult = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(mstrWorkflowReportGraph, False)


                End If
                ' Gives OnSerialize an empty collection when no workflow matched.
                If mobjWorkflowsReportResult Is Nothing Then
                    mobjWorkflowsReportResult = New StructuredObjectCollection
                End If
            Catch ex As Exception
                ' Errors are traced and rethrown, so the caller receives the error.
                Tracing.Error(TracingTypes.Focus, ex)
                Throw
            Finally
                SPFRequestContext.Instance.IgnoreEffectivity = blnCurrentIgnoreEffectivity
            End Try

        End Sub

        ''' <summary>
        ''' Check that the objects are part of the current report scope based on the MMSWorkflowFactoryUID 
        ''' which is the interfacedef derived from the WLREPConfigurationFilter
        ''' </summary>
        ''' <param name="pobjWorkflowsForReport"></param>
        ''' <remarks></remarks>
        Private Sub OnCheckReportScope(ByVal pobjWorkflowsReportResult As Schema.Model.StructuredObjectCollection, ByVal pobjWorkflowsForReport As IObjectDictionary)
            Dim objMMSWorkflowFactoryUID As IObject = SPFRequestContext.Instance.ProcessCache(QueryTypes.UniqueID, "MMSWorkflowFactoryUID")
            If Not objMMSWorkflowFactoryUID Is Nothing Then
                Dim objConfigurationManager As SPFConfiguration = SPFRequestContext.Instance.QueryConfiguration
                'Get the current InterfaceDef ( either from cache or info )
                Dim strProcessFilterUID As String = objConfigurationManager.GetCurrentConfig(ReturnTypes.UID)
                Dim objWorkflowEnumerator As IObjectEnumerator = pobjWorkflowsForReport.GetEnumerator
                Dim strMMSWorkflowFactoryUID As String
                While objWorkflowEnumerator.MoveNext
                    strMMSWorkflowFactoryUID = String.Empty
                    If objWorkflowEnumerator.Value.Interfaces.Item("ISPFWorkflow").Properties.Contains("MMSWorkflowFactoryUID") Then
                        strMMSWorkflowFactoryUID = objWorkflowEnumerator.Value.Interfaces.Item("ISPFWorkflow").Properties.Item("MMSWorkflowFactoryUID").ToDisplayValue
                    End If
                    'Only add those objects whose MMSWorkflowFActoryUID is equal to the pspfFilterUID, if the 
                    'MMSWorkflowFActoryUID priperty does not exist then these objects should be part of the report
                    'Also add objects whose MMSWorkflowFactoryUID is CF_ConfigurationTop, those WfLinks are added to the 
                    'object during the WF AutoAttach and indicate that they  are tied to the root scope.
                    If (String.IsNullOrEmpty(strMMSWorkflowFactoryUID) OrElse strMMSWorkflowFactoryUID = strProcessFilterUID) OrElse strMMSWorkflowFactoryUID = "CF_ConfigurationTop" Then
                        pobjWorkflowsReportResult.Add(objWorkflowEnumerator.Value)
                    End If
                End While
            Else
                'No Config filter was passed
                pobjWorkflowsReportResult.AddRange(pobjWorkflowsForReport)
            End If

        End Sub

        Protected Overrides Sub OnSerialize()
            Dim objReply As XmlNode
            objReply = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
            ' The serialized result is appended unconditionally. This relies on
            ' mobjWorkflowsReportResult having been set in OnHandlerBody.
            objReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode( _
                                        SPFRequestContext.Instance.Serializer.Serialize(mobjWorkflowsReportResult, _
                                        New ExpandGraphSerializationWriter), True))
        End Sub

#End Region

    End Class
End Namespace
