' A server API that carries out one of two workflow operations, chosen by the request's
' WorkflowAPI value. OnDeSerialize reads that value and the parameters of the chosen operation
' into private fields. OnHandlerBody then either collects the workflow templates attachable
' through an interface def, or signs off one or more workflow steps in a single transaction.
' OnSerialize writes a Reply element, which holds content only for the template lookup. The
' handler and serializer switch on the same upper-cased name, so they depend on OnDeSerialize
' having run first.
Imports SPF.Diagnostics
Imports SPF.Server.Components.Core
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Components.Workflow.Interfaces.Generated
Imports SPF.Server.Context
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities
Imports System.Xml

Namespace Components.Workflow.APIs
    Public Class MMSWorkflowAPI
        Inherits ServerAPI

#Region "Private Variables"

        'Variable to indicate API to call
        Private mstrWorkflowAPI As String = String.Empty

        'string used for the interfacedef for a WFAttachToXXX api call
        Private mstrInterfaceDef As String = String.Empty

        'ObjectDictionary of Workflow templates for attach to operation
        Private mobjWFTemplates As IObjectDictionary = Nothing

        'UID of the factory object to use to check scope of workflow template
        Private mstrFactoryUID As String = String.Empty

        ' Comments used for SignOffStep api
        Private mstrComments As String = String.Empty

        ' MessageToNextStep used for SignOffStep api
        Private mstrMessageToNextStep As String = String.Empty

        'StepUID used for SignOffStep api
        Private mstrStepUID As String = String.Empty

#End Region

