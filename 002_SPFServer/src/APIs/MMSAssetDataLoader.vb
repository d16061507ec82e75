' Loads one machine status record posted to the server. Deserialization needs a
' MachineStatusRecord root element plus FactoryName and MachineName values, and stores all three
' in fields. The handler passes them to MMSDataLoadingUtilities.ProcessMachineStatusRecord.
' Serialization writes no reply content of its own.
Imports System.Xml
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Utilities
Imports SPF.Server.Context
Imports SPF.Server.Schema.Helpers
Imports SPF.Diagnostics
Imports SPF.Server.Components.Core.Serialization

Namespace APIs
Public Class MMSAssetDataLoader
    Inherits ServerAPI
    Private mnodMachineStatusRecord As XmlNode = Nothing
    Private mstrFactoryName As String = String.Empty
    Private mstrMachineName As String = String.Empty

    Protected Overrides Sub OnDeSerialize()
        ' The XPath is absolute, so the record must be the root element of the request document; a
        ' MachineStatusRecord nested deeper is not found.
        mnodMachineStatusRecord = SPFRequestContext.Instance.Request.SelectSingleNode("/MachineStatusRecord")
        If mnodMachineStatusRecord Is Nothing Then
            Throw New Exception("Machine status record in empty in the request for MMSAssetDataLoader")
        End If

        Dim objRequestHelper As New XMLRequestHelper

        mstrFactoryName = objRequestHelper.XMLSelectSingleNodeValue("FactoryName")
        If String.IsNullOrEmpty(mstrFactoryName) Then
            Throw New Exception("Factory name is not given in the request for MMSAssetDataLoader")
        End If

        mstrMachineName = objRequestHelper.XMLSelectSingleNodeValue("MachineName")
        If String.IsNullOrEmpty(mstrMachineName) Then
            Throw New Exception("Machine name is not given in the request for MMSAssetDataLoader")
        End If
    End Sub

    ''' <summary>
    ''' Uses all three fields set in OnDeSerialize, which throws before this point if any is
    ''' missing. Errors are traced at CoreServerModulesL2 and rethrown, so the request still fails.
    ''' </summary>
    Protected Overrides Sub OnHandlerBody()
        Try
            Dim dataloadUtility As New MMSDataLoadingUtilities
            dataloadUtility.ProcessMachineStatusRecord(mstrFactoryName, mstrMachineName, mnodMachineStatusRecord)
        Catch ex As Exception
            Tracing.Error(TracingTypes.CoreServerModulesL2, ex)
            Throw ex
        End Try
    End Sub

    Protected Overrides Sub OnSerialize()
        ' Only sets the inherited DisableSerializationOfModifiedItems flag; nothing is appended to
        ' the response here.
        DisableSerializationOfModifiedItems = True
    End Sub
End Class
End Namespace
