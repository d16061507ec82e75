' Finds the machines under a set of factories and returns them either as a flat list or as a tree.
' Deserialization gathers every FactoryUID node into a sorted list keyed by UID and reads
' ResultFormat. For "Flat" the handler asks MMSDBQueryUtilities for all machines in those factory
' IDs. For any other format it loads the given factories, or the login user's accessible ones when
' none are given, and expands them through the DGD_MMSMachinesInFactoryTreesGraph expand graph.
' Serialization picks the writer that matches the format, and configuration is ignored only while
' the handler runs.
Imports System.Xml
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Utilities
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Helpers
Imports SPF.Diagnostics
Imports System.Collections.Specialized
Imports SPF.Core.Exceptions
Imports SPF.Server.Runtime
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Namespace APIs
Public Class MMSGetAllMachinesInFactoryTrees
    Inherits ServerAPI
    ''' <summary>
    ''' Name of the expand graph definition that is run for the tree format.
    ''' </summary>
    Private mstrMachinesInFactoryTreesGraph As String = "DGD_MMSMachinesInFactoryTreesGraph"
    ''' <summary>
    ''' OnDeSerialize replaces this initial value with whatever ResultFormat holds; only "Flat", in
    ''' any letter case, selects the flat path.
    ''' </summary>
    Private mstrResultFormat As String = "Tree"

    ''' <summary>
    ''' Keys are factory UIDs and every value is "SPFREFERENCE", the pairing passed to
    ''' GetObjectsByUIDsAndDomain.
    ''' </summary>
    Private mcolFactoryUIDs As New SortedList
    ''' <summary>
    ''' Holds at most one entry, the domain "SPFREFERENCE", because of the ContainsKey guard below.
    ''' </summary>
    Private mcolmFactoryDomainUIDs As New SortedList

    Private mobjFactories As IObjectDictionary
    ''' <summary>
    ''' Starts as an empty collection so tree serialization still has something to write when no
    ''' factory is found.
    ''' </summary>
    Private mobjMachineStructuredResults As New StructuredObjectCollection

    Private mobjMachinesFlatResults As IObjectDictionary

    Protected Overrides Sub OnDeSerialize()
        Dim mobjXMLRequestHelper As New XMLRequestHelper

        If SPFRequestContext.Instance.Request.SelectNodes("/FactoryUID").Count > 0 Then
            For Each nodfactoryUID As XmlNode In SPFRequestContext.Instance.Request.SelectNodes("/FactoryUID")
                ' SortedList.Add throws ArgumentException for a key already present, so a UID
                ' repeated in the request makes deserialization fail.
                mcolFactoryUIDs.Add(nodfactoryUID.InnerText, "SPFREFERENCE")
                If Not mcolmFactoryDomainUIDs.ContainsKey("SPFREFERENCE") Then
                    mcolmFactoryDomainUIDs.Add("SPFREFERENCE", "SPFREFERENCE")
                End If
            Next
        End If

        mstrResultFormat = mobjXMLRequestHelper.XMLSelectSingleNodeValue("ResultFormat")
    End Sub


    Protected Overrides Sub OnHandlerBody()
        ' Saved so the Finally block can restore the caller's setting even when a query throws.
        Dim isIgnoreConfiguration As Boolean = SPFRequestContext.Instance.IgnoreConfiguration

        Try
            Dim sw As New Timers.StopWatch
            sw.Start()

            SPFRequestContext.Instance.IgnoreConfiguration = True

            ' =============================================================================================================
            ' Use SQL queries directly to speed up the process
            ' =============================================================================================================
            If String.Equals(mstrResultFormat, "Flat", StringComparison.InvariantCultureIgnoreCase) Then
                Dim mcolFactoryIDs As New StringCollection
                For index As Integer = 0 To mcolFactoryUIDs.Count - 1
                    ' GetKey walks the keys in sorted order, so factory IDs reach the query
                    ' sorted. With no FactoryUID nodes the collection is empty, and this path has
                    ' no fallback to accessible factories.
                    mcolFactoryIDs.Add(mcolFactoryUIDs.GetKey(index).ToString())
                Next

                Dim mobjDBQueryUtils As New MMSDBQueryUtilities
                mobjMachinesFlatResults = mobjDBQueryUtils.GetAllMachinesInFactories(mcolFactoryIDs)
            Else
                ' =============================================================================================================
                ' Otherwise, use common expand graph
                ' =============================================================================================================

                ' ========================================================================
                ' Get factories
                ' ========================================================================

                If mcolFactoryUIDs.Count > 0 Then
                    mobjFactories = SPFRequestContext.Instance.QueryRequest.GetObjectsByUIDsAndDomain(mcolFactoryUIDs, mcolmFactoryDomainUIDs)

                Else
                    ' Without explicit UIDs the tree path uses the factories the login user may
                    ' access.
                    mobjFactories = MMSCommonUtilities.GetAccessibleFactoriesForLoginUser()
                End If

                ' ========================================================================
                ' Get machines by expand common graph
                ' ========================================================================
                If mobjFactories IsNot Nothing AndAlso mobjFactories.Count > 0 Then
                    Dim mstrcObjsToExpand As New StructuredObjectCollection
                    mstrcObjsToExpand.AddRange(mobjFactories)
                    ' The factories are registered as expansion roots before the graph runs; the
                    ' graph call depends on this order.
                    SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(mstrcObjsToExpand)

                    mobjMachineStructuredResults = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(mstrMachinesInFactoryTreesGraph, False)
                End If
            End If

        Catch ex As Exception
            Tracing.Error(TracingTypes.CoreServerModulesL2, ex)
            Throw ex
        Finally
            SPFRequestContext.Instance.IgnoreConfiguration = isIgnoreConfiguration
        End Try
    End Sub

    Protected Overrides Sub OnSerialize()
        Dim objReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
        Dim nodResultsRoot As XmlElement = Nothing
        ' Uses the same test as the handler, so each format is written by the writer that matches
        ' the result field the handler filled.
        If String.Equals(mstrResultFormat, "Flat", StringComparison.InvariantCultureIgnoreCase) Then
            nodResultsRoot = SPFRequestContext.Instance.Serializer.Serialize(mobjMachinesFlatResults, New EFXmlSerializationWriter)

        Else
            nodResultsRoot = SPFRequestContext.Instance.Serializer.Serialize(mobjMachineStructuredResults, New ExpandGraphSerializationWriter)
        End If
        objReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(nodResultsRoot, True))
    End Sub

    ''' <summary>
    ''' Flattens a structured result depth-first. An object whose ClassDefinitionUID is "MMSMachine"
    ''' is added, and any other object is descended into, so children of a machine are never
    ''' visited. The dictionary is created when Nothing and passed ByRef, so the caller and every
    ''' recursive call share it. For factory, then area, then machine, the factory and the area are
    ''' recursed into and only the machine is added.
    ''' </summary>
    Private Sub StruturedResultToFlatResult(ByVal pobjMachineStructuredResults As StructuredObjectCollection, ByRef pobjMachinesFlatResults As IObjectDictionary)

        If pobjMachinesFlatResults Is Nothing Then
            pobjMachinesFlatResults = New ObjectDictionary
        End If

        For Each mobjStructuredObject As StructuredObject In pobjMachineStructuredResults
            If mobjStructuredObject.IObject.ClassDefinitionUID = "MMSMachine" Then
                pobjMachinesFlatResults.Add(mobjStructuredObject.IObject)
            Else
                StruturedResultToFlatResult(mobjStructuredObject.Children, pobjMachinesFlatResults)
            End If
        Next
    End Sub

End Class
End Namespace
