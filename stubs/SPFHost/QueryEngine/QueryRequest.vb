' Stand-in for the engineering-data server: the query of the current request. Criteria are added
' (interfaces, class defs, property comparisons, relationship comparisons, domains, objects to
' expand) and a Run* method runs them against the store; each run uses up the criteria.
'
' A run is one SQL query over the store's object rows (DATA and SCHEMA groups together), its values
' bound as parameters: live rows only unless the request ignores effectivity, and only objects of
' the query configuration's levels (or of none) unless it ignores configuration. A property
' criterion is "value" (= or, with * or %, LIKE), "=v", "!=v", "<>v", "<v", "<=v", ">v", ">=v",
' "LIKE v", "IN (a,b)" or "BETWEEN(a AND b)"; dates compare in the store's text form, numbers of
' Integer and Double properties as numbers. Criteria on the same property joined with OR_ are ORed.
' A relationship comparison "Interface~Property~Operator~Value" keeps the objects related by the rel
' def to an object matching it. Graph expansions follow the paths of the schema's graph defs.
Imports SPF.Server.Context
Imports SPF.Server.DataAccess
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Namespace SPF.Server.QueryEngine

    Public Class QueryRequest

        ''' <summary>How relationship criteria and expansions are followed.</summary>
        Public Property ExpandRelationDirection As ExpandRelationDirection

        Private Class PropertyCriterion
            Public InterfaceDefUID As String
            Public PropertyDefUID As String
            Public Criterion As String
            Public Join As CriteriaJoinType
        End Class

        Private Class RelCriterion
            Public RelDefUID As String
            Public Direction As ExpandRelationDirection
            Public Comparison As String
        End Class

        Private ReadOnly mcolInterfaces As New List(Of String)
        Private ReadOnly mcolClassDefs As New List(Of String)
        Private ReadOnly mcolProperties As New List(Of PropertyCriterion)
        Private ReadOnly mcolRelCriteria As New List(Of RelCriterion)
        Private ReadOnly mcolRelProperties As New List(Of PropertyCriterion)
        Private ReadOnly mcolDomains As New List(Of String)
        Private mcolToExpand As StructuredObjectCollection

        ''' <summary>The object and relationship rows of both table groups.</summary>
        Private Const AllObj As String = "(SELECT * FROM DATAOBJ UNION ALL SELECT * FROM SCHEMAOBJ)"
        Private Const AllIf As String = "(SELECT * FROM DATAOBJIF UNION ALL SELECT * FROM SCHEMAOBJIF)"
        Private Const AllPr As String = "(SELECT * FROM DATAOBJPR UNION ALL SELECT * FROM SCHEMAOBJPR)"
        Private Const AllRel As String = "(SELECT * FROM DATAREL UNION ALL SELECT * FROM SCHEMAREL)"

        ''' <summary>Properties held in columns of the object rows.</summary>
        Private Shared ReadOnly mcolObjectColumns As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"OBID", "OBID"}, {"UID", "OBJUID"}, {"Name", "OBJNAME"}, {"Description", "OBJDESCRIPTION"}, {"ObjDefUID", "OBJDEFUID"},
            {"ClassDefinitionUID", "OBJDEFUID"}, {"DomainUID", "DOMAINUID"}, {"Config", "CONFIG"}, {"UniqueKey", "UNIQUEKEY"},
            {"CreationDate", "CREATIONDATE"}, {"CreationUser", "CREATIONUSER"}, {"LastUpdatedDate", "LASTUPDATEDDATE"},
            {"TerminationDate", "TERMINATIONDATE"}, {"TerminationUser", "TERMINATIONUSER"}}

        ''' <summary>Properties held in columns of the relationship rows.</summary>
        Private Shared ReadOnly mcolRelColumns As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"OBID", "OBID"}, {"UID", "OBJUID"}, {"DefUID", "DEFUID"}, {"UID1", "UID1"}, {"UID2", "UID2"}, {"OBID1", "OBID1"},
            {"OBID2", "OBID2"}, {"DomainUID", "DOMAINUID"}, {"DomainUID1", "DOMAINUID1"}, {"DomainUID2", "DOMAINUID2"},
            {"Config", "CONFIG"}, {"CreationDate", "CREATIONDATE"}, {"CreationUser", "CREATIONUSER"},
            {"LastUpdatedDate", "LASTUPDATEDDATE"}, {"TerminationDate", "TERMINATIONDATE"}, {"TerminationUser", "TERMINATIONUSER"}}

