' Stores one sensor reading for a machine on that machine's pulse-data object. OnDeSerialize
' copies the machine UID, data type and sensor value from the request into fields. OnHandlerBody
' finds the machine in the MMSCore domain and maps the data type to an interface and property
' pair. LoadPulseData then updates the pulse-data object already related to the machine, or
' creates one and relates it, inside its own transaction. Errors are traced and rolled back rather
' than rethrown, and OnSerialize writes nothing into the reply.
Imports SPF.Diagnostics
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.DataAccess
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities

Namespace APIs
Public Class MMSPulseSendData
    Inherits ServerAPI

    ''' <summary>
    ''' These three fields are filled by OnDeSerialize and read by OnHandlerBody; the data type
    ''' decides which pulse property receives the sensor value.
    ''' </summary>
    Private mstrDataType As String = String.Empty
    Private mstrMachineUID As String = String.Empty
    Private mstrSensorValue As String = String.Empty

    Protected Overrides Sub OnDeSerialize()
        Dim objXMLHelper As New XMLRequestHelper
        mstrMachineUID = objXMLHelper.XMLSelectSingleNodeValue("MachineUID")
        mstrDataType = objXMLHelper.XMLSelectSingleNodeValue("DataType")
        mstrSensorValue = objXMLHelper.XMLSelectSingleNodeValue("SensorValue")
    End Sub

    Protected Overrides Sub OnHandlerBody()
        Try
            ' The machine is looked up by UID only within the MMSCore domain; if none is found,
            ' the exception below is caught further down, so nothing is written.
            Dim pobjMachine As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain(mstrMachineUID, "MMSCore")
            Dim pstrSensorValue As String = mstrSensorValue
            If pobjMachine Is Nothing Then
                Throw New Exception("Unable to find a Machine for the Pulse data")
            End If
            ' Both sides are upper-cased, so matching ignores case: "temperature", "Temperature"
            ' and "TEMPERATURE" all take the IMMSPulseT0 branch. Each type names an interface and
            ' a property that is the interface name without its leading I.
            Select Case mstrDataType.ToUpper
                Case "Temperature".ToUpper
                    LoadPulseData(pobjMachine, "IMMSPulseT0", "MMSPulseT0", pstrSensorValue)
                Case "Humidity".ToUpper
                    LoadPulseData(pobjMachine, "IMMSPulseH0", "MMSPulseH0", pstrSensorValue)
                Case "Velocity".ToUpper
                    LoadPulseData(pobjMachine, "IMMSPulseG0", "MMSPulseG0", pstrSensorValue)
                Case "Crash".ToUpper
                    LoadPulseData(pobjMachine, "IMMSPulseG1", "MMSPulseG1", pstrSensorValue)
                Case "Event".ToUpper
                    LoadPulseData(pobjMachine, "IMMSPulseS0", "MMSPulseS0", pstrSensorValue)
                Case "Error".ToUpper
                    LoadPulseData(pobjMachine, "IMMSPulseU0", "MMSPulseU0", pstrSensorValue)
                ' An unrecognised type is only traced as a warning; no transaction has been opened
                ' yet, so the request completes with no data change.
                Case Else
                    Tracing.Warning(TracingTypes.MMS, "Unhandled pulse data type: " & Me.mstrDataType)
            End Select
        Catch ex As Exception
            ' The error is logged and the transaction is rolled back if LoadPulseData had begun
            ' one; the exception is not rethrown, so the caller still gets a normal reply.
            Tracing.Error(TracingTypes.MMS, ex)
            If (SPFRequestContext.Instance.Transaction.InTransaction) Then SPFRequestContext.Instance.Transaction.Rollback()
        End Try


    End Sub

    Protected Overrides Sub OnSerialize()
    End Sub

    ''' <summary>
    ''' Writes one sensor value onto the machine's pulse-data object, creating the object and its
    ''' MMSMachinePulseData relation on first use; the begin and commit here bound the change.
    ''' </summary>
    Private Sub LoadPulseData(ByVal pobjMachine As IObject, ByVal pstrSensorInterface As String, ByVal pstrSensorProperty As String, ByVal pstrSensorValue As String)
        Dim pobjPulseData As IObject = Nothing
        Dim pobjFactory As IObject = MMSCommonUtilities.GetFactoryForObject(pobjMachine)
        ' The factory is resolved before the transaction begins, so a failure here leaves no
        ' transaction open.
        If pobjFactory Is Nothing Then Throw New Exception("Unable to resolve the factory scope for machine: " & pobjMachine.Name & " in with scope UID: " & pobjMachine.Config)
        ' The container is used only in the create branch below.
        Dim pdicContainer As ContainerDictionary = MMSCommonUtilities.GetCreateContainerForConfig(pobjFactory, True)
        SPFRequestContext.Instance.Transaction.Begin()
        ' Existing pulse data is found through MMSMachinePulseData relationships in which the
        ' machine is end 1.
        Dim pdicMMSPulseDatas As IObjectDictionary = pobjMachine.GetEnd1Relationships.GetRels("MMSMachinePulseData").GetEnd2s
        If pdicMMSPulseDatas.Count > 0 Then
            ' Only the first related object is updated; any further related pulse-data objects are
            ' left as they are.
            pobjPulseData = pdicMMSPulseDatas.Item(0)
            pobjPulseData.BeginUpdate()
            ' Only the one property for this data type is set, so readings stored earlier for
            ' other types stay on the object.
            pobjPulseData.Interfaces(pstrSensorInterface, True).Properties(pstrSensorProperty).SetValue(pstrSensorValue)
            pobjPulseData.FinishUpdate()
        Else
            'Create Machine Pulse Data
            pobjPulseData = pdicContainer.CreateObject("MMSPulseData", pobjMachine.Name, "", "", "")
            pobjPulseData.Interfaces(pstrSensorInterface, True).Properties(pstrSensorProperty).SetValue(pstrSensorValue)
            pobjPulseData.GetClassDefinition.FinishCreate(pobjPulseData)
            Tracing.Info(TracingTypes.MMS, "Created Machine pulse data object for Machine: " & pobjMachine.Name)
            Dim pobjMMSMachinePulseData As IObject = pdicContainer.CreateRelation("MMSMachinePulseData", pobjMachine, pobjPulseData)
            pobjMMSMachinePulseData.GetClassDefinition.FinishCreate(pobjMMSMachinePulseData)
            Tracing.Info(TracingTypes.MMS, "Related pulse data object with machine " & pobjMachine.Name)
        End If
        
        ' One commit covers either branch: the update, or the object plus its relation.
        SPFRequestContext.Instance.Transaction.Commit()
    End Sub
End Class
End Namespace
