' Stand-in for the engineering-data server: what a query knows of where data lives.
Imports SPF.Common.DataAccessLayer.Provider

Namespace SPF.Common.DataAccessLayer.DataRetrieval

    Public Class QueryCriteria
        Private ReadOnly mobjDBProvider As DBProvider

        Public Sub New(ByVal pobjDBProvider As DBProvider)
            mobjDBProvider = pobjDBProvider
        End Sub

        Public ReadOnly Property DBProvider As DBProvider
            Get
                Return mobjDBProvider
            End Get
        End Property

        Public ReadOnly Property DataAccessCache As New DataAccessCache()
    End Class

    ''' <summary>Which domains hold a class def's objects, and which tables a domain uses.</summary>
    Public Class DataAccessCache
        Public Function GetDomainsForClassDef(ByVal pstrClassDefUID As String) As IEnumerable(Of String)
            Throw New NotImplementedException("DataAccessCache.GetDomainsForClassDef: store (issue 5)")
        End Function

        ''' <summary>The table prefix (DATA or SCHEMA) of the domain in the configuration.</summary>
        Public Function GetTablePrefixForDomain(ByVal pstrDomainUID As String, ByVal pstrConfigUID As String) As String
            Throw New NotImplementedException("DataAccessCache.GetTablePrefixForDomain: store (issue 5)")
        End Function
    End Class

End Namespace
