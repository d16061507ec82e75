' Stand-in for the engineering-data server: containers, the sets of objects a request creates or
' reads in one configuration.
Imports SPF.Server.Schema.Interface.Default
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Schema.Collections

    Public Interface IContainer
        Inherits IObjectDictionary
    End Interface

    Public Class ContainerDictionary
        Inherits ObjectDictionary
        Implements IContainer

        Private ReadOnly mobjCreateConfiguration As SPFConfiguration
        Private ReadOnly mobjQueryConfiguration As SPFConfiguration

        ''' <summary>A container in the configurations of the current request.</summary>
        Public Sub New()
            Me.New(SPF.Server.Context.SPFRequestContext.Instance.CreateConfiguration(), SPF.Server.Context.SPFRequestContext.Instance.QueryConfiguration(), String.Empty, False)
        End Sub

        ''' <summary>A container in the configurations of the current request (pblnResults: it holds query results).</summary>
        Public Sub New(ByVal pblnResults As Boolean)
            Me.New()
        End Sub

        ''' <summary>A container that creates in the first configuration and reads in the second.</summary>
        Public Sub New(ByVal pobjCreateConfiguration As SPFConfiguration, ByVal pobjQueryConfiguration As SPFConfiguration, ByVal pstrName As String, ByVal pblnResults As Boolean)
            mobjCreateConfiguration = pobjCreateConfiguration
            mobjQueryConfiguration = pobjQueryConfiguration
        End Sub

        ''' <summary>The configuration this container creates in.</summary>
        Friend ReadOnly Property CreateConfig As SPFConfiguration
            Get
                Return mobjCreateConfiguration
            End Get
        End Property

        ''' <summary>The configuration this container reads in.</summary>
        Friend ReadOnly Property QueryConfig As SPFConfiguration
            Get
                Return mobjQueryConfiguration
            End Get
        End Property

        ''' <summary>
        ''' Makes a new object of the class def in this container's create configuration (the UID
        ''' given, else a new one; the domain given, else the class def's). Its caller sets its values;
        ''' GetClassDefinition().FinishCreate then runs its create events and writes it.
        ''' </summary>
        Public Function CreateObject(ByVal pstrClassDefUID As String, ByVal pstrName As String, ByVal pstrDescription As String, ByVal pstrDomainUID As String, ByVal pstrUID As String) As IObject
            Dim lobjObject As IObject = IObjectDefault.NewInstance(pstrClassDefUID, pstrName, pstrDescription, pstrDomainUID, pstrUID, mobjCreateConfiguration).Head
            Add(lobjObject)
            Return lobjObject
        End Function

        ''' <summary>Makes a new relationship of the rel def from End 1 to End 2 in this container; FinishCreate creates it.</summary>
        Public Function CreateRelation(ByVal pstrRelDefUID As String, ByVal pobjEnd1 As IObject, ByVal pobjEnd2 As IObject) As IObject
            Dim lobjRel As IObject = IObjectDefault.NewRel(pstrRelDefUID, pobjEnd1, pobjEnd2, mobjCreateConfiguration).Head
            Add(lobjRel)
            Return lobjRel
        End Function

        ''' <summary>Adds the object to this container and returns it (the store keeps one object per OBID, so its copy is itself).</summary>
        Public Function AddCopy(ByVal pobjObject As IObject) As IObject
            Add(pobjObject)
            Return pobjObject
        End Function

        ''' <summary>
        ''' The configuration of the kind given for the configuration item: its levels are the item,
        ''' the items above it (each the configuration item its level lives in, its Config), and the
        ''' top configuration; a query configuration includes the higher levels.
        ''' </summary>
        Public Shared Function CreateConfiguration(ByVal pobjConfigurationItem As ISPFConfigurationItem, ByVal penuType As SPFConfiguration.SPFConfigurationType) As SPFConfiguration
            Dim lcolLevels As New List(Of ISPFConfigurationItem)
            Dim lobjLevel As IObject = pobjConfigurationItem
            While lobjLevel IsNot Nothing AndAlso Not lcolLevels.Exists(Function(l) l.UID = lobjLevel.UID)
                Dim lobjItem As ISPFConfigurationItem = TryCast(lobjLevel.ToInterface("ISPFConfigurationItem"), ISPFConfigurationItem)
                If lobjItem Is Nothing Then Exit While
                lcolLevels.Add(lobjItem)
                lobjLevel = If(String.IsNullOrEmpty(lobjLevel.Config), Nothing, SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.GetObject(SPF.Server.DataAccess.GetObjType.SPFConfiguration, lobjLevel.Config))
            End While
            Dim lobjTop As ISPFConfigurationItem = SPF.Server.Context.SPFApplicationContext.Instance.ConfigurationTop
            If lobjTop IsNot Nothing AndAlso Not lcolLevels.Exists(Function(l) l.UID = lobjTop.UID) Then lcolLevels.Add(lobjTop)
            Dim lobjConfiguration As New SPFConfiguration(penuType, lcolLevels)
            lobjConfiguration.IncludeHigherConfiguration = (penuType = SPFConfiguration.SPFConfigurationType.Query OrElse penuType = SPFConfiguration.SPFConfigurationType.BGQueryType OrElse penuType = SPFConfiguration.SPFConfigurationType.QueryCitingConfig)
            Return lobjConfiguration
        End Function
    End Class

End Namespace
