Imports SPF.Server.Schema.Definition.Generated
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.DataAccess
Imports SPF.Server.Components
Imports SPF.Server.Schema.Relational
Imports SPF.Server.Components.Core
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.DataStructure
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Interfaces
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities
Imports SPF.Server.Context

Namespace APIs
    ''' <summary>
    ''' Serves a machine-usage report for one machine. OnDeSerialize reads and validates the machine
    ''' UID, model, start date, end date and an optional relationship flag from the request XML.
    ''' OnHandlerBody looks the machine up and passes it with those values to MMSChartUtilities.
    ''' OnSerialize writes the resulting collection under a Reply element. The three overrides share
    ''' state only through the private fields, so they must run in that order, and the result field
    ''' stays Nothing until the handler succeeds.
    ''' </summary>
    Public Class MMSGetMachineUsingReportData
        Inherits ServerAPI

#Region "Variables"
        ''' <summary>
        ''' OnDeSerialize requires each of these four request values and throws when any one is
        ''' empty, so they hold non-empty strings by the time OnHandlerBody runs; the dates are
        ''' passed on as unparsed strings.
        ''' </summary>
        Private mstrMachineUID As String = ""
        Private mstrStartDate As String = ""
        Private mstrEndDate As String = ""
        Private mstrMMSModel As String = ""
        Private mbIncludeRelationship As Boolean = False
        Private mcolChartDataResult As StructuredObjectCollection
#End Region

#Region "Override Methods"
        Protected Overrides Sub OnDeSerialize()


            Dim lobjXMLHelper As XMLRequestHelper = New XMLRequestHelper


            mstrMachineUID = lobjXMLHelper.XMLSelectSingleNodeValue("MachineUID")
            If mstrMachineUID = "" Then
                Throw New Exception("Machine UID is not provided in the request for MMSGetMachineUsingReportData")
            End If

            mstrMMSModel = lobjXMLHelper.XMLSelectSingleNodeValue("MMSModel")
            If mstrMMSModel = "" Then
                Throw New Exception("MMSModel is not provided in the request for MMSGetMachineUsingReportData")
            End If

            mstrStartDate = lobjXMLHelper.XMLSelectSingleNodeValue("StartDate")
            If mstrStartDate = "" Then
                Throw New Exception("Start Date is not provided in the request for MMSGetMachineUsingReportData")
            End If

            mstrEndDate = lobjXMLHelper.XMLSelectSingleNodeValue("EndDate")
            If mstrEndDate = "" Then
                Throw New Exception("End Data is not provided in the request for MMSGetMachineUsingReportData")
            End If

            ' IncludeRelationship is optional. Boolean.TryParse accepts only True or False text in
            ' any case, and any other text sets the flag to False, so "yes" or "1" both give
            ' False.
            Dim lstrIncludeRelationship As String = lobjXMLHelper.XMLSelectSingleNodeValue("IncludeRelationship")
            If lstrIncludeRelationship <> "" Then
                Boolean.TryParse(lstrIncludeRelationship, mbIncludeRelationship)
            End If

        End Sub

        Protected Overrides Sub OnHandlerBody()
            Try
                Dim lobjChart As New MMSChartUtilities
                ' Sorts ascending by the CreationDate of IObject and is attached to the chart
                ' utility before the report call is made.
                lobjChart.MMSComparer = New MMSClassComparer("IObject", "CreationDate", MMSSortOrder.Ascending)
                Dim lobjObject As IObject = Nothing
                lobjObject = SPFRequestContext.Instance.QueryRequest.GetObject(GetObjType.ByUID, mstrMachineUID)

                If lobjObject Is Nothing Then
                    Throw New Exception("Unalble to find machine object with UID: " & mstrMachineUID)
                End If


                ' The chart utility takes a dictionary of machines, so the single machine found by
                ' UID is wrapped in a one-element ObjectDictionary.
                Dim lcolMachines As IObjectDictionary = New ObjectDictionary()
                lcolMachines.Add(lobjObject)
                mcolChartDataResult = lobjChart.MMSGetMachineUsingReportData(mstrMMSModel, lcolMachines, mstrStartDate, mstrEndDate, mbIncludeRelationship)
            Catch ex As Exception
                ' The error is traced under the MMS category before it is rethrown to the caller.
                Diagnostics.Tracing.Error(Diagnostics.TracingTypes.MMS, ex)
                Throw ex
            End Try
        End Sub

        Protected Overrides Sub OnSerialize()
            Dim lnodeReply As System.Xml.XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

            ' When the handler produced Nothing, an empty collection is serialized so the Reply
            ' still carries a data element.
            If mcolChartDataResult Is Nothing Then
                mcolChartDataResult = New StructuredObjectCollection()
            End If

            'Serialize chart data result
            Dim lnodeData As System.Xml.XmlElement = SPFRequestContext.Instance.Serializer.Serialize(mcolChartDataResult, New MMSReporlSerializationWriter("MMSMachine"))
            ' ImportNode with True copies the serializer's element and all its descendants into
            ' the response document, which must happen before the element can be appended there.
            lnodeReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(lnodeData, True))
        End Sub

#End Region

    End Class
End Namespace