#Region "Criteria"

        ''' <summary>Objects having the interface.</summary>
        Public Sub AddQueryInterface(ByVal pstrInterfaceDefUID As String)
            If Not mcolInterfaces.Contains(pstrInterfaceDefUID) Then mcolInterfaces.Add(pstrInterfaceDefUID)
        End Sub

        ''' <summary>Objects of the class def.</summary>
        Public Sub AddQueryClassDefinition(ByVal pstrClassDefUID As String)
            If Not mcolClassDefs.Contains(pstrClassDefUID) Then mcolClassDefs.Add(pstrClassDefUID)
        End Sub

        ''' <summary>Objects whose property (of the interface) matches the criterion ("value", "=value", ">=value", ...).</summary>
        Public Sub AddQueryProperty(ByVal pstrInterfaceDefUID As String, ByVal pstrPropertyDefUID As String, ByVal pstrCriterion As String)
            AddQueryProperty(pstrInterfaceDefUID, pstrPropertyDefUID, pstrCriterion, String.Empty, CriteriaJoinType.AND_)
        End Sub

        ''' <summary>As AddQueryProperty, the value in the unit of measure given.</summary>
        Public Sub AddQueryProperty(ByVal pstrInterfaceDefUID As String, ByVal pstrPropertyDefUID As String, ByVal pstrCriterion As String, ByVal pstrUoM As String)
            AddQueryProperty(pstrInterfaceDefUID, pstrPropertyDefUID, pstrCriterion, pstrUoM, CriteriaJoinType.AND_)
        End Sub

        ''' <summary>As AddQueryProperty, joined to the other criteria of the property as given.</summary>
        Public Sub AddQueryProperty(ByVal pstrInterfaceDefUID As String, ByVal pstrPropertyDefUID As String, ByVal pstrCriterion As String, ByVal pstrUoM As String, ByVal penuJoin As CriteriaJoinType)
            mcolProperties.Add(New PropertyCriterion With {.InterfaceDefUID = pstrInterfaceDefUID, .PropertyDefUID = pstrPropertyDefUID, .Criterion = pstrCriterion, .Join = penuJoin})
        End Sub

        ''' <summary>Like AddQueryProperty, for comparisons ("=", "LIKE", "IN", ...) given apart from the value.</summary>
        Public Sub AddQueryPropertyComparisons(ByVal pstrInterfaceDefUID As String, ByVal pstrPropertyDefUID As String, ByVal pstrCriterion As String)
            AddQueryProperty(pstrInterfaceDefUID, pstrPropertyDefUID, pstrCriterion)
        End Sub

        ''' <summary>Objects related by the rel def to an object matching "Interface~Property~Operator~Value".</summary>
        Public Sub AddQueryPropComparisons(ByVal pstrRelDefUID As String, ByVal penuDirection As ExpandRelationDirection, ByVal pstrComparison As String)
            mcolRelCriteria.Add(New RelCriterion With {.RelDefUID = pstrRelDefUID, .Direction = penuDirection, .Comparison = pstrComparison})
        End Sub

        ''' <summary>Relationships whose property matches (for QueryForRelationship).</summary>
        Public Sub AddQueryRelProperty(ByVal pstrInterfaceDefUID As String, ByVal pstrPropertyDefUID As String, ByVal pstrCriterion As String)
            mcolRelProperties.Add(New PropertyCriterion With {.InterfaceDefUID = pstrInterfaceDefUID, .PropertyDefUID = pstrPropertyDefUID, .Criterion = pstrCriterion, .Join = CriteriaJoinType.AND_})
        End Sub

        ''' <summary>Runs look in the domains added (all domains when none is).</summary>
        Public Sub AddOverrideDomain(ByVal pstrDomainUID As String)
            If Not mcolDomains.Contains(pstrDomainUID) Then mcolDomains.Add(pstrDomainUID)
        End Sub

        ''' <summary>The objects from which RunByExpandGraphDefNew starts.</summary>
        Public Sub AddObjectsToExpand(ByVal pcolObjects As StructuredObjectCollection)
            mcolToExpand = pcolObjects
        End Sub

        Private Sub Clear()
            mcolInterfaces.Clear()
            mcolClassDefs.Clear()
            mcolProperties.Clear()
            mcolRelCriteria.Clear()
            mcolRelProperties.Clear()
            mcolDomains.Clear()
            mcolToExpand = Nothing
        End Sub

#End Region

