' Stand-in for the engineering-data server: the database provider through which SQL binds its
' values and runs.
Imports SPF.Common.DataAccessLayer.DataRetrieval

Namespace SPF.Common.DataAccessLayer.Provider

    Public Class DBProvider

        ''' <summary>Appends a placeholder for the value to the SQL and binds the value.</summary>
        Public Sub AppendBindVariable(ByVal pobjSQL As SPFSQL, ByVal pstrName As String, ByVal pobjValue As Object)
            pobjSQL.AppendParameter(pstrName, pobjValue)
        End Sub

        ''' <summary>Appends one placeholder per value, comma separated (the list of an IN clause).</summary>
        Public Sub AppendInListBindValues(ByVal pobjSQL As SPFSQL, ByVal pcolValues As IEnumerable(Of String), ByVal pstrName As String)
            Dim lblnFirst As Boolean = True
            For Each lstrValue As String In pcolValues
                If Not lblnFirst Then pobjSQL.Append(",")
                pobjSQL.AppendParameter(pstrName, lstrValue)
                lblnFirst = False
            Next
        End Sub

        ''' <summary>Opens the connection (pblnKeepOpen: until CloseConnection).</summary>
        Public Sub OpenConnection(Optional ByVal pblnKeepOpen As Boolean = False)
            Throw New NotImplementedException("DBProvider.OpenConnection: store (issue 5)")
        End Sub

        ''' <summary>The request's configuration as the database sees it.</summary>
        Public ReadOnly Property ContextInformation As New DBContextInformation()

        Public Sub CloseConnection()
            Throw New NotImplementedException("DBProvider.CloseConnection: store (issue 5)")
        End Sub

        ''' <summary>Runs the SQL with its bound values; a SELECT gives its rows.</summary>
        Public Function ExecuteDataTable(ByVal pobjSQL As SPFSQL) As DataTable
            Throw New NotImplementedException("DBProvider.ExecuteDataTable: store (issue 5)")
        End Function
    End Class

    Public Class DBContextInformation
        ''' <summary>The UID of the current query configuration.</summary>
        Public ReadOnly Property QueryConfigUID As String
            Get
                Dim lobjConfiguration As SPF.Server.SPFConfiguration = SPF.Server.Context.SPFRequestContext.Instance.QueryConfiguration()
                If lobjConfiguration Is Nothing OrElse lobjConfiguration.GetCurrentConfig() Is Nothing Then Return String.Empty
                Return lobjConfiguration.GetCurrentConfig().UID
            End Get
        End Property
    End Class

End Namespace
