Imports SPF.Diagnostics
Imports SPF.Server.Components.Core
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Context
Imports SPF.Server.Interfaces
Imports SPF.Server.Interfaces.Workflow
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities
Imports System.ComponentModel.Composition
Imports System.Threading
Imports System.Xml

Namespace Components.Workflow.APIs
    ''' <summary>
    ''' This class is the SPF.SPFAttachWorkflow class with minor modifications
    ''' </summary>
    ''' <remarks>  The workflow item is attached to either the workflow template
    ''' or unaltered copy of the workflow template depending on whether it was modified
    ''' in the UI. The attachment information/contents are set accordingly 
    ''' </remarks>
    Public Class SPFAttachWorkflow
        Inherits ServerAPI

#Region "Public Properties"

        ''' <summary>
        ''' Provides access to attach workflow support methods
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property WorkflowSupport As IAttachWorkflowSupport
            Get
                ' MEF fills mobjWorkflowSupport through the Import attribute. If composition has
                ' not run, the field is Nothing and this access throws.
                Return mobjWorkflowSupport.Value
            End Get
        End Property

        ''' <summary>
        ''' Provides access to the workflow template
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected ReadOnly Property Template As ObjectDictionary
            Get
                Return mobjTemplate
            End Get
        End Property

#End Region

#Region "Private Variables"

        'Flag to check if the template has been altered
        Private mblnAlteredTemplate As Boolean

        'Variable to store either the altered template loaded in this API 
        'or the template which is unaltered
        Private mobjWorkflowTemplate As ISPFWorkflowTemplate

        'When altered this contains the original unaltered template to which the workflow item
        'is attached.
        Private mobjWorkflowUnAlteredTemplate As IObject

        'Variable to store collection of Objects which includes Workflow template Objects,
        ' Relationships and the Interface Defs
        Private mobjTemplate As ObjectDictionary

        'Flag to show Inbox
        Private mblnShowInbox As Boolean = False

        'Flag to check if workflow item needs to be attach to a single object or list of objects
        Private mblnSingleObject As Boolean = False

        'Flag to determine if the process will be completed async
        Private mblnRunAsync As Boolean = False

        'Object that will hold the SPFWorkflowNotification once this service completes execution
        Private mobjNotification As IObject = Nothing

        'Object OBID and DomainUID for the Workflow Notification object that will be used with RunAsync
        Private mstrNotificationOBID As String = Nothing
        Private mstrNotificationDomainUID As String = Nothing

#End Region

#Region "Private Readonly Variables"

        'Attach WorkflowSupport class
        <Import()>
        Private mobjWorkflowSupport As Lazy(Of IAttachWorkflowSupport)

#End Region

#Region "Protected Methods"

        ''' <summary>
        ''' Deserialize the parameters of this API
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDeSerialize()

            Dim objRequest As New XMLRequestHelper
            Dim objTemplate As XmlElement

            ' Two request shapes are handled: a WorkflowTemplate element carrying the template
            ' objects, or else a Container element. Each branch assumes its element is present.
            If objRequest.XMLSelectSingleNode("WorkflowTemplate") IsNot Nothing Then

                'Contains workflow template objects - objects which are 
                'altered in configuration require Attaching workflow to 
                'altered objects
                DeSerializeObjects(objRequest.XMLSelectNodes("WorkflowTemplate").Item(0))

                'Once request is deserialized Workflow template holds the altered workflow template
                mobjWorkflowTemplate = CType(ObjectCollection.GetObjects.Item(0).ToInterface("ISPFWorkflowTemplate"), ISPFWorkflowTemplate)


                mblnAlteredTemplate = False

            Else
                'Retrieve container element
                'The container element includes the workflowTemplate Objects and the templates
                'if any which maybe unaltered and thus not sent in the request
                objTemplate = CType(objRequest.XMLSelectNodes("Container").Item(0), XmlElement)

                'Replace the UIDs in the passed XMLNode with the proper UIDs
                MMSCommonUtilities.ReplaceUIDs(objTemplate)

                'Instantiate Relationship and Objects on the Graph.  
                MMSCommonUtilities.InstantiateWorkflowObjsAndRels(objTemplate, mobjTemplate, mobjWorkflowTemplate)

                'mobjWorkflowTemplate contains this Template Object which is the unaltered Workflow template
                mobjWorkflowUnAlteredTemplate = SPFRequestContext.Instance.QueryRequest.GetObjectByOBIDAndDomain(objTemplate.SelectSingleNode("SPFWorkflow/IObject").Attributes("OBID").Value, _
                                                              objTemplate.SelectSingleNode("SPFWorkflow/IObject").Attributes("DomainUID").Value)

                mblnAlteredTemplate = True
            End If

            ' An Objects element selects the multi-object path. Without it, a single Object
            ' element is expected.
            Dim objRequestObjects As System.Xml.XmlNode = objRequest.XMLSelectSingleNode("Objects")
            'A request can be for single object or list of objects

            If objRequestObjects Is Nothing Then
                DeSerializeObject(objRequest.XMLSelectSingleNode("Object"))
                mblnSingleObject = True
            Else
                DeSerializeObjects(objRequestObjects)
                mblnSingleObject = False
            End If

            ' Check if we need to RunAsync
            Dim strRunAsync As String = objRequest.XMLSelectSingleNodeValue("RunAsync")

            ' RunAsync is on only for the text "true" in any letter case. An absent, blank or
            ' other value leaves it off.
            If Not String.IsNullOrWhiteSpace(strRunAsync) Then
                If strRunAsync.ToUpper = "TRUE" Then
                    mblnRunAsync = True
                End If
            End If

            ' These are only present on the re-sent async request. They tie that second run to the
            ' notification created by the first call.
            mstrNotificationOBID = objRequest.XMLSelectSingleNodeValue("NotificationOBID")
            mstrNotificationDomainUID = objRequest.XMLSelectSingleNodeValue("NotificationDomainUID")


        End Sub  'OnDeserialize


        ''' <summary>
        ''' OnProcessContent - Attach the workflow item to the object(s) context
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub OnHandlerBody()

            Try
                Dim objObjWf As ISPFObjectWorkflow = Nothing

                Dim objConfigurationManager As SPFConfiguration = SPFRequestContext.Instance.CreateConfiguration

                ' On the async path this call only creates the notification and re-sends the same
                ' request with RunAsync off. The actual attach runs in that second request, and
                ' this call returns at once.
                If mblnRunAsync Then

                    ' Determine the count of objects used to attach this workflow
                    Dim lngCount As Integer = 0

                    If mblnSingleObject Then
                        ' This count is passed to CreateWorkflowNotification as the number of
                        ' objects covered.
                        lngCount = 1
                    Else
                        lngCount = ObjectCollection.GetObjects.Count
                    End If

                    ' Create the parent notification where we'll track completion status
                    SPFRequestContext.Instance.Transaction.Begin()
                    Dim strName As String = WorkflowSupport.GenerateNotificationName(objConfigurationManager.GetCurrentConfig().Name)
                    Dim strDescription As String = WorkflowSupport.GenerateNotificationDescription(objConfigurationManager.GetCurrentConfig().Name)
                    mobjNotification = WorkflowSupport.CreateWorkflowNotification(strName, strDescription, lngCount)

                    ' Save the notification so WorkflowQueueProcessor has something to update
                    SPFRequestContext.Instance.Transaction.Commit()

                    ' Register our notification to return
                    Dim objRequest As New SPF.SimpleRequest(SPFRequestContext.Instance.GetServerRequestURL, SPFRequestContext.Instance.SessionID, "VBCLIENT")
                    ' The notification was committed above, so the second request can load it by
                    ' OBID and DomainUID. The whole original request XML is copied, so the same
                    ' template and objects are deserialized again.
                    objRequest.Request.InnerXml = SPFRequestContext.Instance.Request.OuterXml

                    ' Add notification to request - so we can track/monitor this notification for final completion state
                    objRequest.AddQueryElement("NotificationOBID", mobjNotification.OBID)
                    objRequest.AddQueryElement("NotificationDomainUID", mobjNotification.DomainUID)

                    ' Also, we need to turn off RunAsync
                    Dim xmlRunAsync As System.Xml.XmlElement = CType(objRequest.Request.SelectSingleNode("/Query/RunAsync"), XmlElement)
                    ' Switching RunAsync off in the copy is what stops the second request from
                    ' spawning another one. This relies on the element being at /Query/RunAsync;
                    ' otherwise xmlRunAsync is Nothing and this line throws.
                    xmlRunAsync.InnerText = "False"

                    ' Now execute the async query
                    objRequest.ExecuteAsync()

                Else

                    ' Retrieve notification if present
                    If Not String.IsNullOrEmpty(mstrNotificationOBID) AndAlso Not String.IsNullOrEmpty(mstrNotificationDomainUID) Then

                        ' Both values are needed. With either one missing, AttachWorkflow receives
                        ' Nothing for the notification.
                        mobjNotification = SPFRequestContext.Instance.QueryRequest.GetObjectByOBIDAndDomain(mstrNotificationOBID, mstrNotificationDomainUID)

                    End If

                    If mblnSingleObject Then
                        'wf was attached to a single object (could be the first object of the object collection)

                        'Retrieve the object again in case it already has a workflow attached (e.g. sub-workflow)
                        Dim objRetrievedObject As IObject = SPFRequestContext.Instance.QueryRequest.RunByUID(ObjectItem.GetObject.UID)(0)

                        objObjWf = WorkflowSupport.AttachWorkflow(mobjNotification, New List(Of IObject) From {objRetrievedObject}, mobjWorkflowTemplate, mblnAlteredTemplate, mobjWorkflowUnAlteredTemplate)

                    Else
                        ' Wf was attached to a object collection
                        ' Workflow would have attached for each of the objects 
                        ' return 1 workflow In objObjWf
                        Dim objCollection As IObjectDictionary = ObjectCollection.GetObjects
                        Dim objRetrievedObjects As List(Of IObject) = New List(Of IObject)
                        objRetrievedObjects.AddRange(objCollection)

                        objObjWf = WorkflowSupport.AttachWorkflow(mobjNotification, objCollection, mobjWorkflowTemplate, mblnAlteredTemplate, mobjWorkflowUnAlteredTemplate)

                    End If

                    'We need to process all rollbacks of the newly created objects
                    If Not mobjTemplate Is Nothing Then
                        Dim objTemplateEnumerator As IObjectEnumerator = mobjTemplate.GetEnumerator
                        While objTemplateEnumerator.MoveNext
                            ' This runs after AttachWorkflow, which still uses these in-memory
                            ' template objects. mobjTemplate is only filled on the Container path.
                            objTemplateEnumerator.Value.RollBack()
                        End While
                    End If

                    ' Check if there is a current UserAction in the workflow
                    If mobjNotification Is Nothing AndAlso Not objObjWf Is Nothing Then
                        ' HasAction is only computed for a synchronous call without a
                        ' notification. Both legs of an async run answer False.
                        mblnShowInbox = objObjWf.HasUserAnyActions(SPFRequestContext.Instance.LoginUser)
                    End If

                End If ' Run Async check

            Catch ex As Exception
                ' Only a still-open transaction is rolled back, such as the notification creation
                ' on the async path.
                If SPFRequestContext.Instance.Transaction.InTransaction Then SPFRequestContext.Instance.Transaction.Rollback()
                Throw New SPFException(1329L, "There was an error updating the database", ex)

            End Try

        End Sub

        ''' <summary>
        ''' This method gets called at the end of the request processing, to serialize the response 
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub OnSerialize()

            Dim objReply As XmlNode
            objReply = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

            'Set HasAction
            Dim xmlNode As XmlNode = objReply.OwnerDocument.CreateElement("HasAction")
            ' Boolean.ToString writes "True" or "False".
            xmlNode.InnerText = mblnShowInbox.ToString
            objReply.AppendChild(xmlNode)

        End Sub  'OnSerialize

#End Region

    End Class
End Namespace
