Imports SPF.Server.Components
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities
Imports System.Xml.XPath
Imports SPF.Server.Context

Namespace APIs
    ''' <summary>
    ''' Synchronizes the pulse sensors attached to a machine with a list of sensor nodes in the
    ''' request. OnDeSerialize captures the machine UID and the MMSPulseSensor nodes. OnHandlerBody
    ''' finds the machine, opens a transaction, gets the data container of the machine's factory and
    ''' dispatches on mstrManageType to add, remove or reconcile sensor relationships, committing at
    ''' the end and rolling back on any error. AddSensor reuses a sensor found by name or builds one
    ''' through CreateSensor, then links it to the machine. OnSerialize writes nothing, so callers
    ''' get no data back.
    ''' </summary>
    Public Class MMSManageHubData
        Inherits ServerAPI

#Region "Region Data Members"
        Private mstrMachineUID As String = String.Empty
        ''' <summary>
        ''' Compared upper-cased against ADD, REMOVE and UPDATE. Its initial value selects
        ''' UpdateSensors; any other text does no work but the transaction is still committed.
        ''' </summary>
        Private mstrManageType As String = "Update"
        ''' <summary>
        ''' Each node is read for an IObject child with a Name attribute and an IMMSPulseSensor
        ''' child with hub id, sensor id and type attributes. A node missing a required child or
        ''' attribute makes the lookups throw a NullReferenceException, which the handler turns into
        ''' an SPFException.
        ''' </summary>
        Private mnodeSensors As System.Xml.XmlNodeList = Nothing

#End Region

#Region "Region Overrides"

        Protected Overrides Sub OnDeSerialize()
            Dim llaXMLHelper As New XMLRequestHelper

            mstrMachineUID = llaXMLHelper.XMLSelectSingleNodeValue("MachineUID")
            mnodeSensors = llaXMLHelper.XMLSelectNodes("/MMSPulseSensor")
        End Sub


        Protected Overrides Sub OnHandlerBody()

            Try
                Dim lobjMachine As IObject = Nothing

                ' RunByUID can return several objects; only the first is used. An empty result
                ' aborts before any transaction starts.
                Dim lcolMachines As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(mstrMachineUID)
                If lcolMachines.Count > 0 Then
                    lobjMachine = lcolMachines(0)
                Else
                    Throw New Exception("Can not find machine with UID=" & mstrMachineUID)
                End If

                If lobjMachine IsNot Nothing Then
                    ' The factory lookup and every sensor change run in one transaction, so a
                    ' failure part way through rolls back sensors and relationships already
                    ' created in this request.
                    SPFRequestContext.Instance.Transaction.Begin()

                    Dim lobjFactory As IObject = MMSCommonUtilities.GetFactoryForObject(lobjMachine)
                    ' New sensors and relationships are created in the container of the machine's
                    ' factory.
                    Dim lobjMMSDataContainer As ContainerDictionary = MMSCommonUtilities.GetCreateContainerForConfig(lobjFactory, True)

                    If mstrManageType.ToUpper = "ADD" Then
                        AddSendors(lobjMMSDataContainer, lobjMachine)
                    ElseIf mstrManageType.ToUpper = "REMOVE" Then
                        RemoveSensors(lobjMMSDataContainer, lobjMachine)
                    ElseIf mstrManageType.ToUpper = "UPDATE" Then
                        UpdateSensors(lobjMMSDataContainer, lobjMachine)
                    End If

                    SPFRequestContext.Instance.Transaction.Commit()
                End If

            Catch ex As Exception
                ' The InTransaction check covers failures raised before Begin, such as a machine
                ' that was not found, where there is nothing to roll back.
                If SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Rollback()
                End If
                ' Every failure, including a missing machine, reaches the caller as SPFException
                ' 1329, with the original exception kept as the inner exception.
                Throw New SPFException(1329, "There was an error updating the database", ex)
            End Try
        End Sub


        ''' <summary>
        ''' Reconciles in two passes, matching sensors by Name. The first pass adds each requested
        ''' sensor that has no current relationship. The second pass deletes each current
        ''' relationship whose end-2 sensor is not in the request. For example, current {A,B} and
        ''' request {B,C} adds C, deletes the A relationship and leaves B untouched. Only
        ''' relationships are deleted; the sensor objects remain.
        ''' </summary>
        Private Sub UpdateSensors(ByVal lobjMMSDataContainer As ContainerDictionary, ByVal pobjMachine As IObject)
            Dim lcolCurrentSensors As IRelDictionary = pobjMachine.GetEnd1Relationships.GetRels("MMSMachinePulseSensor")

            For Each lnodeSensor As System.Xml.XmlNode In mnodeSensors
                Dim lstrName As String = lnodeSensor.SelectSingleNode("IObject").Attributes.GetNamedItem("Name").Value

                Dim lblnFound As Boolean = False
                For Each lobjSensorObj As IObject In lcolCurrentSensors
                    Dim lobj As IObject = DirectCast(lobjSensorObj.Interfaces("IRel"), IRel).GetEnd2

                    ' Only the name is compared, so a sensor whose hub id, sensor id or type
                    ' changed is not updated while its name still matches.
                    If lobj.Name = lstrName Then
                        lblnFound = True
                        Exit For
                    End If
                Next

                If Not lblnFound Then
                    AddSensor(lobjMMSDataContainer, pobjMachine, lnodeSensor)
                End If
            Next

            For Each lobjSensorObj As IObject In lcolCurrentSensors
                Dim lblnFound As Boolean = False

                For Each lnodeSensor As System.Xml.XmlNode In mnodeSensors
                    Dim lstrName As String = lnodeSensor.SelectSingleNode("IObject").Attributes.GetNamedItem("Name").Value

                    If lstrName = DirectCast(lobjSensorObj.Interfaces("IRel"), IRel).GetEnd2.Name Then
                        lblnFound = True
                        Exit For
                    End If
                Next

                If Not lblnFound Then
                    'The record is not more needed so remove it
                    lobjSensorObj.BeginUpdate()
                    lobjSensorObj.Delete()
                    lobjSensorObj.FinishUpdate()
                End If
            Next

        End Sub

        ''' <summary>
        ''' Deletes each current relationship whose end-2 sensor name equals a requested name.
        ''' Requested names with no match are ignored, and the sensor objects themselves are kept.
        ''' </summary>
        Private Sub RemoveSensors(ByVal pobjMMSDataContainer As ContainerDictionary, ByVal pobjMachine As IObject)
            Dim lcolCurrentSensors As IRelDictionary = pobjMachine.GetEnd1Relationships.GetRels("MMSMachinePulseSensor")

            For Each lnodeSensor As System.Xml.XmlNode In mnodeSensors
                Dim lstrName As String = lnodeSensor.SelectSingleNode("IObject").Attributes.GetNamedItem("Name").Value

                For Each lobjSensorObj As IObject In lcolCurrentSensors
                    Dim lobj As IObject = DirectCast(lobjSensorObj.Interfaces("IRel"), IRel).GetEnd2

                    If lobj.Name = lstrName Then
                        'The record is not more needed so remove it
                        lobjSensorObj.BeginUpdate()
                        lobjSensorObj.Delete()
                        lobjSensorObj.FinishUpdate()
                    End If
                Next
            Next

        End Sub

        ''' <summary>
        ''' Adds one relationship per request node without checking for an existing link, so ADD for
        ''' a sensor already linked to the machine creates a second relationship.
        ''' </summary>
        Private Sub AddSendors(ByVal pobjMMSDataContainer As ContainerDictionary, ByVal pobjMachine As IObject)

            For Each lnodeSensor As System.Xml.XmlNode In mnodeSensors
                AddSensor(pobjMMSDataContainer, pobjMachine, lnodeSensor)
            Next

        End Sub


        ''' <summary>
        ''' Looks the sensor up by its IObject Name with the query narrowed to IMMSPulseSensor. The
        ''' first match is reused; otherwise a new sensor is built from the node's attributes. In
        ''' both cases a new MMSMachinePulseSensor relationship is created with the machine as end 1
        ''' and the sensor as end 2, then finished.
        ''' </summary>
        Private Sub AddSensor(ByVal pobjMMSDataContainer As ContainerDictionary, ByVal pobjMachine As IObject, ByVal pobjSensorNode As System.Xml.XmlNode)
            Dim lobjSensor As IObject = Nothing
            Dim lstrUniqueName As String = pobjSensorNode.SelectSingleNode("IObject").Attributes.GetNamedItem("Name").Value

            'Check if the sensor is defined with the same unique name
            SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSPulseSensor")
            Dim lcolSensorObjs As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName(lstrUniqueName)

            If lcolSensorObjs.Count > 0 Then
                lobjSensor = lcolSensorObjs(0)
            End If

            If lobjSensor Is Nothing Then
                'If the sensor does not exist, add it
                Dim lstrUID As String = String.Empty
                ' UID and MMSPulseSensorName are optional and default to empty. Hub id, sensor id
                ' and type are read without a null check, so a new sensor needs all three.
                If pobjSensorNode.SelectSingleNode("IObject").Attributes.GetNamedItem("UID") IsNot Nothing Then
                    lstrUID = pobjSensorNode.SelectSingleNode("IObject").Attributes.GetNamedItem("UID").Value
                End If

                Dim lstrPulseSensorName As String = String.Empty
                If pobjSensorNode.SelectSingleNode("IMMSPulseSensor").Attributes.GetNamedItem("MMSPulseSensorName") IsNot Nothing Then
                    lstrPulseSensorName = pobjSensorNode.SelectSingleNode("IMMSPulseSensor").Attributes.GetNamedItem("MMSPulseSensorName").Value
                End If

                lobjSensor = CreateSensor(pobjMMSDataContainer, lstrUID, lstrUniqueName, lstrPulseSensorName, pobjSensorNode.SelectSingleNode("IMMSPulseSensor").Attributes.GetNamedItem("MMSPulseHubId").Value, _
                                    pobjSensorNode.SelectSingleNode("IMMSPulseSensor").Attributes.GetNamedItem("MMSPulseSensorId").Value, _
                                    pobjSensorNode.SelectSingleNode("IMMSPulseSensor").Attributes.GetNamedItem("MMSPulseSensorType").Value)
            End If

            'Assaign sensor to the machine
            Dim lobjRel As IObject = pobjMMSDataContainer.CreateRelation("MMSMachinePulseSensor", pobjMachine, lobjSensor)
            lobjRel.GetClassDefinition().FinishCreate(lobjRel)

        End Sub


        ''' <summary>
        ''' An empty or missing UID is replaced with a new GUID string, while a supplied UID is
        ''' kept. The sensor name is set only when given; hub id, sensor id and type are always set
        ''' before FinishCreate completes the object.
        ''' </summary>
        Private Function CreateSensor(ByVal pobjMMSDataContainer As ContainerDictionary, ByVal pstrUID As String, ByVal pstrName As String, ByVal pstrPulseSensorName As String, ByVal pstrMMSPulseHubId As String, ByVal pstrMMSPulseSensorId As String, ByVal pstrMMSPulseSensorType As String) As IObject
            Dim lstrUID As String = pstrUID
            If String.IsNullOrEmpty(pstrUID) Then
                lstrUID = System.Guid.NewGuid().ToString
            End If

            Dim lobjSensorObj As IObject = pobjMMSDataContainer.CreateObject("MMSPulseSensor", pstrName, "", "", lstrUID)
            If Not String.IsNullOrEmpty(pstrPulseSensorName) Then
                lobjSensorObj.Interfaces("IMMSPulseSensor").Properties("MMSPulseSensorName").SetValue(pstrPulseSensorName)
            End If

            lobjSensorObj.Interfaces("IMMSPulseSensor").Properties("MMSPulseHubId").SetValue(pstrMMSPulseHubId)
            lobjSensorObj.Interfaces("IMMSPulseSensor").Properties("MMSPulseSensorId").SetValue(pstrMMSPulseSensorId)
            lobjSensorObj.Interfaces("IMMSPulseSensor").Properties("MMSPulseSensorType").SetValue(pstrMMSPulseSensorType)
            lobjSensorObj.GetClassDefinition().FinishCreate(lobjSensorObj)

            Return lobjSensorObj
        End Function

        ''' <summary>
        ''' Writes nothing to the response, so a successful call returns no sensor data.
        ''' </summary>
        Protected Overrides Sub OnSerialize()
        End Sub


#End Region

    End Class
End Namespace
