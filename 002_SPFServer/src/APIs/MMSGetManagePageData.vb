Imports SPF.Server.DataAccess
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Schema
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Context
Imports SPF.Server.Utilities
Imports SPF.Server.Schema.Model
Imports System.Xml
Imports System.Timers
Imports SPF.Diagnostics
Imports SPF.Server.Schema.Collections

Namespace APIs
''' <summary>
''' Returns a factory expanded through the manage page graph and, when requested, all categories
''' expanded through the category graph, as two separate result elements.
''' </summary>
Public Class MMSGetManagePageData
    Inherits ServerAPI
    Private mstrFactoryUID As String = ""
    Private mstrGraphDefUIDForData As String = "DGD_MMSManagePageDataGrph"
    Private mcolMachineStatusResult As StructuredObjectCollection = Nothing
    ''' <summary>
    ''' Boolean.TryParse leaves this False when the value is missing or unparseable. Only "true" in
    ''' any letter case turns it on; "1" or "yes" do not.
    ''' </summary>
    Private mbIncludeCategory As Boolean = False
    Private mstrGraphDefUIDForCategory As String = "DGD_MMSCategoryProgramsGraph"
    Private mobjCategoriesResult As StructuredObjectCollection = Nothing

    Protected Overrides Sub OnDeSerialize()
        Dim objXMLRequestHelper As New XMLRequestHelper()
        mstrFactoryUID = objXMLRequestHelper.XMLSelectSingleNodeValue("FactoryUID")
        ' A missing FactoryUID rejects the request before any query runs.
        If mstrFactoryUID = "" Then
            Throw New Exception("Factory UID is not provided in the request for MMSGetManagePageData")
        End If
        Boolean.TryParse(objXMLRequestHelper.XMLSelectSingleNodeValue("IncludeCategoryData"), mbIncludeCategory)
    End Sub

    Protected Overrides Sub OnHandlerBody()
        Try
            Dim objTimer As New StopWatch()
            objTimer.Start()

            ' The inner Try/Finally limits the IgnoreConfiguration override to the factory
            ' expansion. The category query below therefore runs under the caller's original
            ' setting.
            Dim bOriginalValue As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
            SPFRequestContext.Instance.IgnoreConfiguration = True
            Try
                ' The factory is looked up by UID within the SPFREFERENCE domain. If none is
                ' found, the result stays Nothing and an empty collection is serialized.
                Dim objFactory As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain(mstrFactoryUID, "SPFREFERENCE")
                If objFactory IsNot Nothing Then
                    Dim objCol As New StructuredObjectCollection()
                    objCol.Add(objFactory)
                    SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(objCol)
                    mcolMachineStatusResult = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(mstrGraphDefUIDForData, False)
                    ' Timing is only stopped and logged when the factory is found.
                    objTimer.Stop()
                    Tracing.Info(TracingTypes.Application, "Time elapsed for Server API mstrGraphDefUIDForData: " & objTimer.ToString)
                End If
            Finally
                SPFRequestContext.Instance.IgnoreConfiguration = bOriginalValue
            End Try

            If mbIncludeCategory Then
                ' Categories are selected by the IMMSCategory interface; the wildcard name matches
                ' every one of them.
                SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSCategory")
                Dim objCategories As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName("*")
                ' With no categories, mobjCategoriesResult stays Nothing and OnSerialize omits the
                ' second element.
                If objCategories.Count > 0 Then
                    Dim objCol As New StructuredObjectCollection()
                    objCol.AddRange(objCategories)
                    SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(objCol)
                    mobjCategoriesResult = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(mstrGraphDefUIDForCategory, False)
                End If
            End If
        Catch ex As Exception
            Tracing.Error(TracingTypes.Application, ex)
            Throw ex
        End Try
    End Sub

    Protected Overrides Sub OnSerialize()
        Dim objReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
        If mcolMachineStatusResult Is Nothing Then
            mcolMachineStatusResult = New StructuredObjectCollection()
        End If

        Dim objFactory As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(mcolMachineStatusResult, New ExpandGraphSerializationWriter())
        objReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(objFactory, True))

        ' The reply gets a second serialized element only when categories were expanded, so a
        ' client can tell from the child count whether category data is present.
        If mobjCategoriesResult IsNot Nothing Then
            objFactory = SPFRequestContext.Instance.Serializer.Serialize(mobjCategoriesResult, New ExpandGraphSerializationWriter())
            objReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(objFactory, True))
        End If
    End Sub
End Class
End Namespace
