' Returns the measurement reports of one routine, optionally narrowed to a machine. The request
' gives the UIDs, OnHandlerBody fetches the matching objects and OnSerialize writes them under a
' Reply element.
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Config
Imports SPF.Server.Utilities
Imports System.Xml
Imports SPF.Diagnostics

Imports SPF.Server.Schema.Collections


Public Class MMSGetMeasurementReports
    Inherits ServerAPI
    Dim mstrMMSMachineUID As String
    Dim mstrMMSProgramUID As String
    Dim mobjResults As IObjectDictionary = Nothing

    Protected Overrides Sub OnDeSerialize()
        Dim objXMLHelper As New XMLRequestHelper()
        mstrMMSMachineUID = objXMLHelper.XMLSelectSingleNodeValue("MMSMachine")
        mstrMMSProgramUID = objXMLHelper.XMLSelectSingleNodeValue("MMSProgram")
        'Measurement(Routine) is required
        If String.IsNullOrEmpty(mstrMMSProgramUID) Then
            ' A request without MMSProgram fails before any query runs; MMSMachine may be empty
            ' and is passed through as is.
            Throw New Exception("Routine UID is required for this server API: MMSGetMeasurementReports")
        End If

    End Sub

    Protected Overrides Sub OnHandlerBody()
        ' Results are kept in a field so OnSerialize, which runs later, can write them.
        mobjResults = MMSCommonUtilities.GetReportsForRoutineAndMachine(mstrMMSProgramUID, mstrMMSMachineUID)

    End Sub

    Protected Overrides Sub OnSerialize()
        Dim mobjReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

        ' When the lookup yields Nothing, the reply is an empty Reply element.
        If Not mobjResults Is Nothing Then
            mobjReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(SPFRequestContext.Instance.Serializer.Serialize(mobjResults, New SPF.Server.Components.Core.Serialization.EFXmlSerializationWriter), True))
        End If


    End Sub
End Class
