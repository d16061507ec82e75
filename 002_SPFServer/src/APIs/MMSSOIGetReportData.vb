Imports SPF.Server.DataAccess
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Schema
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Components.Core.Schema.Interface.Generated
Imports SPF.Server.Context
Imports SPF.Server.Utilities
Imports SPF.Server.Schema.Model
Imports System.Xml
Imports System.Timers
Imports SPF.Diagnostics
Imports SPF.Server.Schema.Collections

Namespace APIs
''' <summary>
''' Returns the program execution records of one program on one machine, optionally bounded by
''' dates, expanded through the SOI report graph.
''' </summary>
Public Class MMSSOIGetReportData

    Inherits ServerAPI
    Private mstrProgramUID As String = ""
    Private mstrMachineUID As String = ""

    Private mstrStartDate As String = ""
    Private mstrEndDate As String = ""
    Private mstrSerialNo As String = ""

    Private mstrGraphDefUIDForData As String = "DGD_MMSSOIReportGraph"
    Private mcolSOIDataResult As StructuredObjectCollection

    Protected Overrides Sub OnDeSerialize()
        Dim objXMLRequestHelper As New XMLRequestHelper()
        mstrProgramUID = objXMLRequestHelper.XMLSelectSingleNodeValue("ProgramUID")
        ' Program and machine UIDs are mandatory; a missing one fails the request in
        ' deserialization.
        If mstrProgramUID = "" Then
            Throw New Exception("Program UID is not provided in the request for MMSSOIGetReportData")
        End If

        mstrMachineUID = objXMLRequestHelper.XMLSelectSingleNodeValue("MachineUID")
        If mstrMachineUID = "" Then
            Throw New Exception("Machine UID is not provided in the request for MMSSOIGetReportData")
        End If


        ' The dates are optional and unvalidated. They are passed on as raw strings, so their
        ' format is whatever the record lookup accepts.
        mstrStartDate = objXMLRequestHelper.XMLSelectSingleNodeValue("StartDate")
        mstrEndDate = objXMLRequestHelper.XMLSelectSingleNodeValue("EndDate")
        mstrSerialNo = objXMLRequestHelper.XMLSelectSingleNodeValue("SerialNo")

    End Sub

    Protected Overrides Sub OnHandlerBody()
        ' The caller's IgnoreConfiguration value is saved so it can be put back on both exit paths
        ' below.
        Dim bIgnoreConfiguration As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
        Try
            Dim objTimer As New StopWatch()
            objTimer.Start()
            SPFRequestContext.Instance.IgnoreConfiguration = True

            Dim strSerialNo As String = mstrSerialNo
            ' The records are selected by program, machine and the raw date strings, with
            ' configuration filtering off.
            Dim objDic As IObjectDictionary = MMSCommonUtilities.GetProgramExecuteRecordsForMachine(mstrProgramUID, mstrMachineUID, mstrStartDate, mstrEndDate)
            ' With no records, mcolSOIDataResult stays Nothing and OnSerialize sends an empty
            ' collection.
            If objDic.Count > 0 Then
                Dim objCol As New StructuredObjectCollection()
                objCol.AddRange(objDic)
                SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(objCol)
                mcolSOIDataResult = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(mstrGraphDefUIDForData, False)
            End If
            objTimer.Stop()
            Tracing.Info(TracingTypes.Application, "Time elapsed for Server API MMSSOIGetReportData: " & objTimer.ToString)
            ' This restores the setting on the success path; the Catch restores it on the failure
            ' path. There is no Finally, so any new exit path must restore it too.
            SPFRequestContext.Instance.IgnoreConfiguration = bIgnoreConfiguration
        Catch ex As Exception
            SPFRequestContext.Instance.IgnoreConfiguration = bIgnoreConfiguration
            Tracing.Error(TracingTypes.Application, ex)
            Throw ex
        End Try
    End Sub

    Protected Overrides Sub OnSerialize()
        Dim objReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
        If mcolSOIDataResult Is Nothing Then
            mcolSOIDataResult = New StructuredObjectCollection()
        End If

        Dim objResult As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(mcolSOIDataResult, New ExpandGraphSerializationWriter())
        objReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(objResult, True))
    End Sub
End Class
End Namespace
