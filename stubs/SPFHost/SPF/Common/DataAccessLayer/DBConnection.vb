' Stand-in for the engineering-data server: database connection options.
Namespace SPF.Common.DataAccessLayer.DBConnection

    Public Enum CaseSensitivityOptions
        Yes
        No
    End Enum

    Public Enum DatabaseType
        SqlServer
        Oracle
    End Enum

End Namespace