#Region "Protected"

        Protected Overrides Sub OnDeSerialize()
            Dim objRequest As New XMLRequestHelper
            mstrWorkflowAPI = objRequest.XMLSelectSingleNodeValue("WorkflowAPI")

            ' A missing or blank name stops the request here, so later Select Case blocks never
            ' see an empty value.
            If String.IsNullOrEmpty(mstrWorkflowAPI) Then
                Throw New Exception("WorkflowAPI is required for this service.")
            End If

            ' Both sides are upper-cased, so the match ignores case; for example "signoffstep"
            ' selects the sign-off branch. An unrecognised name reads no further parameters.
            Select Case mstrWorkflowAPI.ToUpper
                Case "GetWorkflowsForAttach".ToUpper
                    mstrInterfaceDef = objRequest.XMLSelectSingleNodeValue("InterfaceDef")
                    ' The handler uses this value as a process-cache key, so it is required.
                    ' FactoryUID below is optional.
                    If String.IsNullOrEmpty(mstrInterfaceDef) Then
                        Throw New Exception("InterfaceDef is required for this service.")
                    End If

                    ' Left empty when absent, which makes the handler return every linked template
                    ' without any scope filtering.
                    mstrFactoryUID = objRequest.XMLSelectSingleNodeValue("FactoryUID")

                Case "SignOffStep".ToUpper
                    mstrComments = objRequest.XMLSelectSingleNodeValue("Comments")

                    mstrMessageToNextStep = objRequest.XMLSelectSingleNodeValue("MessageToNextStep")

                    mstrStepUID = objRequest.XMLSelectSingleNodeValue("StepUID")

                    ' A single /Object element fills ObjectItem and takes precedence over
                    ' /Objects, which fills ObjectCollection. If neither is present, the handler
                    ' falls back to StepUID.
                    If SPFRequestContext.Instance.Request.SelectSingleNode("/Object") IsNot Nothing Then
                        DeSerializeObject(objRequest.XMLSelectSingleNode("Object"))
                    ElseIf SPFRequestContext.Instance.Request.SelectSingleNode("/Objects") IsNot Nothing Then
                        DeSerializeObjects(objRequest.XMLSelectSingleNode("Objects"))
                    End If
            End Select

        End Sub

        Protected Overrides Sub OnHandlerBody()

            Try

                Select Case mstrWorkflowAPI.ToUpper
                    Case "GetWorkflowsForAttach".ToUpper
                        'get the workflow templates that can be attached to the specified object
                        Dim objInterfaceDef As IObject = SPFRequestContext.Instance.ProcessCache(QueryTypes.UniqueID, mstrInterfaceDef)
                        ' The templates are the end-2 objects of the interface def's
                        ' SPFInterfaceDefWorkflowTemplate relationships.
                        Dim objIf As IInterfaceDef = CType(objInterfaceDef.ToInterface("IInterfaceDef"), IInterfaceDef)
                        Dim objWorkflows As IObjectDictionary = objIf.GetEnd1Relationships.GetRels("SPFInterfaceDefWorkflowTemplate").GetEnd2s

                        ' With no factory given, the unfiltered dictionary is kept as is.
                        ' Otherwise GetWFTemplatesForFactory builds a new filtered one.
                        If String.IsNullOrEmpty(mstrFactoryUID) Then
                            mobjWFTemplates = objWorkflows
                        Else
                            mobjWFTemplates = GetWFTemplatesForFactory(objWorkflows, mstrFactoryUID)
                        End If

                    Case "SignOffStep".ToUpper
                        Dim objObjs As IObjectDictionary = Nothing

                        ' Steps to sign off come from ObjectItem first, then from a non-empty
                        ' ObjectCollection, and last from StepUID.
                        If Not ObjectItem Is Nothing Then
                            objObjs = New ObjectDictionary
                            objObjs.Add(ObjectItem.GetObject)
                        ElseIf Not ObjectCollection Is Nothing AndAlso ObjectCollection.Count > 0 Then
                            objObjs = ObjectCollection.GetObjects
                        End If

                        ' An empty dictionary is created even when StepUID is blank or does not
                        ' resolve. The loop then runs zero times, and the transaction commits with
                        ' no sign-off.
                        If objObjs Is Nothing Then
                            objObjs = New ObjectDictionary

                            ' No object passed in, but UID is set
                            If Not String.IsNullOrEmpty(mstrStepUID) Then
                                Tracing.Info(TracingTypes.Focus, "Received Step UID from Web API, UID=" & mstrStepUID)

                                Dim objStepObject As IObject = MMSCommonUtilities.GetObjectByUID(mstrStepUID, "SPFWorkflowStep", "")
                                If Not objStepObject Is Nothing Then objObjs.Add(objStepObject)

                                ' Need to initialize the User (which is normally done by the SSOInterceptor)
                                If String.IsNullOrEmpty(SPFRequestContext.Instance.UserName) Then
                                    SPFRequestContext.Instance.UserName = MMSSessionManager.GetCurrentSession().UserName
                                End If
                            End If
                        End If

                        SPFRequestContext.Instance.UseCreateConfigurationForQuery = False
                        ' One transaction covers every step, so a failure on any step rolls back
                        ' the sign-offs already made in this request, through the Catch block.
                        SPFRequestContext.Instance.Transaction.Begin()

                        Dim objoEnum As IObjectEnumerator = objObjs.GetEnumerator

                        While objoEnum.MoveNext
                            Dim objCurrStep As IObject = objoEnum.Value
                            ' The object returned by the claim is the one that is updated and
                            ' finished. It replaces the enumerated reference for the rest of the
                            ' iteration.
                            objCurrStep = SchemaUtilities.BeginUpdateWithImplicitClaim(objCurrStep)
                            Dim objStep As ISPFObjectWorkflowStep = CType(objCurrStep.ToInterface("ISPFObjectWorkflowStep"), ISPFObjectWorkflowStep)
                            ' Every step receives the same comments and message to the next step.
                            objStep.SignOff(mstrComments, mstrMessageToNextStep, "", False)
                            objCurrStep.FinishUpdate()
                        End While

                        SPFRequestContext.Instance.Transaction.Commit()

                    ' An unsupported name is only traced. No exception is raised, and OnSerialize
                    ' later writes an empty Reply.
                    Case Else
                        Tracing.Warning(TracingTypes.Focus, "Workflow API is not implemented for " + mstrWorkflowAPI)

                End Select

            Catch ex As Exception
                ' Rollback happens only when a transaction is open. The template lookup opens
                ' none, so its errors are only wrapped. Every error is rethrown as SPFException
                ' 1329, with the original as the inner exception.
                If SPFRequestContext.Instance.Transaction.InTransaction Then SPFRequestContext.Instance.Transaction.Rollback()
                Throw New SPFException(1329L, "There was an error updating the database", ex)
            End Try

        End Sub

        Protected Overrides Sub OnSerialize()
            Dim objReply As XmlNode
            objReply = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

            Dim objResultXML As XmlElement = Nothing

            ' Only the template lookup adds content. SignOffStep returns an empty Reply element.
            Select Case mstrWorkflowAPI.ToUpper
                Case "GetWorkflowsForAttach".ToUpper
                    If Not mobjWFTemplates Is Nothing Then
                        objResultXML = SPFRequestContext.Instance.Serializer.Serialize(mobjWFTemplates, _
                                                                                        New EFXmlSerializationWriter(True, False, "Container"))
                    End If
                Case "SignOffStep".ToUpper

            End Select

            If Not objResultXML Is Nothing Then
                ' The serializer's element belongs to a different document, so it must be imported
                ' into the reply's document before it can be appended.
                objReply.AppendChild(objReply.OwnerDocument.ImportNode(objResultXML, True))
            End If
        End Sub

        ''' <summary>
        ''' Check if the MMSFactory link exists on the IMMSAccessControl interface.
        ''' </summary>
        ''' <param name="pstrFactoryUID"></param>
        ''' <param name="pobjWFTemplates"></param>
        ''' <remarks></remarks>
        Private Function GetWFTemplatesForFactory(ByVal pobjWFTemplates As IObjectDictionary, _
                                                 ByVal pstrFactoryUID As String) As IObjectDictionary
            Dim objWFReturn As IObjectDictionary = New ObjectDictionary
            Dim objWFEnumerator As IObjectEnumerator = pobjWFTemplates.GetEnumerator
            While objWFEnumerator.MoveNext
                ' Starting at True keeps templates that lack IMMSAccessControl.
                Dim blnCheckScope As Boolean = True
                'Check that the workflow template is the assigned factory object
                If objWFEnumerator.Value.Interfaces.Contains("IMMSAccessControl") Then
                    'If IMMSAccessControl.MMSScopeRestricted = False, allow opening the UI
                    If objWFEnumerator.Value.Interfaces.Item("IMMSAccessControl").Properties.Contains("MMSScopeRestricted") AndAlso _
                        objWFEnumerator.Value.Interfaces.Item("IMMSAccessControl").Properties.Item("MMSScopeRestricted").ToDisplayValue = "False" Then
                        ' The comparison is exact and case-sensitive. A value of "false" or "True"
                        ' falls through to the scope-link check instead.
                        blnCheckScope = True
                    Else
                        ' Get the Factory link on the workflow template
                        Dim objFactoryDictionary As IObjectDictionary = objWFEnumerator.Value.GetEnd1Relationships.GetRels("MMSAccessControlScope").GetEnd2s
                        ' For example, a restricted template whose MMSAccessControlScope links
                        ' reach only factory A is dropped when the request passes factory B.
                        blnCheckScope = MMSCommonUtilities.DictionaryContainsUID(objFactoryDictionary, pstrFactoryUID)
                    End If
                End If
                If blnCheckScope Then
                    objWFReturn.Add(objWFEnumerator.Value)
                End If
            End While
            ' The result is always a new dictionary, empty when no template passes; the input
            ' dictionary is left unchanged.
            Return objWFReturn
        End Function

#End Region

    End Class
End Namespace
