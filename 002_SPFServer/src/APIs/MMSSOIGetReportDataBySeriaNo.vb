Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Relational
Imports SPF.Server.Components
Imports System.Xml
Imports SPF.Server.Components.Core
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.DataStructure
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Interfaces
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities
Imports SPF.Server.DataAccess
Imports SPF.Server.Context

Namespace APIs
    ''' <summary>
    ''' Returns the reports recorded for one program on one machine that carry a given serial
    ''' number, with each report's files attached. OnDeSerialize requires the program UID, machine
    ''' UID and serial number. OnHandlerBody fetches the program execute records and builds a
    ''' temporary edge definition that walks from each record to its reports, filtered by serial
    ''' number. It then queries the file composition relations and nests the files as children of
    ''' each report. OnSerialize writes the structured collection under a Reply element, and
    ''' IgnoreConfiguration is switched on during the handler and restored on both the success and
    ''' error paths.
    ''' </summary>
    Public Class MMSSOIGetReportDataBySeriaNo
        Inherits ServerAPI

#Region "Variables"
        Private mstrProgramUID As String = String.Empty
        Private mstrMachineUID As String = String.Empty
        Private mstrSerialNo As String = String.Empty

        ''' <summary>
        ''' Both dictionaries are filled in OnHandlerBody; only the structured collection below is
        ''' serialized.
        ''' </summary>
        Private mobjReports As IObjectDictionary = Nothing
        Private mobjFiles As IObjectDictionary = Nothing

        Private mobjReportsStructCollection As StructuredObjectCollection = Nothing
#End Region

#Region "Override Methods"
        Protected Overrides Sub OnDeSerialize()

            Dim lobjXMLHelper As XMLRequestHelper = New XMLRequestHelper
            mstrProgramUID = lobjXMLHelper.XMLSelectSingleNodeValue("ProgramUID")

            If mstrProgramUID = "" Then
                Throw New Exception("Program UID is not provided in the request for MMSSOIGetReportDataBySeriaNo")
            End If

            mstrMachineUID = lobjXMLHelper.XMLSelectSingleNodeValue("MachineUID")

            If mstrMachineUID = "" Then
                Throw New Exception("Machine UID is not provided in the request for MMSSOIGetReportDataBySeriaNo")
            End If

            mstrSerialNo = lobjXMLHelper.XMLSelectSingleNodeValue("SerialNo")

            If mstrSerialNo = "" Then
                Throw New Exception("Serial No is not provided in the request for MMSSOIGetReportDataBySeriaNo")
            End If

        End Sub

        Protected Overrides Sub OnHandlerBody()
            ' Saved so the normal path and the Catch can both put the caller's setting back.
            Dim lblnIgnoreConfiguration As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
            Try
                Dim lobjStopWatch As New Timers.StopWatch
                lobjStopWatch.Start()

                SPFRequestContext.Instance.IgnoreConfiguration = True

                Dim lcolProgramExecuteRecords As IObjectDictionary = Utilities.MMSCommonUtilities.GetProgramExecuteRecordsForMachine(mstrProgramUID, mstrMachineUID)

                ' A GUID suffix gives each call its own edge definition name and UID, in the form
                ' EDG_MMSSOIReport_ followed by the GUID text.
                Dim lstrPath As String = "EDG_MMSSOIReport_" + Guid.NewGuid.ToString
                Dim lobjGridEdgeDef As IObject = Utilities.GeneralUtilities.InstantiateObject("EdgeDef", lstrPath, "", "", lstrPath, True)
                Dim gobjEdgeDef As IEdgeDef = DirectCast(lobjGridEdgeDef.Interfaces.Item("IEdgeDef"), IEdgeDef)

                With gobjEdgeDef
                    .StartInterfaceName = "IMMSExecuteRecord"
                    ' The edge starts at IMMSExecuteRecord objects and follows the
                    ' MMSExecuteReport relationship.
                    .PathDefn = "+" + "MMSExecuteReport"
                    .DomainUID = "SCHEMA"
                    If Not String.IsNullOrEmpty(mstrSerialNo) Then
                        ' The comparison is a ~-separated interface, property, operator and value;
                        ' serial SN01 gives IMMSReport~MMSReportSerialNo~=~SN01. OnDeSerialize
                        ' already rejects an empty serial number, so this filter is set on every
                        ' call.
                        .PropComparisons = "IMMSReport~MMSReportSerialNo~=~" + mstrSerialNo
                    End If
                End With

                ' GetRels is given the new edge definition's UID, so reports are reached by
                ' traversing that edge from every execute record; GetEnd2s yields the report
                ' objects.
                mobjReports = lcolProgramExecuteRecords.GetEnd1Relationships().GetRels(gobjEdgeDef.UID).GetEnd2s()
                ' The file objects on the End1 side of SPFFileComposition are queried for all
                ' reports in one call.
                mobjFiles = SPFRequestContext.Instance.QueryRequest.RunByExpandRelation("SPFFileComposition", ExpandRelationDirection.End1, mobjReports)

                mobjReportsStructCollection = New StructuredObjectCollection()
                mobjReportsStructCollection.AddRange(mobjReports)

                ' Each report becomes a StructuredObject whose children are the End1 objects of
                ' its SPFFileComposition relationships, which gives ExpandGraphSerializationWriter
                ' a tree of reports with their files.
                For Each lobjObj As StructuredObject In mobjReportsStructCollection
                    Dim lobjDict As IObjectDictionary = lobjObj.IObject.GetEnd2Relationships().GetRels("SPFFileComposition").GetEnd1s()
                    lobjObj.Children.AddRange(lobjDict)
                Next

                lobjStopWatch.Stop()
                Diagnostics.Tracing.Info(Diagnostics.TracingTypes.MMS, "Time elapsed for Server API " & GetType(MMSSOIGetReportDataBySeriaNo).Name & ": " + lobjStopWatch.ToString)
                SPFRequestContext.Instance.IgnoreConfiguration = lblnIgnoreConfiguration

            Catch ex As Exception
                SPFRequestContext.Instance.IgnoreConfiguration = lblnIgnoreConfiguration
                Diagnostics.Tracing.Error(Diagnostics.TracingTypes.MMS, ex)
                Throw ex
            End Try

        End Sub

        Protected Overrides Sub OnSerialize()
            Dim lnodeReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

            ' When the handler failed before building the collection, an empty one is serialized
            ' instead.
            If mobjReportsStructCollection Is Nothing Then
                mobjReportsStructCollection = New StructuredObjectCollection()
            End If

            Dim lnodeData As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(mobjReportsStructCollection, New ExpandGraphSerializationWriter())
            lnodeReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(lnodeData, True))

        End Sub
#End Region

    End Class
End Namespace
