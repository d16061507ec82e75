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
''' Returns one factory with its machines as children, expanded through a graph definition chosen by
''' the request's Purpose.
''' </summary>
Public Class MMSGetMachineStatusData
    Inherits ServerAPI
    Private mstrFactoryUID As String = ""
    ''' <summary>
    ''' Filled only when the requested UID resolves to an SPFPlant or MMSSubFactory. Only its first
    ''' entry is ever read.
    ''' </summary>
    Protected mobjFactories As IObjectDictionary = Nothing
    Private mstrGraphDefUIDForData As String = "DGD_MMSMachineStatusTree"
    Private mstrGraphDefUIDForDashboard As String = "DGD_MMSMachineDashboardTree"
    ''' <summary>
    ''' Default used when the request carries no Purpose, so the dashboard graph is used unless the
    ''' request asks for something else.
    ''' </summary>
    Private mstrPurpose As String = "DASHBOARD"
    Protected mcolMachineStatusResult As StructuredObjectCollection

    Protected Overrides Sub OnDeSerialize()
        Dim objXMLRequestHelper As New XMLRequestHelper()
        mstrFactoryUID = objXMLRequestHelper.XMLSelectSingleNodeValue("FactoryUID")
        ' A missing FactoryUID rejects the request during deserialization, so OnHandlerBody can
        ' rely on a non-empty UID.
        If mstrFactoryUID = "" Then
            Throw New Exception("Factory UID is not provided in the request for MMSGetMachineStatusData")
        End If

        Dim strPurpose As String = objXMLRequestHelper.XMLSelectSingleNodeValue("Purpose")
        ' An empty Purpose keeps the default; any other value is stored as given and interpreted
        ' case-insensitively later.
        If Not String.IsNullOrEmpty(strPurpose) Then mstrPurpose = strPurpose
    End Sub

    Protected Overrides Sub OnHandlerBody()
        ' The caller's setting is saved here so the Finally block can restore it on both the
        ' success and the exception paths.
        Dim bOriginalIgnoreConfiguration As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
        Try
            Dim objTimer As New StopWatch()
            objTimer.Start()
            SPFRequestContext.Instance.IgnoreConfiguration = True
            If Not String.IsNullOrEmpty(mstrFactoryUID) Then
                Dim objFacotry As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(mstrFactoryUID)
                ' An unknown UID is an error, not an empty reply.
                If objFacotry.Count = 0 Then
                    Throw New Exception("Factory with UID doesn't exist in database, UID = " & mstrFactoryUID)
                End If
                ' An existing object of any other class is silently ignored: mobjFactories stays
                ' Nothing, no machines are queried, and the reply is empty.
                If objFacotry(0).ClassDefinitionUID = "SPFPlant" OrElse objFacotry(0).ClassDefinitionUID = "MMSSubFactory" Then
                    mobjFactories = New ObjectDictionary()
                    mobjFactories.Add(objFacotry(0))
                End If
            End If

            If mobjFactories IsNot Nothing AndAlso mobjFactories.Count > 0 Then
                Dim objMMSDBQueryUtilities As New MMSDBQueryUtilities()
                Dim objDic As IObjectDictionary = objMMSDBQueryUtilities.GetAllMachinesInFactory(mobjFactories(0).UID)
                If objDic IsNot Nothing AndAlso objDic.Count > 0 Then
                    Dim objCol As New StructuredObjectCollection()
                    ' Graph choice: "MANAGE" keeps the data graph, "DASHBOARD" switches to the
                    ' dashboard graph, and any other value also falls back to the data graph. For
                    ' example, Purpose "dashboard" upper-cases to "DASHBOARD" and selects
                    ' DGD_MMSMachineDashboardTree.
                    Dim strExpandGraphDefUID As String = mstrGraphDefUIDForData
                    If mstrPurpose.ToUpper = "MANAGE" Then
                    ElseIf mstrPurpose.ToUpper = "DASHBOARD" Then
                        strExpandGraphDefUID = mstrGraphDefUIDForDashboard
                    End If

                    objCol.AddRange(objDic)
                    SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(objCol)
                    Dim objDicWithTree As StructuredObjectCollection = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(strExpandGraphDefUID, False)
                    ' The result holds exactly one root, the factory. The outer loop therefore
                    ' runs once and attaches every expanded machine tree as a child of that
                    ' factory.
                    mcolMachineStatusResult = New StructuredObjectCollection()
                    mcolMachineStatusResult.Add(mobjFactories(0))
                    For Each objStructuredObject As StructuredObject In mcolMachineStatusResult
                        For Each objRelatedObject As StructuredObject In objDicWithTree
                            objStructuredObject.Children.Add(objRelatedObject)
                        Next
                    Next
                End If
            End If
            ' Timing is logged even when no factory or no machines were found.
            objTimer.Stop()
            Tracing.Info(TracingTypes.Application, "Time elapsed for Server API MMSGetMachineStatusData: " & objTimer.ToString)
        Catch ex As Exception
            Tracing.Error(TracingTypes.Application, ex)
            Throw ex
        Finally
            SPFRequestContext.Instance.IgnoreConfiguration = bOriginalIgnoreConfiguration
        End Try
    End Sub

    Protected Overrides Sub OnSerialize()
        Dim objReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
        ' An empty collection is serialized when the handler produced nothing, so the reply always
        ' has a result element.
        If mcolMachineStatusResult Is Nothing Then
            mcolMachineStatusResult = New StructuredObjectCollection()
        End If

        Dim objResult As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(mcolMachineStatusResult, New ExpandGraphSerializationWriter())
        objReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(objResult, True))
    End Sub
End Class
End Namespace
