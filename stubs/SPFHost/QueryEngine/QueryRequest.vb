' Stand-in for the engineering-data server: the query of the current request. Criteria are added
' (interfaces, property comparisons, relationship comparisons, objects to expand) and a Run* method
' runs them against the store; each run uses up the criteria.
Imports SPF.Server.DataAccess
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Namespace SPF.Server.QueryEngine

    Public Class QueryRequest

        Private Const NotYet As String = "QueryRequest: queries (issue 6)"

        ''' <summary>How relationship criteria and expansions are followed.</summary>
        Public Property ExpandRelationDirection As ExpandRelationDirection

#Region "Criteria"

        ''' <summary>Objects having the interface.</summary>
        Public Sub AddQueryInterface(ByVal pstrInterfaceDefUID As String)
            Throw New NotImplementedException(NotYet)
        End Sub

        ''' <summary>Objects of the class def.</summary>
        Public Sub AddQueryClassDefinition(ByVal pstrClassDefUID As String)
            Throw New NotImplementedException(NotYet)
        End Sub

        ''' <summary>Objects whose property (of the interface) matches the criterion ("value", "=value", ">=value", ...).</summary>
        Public Sub AddQueryProperty(ByVal pstrInterfaceDefUID As String, ByVal pstrPropertyDefUID As String, ByVal pstrCriterion As String)
            Throw New NotImplementedException(NotYet)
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

        ''' <summary>Objects related by the rel def to an object matching "Interface~Property~Operator~Value".</summary>
        Public Sub AddQueryPropComparisons(ByVal pstrRelDefUID As String, ByVal penuDirection As ExpandRelationDirection, ByVal pstrComparison As String)
            Throw New NotImplementedException(NotYet)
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

        Public Function RunByAdvancedQuery() As IObjectDictionary
            Throw New NotImplementedException(NotYet)
        End Function

        Public Function RunByName(ByVal pstrName As String) As IObjectDictionary
            Throw New NotImplementedException(NotYet)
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