#Region "SQL"

        ''' <summary>A WHERE clause being built, with its bound values.</summary>
        Private Class SqlQuery
            Public ReadOnly Conditions As New List(Of String)
            Public ReadOnly Parameters As New List(Of KeyValuePair(Of String, Object))
            Private mintAlias As Integer

            ''' <summary>Binds the value and returns its placeholder.</summary>
            Public Function Bind(ByVal pobjValue As Object) As String
                Dim lstrName As String = "@q" & Parameters.Count
                Parameters.Add(New KeyValuePair(Of String, Object)(lstrName, pobjValue))
                Return lstrName
            End Function

            Public Function NewAlias(ByVal pstrPrefix As String) As String
                mintAlias += 1
                Return pstrPrefix & mintAlias
            End Function

            Public Function BindList(ByVal pcolValues As IEnumerable(Of String)) As String
                Return "(" & String.Join(",", pcolValues.Select(Function(v) Bind(v))) & ")"
            End Function

            Public ReadOnly Property Where As String
                Get
                    If Conditions.Count = 0 Then Return "1=1"
                    Return String.Join(" AND ", Conditions)
                End Get
            End Property
        End Class

        ''' <summary>The condition that the row of the alias is live (none when the request ignores effectivity).</summary>
        Private Shared Function Live(ByVal pobjQuery As SqlQuery, ByVal pstrAlias As String) As String
            If SPFRequestContext.Instance.IgnoreEffectivity Then Return "1=1"
            Return pstrAlias & ".TERMINATIONDATE = " & pobjQuery.Bind(SPFDate.TerminationDateServerString)
        End Function

        ''' <summary>The condition that the row of the alias is in the query configuration (its current level, and the higher ones when it includes them), or in none.</summary>
        Private Shared Function InConfiguration(ByVal pobjQuery As SqlQuery, ByVal pstrAlias As String) As String
            If SPFRequestContext.Instance.IgnoreConfiguration Then Return "1=1"
            Dim lobjConfiguration As SPFConfiguration = SPFRequestContext.Instance.QueryConfiguration()
            If lobjConfiguration Is Nothing OrElse lobjConfiguration.Levels.Count = 0 Then Return "1=1"
            Dim lcolLevels As New List(Of String)
            For Each lobjLevel As IObject In lobjConfiguration.Levels
                lcolLevels.Add(lobjLevel.UID)
                If Not lobjConfiguration.IncludeHigherConfiguration Then Exit For
            Next
            Return "(" & pstrAlias & ".CONFIG IS NULL OR " & pstrAlias & ".CONFIG = '' OR " & pstrAlias & ".CONFIG IN " & pobjQuery.BindList(lcolLevels) & ")"
        End Function

        ''' <summary>The condition that a value expression meets the criterion.</summary>
        Private Shared Function Compare(ByVal pobjQuery As SqlQuery, ByVal pstrExpression As String, ByVal pstrPropertyDefUID As String, ByVal pstrCriterion As String) As String
            Dim lstrCriterion As String = If(pstrCriterion, String.Empty).Trim()
            Dim lenuKind As PropertyKind? = SchemaDefinitions.KindOf(pstrPropertyDefUID)
            Dim lblnNumber As Boolean = lenuKind.HasValue AndAlso (lenuKind.Value = PropertyKind.Integer OrElse lenuKind.Value = PropertyKind.Double)
            Dim lstrUpper As String = lstrCriterion.ToUpperInvariant()
            If lstrUpper.StartsWith("BETWEEN") Then
                Dim lstrRange As String = lstrCriterion.Substring(7).Trim().TrimStart("("c).TrimEnd(")"c)
                Dim lintAnd As Integer = lstrRange.ToUpperInvariant().IndexOf(" AND ", StringComparison.Ordinal)
                If lintAnd < 0 Then Throw New ArgumentException("Not a BETWEEN criterion: " & pstrCriterion)
                Return Numeric(pstrExpression, lblnNumber) & " BETWEEN " & Numeric(pobjQuery.Bind(Unquote(lstrRange.Substring(0, lintAnd))), lblnNumber) &
                    " AND " & Numeric(pobjQuery.Bind(Unquote(lstrRange.Substring(lintAnd + 5))), lblnNumber)
            End If
            If lstrUpper.StartsWith("IN ") OrElse lstrUpper.StartsWith("IN(") Then
                Dim lcolValues As IEnumerable(Of String) = lstrCriterion.Substring(2).Trim().TrimStart("("c).TrimEnd(")"c).Split(","c).Select(Function(v) Unquote(v))
                Return Cased(pstrExpression) & " IN " & pobjQuery.BindList(lcolValues)
            End If
            If lstrUpper.StartsWith("NOT LIKE ") Then Return pstrExpression & " NOT LIKE " & pobjQuery.Bind(Wildcards(Unquote(lstrCriterion.Substring(9))))
            If lstrUpper.StartsWith("LIKE ") Then Return pstrExpression & " LIKE " & pobjQuery.Bind(Wildcards(Unquote(lstrCriterion.Substring(5))))
            For Each lstrOperator As String In {"!=", "<>", ">=", "<=", "=", ">", "<"}
                If lstrCriterion.StartsWith(lstrOperator, StringComparison.Ordinal) Then
                    Dim lstrValue As String = Unquote(lstrCriterion.Substring(lstrOperator.Length))
                    Return If(lblnNumber, Numeric(pstrExpression, True), Cased(pstrExpression)) & " " & If(lstrOperator = "!=", "<>", lstrOperator) & " " & Numeric(pobjQuery.Bind(lstrValue), lblnNumber)
                End If
            Next
            Dim lstrPlain As String = Unquote(lstrCriterion)
            If lstrPlain.Contains("*") OrElse lstrPlain.Contains("%") Then Return pstrExpression & " LIKE " & pobjQuery.Bind(Wildcards(lstrPlain))
            Return If(lblnNumber, Numeric(pstrExpression, True), Cased(pstrExpression)) & " = " & Numeric(pobjQuery.Bind(lstrPlain), lblnNumber)
        End Function

        ''' <summary>
        ''' A text expression compared with the request's case sensitivity: with case unless the request
        ''' turns it off (the store's columns compare without case, as the project's own SQL expects).
        ''' </summary>
        Private Shared Function Cased(ByVal pstrExpression As String) As String
            If SPFRequestContext.Instance.CaseSensitivity = SPF.Common.DataAccessLayer.DBConnection.CaseSensitivityOptions.No Then Return pstrExpression
            Return pstrExpression & " COLLATE BINARY"
        End Function

        Private Shared Function Numeric(ByVal pstrExpression As String, ByVal pblnNumber As Boolean) As String
            Return If(pblnNumber, "CAST(" & pstrExpression & " AS REAL)", pstrExpression)
        End Function

        Private Shared Function Unquote(ByVal pstrValue As String) As String
            Dim lstrValue As String = pstrValue.Trim()
            If lstrValue.Length >= 2 AndAlso lstrValue.StartsWith("'") AndAlso lstrValue.EndsWith("'") Then lstrValue = lstrValue.Substring(1, lstrValue.Length - 2)
            Return lstrValue
        End Function

        Private Shared Function Wildcards(ByVal pstrValue As String) As String
            Return pstrValue.Replace("*"c, "%"c)
        End Function

        ''' <summary>The condition that the property of the object (or relationship) row of the alias meets the criterion.</summary>
        Private Shared Function PropertyCondition(ByVal pobjQuery As SqlQuery, ByVal pstrAlias As String, ByVal pblnRel As Boolean, ByVal pstrPropertyDefUID As String, ByVal pstrCriterion As String) As String
            Dim lstrColumn As String = Nothing
            If If(pblnRel, mcolRelColumns, mcolObjectColumns).TryGetValue(pstrPropertyDefUID, lstrColumn) Then
                Return Compare(pobjQuery, pstrAlias & "." & lstrColumn, pstrPropertyDefUID, pstrCriterion)
            End If
            Dim lstrValue As String = pobjQuery.NewAlias("p")
            Return "EXISTS (SELECT 1 FROM " & AllPr & " " & lstrValue & " WHERE " & lstrValue & ".OBJOBID = " & pstrAlias & ".OBID AND " &
                lstrValue & ".PROPERTYDEFUID = " & pobjQuery.Bind(pstrPropertyDefUID) & " AND " & lstrValue & ".TERMINATIONDATE = " & pstrAlias & ".TERMINATIONDATE AND " &
                Compare(pobjQuery, lstrValue & ".STRVALUE", pstrPropertyDefUID, pstrCriterion) & ")"
        End Function

        ''' <summary>Adds the property criteria: those of one property joined with OR_ are ORed, the rest ANDed.</summary>
        Private Shared Sub AddPropertyConditions(ByVal pobjQuery As SqlQuery, ByVal pstrAlias As String, ByVal pblnRel As Boolean, ByVal pcolCriteria As IEnumerable(Of PropertyCriterion))
            Dim lcolGroups As New List(Of KeyValuePair(Of String, List(Of String)))
            For Each lobjCriterion As PropertyCriterion In pcolCriteria
                Dim lstrKey As String = lobjCriterion.InterfaceDefUID & "~" & lobjCriterion.PropertyDefUID
                Dim lstrCondition As String = PropertyCondition(pobjQuery, pstrAlias, pblnRel, lobjCriterion.PropertyDefUID, lobjCriterion.Criterion)
                Dim lintGroup As Integer = lcolGroups.FindLastIndex(Function(g) g.Key = lstrKey)
                If lobjCriterion.Join = CriteriaJoinType.OR_ AndAlso lintGroup >= 0 Then
                    lcolGroups(lintGroup).Value.Add(lstrCondition)
                Else
                    lcolGroups.Add(New KeyValuePair(Of String, List(Of String))(lstrKey, New List(Of String) From {lstrCondition}))
                End If
            Next
            For Each lobjGroup As KeyValuePair(Of String, List(Of String)) In lcolGroups
                pobjQuery.Conditions.Add("(" & String.Join(" OR ", lobjGroup.Value) & ")")
            Next
        End Sub

        ''' <summary>
        ''' The end (1 or 2) at which the queried objects sit for the direction, the compared object
        ''' being at the other: End 2 for Start2End1, End2ToEnd1, Inverse, DirectionRelation2to1,
        ''' Relation1To2 and End1 (the compared end); End 1 for Start1End2, End1ToEnd2, Forward and
        ''' End2; 0 (either) for the others.
        ''' </summary>
        Private Shared Function QueriedEnd(ByVal penuDirection As ExpandRelationDirection) As Integer
            Select Case penuDirection
                Case ExpandRelationDirection.Start2End1, ExpandRelationDirection.End2ToEnd1, ExpandRelationDirection.Inverse,
                     ExpandRelationDirection.DirectionRelation2to1, ExpandRelationDirection.Relation1To2, ExpandRelationDirection.End1
                    Return 2
                Case ExpandRelationDirection.Start1End2, ExpandRelationDirection.End1ToEnd2, ExpandRelationDirection.Forward, ExpandRelationDirection.End2
                    Return 1
                Case Else
                    Return 0
            End Select
        End Function

        ''' <summary>The condition that the object of the alias is related by the rel def, at the end given, to an object meeting the comparison.</summary>
        ''' <remarks>The comparison may chain several "Interface~Property~Operator~Value" groups; the other object meets them all.</remarks>
        Private Shared Function RelCondition(ByVal pobjQuery As SqlQuery, ByVal pstrAlias As String, ByVal pobjCriterion As RelCriterion, ByVal pintEnd As Integer) As String
            Dim larrParts As String() = pobjCriterion.Comparison.Split("~"c)
            If larrParts.Length < 4 Then Throw New ArgumentException("Not a comparison Interface~Property~Operator~Value: " & pobjCriterion.Comparison)
            Dim lstrRel As String = pobjQuery.NewAlias("r")
            Dim lstrOther As String = pobjQuery.NewAlias("x")
            Dim lstrCondition As String = "EXISTS (SELECT 1 FROM " & AllRel & " " & lstrRel & " JOIN " & AllObj & " " & lstrOther & " ON " & lstrOther & ".OBJUID = " & lstrRel & ".UID" & (3 - pintEnd) &
                " WHERE " & lstrRel & ".DEFUID = " & pobjQuery.Bind(pobjCriterion.RelDefUID) & " AND " & lstrRel & ".UID" & pintEnd & " = " & pstrAlias & ".OBJUID AND " &
                Live(pobjQuery, lstrRel) & " AND " & Live(pobjQuery, lstrOther)
            For lintIndex As Integer = 0 To larrParts.Length - 4 Step 4
                Dim lstrOperator As String = larrParts(lintIndex + 2).Trim()
                Dim lstrValue As String = larrParts(lintIndex + 3)
                Dim lstrCriterion As String
                Select Case lstrOperator.ToUpperInvariant()
                    Case "=", "" : lstrCriterion = "=" & lstrValue
                    Case "IN", "LIKE", "NOT LIKE" : lstrCriterion = lstrOperator & " " & lstrValue
                    Case Else : lstrCriterion = lstrOperator & lstrValue
                End Select
                lstrCondition &= " AND " & PropertyCondition(pobjQuery, lstrOther, False, larrParts(lintIndex + 1).Trim(), lstrCriterion)
            Next
            Return lstrCondition & ")"
        End Function

        ''' <summary>Adds every criterion added for objects to the query of the object alias "o".</summary>
        Private Sub AddObjectCriteria(ByVal pobjQuery As SqlQuery)
            pobjQuery.Conditions.Add(Live(pobjQuery, "o"))
            pobjQuery.Conditions.Add(InConfiguration(pobjQuery, "o"))
            If mcolDomains.Count > 0 Then pobjQuery.Conditions.Add("o.DOMAINUID IN " & pobjQuery.BindList(mcolDomains))
            If mcolClassDefs.Count > 0 Then pobjQuery.Conditions.Add("o.OBJDEFUID IN " & pobjQuery.BindList(mcolClassDefs))
            For Each lstrInterface As String In mcolInterfaces
                If lstrInterface = "IObject" Then Continue For
                Dim lstrRow As String = pobjQuery.NewAlias("i")
                pobjQuery.Conditions.Add("EXISTS (SELECT 1 FROM " & AllIf & " " & lstrRow & " WHERE " & lstrRow & ".OBJOBID = o.OBID AND " & lstrRow &
                    ".INTERFACEDEFUID = " & pobjQuery.Bind(lstrInterface) & " AND " & lstrRow & ".TERMINATIONDATE = o.TERMINATIONDATE)")
            Next
            AddPropertyConditions(pobjQuery, "o", False, mcolProperties)
            For Each lobjCriterion As RelCriterion In mcolRelCriteria
                Dim lintEnd As Integer = QueriedEnd(lobjCriterion.Direction)
                If lintEnd = 0 Then
                    pobjQuery.Conditions.Add("(" & RelCondition(pobjQuery, "o", lobjCriterion, 1) & " OR " & RelCondition(pobjQuery, "o", lobjCriterion, 2) & ")")
                Else
                    pobjQuery.Conditions.Add(RelCondition(pobjQuery, "o", lobjCriterion, lintEnd))
                End If
            Next
        End Sub

        ''' <summary>Runs the criteria (and the conditions already in the query) over the object rows; uses up the criteria.</summary>
        Private Function RunObjects(ByVal pobjQuery As SqlQuery) As IObjectDictionary
            Try
                AddObjectCriteria(pobjQuery)
                Return Load(pobjQuery, "SELECT o.OBID FROM " & AllObj & " o WHERE ", " ORDER BY o.CREATIONDATE")
            Finally
                Clear()
            End Try
        End Function

        Private Shared Function Load(ByVal pobjQuery As SqlQuery, ByVal pstrSelect As String, ByVal pstrOrder As String) As IObjectDictionary
            Dim lobjRows As DataTable = SPFStore.Current.ExecuteDataTable(pstrSelect & pobjQuery.Where & pstrOrder, pobjQuery.Parameters)
            Dim lcolOBIDs As New List(Of String)
            For Each lobjRow As DataRow In lobjRows.Rows
                lcolOBIDs.Add(lobjRow(0).ToString())
            Next
            Return New ObjectDictionary(SPFStore.Current.GetByOBIDs(lcolOBIDs))
        End Function

        ''' <summary>The objects in the order of the UIDs given.</summary>
        Private Shared Function InOrder(ByVal pcolObjects As IObjectDictionary, ByVal pcolUIDs As IEnumerable(Of String)) As IObjectDictionary
            Dim lcolOrdered As New ObjectDictionary()
            For Each lstrUID As String In pcolUIDs
                For Each lobjObject As IObject In pcolObjects
                    If String.Equals(lobjObject.UID, lstrUID, StringComparison.OrdinalIgnoreCase) Then lcolOrdered.Add(lobjObject)
                Next
            Next
            lcolOrdered.AddRange(pcolObjects)
            Return lcolOrdered
        End Function

