' Returns the temperature records that are linked to one machine and were created within a
' requested period. OnDeSerialize reads the machine UID, start and end values from the request.
' OnHandlerBody checks that the machine exists, then builds and runs an advanced query on the
' request context. OnSerialize writes the result under a Reply element. The string fields carry
' request values into the handler, and the result field carries the handler's output to the
' serializer, so the code relies on the framework calling deserialize, handle and serialize in
' that order.
Imports System
Imports SPF.Server.Configuration
Imports SPF.Server.DataAccess
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Schema
Imports SPF.Server.Utilities
Imports SPF.Server.Context
Imports SPF.Diagnostics
Imports SPF.Server.Components.Core.Serialization
Imports System.Xml
Imports SPF.Server.Schema.Collections
Imports System.Timers

Namespace APIs

    Public Class MMSGetMachineTemperatureData
        Inherits ServerAPI

        Private mstrMachineUID As String = ""
        Private mstrStartDate As String = ""
        Private mstrEndDate As String = ""
        ''' <summary>
        ''' Stays Nothing if the handler throws or does not run; OnSerialize then writes an empty
        ''' Reply.
        ''' </summary>
        Private mcolMachineTemperatureDataResult As IObjectDictionary = Nothing

        Protected Overrides Sub OnDeSerialize()
            Dim lobjHelper As XMLRequestHelper = New XMLRequestHelper()
            mstrMachineUID = lobjHelper.XMLSelectSingleNodeValue("MachineUID")

            ' All three values are required, and the first empty one stops the request before any
            ' database call.
            If mstrMachineUID = "" Then
                Throw New Exception("Machine UID is not provided in the request for MMSGetMachineTemperatureData")
            End If

            mstrStartDate = lobjHelper.XMLSelectSingleNodeValue("StartDate")
            If mstrStartDate = "" Then
                Throw New Exception("Start Date is not provided in the request for MMSGetMachineTemperatureData")
            End If

            mstrEndDate = lobjHelper.XMLSelectSingleNodeValue("EndDate")
            If mstrEndDate = "" Then
                Throw New Exception("End Data is not provided in the request for MMSGetMachineTemperatureData")
            End If

        End Sub

        Protected Overrides Sub OnHandlerBody()
            Try

                Dim objStopWatch = New System.Timers.StopWatch
                objStopWatch.Start()

                'DB call to check if machine with UID exists in database
                Dim colMachines As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(mstrMachineUID)
                ' The existence check runs before the temperature query, so an unknown UID fails
                ' with a clear message instead of giving an empty result.
                If (colMachines.Count < 1) Then
                    Throw New Exception("Machine with UID='" & mstrMachineUID & "' not found in database.")
                End If

                ' Query properties build up on the shared QueryRequest and are used by
                ' RunByAdvancedQuery, so all three must be added first: the object definition, a
                ' creation-date range made from the raw request strings, and the relation back to
                ' the machine.
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSMachineTemperature")
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "CreationDate", "BETWEEN(" & mstrStartDate & " AND " & mstrEndDate & ")")
                SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSMachineMachineTemperature", ExpandRelationDirection.DirectionRelation2to1, "IObject~UID~=~" & mstrMachineUID)
                Me.mcolMachineTemperatureDataResult = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()

                objStopWatch.Stop()
                Tracing.Info(TracingTypes.MMS, "Time elapsed for Server API MMSGetMachineTemperatureData: " & objStopWatch.ToString())

            Catch ex As Exception
                Tracing.Error(TracingTypes.MMS, ex)
                Throw ex
            End Try
        End Sub

        Protected Overrides Sub OnSerialize()
            Dim objResponseElement As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

            If (mcolMachineTemperatureDataResult IsNot Nothing AndAlso mcolMachineTemperatureDataResult.Count > 0) Then
                objResponseElement.AppendChild(SPFRequestContext.Instance.Response.ImportNode(
                                                   SPFRequestContext.Instance.Serializer.Serialize(
                                                       Me.mcolMachineTemperatureDataResult,
                                                       New EFXmlSerializationWriter
                                                    ), True))
            End If
        End Sub

    End Class

End Namespace
