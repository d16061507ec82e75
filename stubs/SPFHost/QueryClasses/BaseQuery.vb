' Stand-in for the engineering-data server: the base of classes that run their own SQL on the
' server's tables.
Imports SPF.Common.DataAccessLayer.DataRetrieval
Imports SPF.Common.DataAccessLayer.Provider
Imports SPF.Server.DataAccess
Imports SPF.Server.Schema.Collections

Namespace SPF.Server.QueryClasses

    Public Class BaseQuery
        ''' <summary>The TERMINATIONDATE of live rows.</summary>
        Protected Const TERMINATION_DATE As String = "9999/12/31-23:59:59:999"

        Protected mobjDBProvider As New DBProvider()
        Private ReadOnly mobjCriteria As New QueryCriteria(mobjDBProvider)

        ''' <summary>The data access of this query: its provider and the cache of where data lives.</summary>
        Protected ReadOnly Property Criteria As QueryCriteria
            Get
                Return mobjCriteria
            End Get
        End Property

        ''' <summary>Runs the SQL with its bound values; a SELECT gives its rows.</summary>
        Protected Function ExecuteDataTable(ByVal pobjSQL As SPFSQL) As DataTable
            Return mobjDBProvider.ExecuteDataTable(pobjSQL)
        End Function

        ''' <summary>Whether the database compares text without case as Oracle does when set so (never for this store).</summary>
        Protected Function CaseInsensitiveOracle() As Boolean
            Return False
        End Function

        ''' <summary>Runs SQL that selects OBIDs (first column) and returns their objects, read into the container.</summary>
        Protected Function GetIObjectsWithSpecificSQL(ByVal pobjSQL As SPFSQL, ByVal pstrDomainUID As String, ByVal pobjContainer As IContainer) As IObjectDictionary
            Dim lcolOBIDs As New List(Of String)
            For Each lobjRow As DataRow In ExecuteDataTable(pobjSQL).Rows
                If Not TypeOf lobjRow(0) Is DBNull Then lcolOBIDs.Add(lobjRow(0).ToString())
            Next
            Dim lcolObjects As New ObjectDictionary(SPFStore.Current.GetByOBIDs(lcolOBIDs))
            If pobjContainer IsNot Nothing Then pobjContainer.AddRange(lcolObjects)
            Return lcolObjects
        End Function
    End Class

    ''' <summary>Reads an object's earlier versions.</summary>
    Public Class GeneralQuery
        Inherits BaseQuery

        ''' <summary>The object of the OBID with each property's values, newest first, over its history.</summary>
        Public Function GetObjHistoryByOBID(ByVal pstrOBID As String) As Schema.Interface.Generated.IObject
            Return SPFStore.Current.GetHistoryByOBID(pstrOBID)
        End Function
    End Class

End Namespace
