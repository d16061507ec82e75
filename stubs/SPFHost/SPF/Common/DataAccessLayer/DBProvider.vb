' Stand-in for the engineering-data server: the database provider through which SQL binds its
' values and runs (on the store's SQLite file, see SPF.Server.DataAccess.SPFStore).
Imports SPF.Common.DataAccessLayer.DataRetrieval
Imports SPF.Server.DataAccess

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

        ''' <summary>Opens the connection (pblnKeepOpen: until CloseConnection). The store's connection stays open while the store is.</summary>
        Public Sub OpenConnection(Optional ByVal pblnKeepOpen As Boolean = False)
            If Not SPFStore.IsOpen Then Throw New InvalidOperationException("The store is not open: SPFApplicationContext.Open opens it.")
        End Sub

        ''' <summary>The request's configuration as the database sees it.</summary>
        Public ReadOnly Property ContextInformation As New DBContextInformation()

        ''' <summary>Ends the use begun by OpenConnection (the store keeps its connection).</summary>
        Public Sub CloseConnection()
        End Sub

        ''' <summary>Runs the SQL with its bound values; a SELECT gives its rows.</summary>
        Public Function ExecuteDataTable(ByVal pobjSQL As SPFSQL) As DataTable
            Return SPFStore.Current.ExecuteDataTable(pobjSQL.ToString(), pobjSQL.Parameters)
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
