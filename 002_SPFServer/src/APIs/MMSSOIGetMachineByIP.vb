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
    ''' Finds the machine registered for a client IP address within a named factory and returns it
    ''' expanded through a fixed graph definition. OnDeSerialize requires both values. OnHandlerBody
    ''' turns the request context's IgnoreConfiguration flag on while it runs the lookup and the
    ''' expansion, then restores it. OnSerialize writes the expanded collection under a Reply
    ''' element, or an empty one when no machine matched.
    ''' </summary>
    Public Class MMSSOIGetMachineByIP
        Inherits ServerAPI

#Region "Variables"
        Private mstrClientIP As String = String.Empty
        Private mstrFactoryName As String = String.Empty
        ''' <summary>
        ''' UID of the graph definition passed to RunByExpandGraphDefNew to expand the machine.
        ''' </summary>
        Private mstrGraphDefUIDForData As String = "DGD_MMSSOIMachineGraph"
        Private mcolSOIDataResult As StructuredObjectCollection
#End Region

#Region "Override Methods"
        Protected Overrides Sub OnDeSerialize()

            Dim lobjXMLHelper As XMLRequestHelper = New XMLRequestHelper
            mstrClientIP = lobjXMLHelper.XMLSelectSingleNodeValue("ClientIP")
            If mstrClientIP = "" Then
                Throw New Exception("Client IP is not provided in the request for MMSSOIGetMachineByIP")
            End If

            mstrFactoryName = lobjXMLHelper.XMLSelectSingleNodeValue("FactoryName")
            If mstrFactoryName = "" Then
                Throw New Exception("FactoryName is not provided in the request for MMSSOIGetMachineByIP")
            End If

        End Sub

        Protected Overrides Sub OnHandlerBody()
            ' The current flag value is saved so both the normal path and the Catch can restore
            ' it; without this, the True set below would stay on the shared request context after
            ' this call.
            Dim lblnIgnoreConfiguration As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
            Try
                Dim lobjStopWatch As New Timers.StopWatch
                lobjStopWatch.Start()

                SPFRequestContext.Instance.IgnoreConfiguration = True

                ' When no machine matches, the result is Nothing. No expansion runs in that case
                ' and no elapsed time is traced.
                Dim lobjSOIMachine As IObject = MMSCommonUtilities.GetMachineByIPInFactory(mstrClientIP, mstrFactoryName)

                If Not lobjSOIMachine Is Nothing Then
                    Dim lobjStructuredObjectCollection As New StructuredObjectCollection()
                    lobjStructuredObjectCollection.Add(lobjSOIMachine)
                    ' The machine is registered as the start object of the expansion, so this call
                    ' must come before RunByExpandGraphDefNew.
                    SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(lobjStructuredObjectCollection)
                    mcolSOIDataResult = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(mstrGraphDefUIDForData, True)

                    lobjStopWatch.Stop()
                    Diagnostics.Tracing.Info(Diagnostics.TracingTypes.MMS, "Time elapsed for Server API " & GetType(MMSSOIGetMachineByIP).Name & ": " + lobjStopWatch.ToString)
                End If

                SPFRequestContext.Instance.IgnoreConfiguration = lblnIgnoreConfiguration

            Catch ex As Exception
                SPFRequestContext.Instance.IgnoreConfiguration = lblnIgnoreConfiguration
                Diagnostics.Tracing.Error(Diagnostics.TracingTypes.MMS, ex)
                Throw ex
            End Try

        End Sub

        Protected Overrides Sub OnSerialize()
            Dim lnodeReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

            ' When no machine was found, an empty collection is written so the reply keeps the
            ' same shape.
            If mcolSOIDataResult Is Nothing Then
                mcolSOIDataResult = New StructuredObjectCollection()
            End If

            Dim lnodeData As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(mcolSOIDataResult, New ExpandGraphSerializationWriter())
            lnodeReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(lnodeData, True))
        End Sub
#End Region
    End Class
End Namespace
