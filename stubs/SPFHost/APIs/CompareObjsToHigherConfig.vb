' Stand-in for the engineering-data server: the compare-to-higher-configuration API, of which the
' project names only its mode.
Namespace SPF.Server.APIs.ConfigManagement

    Public Class CompareObjsToHigherConfig
        Public Enum Mode
            Compare
        End Enum
    End Class

End Namespace