#End Region

#Region "Runs"

        ''' <summary>The objects meeting the criteria added.</summary>
        Public Function RunByAdvancedQuery() As IObjectDictionary
            Return RunObjects(New SqlQuery())
        End Function

        ''' <summary>The objects of the name ("*" for any, * or % as wildcards) meeting the criteria added.</summary>
        Public Function RunByName(ByVal pstrName As String) As IObjectDictionary
            Dim lobjQuery As New SqlQuery()
            Dim lstrName As String = If(pstrName, String.Empty).Trim()
            If lstrName <> "*" AndAlso lstrName <> "%" Then lobjQuery.Conditions.Add(Compare(lobjQuery, "o.OBJNAME", "Name", If(lstrName.Contains("*") OrElse lstrName.Contains("%"), "LIKE " & lstrName, "=" & lstrName)))
            Return RunObjects(lobjQuery)
        End Function

        ''' <summary>The objects of the UID meeting the criteria added.</summary>
        Public Function RunByUID(ByVal pstrUID As String) As IObjectDictionary
            Dim lobjQuery As New SqlQuery()
            lobjQuery.Conditions.Add("o.OBJUID = " & lobjQuery.Bind(pstrUID))
            Return RunObjects(lobjQuery)
        End Function

        ''' <summary>The objects of the UIDs (in the domain, when one is given) meeting the criteria added, in the order of the UIDs.</summary>
        Public Function RunByUIDCollection(ByVal pcolUIDs As ArrayList, ByVal pstrDomainUID As String) As IObjectDictionary
            Dim lcolUIDs As List(Of String) = pcolUIDs.Cast(Of Object)().Select(Function(u) CStr(u)).ToList()
            If lcolUIDs.Count = 0 Then
                Clear()
                Return New ObjectDictionary()
            End If
            Dim lobjQuery As New SqlQuery()
            lobjQuery.Conditions.Add("o.OBJUID IN " & lobjQuery.BindList(lcolUIDs))
            If Not String.IsNullOrEmpty(pstrDomainUID) Then lobjQuery.Conditions.Add("o.DOMAINUID = " & lobjQuery.Bind(pstrDomainUID))
            Return InOrder(RunObjects(lobjQuery), lcolUIDs)
        End Function

        ''' <summary>
        ''' Expands the objects added with AddObjectsToExpand along each path of the graph def: each
        ''' step follows its rel def from End 1 to End 2 ("+") or back ("-"), and the objects reached
        ''' hang under the object they were reached from. With pblnIncludeRels each node also keeps
        ''' the relationship that reached it (the serializer writes it).
        ''' </summary>
        Public Function RunByExpandGraphDefNew(ByVal pstrGraphDefUID As String, ByVal pblnIncludeRels As Boolean) As StructuredObjectCollection
            Try
                Dim lobjGraphDef As GraphDefInfo = SchemaDefinitions.GraphDef(pstrGraphDefUID)
                If lobjGraphDef Is Nothing Then Throw New ArgumentException("The schema has no graph def " & pstrGraphDefUID & ".")
                Dim lcolPaths As New List(Of List(Of KeyValuePair(Of String, Boolean)))
                For Each lstrPath As String In lobjGraphDef.Paths
                    lcolPaths.Add(ParsePath(lstrPath))
                Next
                Dim lcolResult As New StructuredObjectCollection()
                If mcolToExpand IsNot Nothing Then
                    For Each lobjStart As StructuredObject In mcolToExpand
                        If lobjStart.IObject Is Nothing Then Continue For
                        Dim lobjTop As StructuredObject = lcolResult.Add(lobjStart.IObject)
                        For Each lcolSteps As List(Of KeyValuePair(Of String, Boolean)) In lcolPaths
                            ExpandPath(lobjTop, lcolSteps, 0, pblnIncludeRels)
                        Next
                    Next
                End If
                Return lcolResult
            Finally
                Clear()
            End Try
        End Function

        ''' <summary>The steps of a path "+RelA-RelB": each rel def and whether it is followed from End 1 to End 2.</summary>
        Private Shared Function ParsePath(ByVal pstrPath As String) As List(Of KeyValuePair(Of String, Boolean))
            Dim lcolSteps As New List(Of KeyValuePair(Of String, Boolean))
            Dim lobjStep As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(pstrPath, "([+-])\s*([^+\-\s]+)")
            While lobjStep.Success
                lcolSteps.Add(New KeyValuePair(Of String, Boolean)(lobjStep.Groups(2).Value, lobjStep.Groups(1).Value = "+"))
                lobjStep = lobjStep.NextMatch()
            End While
            If lcolSteps.Count = 0 Then Throw New ArgumentException("Not a graph path (+RelDef-RelDef...): " & pstrPath)
            Return lcolSteps
        End Function

        Private Shared Sub ExpandPath(ByVal pobjNode As StructuredObject, ByVal pcolSteps As List(Of KeyValuePair(Of String, Boolean)), ByVal pintStep As Integer, ByVal pblnIncludeRels As Boolean)
            If pintStep >= pcolSteps.Count Then Return
            For Each lobjPair As KeyValuePair(Of IRel, IObject) In Related(pobjNode.IObject, pcolSteps(pintStep).Key, pcolSteps(pintStep).Value)
                Dim lobjChild As StructuredObject = pobjNode.Children.Add(lobjPair.Value)
                If pblnIncludeRels AndAlso lobjChild.Relationship Is Nothing Then lobjChild.Relationship = lobjPair.Key
                ExpandPath(lobjChild, pcolSteps, pintStep + 1, pblnIncludeRels)
            Next
        End Sub

        ''' <summary>The relationships of the rel def from the object (as End 1 when pblnForward, else as End 2) and the objects at their other end, in the query configuration.</summary>
        Private Shared Function Related(ByVal pobjObject As IObject, ByVal pstrRelDefUID As String, ByVal pblnForward As Boolean) As List(Of KeyValuePair(Of IRel, IObject))
            Dim lobjQuery As New SqlQuery()
            Dim lstrFrom As String = If(pblnForward, "UID1", "UID2")
            Dim lstrTo As String = If(pblnForward, "UID2", "UID1")
            lobjQuery.Conditions.Add("r.DEFUID = " & lobjQuery.Bind(pstrRelDefUID))
            lobjQuery.Conditions.Add("r." & lstrFrom & " = " & lobjQuery.Bind(pobjObject.UID))
            lobjQuery.Conditions.Add(Live(lobjQuery, "r"))
            lobjQuery.Conditions.Add(Live(lobjQuery, "o"))
            lobjQuery.Conditions.Add(InConfiguration(lobjQuery, "o"))
            Dim lobjRows As DataTable = SPFStore.Current.ExecuteDataTable("SELECT r.OBID, o.OBID FROM " & AllRel & " r JOIN " & AllObj & " o ON o.OBJUID = r." & lstrTo &
                " WHERE " & lobjQuery.Where & " ORDER BY r.CREATIONDATE", lobjQuery.Parameters)
            Dim lcolRelated As New List(Of KeyValuePair(Of IRel, IObject))
            For Each lobjRow As DataRow In lobjRows.Rows
                Dim lobjRel As IRel = TryCast(SPFStore.Current.GetByOBID(lobjRow(0).ToString()), IRel)
                Dim lobjOther As IObject = SPFStore.Current.GetByOBID(lobjRow(1).ToString())
                If lobjOther IsNot Nothing Then lcolRelated.Add(New KeyValuePair(Of IRel, IObject)(lobjRel, lobjOther))
            Next
            Return lcolRelated
        End Function

        ''' <summary>
        ''' The objects related by the rel def to the objects given: for End1 (or End2) those at that
        ''' end of relationships whose other end is given; for the Start1End2 kind those at End 2
        ''' (or End 1) of the given objects; for Both either.
        ''' </summary>
        Public Function RunByExpandRelation(ByVal pstrRelDefUID As String, ByVal penuDirection As ExpandRelationDirection, ByVal pcolObjects As IObjectDictionary) As IObjectDictionary
            Try
                Dim lcolResult As New ObjectDictionary()
                If pcolObjects Is Nothing Then Return lcolResult
                Dim lcolForward As New List(Of Boolean)
                Select Case penuDirection
                    Case ExpandRelationDirection.End1, ExpandRelationDirection.Start2End1, ExpandRelationDirection.End2ToEnd1, ExpandRelationDirection.Inverse, ExpandRelationDirection.DirectionRelation2to1
                        lcolForward.Add(False)
                    Case ExpandRelationDirection.Both
                        lcolForward.AddRange({True, False})
                    Case Else
                        lcolForward.Add(True)
                End Select
                For Each lobjObject As IObject In pcolObjects
                    For Each lblnForward As Boolean In lcolForward
                        For Each lobjPair As KeyValuePair(Of IRel, IObject) In Related(lobjObject, pstrRelDefUID, lblnForward)
                            lcolResult.Add(lobjPair.Value)
                        Next
                    Next
                Next
                Return lcolResult
            Finally
                Clear()
            End Try
        End Function

        ''' <summary>The relationships (of the rel def, when one is named) meeting the criteria added with AddQueryRelProperty.</summary>
        Public Function QueryForRelationship(ByVal penuQueryType As QueryType, ByVal pstrRelDefUID As String) As IObjectDictionary
            Try
                Dim lobjQuery As New SqlQuery()
                lobjQuery.Conditions.Add(Live(lobjQuery, "o"))
                lobjQuery.Conditions.Add(InConfiguration(lobjQuery, "o"))
                If Not String.IsNullOrEmpty(pstrRelDefUID) Then lobjQuery.Conditions.Add("o.DEFUID = " & lobjQuery.Bind(pstrRelDefUID))
                If mcolDomains.Count > 0 Then lobjQuery.Conditions.Add("o.DOMAINUID IN " & lobjQuery.BindList(mcolDomains))
                AddPropertyConditions(lobjQuery, "o", True, mcolRelProperties)
                Return Load(lobjQuery, "SELECT o.OBID FROM " & AllRel & " o WHERE ", " ORDER BY o.CREATIONDATE")
            Finally
                Clear()
            End Try
        End Function

        ''' <summary>The live object of the UID in the domain (whatever its configuration); Nothing when there is none.</summary>
        Public Function GetObjectByUIDAndDomain(ByVal pstrUID As String, ByVal pstrDomainUID As String) As IObject
            Return SPFStore.Current.GetByUID(pstrUID, pstrDomainUID).FirstOrDefault()
        End Function

        ''' <summary>The object of the OBID if it is in the domain; Nothing otherwise.</summary>
        Public Function GetObjectByOBIDAndDomain(ByVal pstrOBID As String, ByVal pstrDomainUID As String) As IObject
            Dim lobjObject As IObject = SPFStore.Current.GetByOBID(pstrOBID)
            If lobjObject Is Nothing OrElse Not String.Equals(lobjObject.DomainUID, pstrDomainUID, StringComparison.OrdinalIgnoreCase) Then Return Nothing
            Return lobjObject
        End Function

        ''' <summary>The live objects of the UIDs (keys of the first list), each in the domain its entry names (else in those of the second list), in the order of the list.</summary>
        Public Function GetObjectsByUIDsAndDomain(ByVal pcolUIDs As SortedList, ByVal pcolDomainUIDs As SortedList) As IObjectDictionary
            Dim lcolObjects As New ObjectDictionary()
            If pcolUIDs Is Nothing Then Return lcolObjects
            For Each lobjEntry As DictionaryEntry In pcolUIDs
                Dim lstrDomain As String = If(lobjEntry.Value Is Nothing, String.Empty, lobjEntry.Value.ToString())
                Dim lcolDomains As New List(Of String)
                If lstrDomain.Length > 0 Then
                    lcolDomains.Add(lstrDomain)
                ElseIf pcolDomainUIDs IsNot Nothing AndAlso pcolDomainUIDs.Count > 0 Then
                    lcolDomains.AddRange(pcolDomainUIDs.Keys.Cast(Of Object)().Select(Function(d) d.ToString()))
                Else
                    lcolDomains.Add(Nothing)
                End If
                For Each lstrDomainUID As String In lcolDomains
                    For Each lobjObject As IObject In SPFStore.Current.GetByUID(lobjEntry.Key.ToString(), lstrDomainUID)
                        lcolObjects.Add(lobjObject)
                    Next
                Next
            Next
            Return lcolObjects
        End Function

        ''' <summary>The live object of the key (a UID; for ClassDef the class def of that UID), whatever its configuration.</summary>
        Public Function GetObject(ByVal penuType As GetObjType, ByVal pstrKey As String) As IObject
            If penuType = GetObjType.ClassDef Then
                Dim lobjClassDef As IObject = SPFStore.Current.GetByUID(pstrKey, "SCHEMA").FirstOrDefault(Function(o) o.ClassDefinitionUID = "ClassDef")
                If lobjClassDef IsNot Nothing Then Return lobjClassDef
            End If
            Return SPFStore.Current.GetByUID(pstrKey).FirstOrDefault()
        End Function

#End Region

    End Class

End Namespace
