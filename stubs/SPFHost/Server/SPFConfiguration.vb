' Stand-in for the engineering-data server: a configuration, the chain of configuration items
' (levels) that a request creates in or queries; the first level is the current configuration.
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server

    Public Class SPFConfiguration

        Public Enum SPFConfigurationType
            Create
            Query
            BGCreateType
            BGQueryType
            DataCitingConfig
            QueryCitingConfig
        End Enum

        Private ReadOnly menuType As SPFConfigurationType
        Private ReadOnly mcolLevels As New ObjectDictionary()

        Public Sub New(ByVal penuType As SPFConfigurationType, ByVal pcolLevels As IEnumerable(Of ISPFConfigurationItem))
            menuType = penuType
            For Each lobjLevel As ISPFConfigurationItem In pcolLevels
                mcolLevels.Add(lobjLevel)
            Next
        End Sub

        Friend ReadOnly Property ConfigurationType As SPFConfigurationType
            Get
                Return menuType
            End Get
        End Property

        ''' <summary>The configuration items, current first, then the higher ones.</summary>
        Public ReadOnly Property Levels As IObjectDictionary
            Get
                Return mcolLevels
            End Get
        End Property

        ''' <summary>Whether queries also look in the higher configurations.</summary>
        Public Property IncludeHigherConfiguration As Boolean

        Public Function GetCurrentConfig() As ISPFConfigurationItem
            If mcolLevels.Count = 0 Then Return Nothing
            Return DirectCast(mcolLevels(0), ISPFConfigurationItem)
        End Function

        Public Function GetCurrentConfig(ByVal penuReturnType As ReturnTypes) As Object
            Dim lobjCurrent As ISPFConfigurationItem = GetCurrentConfig()
            If penuReturnType = ReturnTypes.UID Then Return If(lobjCurrent Is Nothing, Nothing, lobjCurrent.UID)
            Return lobjCurrent
        End Function

    End Class

End Namespace
