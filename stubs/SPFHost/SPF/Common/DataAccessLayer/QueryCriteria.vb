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
        Private ReadOnly mobjDBProvider As New DBProvider()

        ''' <summary>The domains of the class def's objects: those in the store, else the class def's own.</summary>
        Public Function GetDomainsForClassDef(ByVal pstrClassDefUID As String) As IEnumerable(Of String)
            Dim lcolDomains As New List(Of String)
            For Each lstrGroup As String In {"DATA", "SCHEMA"}
                Dim lobjSQL As New SPFSQL()
                lobjSQL.Append("SELECT DISTINCT DOMAINUID FROM " & lstrGroup & "OBJ WHERE OBJDEFUID = ")
                mobjDBProvider.AppendBindVariable(lobjSQL, "CLASSDEF", pstrClassDefUID)
                For Each lobjRow As DataRow In mobjDBProvider.ExecuteDataTable(lobjSQL).Rows
                    lcolDomains.Add(lobjRow(0).ToString())
                Next
            Next
            Dim lobjClassDef As SPF.Server.Schema.ClassDefInfo = SPF.Server.Schema.SchemaDefinitions.ClassDef(pstrClassDefUID)
            If lcolDomains.Count = 0 AndAlso lobjClassDef IsNot Nothing AndAlso Not String.IsNullOrEmpty(lobjClassDef.DomainUID) Then lcolDomains.Add(lobjClassDef.DomainUID)
            Return lcolDomains
        End Function

        ''' <summary>The table prefix (DATA or SCHEMA) of the domain (the same in every configuration).</summary>
        Public Function GetTablePrefixForDomain(ByVal pstrDomainUID As String, ByVal pstrConfigUID As String) As String
            Return SPF.Server.Schema.SchemaDefinitions.TablePrefixOf(pstrDomainUID)
        End Function
    End Class

End Namespace
