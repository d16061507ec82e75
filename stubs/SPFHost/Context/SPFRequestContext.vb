' Stand-in for the engineering-data server: the context of the request being run. The start sets the
' request, session and user before it runs an API; the API writes its reply into Response.
Imports System.Security.Principal
Imports System.Xml
Imports SPF.Common.DataAccessLayer.DBConnection
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.QueryEngine
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Context

    Public Class SPFRequestContext
        Private Shared mobjInstance As New SPFRequestContext()

        ''' <summary>The context of the request this process runs.</summary>
        Public Shared ReadOnly Property Instance As SPFRequestContext
            Get
                Return mobjInstance
            End Get
        End Property

        ''' <summary>Starts a new request context (the start calls it for each request); its objects are read anew from the store.</summary>
        Public Shared Function BeginRequest(ByVal pobjRequest As RequestDocument) As SPFRequestContext
            If SPF.Server.DataAccess.SPFStore.IsOpen Then SPF.Server.DataAccess.SPFStore.Current.ForgetObjects()
            mobjInstance = New SPFRequestContext()
            mobjInstance.Request = pobjRequest
            Return mobjInstance
        End Function

        ''' <summary>
        ''' Opens a context for work outside a request (a cache callback, a timer) from the settings of
        ''' the request that left it; disposing it brings back the context that was current.
        ''' </summary>
        Public Shared Function Initialize(ByVal pobjSettings As SPFRequestSettings) As IDisposable
            Dim lobjPrevious As SPFRequestContext = mobjInstance
            mobjInstance = New SPFRequestContext()
            mobjInstance.SessionID = pobjSettings.SessionID
            mobjInstance.UserName = pobjSettings.UserName
            mobjInstance.RequestUrl = pobjSettings.RequestURI
            Return New ContextScope(lobjPrevious)
        End Function

        Private Class ContextScope
            Implements IDisposable
            Private ReadOnly mobjPrevious As SPFRequestContext
            Public Sub New(ByVal pobjPrevious As SPFRequestContext)
                mobjPrevious = pobjPrevious
            End Sub
            Public Sub Dispose() Implements IDisposable.Dispose
                mobjInstance = mobjPrevious
            End Sub
        End Class

        Public Property Request As RequestDocument = New RequestDocument()
        Public Property Response As XmlDocument = New XmlDocument()
        Public Property SessionID As String
        Public Property UserName As String
        Public Property LoginUser As ISPFLoginUser
        Public Property RequestUser As IPrincipal
        Public Property RequestUrl As Uri
        Public Property RawUrl As String

        ''' <summary>What a later context needs of this request (see Initialize).</summary>
        Public ReadOnly Property RequestSettings As SPFRequestSettings
            Get
                Return New SPFRequestSettings With {.RequestURI = RequestUrl, .SessionID = SessionID, .UserName = UserName}
            End Get
        End Property

        Public Property IgnoreConfiguration As Boolean
        Public Property IgnoreEffectivity As Boolean
        Public Property UseCreateConfigurationForQuery As Boolean
        Public Property CaseSensitivity As CaseSensitivityOptions = CaseSensitivityOptions.Yes
        Public Property EmailServer As ISPFEmailServer
        Public ReadOnly Property Transaction As New Transaction()
        Public ReadOnly Property Serializer As New Serializer()
        Public ReadOnly Property IDBProviderDetails As New DBProviderDetails()
        Public ReadOnly Property NewItemsToSerialize As New ObjectDictionary()
        Public ReadOnly Property RefreshItemsToSerialize As New ObjectDictionary()
        Public ReadOnly Property QueryRequest As New QueryRequest()
        Public ReadOnly Property ProcessCache As New ProcessCache()
        ''' <summary>The container of the objects the process cache has read.</summary>
        Public ReadOnly Property ProcessCacheContainer As New ContainerDictionary(Nothing, Nothing, "ProcessCache", True)

        Private mobjCreateConfiguration As SPFConfiguration
        Private mobjQueryConfiguration As SPFConfiguration

        ''' <summary>The configuration new objects are created in.</summary>
        Public Function CreateConfiguration() As SPFConfiguration
            Return mobjCreateConfiguration
        End Function

        ''' <summary>The configurations queries look in.</summary>
        Public Function QueryConfiguration() As SPFConfiguration
            Return mobjQueryConfiguration
        End Function

        Public Sub SetCreateConfiguration(ByVal pobjConfiguration As SPFConfiguration)
            mobjCreateConfiguration = pobjConfiguration
        End Sub

        Public Sub SetQueryConfiguration(ByVal pobjConfiguration As SPFConfiguration)
            mobjQueryConfiguration = pobjConfiguration
        End Sub

        ''' <summary>
        ''' The roles the login user holds in the create configuration: the roles of the user's role
        ''' assignments (SPFRoleAssignmentUser) made for one of its levels (SPFRoleAssignmentConfigItem);
        ''' every assignment counts when there is no create configuration.
        ''' </summary>
        Public Function ValidRoles() As IObjectDictionary
            Dim lcolRoles As New ObjectDictionary()
            If LoginUser Is Nothing Then Return lcolRoles
            Dim lcolLevels As New List(Of String)
            If mobjCreateConfiguration IsNot Nothing Then
                For Each lobjLevel As IObject In mobjCreateConfiguration.Levels
                    lcolLevels.Add(lobjLevel.UID)
                Next
            End If
            For Each lobjAssignment As IObject In LoginUser.GetEnd2Relationships().GetRels("SPFRoleAssignmentUser").GetEnd1s()
                Dim lblnInConfiguration As Boolean = lcolLevels.Count = 0
                For Each lobjItem As IObject In lobjAssignment.GetEnd1Relationships().GetRels("SPFRoleAssignmentConfigItem").GetEnd2s()
                    If lcolLevels.Contains(lobjItem.UID) Then lblnInConfiguration = True
                Next
                If lblnInConfiguration Then lcolRoles.AddRange(lobjAssignment.GetEnd1Relationships().GetRels("SPFRoleAssignmentRole").GetEnd2s())
            Next
            Return lcolRoles
        End Function

        ''' <summary>The SPFLoginUser of the login name (whatever the configuration); Nothing when there is none.</summary>
        Public Function GetLoginUser(ByVal pstrLoginName As String) As IObject
            Dim lblnIgnoreConfiguration As Boolean = IgnoreConfiguration
            IgnoreConfiguration = True
            Try
                Dim lobjQuery As New QueryRequest()
                lobjQuery.AddQueryInterface("ISPFLoginUser")
                lobjQuery.AddQueryProperty("ISPFLoginUser", "SPFLoginName", "=" & pstrLoginName)
                Dim lcolUsers As IObjectDictionary = lobjQuery.RunByAdvancedQuery()
                If lcolUsers.Count = 0 Then Return Nothing
                Return lcolUsers(0)
            Finally
                IgnoreConfiguration = lblnIgnoreConfiguration
            End Try
        End Function

        ''' <summary>The address of this server's request service (where the request came to).</summary>
        Public Function GetServerRequestURL() As String
            Return If(RequestUrl Is Nothing, Nothing, RequestUrl.AbsoluteUri)
        End Function

    End Class

    ''' <summary>What a later context needs of a request: its address, session and user.</summary>
    Public Class SPFRequestSettings
        Public Property RequestURI As Uri
        Public Property SessionID As String
        Public Property UserName As String
    End Class

    ''' <summary>
    ''' What kind of database the server runs on. The stand-in's store takes SQL as SQL Server does
    ''' (its provider turns SELECT TOP n into the store's form), so it answers SqlServer.
    ''' </summary>
    Public Class DBProviderDetails
        Public ReadOnly Property DatabaseType As DatabaseType = DatabaseType.SqlServer
    End Class

End Namespace
