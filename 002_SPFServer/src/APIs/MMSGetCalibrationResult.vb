' Returns calibration results for one machine within a date range. Deserialization requires
' MachineUID, StartDate and EndDate. The handler turns configuration off and passes the three
' strings to MMSDBQueryUtilities.GetCalibrationResult. Serialization writes the resulting objects
' under a Reply element with the EF XML writer.
Imports System.Xml
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Utilities
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Helpers
Imports SPF.Diagnostics
Imports SPF.Core.Exceptions
Imports SPF.Server.Runtime
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Interface.Generated

Namespace APIs
Public Class MMSGetCalibrationResult
    Inherits ServerAPI
    ''' <summary>
    ''' All three fields are set only in OnDeSerialize, which throws if any is empty, so the handler
    ''' receives non-empty values.
    ''' </summary>
    Private mstrMachineUID As String = String.Empty
    ''' <summary>
    ''' Dates stay as the strings from the request; they are neither parsed nor range-checked here,
    ''' and reach the query as given.
    ''' </summary>
    Private mstrStartDate As String = String.Empty
    Private mstrEndDate As String = String.Empty

    Private mobjResults As IObjectDictionary = Nothing

    Protected Overrides Sub OnDeSerialize()
        Dim mobjXMLRequestHelper As New XMLRequestHelper

        ' ----------------------------------------------------------------------
        ' Machine UID
        ' ----------------------------------------------------------------------
        mstrMachineUID = mobjXMLRequestHelper.XMLSelectSingleNodeValue("MachineUID")
        If String.IsNullOrEmpty(mstrMachineUID) Then
            Throw New Exception("Machine UID is not given in the request for MMSGetCalibrationResult")
        End If

        ' ----------------------------------------------------------------------
        ' Start Date
        ' ----------------------------------------------------------------------
        mstrStartDate = mobjXMLRequestHelper.XMLSelectSingleNodeValue("StartDate")
        If String.IsNullOrEmpty(mstrStartDate) Then
            Throw New Exception("Report start date is not given in the request for MMSGetCalibrationResult")
        End If

        ' ----------------------------------------------------------------------
        ' End Date
        ' ----------------------------------------------------------------------
        mstrEndDate = mobjXMLRequestHelper.XMLSelectSingleNodeValue("EndDate")
        If String.IsNullOrEmpty(mstrEndDate) Then
            Throw New Exception("Report end date is not given in the request for MMSGetCalibrationResult")
        End If
    End Sub

    Protected Overrides Sub OnHandlerBody()
        ' Set flag to indicate business rules should not be applied
        SPFRequestContext.Instance.IgnoreConfiguration = True

        Dim mobjDBQueryUtilities As New MMSDBQueryUtilities
        ' The result is kept in mobjResults, which OnSerialize checks for Nothing before writing.
        mobjResults = mobjDBQueryUtilities.GetCalibrationResult(mstrMachineUID, mstrStartDate, mstrEndDate)
    End Sub

    Protected Overrides Sub OnSerialize()
        Dim objReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

        ' When the query returns Nothing, the reply is an empty Reply element rather than an
        ' error.
        If mobjResults IsNot Nothing Then
            Dim pobjEFSerializationWriter As New EFXmlSerializationWriter
            Dim objSerializedResult As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(mobjResults, pobjEFSerializationWriter)
            ' ImportNode with deep set to True copies the serialized element and all its
            ' descendants into the response document before they are appended.
            objReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(objSerializedResult, True))
        End If
    End Sub
End Class
End Namespace
