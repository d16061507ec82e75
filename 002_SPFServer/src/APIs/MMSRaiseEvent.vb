Imports System.Web.Services
Imports System.Collections.Generic
Imports System.Xml
Imports SPF.Server.Context
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Interfaces.Workflow
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Constants
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities


Namespace APIs
    ''' <summary>
    ''' Raises a named event against one object. It records an SQRaisedEvent linked to the object
    ''' and makes sure the object has ISPFWorkflowItem. It then attaches the event's workflow
    ''' template and reports whether the login user has actions on it.
    ''' </summary>
    Public Class MMSRaiseEvent
        Inherits ServerAPI

#Region "Private Variables"
        Private mstrEventName As String
        Private mstrObjectUID As String
        Private mblnShowInbox As Boolean
        Private mobjWorkflowTemplate As ISPFWorkflowTemplate
        ''' <summary>
        ''' This is filled by composition import, and its Value is only resolved the first time
        ''' WorkflowSupport is read.
        ''' </summary>
        <System.ComponentModel.Composition.Import()> Private mobjWorkflowSupport As Lazy(Of IAttachWorkflowSupport)
#End Region

#Region "Constructors"
        Public Sub New()
            MyBase.New()
            mstrEventName = String.Empty
            mstrObjectUID = String.Empty
            mblnShowInbox = False
        End Sub
#End Region

#Region "Properties"
        Public ReadOnly Property WorkflowSupport As IAttachWorkflowSupport
            Get
                Return mobjWorkflowSupport.Value
            End Get
        End Property
#End Region

#Region "API Methods"

#End Region

#Region "Friend Methods"
#End Region

#Region "Overrides"

        Protected Overrides Sub OnDeSerialize()

            ' Get the request node for processing
            Dim lobjXMLRequest As XMLRequestHelper = New XMLRequestHelper()

            'Event name
            mstrEventName = lobjXMLRequest.XMLSelectSingleNodeValue("EventName")

            ' Both EventName and ObjectUID are required. A missing value stops the request before
            ' any query runs.
            If mstrEventName = "" Then
                Throw New Exception("Event name is not provided in the request for MMSRaiseEvent")
            End If

            'Object UID
            mstrObjectUID = lobjXMLRequest.XMLSelectSingleNodeValue("ObjectUID")

            If mstrObjectUID = "" Then
                Throw New Exception("Object UID is not provided in the request for MMSRaiseEvent")
            End If

        End Sub

        Protected Overrides Sub OnHandlerBody()
            Try

                Dim lobjObj As IObject
                Dim lobjObjects As IObjectDictionary


                lobjObjects = SPFRequestContext.Instance.QueryRequest.RunByUID(mstrObjectUID)
                If lobjObjects.Count = 0 Then
                    Throw New Exception("Object can not be found in database with UID = '" & mstrObjectUID & "'")
                Else
                    ' If the UID matches more than one object, only the first is used.
                    lobjObj = lobjObjects(0)
                End If

                'Get Event object irrespective of name space
                SPFRequestContext.Instance.QueryRequest.AddQueryInterface("ISQEvent")   'We need to search over different name space to find the event object
                lobjObjects = SPFRequestContext.Instance.QueryRequest.RunByName(mstrEventName)

                Dim lobjEvent As IObject

                If lobjObjects.Count = 0 Then
                    Throw New Exception("Event can not be found in database with Name = '" & mstrEventName & "'")
                Else
                    lobjEvent = lobjObjects(0)
                End If

                'get the workflow template object from the Raise Event object
                lobjObjects = lobjEvent.GetEnd1Relationships().GetRels("SQEventWorkflowTemplate").GetEnd2s()
                Dim lobjTempObj As IObject = Nothing

                If lobjObjects.Count > 0 Then
                    ' Only the first related workflow template is used.
                    lobjTempObj = lobjObjects(0)
                Else
                    Throw New Exception("Workflow template can not be found for Event with Name = '" & mstrEventName & "'")
                End If

                'Create the Workflow template object
                mobjWorkflowTemplate = CType(lobjTempObj.ToInterface("ISPFWorkflowTemplate"), ISPFWorkflowTemplate)

                'Sanity check the given object is valid for the raise event
                Dim lblnFoundClassDef As Boolean = False
                Dim lblnFoundWorkflowItemInterface As Boolean = False

                'Check whether the object's class is in valid classes of Eventual interface
                Dim lobjClassDefObj As IObject = SPFRequestContext.Instance.ProcessCache(QueryTypes.SchemaObj, lobjObj.ClassDefinitionUID)
                Dim lobjClassDef As IClassDef = CType(lobjClassDefObj.ToInterface("IClassDef"), IClassDef)
                Dim lcolRels As IRelDictionary = CType(lobjClassDef, IObject).GetEnd1Relationships().GetRels("Realizes")

                'Find out Eventuals interface
                lobjObjects = lobjTempObj.GetEnd2Relationships().GetRels("SPFInterfaceDefWorkflowTemplate").GetEnd1s()
                ' The object is accepted only if its class Realizes both the interface tied to the
                ' template and ISPFWorkflowItem. If the template has no interface, both flags stay
                ' False and the exception below is thrown.
                If lobjObjects.Count > 0 Then
                    Dim lobjIntDef As IObject = lobjObjects(0)
                    For Each lobjRelObj As IObject In lcolRels
                        Dim lobjIItem As IRel = CType(lobjRelObj.Interfaces("IRel"), IRel)
                        If lobjIItem.GetEnd2.UID = lobjIntDef.UID Then
                            lblnFoundClassDef = True
                        End If

                        'check for Workflow item interface
                        If lobjIItem.GetEnd2.UID = "ISPFWorkflowItem" Then
                            lblnFoundWorkflowItemInterface = True
                        End If
                    Next
                End If

                ' Error if the sender class is not in the list
                If Not lblnFoundClassDef OrElse Not lblnFoundWorkflowItemInterface Then
                    Throw New Exception("Object with Name = '" & lobjObj.Name & "' Class = '" & lobjObj.ClassDefinitionUID & "' is not valid for Workflow Template with Name = '" & lobjTempObj.Name & "'")
                End If

                ' Refactoring Defect 8412
                ' Reading SPFBase.Config of given object
                Dim lcolContainer As ContainerDictionary = Nothing
                If Not String.IsNullOrEmpty(lobjObj.Config) Then
                    lcolContainer = MMSCommonUtilities.GetCreateContainerForConfig(lobjObj.Config, True)
                End If

                ' Default to Root container if SPFBase.Config is empty
                If lcolContainer Is Nothing Then
                    lcolContainer = New ContainerDictionary()
                End If

                'start transaction
                SPFRequestContext.Instance.Transaction.Begin()

                'Create a raised event object
                Dim lstrRusedEventName As String = mstrEventName & "-" & Date.UtcNow.ToShortDateString()
                Dim lobjRaisedEventObj As IObject = lcolContainer.CreateObject("SQRaisedEvent", lstrRusedEventName, lobjEvent.Description, "", Guid.NewGuid().ToString())

                'Finish create the raised event object
                lobjRaisedEventObj.GetClassDefinition().FinishCreate(lobjRaisedEventObj)

                'Creat relation between Machine and Raised event object

                Dim lobjRelMachRaisedEvent As IObject = lcolContainer.CreateRelation("MMSMachineRaisesEvent", lobjObj, lobjRaisedEventObj)

                'Fnish create the method triggered event object
                lobjRelMachRaisedEvent.GetClassDefinition().FinishCreate(lobjRelMachRaisedEvent)

                ' NOTE: Raised event always apply workflow to the sent object even if it is already applied
                ' Get interface ISPFWorkflowItem added to the given object
                If Not lobjObj.Interfaces.Contains("ISPFWorkflowItem") Then
                    ' The interface is added between BeginUpdate and FinishUpdate so the change is
                    ' saved inside the open transaction.
                    lobjObj.BeginUpdate()

                    Dim lobjInterface As IInterface = lobjObj.Interfaces("ISPFWorkflowItem", True)

                    lobjObj.FinishUpdate()

                End If

                'commit transaction
                SPFRequestContext.Instance.Transaction.Commit()

                ' Get workflow item after workflow supported is applied to the given object.
                ' We may have to pass this message on to the client
                Dim lobjWorkflowItemObj As IObject = SPFRequestContext.Instance.QueryRequest.RunByUID(lobjObj.UID)(0)

                ' The object is read again after the commit so that the object passed here carries
                ' the newly added interface.
                Dim lobjWorkflowItem As ISPFObjectWorkflow = WorkflowSupport.AttachWorkflow(Nothing, New List(Of IObject) From {lobjWorkflowItemObj},
                                                                                            mobjWorkflowTemplate, False, Nothing)

                If lobjWorkflowItem IsNot Nothing Then
                    mblnShowInbox = lobjWorkflowItem.HasUserAnyActions(SPFRequestContext.Instance.LoginUser)
                End If

            Catch ex As Exception
                ' Errors are traced and not rethrown. The client still gets a Reply, with
                ' HasAction False unless it was set before the failure.
                Diagnostics.Tracing.Error(Diagnostics.TracingTypes.ServerComponents, ex)
                If SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Rollback()
                End If
            End Try
        End Sub

        Protected Overrides Sub OnSerialize()

            DisableSerializationOfModifiedItems = True

            ' Get the response node for processing
            Dim lobjResponseHeader As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

            ' Add the action flag to the response
            Dim lobjNode As XmlNode = lobjResponseHeader.OwnerDocument.CreateElement("HasAction")
            ' Boolean.ToString writes "True" or "False".
            lobjNode.InnerText = mblnShowInbox.ToString()
            lobjResponseHeader.AppendChild(lobjNode)

        End Sub

#End Region
    End Class
End Namespace
