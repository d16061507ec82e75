' Stand-in for the engineering-data server: the query of the current request. Criteria are added
' (interfaces, property comparisons, relationship comparisons, objects to expand) and a Run* method
' runs them against the store; each run uses up the criteria. A run is SQL over the store's tables:
' the live objects (of both table groups) having every interface named, every property value
' compared (the IObject properties Name, UID, ObjDefUID, ... are columns, the others OBJPR rows)
' and a relationship of each rel def named to an object whose value compares, in the query
' configuration's items (or in none) unless the request ignores configurations. Text compares
' without case, as the store does. (Of the criteria and runs, those the create, update and
' utilization rules of 002 use are here; the others come with the queries, issue 6.)
Imports SPF.Common.DataAccessLayer.DataRetrieval
Imports SPF.Common.DataAccessLayer.Provider
Imports SPF.Server.DataAccess
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Namespace SPF.Server.QueryEngine

    Public Class QueryRequest

        Private Const NotYet As String = "QueryRequest: queries (issue 6)"

        ''' <summary>How relationship criteria and expansions are followed.</summary>
        Public Property ExpandRelationDirection As ExpandRelationDirection

        ''' <summary>A property comparison: the property, the SQL operator and the value.</summary>
        Private Class Comparison
            Public PropertyDefUID As String
            Public [Operator] As String
            Public Value As String
        End Class

        ''' <summary>A relationship comparison: the rel def, the end the results are at, and the comparison on the other end.</summary>
        Private Class RelComparison
            Public RelDefUID As String
            Public ResultsAtEnd2 As Boolean?
            Public Comparison As Comparison
        End Class

        ''' <summary>The IObject properties the store keeps as object columns.</summary>
        Private Shared ReadOnly mcolColumns As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"OBID", "OBID"}, {"UID", "OBJUID"}, {"Name", "OBJNAME"}, {"Description", "OBJDESCRIPTION"}, {"ObjDefUID", "OBJDEFUID"},
            {"DomainUID", "DOMAINUID"}, {"Config", "CONFIG"}, {"CreationDate", "CREATIONDATE"}, {"CreationUser", "CREATIONUSER"},
            {"LastUpdatedDate", "LASTUPDATEDDATE"}, {"TerminationDate", "TERMINATIONDATE"}}

        Private Shared ReadOnly marrOperators As String() = {"<>", "!=", ">=", "<=", "=", ">", "<"}

        Private ReadOnly mcolInterfaces As New List(Of String)
        Private ReadOnly mcolComparisons As New List(Of Comparison)
        Private ReadOnly mcolRelComparisons As New List(Of RelComparison)

        ''' <summary>"=v", "&lt;&gt;v", "&gt;=v", ... or "v" (equal); a * in the value matches any text.</summary>
        Private Shared Function ParseComparison(ByVal pstrPropertyDefUID As String, ByVal pstrOperator As String, ByVal pstrValue As String) As Comparison
            Dim lobjComparison As New Comparison With {.PropertyDefUID = pstrPropertyDefUID, .Operator = pstrOperator, .Value = pstrValue}
            If lobjComparison.Operator Is Nothing Then
                lobjComparison.Operator = "="
                For Each lstrOperator As String In marrOperators
                    If pstrValue.StartsWith(lstrOperator, StringComparison.Ordinal) Then
                        lobjComparison.Operator = lstrOperator
                        lobjComparison.Value = pstrValue.Substring(lstrOperator.Length)
                        Exit For
                    End If
                Next
            End If
            If lobjComparison.Operator = "!=" Then lobjComparison.Operator = "<>"
            If lobjComparison.Value.Contains("*") Then
                lobjComparison.Value = lobjComparison.Value.Replace("*", "%")
                lobjComparison.Operator = If(lobjComparison.Operator = "<>", "NOT LIKE", "LIKE")
            End If
            Return lobjComparison
        End Function

        ''' <summary>The SQL condition of a comparison on the object row of the alias (of the table group).</summary>
        Private Shared Sub AppendComparison(ByVal pobjSQL As SPFSQL, ByVal pobjProvider As DBProvider, ByVal pstrGroup As String, ByVal pstrAlias As String, ByVal pobjComparison As Comparison)
            Dim lstrColumn As String = Nothing
            If mcolColumns.TryGetValue(pobjComparison.PropertyDefUID, lstrColumn) Then
                pobjSQL.Append(pstrAlias & "." & lstrColumn & " " & pobjComparison.Operator & " ")
                pobjProvider.AppendBindVariable(pobjSQL, "V", pobjComparison.Value)
            Else
                pobjSQL.Append("EXISTS (SELECT 1 FROM " & pstrGroup & "OBJPR p WHERE p.OBJOBID = " & pstrAlias & ".OBID AND p.TERMINATIONDATE = '" & SPFStore.LiveDate & "' AND p.PROPERTYDEFUID = ")
                pobjProvider.AppendBindVariable(pobjSQL, "P", pobjComparison.PropertyDefUID)
                pobjSQL.Append(" AND p.STRVALUE " & pobjComparison.Operator & " ")
                pobjProvider.AppendBindVariable(pobjSQL, "V", pobjComparison.Value)
                pobjSQL.Append(")")
            End If
        End Sub

        ''' <summary>
        ''' Unless the request ignores configurations, only objects of the query configuration's items
        ''' (or of none, the top) are found.
        ''' </summary>
        Private Shared Sub AppendConfigurations(ByVal pobjSQL As SPFSQL, ByVal pobjProvider As DBProvider)
            Dim lobjConfiguration As SPFConfiguration = SPF.Server.Context.SPFRequestContext.Instance.QueryConfiguration()
            If SPF.Server.Context.SPFRequestContext.Instance.IgnoreConfiguration OrElse lobjConfiguration Is Nothing OrElse lobjConfiguration.Levels.Count = 0 Then Return
            pobjSQL.Append(" AND (o.CONFIG IS NULL OR o.CONFIG = '' OR o.CONFIG IN (")
            pobjProvider.AppendInListBindValues(pobjSQL, lobjConfiguration.Levels.Cast(Of IObject)().Select(Function(l) l.UID), "CONFIG")
            pobjSQL.Append("))")
        End Sub

        ''' <summary>Runs the criteria added (on both table groups) and forgets them.</summary>
        Private Function Run() As IObjectDictionary
            Try
                Dim lobjProvider As New DBProvider()
                Dim lcolOBIDs As New List(Of String)
                For Each lstrGroup As String In {"DATA", "SCHEMA"}
                    Dim lobjSQL As New SPFSQL()
                    lobjSQL.Append("SELECT o.OBID FROM " & lstrGroup & "OBJ o WHERE o.TERMINATIONDATE = '" & SPFStore.LiveDate & "'")
                    For Each lstrInterface As String In mcolInterfaces
                        lobjSQL.Append(" AND EXISTS (SELECT 1 FROM " & lstrGroup & "OBJIF i WHERE i.OBJOBID = o.OBID AND i.TERMINATIONDATE = '" & SPFStore.LiveDate & "' AND i.INTERFACEDEFUID = ")
                        lobjProvider.AppendBindVariable(lobjSQL, "I", lstrInterface)
                        lobjSQL.Append(")")
                    Next
                    For Each lobjComparison As Comparison In mcolComparisons
                        lobjSQL.Append(" AND ")
                        AppendComparison(lobjSQL, lobjProvider, lstrGroup, "o", lobjComparison)
                    Next
                    For Each lobjRelComparison As RelComparison In mcolRelComparisons
                        lobjSQL.Append(" AND (")
                        Dim lblnFirst As Boolean = True
                        For Each lblnAtEnd2 As Boolean In {True, False}
                            If lobjRelComparison.ResultsAtEnd2.HasValue AndAlso lobjRelComparison.ResultsAtEnd2.Value <> lblnAtEnd2 Then Continue For
                            For Each lstrRelGroup As String In {"DATA", "SCHEMA"}
                                For Each lstrOtherGroup As String In {"DATA", "SCHEMA"}
                                    If Not lblnFirst Then lobjSQL.Append(" OR ")
                                    lblnFirst = False
                                    lobjSQL.Append("o.OBJUID IN (SELECT r." & If(lblnAtEnd2, "UID2", "UID1") & " FROM " & lstrRelGroup & "REL r, " & lstrOtherGroup & "OBJ x WHERE r.TERMINATIONDATE = '" & SPFStore.LiveDate &
                                                   "' AND x.TERMINATIONDATE = '" & SPFStore.LiveDate & "' AND x.OBJUID = r." & If(lblnAtEnd2, "UID1", "UID2") & " AND r.DEFUID = ")
                                    lobjProvider.AppendBindVariable(lobjSQL, "R", lobjRelComparison.RelDefUID)
                                    lobjSQL.Append(" AND ")
                                    AppendComparison(lobjSQL, lobjProvider, lstrOtherGroup, "x", lobjRelComparison.Comparison)
                                    lobjSQL.Append(")")
                                Next
                            Next
                        Next
                        lobjSQL.Append(")")
                    Next
                    AppendConfigurations(lobjSQL, lobjProvider)
                    lobjSQL.Append(" ORDER BY o.CREATIONDATE")
                    For Each lobjRow As DataRow In lobjProvider.ExecuteDataTable(lobjSQL).Rows
                        lcolOBIDs.Add(lobjRow(0).ToString())
                    Next
                Next
                Return New ObjectDictionary(SPFStore.Current.GetByOBIDs(lcolOBIDs))
            Finally
                mcolInterfaces.Clear()
                mcolComparisons.Clear()
                mcolRelComparisons.Clear()
            End Try
        End Function

#Region "Criteria"

        ''' <summary>Objects having the interface.</summary>
        Public Sub AddQueryInterface(ByVal pstrInterfaceDefUID As String)
            mcolInterfaces.Add(pstrInterfaceDefUID)
        End Sub

        ''' <summary>Objects of the class def.</summary>
        Public Sub AddQueryClassDefinition(ByVal pstrClassDefUID As String)
            Throw New NotImplementedException(NotYet)
        End Sub

        ''' <summary>Objects whose property (of the interface) matches the criterion ("value", "=value", ">=value", ...).</summary>
        Public Sub AddQueryProperty(ByVal pstrInterfaceDefUID As String, ByVal pstrPropertyDefUID As String, ByVal pstrCriterion As String)
            mcolComparisons.Add(ParseComparison(pstrPropertyDefUID, Nothing, If(pstrCriterion, String.Empty)))
        End Sub

        ''' <summary>As AddQueryProperty, the value in the unit of measure given.</summary>
        Public Sub AddQueryProperty(ByVal pstrInterfaceDefUID As String, ByVal pstrPropertyDefUID As String, ByVal pstrCriterion As String, ByVal pstrUoM As String)
            Throw New NotImplementedException(NotYet)
        End Sub

        ''' <summary>As AddQueryProperty, joined to the other criteria of the property as given.</summary>
        Public Sub AddQueryProperty(ByVal pstrInterfaceDefUID As String, ByVal pstrPropertyDefUID As String, ByVal pstrCriterion As String, ByVal pstrUoM As String, ByVal penuJoin As CriteriaJoinType)
            Throw New NotImplementedException(NotYet)
        End Sub

        ''' <summary>Like AddQueryProperty, for comparisons ("=", "LIKE", "IN", ...) given apart from the value.</summary>
        Public Sub AddQueryPropertyComparisons(ByVal pstrInterfaceDefUID As String, ByVal pstrPropertyDefUID As String, ByVal pstrCriterion As String)
            Throw New NotImplementedException(NotYet)
        End Sub

        ''' <summary>
        ''' Objects related by the rel def to an object matching "Interface~Property~Operator~Value".
        ''' The direction names where the results are: at End 2 (the comparison on End 1) for
        ''' Start2End1, Relation1To2, DirectionRelation2to1, Inverse, End1 and End2ToEnd1; at End 1
        ''' for Start1End2, Forward, End2 and End1ToEnd2; at either end for the others.
        ''' </summary>
        Public Sub AddQueryPropComparisons(ByVal pstrRelDefUID As String, ByVal penuDirection As ExpandRelationDirection, ByVal pstrComparison As String)
            Dim larrParts As String() = pstrComparison.Split("~"c)
            Dim lblnAtEnd2 As Boolean? = Nothing
            Select Case penuDirection
                Case ExpandRelationDirection.Start2End1, ExpandRelationDirection.Relation1To2, ExpandRelationDirection.DirectionRelation2to1,
                     ExpandRelationDirection.Inverse, ExpandRelationDirection.End1, ExpandRelationDirection.End2ToEnd1
                    lblnAtEnd2 = True
                Case ExpandRelationDirection.Start1End2, ExpandRelationDirection.Forward, ExpandRelationDirection.End2, ExpandRelationDirection.End1ToEnd2
                    lblnAtEnd2 = False
            End Select
            For lintIndex As Integer = 0 To larrParts.Length - 4 Step 4
                mcolRelComparisons.Add(New RelComparison With {.RelDefUID = pstrRelDefUID, .ResultsAtEnd2 = lblnAtEnd2,
                                       .Comparison = ParseComparison(larrParts(lintIndex + 1), larrParts(lintIndex + 2), larrParts(lintIndex + 3))})
            Next
        End Sub

        ''' <summary>Relationships whose property matches (for QueryForRelationship).</summary>
        Public Sub AddQueryRelProperty(ByVal pstrInterfaceDefUID As String, ByVal pstrPropertyDefUID As String, ByVal pstrCriterion As String)
            Throw New NotImplementedException(NotYet)
        End Sub

        ''' <summary>Also looks in the domain given.</summary>
        Public Sub AddOverrideDomain(ByVal pstrDomainUID As String)
            Throw New NotImplementedException(NotYet)
        End Sub

        ''' <summary>The objects from which RunByExpandGraphDefNew starts.</summary>
        Public Sub AddObjectsToExpand(ByVal pcolObjects As StructuredObjectCollection)
            Throw New NotImplementedException(NotYet)
        End Sub

