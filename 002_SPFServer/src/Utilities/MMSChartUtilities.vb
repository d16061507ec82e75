' Builds chart and report data from MMS records. It fetches execute or login records for the given
' machines or users between two date strings. It sorts them with the caller's comparer when one is
' set, then expands them through a named graph definition on the current request's query request.
' The public entry points pick the record kind and graph key. When relationships are not
' requested, RestructureResults regroups the expanded records under the machines or users that
' were passed in, and the comparer must be assigned before a call for any sorting to happen.
Imports SPF.Common
Imports SPF.RO
Imports System.Linq
Imports SPF.Server.Core
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Collections

Namespace Utilities

    Public Class MMSChartUtilities
        'Public property to store comparer created in MMSKPIService
        Private mobjMMSComparer As System.Collections.IComparer = Nothing
        ''' <summary>
        ''' Optional comparer shared by every fetch method here; while it is Nothing, records keep
        ''' the order the fetch helpers returned.
        ''' </summary>
        Public Property MMSComparer() As System.Collections.IComparer
            Get
                Return mobjMMSComparer
            End Get
            Set(ByVal value As System.Collections.IComparer)
                mobjMMSComparer = value
            End Set
        End Property

        Public Function MMSGetMachineUsingReportData(pstrModel As String, pobjMachines As SPF.Server.Schema.Collections.IObjectDictionary, pstrStartDate As String, pstrEndDate As String, pbIncludeRel As Boolean) As StructuredObjectCollection
            ' The model name picks the data set: "MMSExecuteRecord" gives detail-chart data from
            ' execute records, and "MMSLoginKindRecord" gives pie-chart data from login records.
            If pstrModel = "MMSExecuteRecord" Then
                Return GetMachinesUsingDetailChartData(pobjMachines, pstrStartDate, pstrEndDate, pbIncludeRel)
            ElseIf pstrModel = "MMSLoginKindRecord" Then
                Return GetMachinesUsingPieChartData(pobjMachines, pstrStartDate, pstrEndDate, pbIncludeRel)
            Else
                ' Any other name, including Nothing or an empty string, throws instead of
                ' returning an empty collection.
                Throw New System.Exception("MMSModel is not currently supported: " + pstrModel)
            End If
        End Function

        Private Function GetMachinesUsingDetailChartData(pobjMachines As SPF.Server.Schema.Collections.IObjectDictionary, pstrStartDate As String, pstrEndDate As String, pbIncludeRel As Boolean) As StructuredObjectCollection
            Dim mstrGraphDefKey As String = "DGD_MMSDetailChartDataGraph"
            Dim mobjResults As StructuredObjectCollection = Nothing
            Dim loStopWatch As New Timers.StopWatch()
            loStopWatch.Start()
            Dim mobjMMSExecuteRecs As SPF.Server.Schema.Collections.IObjectDictionary = Nothing
            ' Exactly one machine uses the single-machine query on element 0; every other count,
            ' zero included, goes to the multi-machine query.
            If pobjMachines.Count = 1 Then
                mobjMMSExecuteRecs = MMSCommonUtilities.GetALLExecuteRecordsBetweenDatesForMachine(pobjMachines(0), pstrStartDate, pstrEndDate)
            Else
                mobjMMSExecuteRecs = MMSCommonUtilities.GetALLExecuteRecordsBetweenDatesForMachines(pobjMachines, pstrStartDate, pstrEndDate)
            End If
            ' If nothing was found, mobjResults stays Nothing, so the include-relationships path
            ' returns Nothing while restructuring returns the machines with no children attached.
            If Not mobjMMSExecuteRecs Is Nothing AndAlso mobjMMSExecuteRecs.Count > 0 Then

                If Not mobjMMSComparer Is Nothing Then
                    mobjMMSExecuteRecs.Sort(mobjMMSComparer)
                End If


                Dim lobjStructuredCollectionRecords As New SPF.Server.Schema.Model.StructuredObjectCollection
                lobjStructuredCollectionRecords.AddRange(mobjMMSExecuteRecs)
                ' The records are queued as expansion roots on the shared request, and only then
                ' is the graph definition run against them.
                SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(lobjStructuredCollectionRecords)
                mobjResults = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(mstrGraphDefKey, pbIncludeRel)
            End If
            ' Here the stopwatch is stopped and traced on every path, even when no records were
            ' found.
            loStopWatch.Stop()
            SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.Profiling, "Time elapsed for function GetMachinesUsingDetailChartData: " & loStopWatch.ToString())
            ' True returns the expanded graph as produced, and False regroups it under the
            ' requested machines.
            If pbIncludeRel Then
                Return mobjResults
            Else
                Return RestructureResults(pobjMachines, mobjResults)
            End If
        End Function


        Private Function GetMachinesUsingPieChartData(pobjMachines As SPF.Server.Schema.Collections.IObjectDictionary, pstrStartDate As String, pstrEndDate As String, pbIncludeRel As Boolean) As StructuredObjectCollection
            Dim mstrGraphDefKey As String = "DGD_MMSPieChartDataGraph"
            Dim mobjResults As StructuredObjectCollection = Nothing
            Dim loStopWatch As New Timers.StopWatch()
            loStopWatch.Start()
            Dim mobjMMSLoginRecs As SPF.Server.Schema.Collections.IObjectDictionary = Nothing
            ' Same single versus multiple split as the detail chart, but this one uses the
            ' login-record queries.
            If pobjMachines.Count = 1 Then
                mobjMMSLoginRecs = MMSCommonUtilities.GetAllLoginRecordsBetweenDatesForMachine(pobjMachines(0), pstrStartDate, pstrEndDate)
            Else
                mobjMMSLoginRecs = MMSCommonUtilities.GetAllLoginRecordsBetweenDatesForMachines(pobjMachines, pstrStartDate, pstrEndDate)
            End If
            If Not mobjMMSLoginRecs Is Nothing AndAlso mobjMMSLoginRecs.Count > 0 Then

                If Not mobjMMSComparer Is Nothing Then
                    mobjMMSLoginRecs.Sort(mobjMMSComparer)
                End If
                'Make sure we just return the structured object, not the object in list.
                Dim lobjStructuredCollectionRecords As New SPF.Server.Schema.Model.StructuredObjectCollection
                lobjStructuredCollectionRecords.AddRange(mobjMMSLoginRecs)
                SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(lobjStructuredCollectionRecords)
                mobjResults = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(mstrGraphDefKey, pbIncludeRel)
                ' Timing is stopped and traced only when records were found, so an empty result
                ' leaves no profiling entry.
                loStopWatch.Stop()
                SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.Profiling, "Time elapsed for function GetMachinesUsingPieChartData: " & loStopWatch.ToString())
            End If
            If pbIncludeRel Then
                Return mobjResults
            Else
                Return RestructureResults(pobjMachines, mobjResults)
            End If
        End Function


        Public Function MMSGetUsersReportData(pobjUsers As SPF.Server.Schema.Collections.IObjectDictionary, pstrStartDate As String, pstrEndDate As String) As StructuredObjectCollection
            Dim mstrGraphDefKey As String = "DGD_MMSUsersReportDataGraph"
            Dim mobjResults As StructuredObjectCollection = Nothing
            Dim loStopWatch As New Timers.StopWatch()
            loStopWatch.Start()
            ' Login records are fetched by user instead of by machine, with no single-item special
            ' case.
            Dim mobjMMSLoginRecs As SPF.Server.Schema.Collections.IObjectDictionary = MMSCommonUtilities.GetAllLoginRecordsBetweenDatesForUsers(pobjUsers, pstrStartDate, pstrEndDate)
            If Not mobjMMSLoginRecs Is Nothing AndAlso mobjMMSLoginRecs.Count > 0 Then

                If Not mobjMMSComparer Is Nothing Then
                    mobjMMSLoginRecs.Sort(mobjMMSComparer)
                End If
                Dim lobjStructuredCollectionRecords As New SPF.Server.Schema.Model.StructuredObjectCollection
                lobjStructuredCollectionRecords.AddRange(mobjMMSLoginRecs)
                SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(lobjStructuredCollectionRecords)
                ' The users report always expands without relationships and is always regrouped
                ' under the users.
                mobjResults = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(mstrGraphDefKey, False)
                loStopWatch.Stop()
                SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.Profiling, "Time elapsed for function MMSGetUsersReportData: " & loStopWatch.ToString())
            End If
            Return RestructureResults(pobjUsers, mobjResults)
        End Function


        ''' <summary>
        ''' Returns a new collection with one top node per input object, and attaches each expanded
        ''' record to every top node whose UID appears among that record's direct children. For
        ''' example, a login record whose children are machine M1 and user U1, regrouped under
        ''' machines [M1, M2], ends up under M1 only. Cost grows with top nodes × records × children
        ''' per record.
        ''' </summary>
        Private Function RestructureResults(pobjTopObjects As SPF.Server.Schema.Collections.IObjectDictionary, pobjResults As StructuredObjectCollection) As StructuredObjectCollection
            Dim lstrcobjFinalResults As New SPF.Server.Schema.Model.StructuredObjectCollection
            lstrcobjFinalResults.AddRange(pobjTopObjects)
            ' With no results, the top objects come back without any added children.
            If Not pobjResults Is Nothing Then
                For Each lobjTopStructuredObject As SPF.Server.Schema.Model.StructuredObject In lstrcobjFinalResults
                    For Each lobjNextLevelObjects As SPF.Server.Schema.Model.StructuredObject In pobjResults
                        For Each lobjPossibleTopNodeObject As SPF.Server.Schema.Model.StructuredObject In lobjNextLevelObjects.Children
                            ' Matching uses the UID of the wrapped IObject, so a top node and an
                            ' expanded child count as the same object whenever their UIDs agree.
                            If lobjPossibleTopNodeObject.IObject.UID = lobjTopStructuredObject.IObject.UID Then
                                ' The loop does not stop after a match, so a record that lists the
                                ' same top UID twice among its children is added twice.
                                lobjTopStructuredObject.Children.Add(lobjNextLevelObjects)
                            End If
                        Next
                    Next
                Next
            End If
            Return lstrcobjFinalResults
        End Function
    End Class
End Namespace