#End Region

#Region "Runs"

        ''' <summary>The objects meeting every criterion added.</summary>
        Public Function RunByAdvancedQuery() As IObjectDictionary
            Return Run()
        End Function

        ''' <summary>The objects of the name (a * matches any text) meeting every criterion added.</summary>
        Public Function RunByName(ByVal pstrName As String) As IObjectDictionary
            mcolComparisons.Add(ParseComparison("Name", "=", If(pstrName, String.Empty)))
            Return Run()
        End Function

        Public Function RunByUID(ByVal pstrUID As String) As IObjectDictionary
            Throw New NotImplementedException(NotYet)
        End Function

        Public Function RunByUIDCollection(ByVal pcolUIDs As ArrayList, ByVal pstrDomainUID As String) As IObjectDictionary
            Throw New NotImplementedException(NotYet)
        End Function

        ''' <summary>Expands the objects added with AddObjectsToExpand along the graph def.</summary>
        Public Function RunByExpandGraphDefNew(ByVal pstrGraphDefUID As String, ByVal pblnIncludeRels As Boolean) As StructuredObjectCollection
            Throw New NotImplementedException(NotYet)
        End Function

        ''' <summary>The objects at the other end of the rel def from the objects given.</summary>
        Public Function RunByExpandRelation(ByVal pstrRelDefUID As String, ByVal penuDirection As ExpandRelationDirection, ByVal pcolObjects As IObjectDictionary) As IObjectDictionary
            Throw New NotImplementedException(NotYet)
        End Function

        Public Function QueryForRelationship(ByVal penuQueryType As QueryType, ByVal pstrRelDefUID As String) As IObjectDictionary
            Throw New NotImplementedException(NotYet)
        End Function

        Public Function GetObjectByUIDAndDomain(ByVal pstrUID As String, ByVal pstrDomainUID As String) As IObject
            Throw New NotImplementedException(NotYet)
        End Function

        Public Function GetObjectByOBIDAndDomain(ByVal pstrOBID As String, ByVal pstrDomainUID As String) As IObject
            Throw New NotImplementedException(NotYet)
        End Function

        ''' <summary>The objects of the UIDs (keys or values of the first list) in the domains of the second (by the same key).</summary>
        Public Function GetObjectsByUIDsAndDomain(ByVal pcolUIDs As SortedList, ByVal pcolDomainUIDs As SortedList) As IObjectDictionary
            Throw New NotImplementedException(NotYet)
        End Function

        Public Function GetObject(ByVal penuType As GetObjType, ByVal pstrKey As String) As IObject
            Throw New NotImplementedException(NotYet)
        End Function

#End Region

    End Class

End Namespace
