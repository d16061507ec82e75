' Stand-in for the engineering-data server: the server's layers of users, roles and the methods
' roles reach (ISPFUser, ISPFRole, ISPFMethod). A role is held in a configuration through a role assignment (SPFRoleAssignment) that
' names the user (SPFRoleAssignmentUser), the role (SPFRoleAssignmentRole) and the configuration item
' (SPFRoleAssignmentConfigItem); an assignment made for the item or one of the items above it counts,
' by the same rule as the request's own roles (SPFRequestContext.ValidRoles).
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Namespace SPF.Server.Schema.Interface.Default

    ''' <summary>The ISPFUser layer of a user.</summary>
    Public Class ISPFUserDefault
        Inherits InterfaceBase
        Implements ISPFUser

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFUser", pblnInstantiateRequiredItems)
        End Sub

        ''' <summary>The roles of the user's assignments made for the configuration item or an item above it.</summary>
        Public Function GetValidRolesForConfig(ByVal pobjConfig As ISPFConfigurationItem) As IObjectDictionary Implements ISPFUser.GetValidRolesForConfig
            Dim lcolRoles As New ObjectDictionary()
            For Each lobjAssignment As IObject In RoleAssignments.InConfig(GetEnd2Relationships().GetRels("SPFRoleAssignmentUser").GetEnd1s(), pobjConfig)
                lcolRoles.AddRange(lobjAssignment.GetEnd1Relationships().GetRels("SPFRoleAssignmentRole").GetEnd2s())
            Next
            Return lcolRoles
        End Function
    End Class

    ''' <summary>The ISPFRole layer of a role.</summary>
    Public Class ISPFRoleDefault
        Inherits InterfaceBase
        Implements ISPFRole

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFRole", pblnInstantiateRequiredItems)
        End Sub

        ''' <summary>The users of the role's assignments made for the configuration item or an item above it.</summary>
        Public Function ExpandUsersInConfig(ByVal pobjConfig As IObject) As IObjectDictionary Implements ISPFRole.ExpandUsersInConfig
            Dim lcolUsers As New ObjectDictionary()
            For Each lobjAssignment As IObject In RoleAssignments.InConfig(GetEnd2Relationships().GetRels("SPFRoleAssignmentRole").GetEnd1s(), pobjConfig)
                lcolUsers.AddRange(lobjAssignment.GetEnd1Relationships().GetRels("SPFRoleAssignmentUser").GetEnd2s())
            Next
            Return lcolUsers
        End Function
    End Class

    ''' <summary>The ISPFMethod layer of a client method: what it acts on (SPFArgument1) and how (SPFArgument3).</summary>
    Public Class ISPFMethodDefault
        Inherits InterfaceBase
        Implements ISPFMethod

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFMethod", pblnInstantiateRequiredItems)
        End Sub

        Public ReadOnly Property SPFArgument1 As String Implements ISPFMethod.SPFArgument1
            Get
                Return GetText("SPFArgument1")
            End Get
        End Property

        Public ReadOnly Property SPFArgument3 As String Implements ISPFMethod.SPFArgument3
            Get
                Return GetText("SPFArgument3")
            End Get
        End Property
    End Class

    Friend Module RoleAssignments
        ''' <summary>The assignments made for the item, an item above it or the top configuration.</summary>
        Friend Function InConfig(ByVal pcolAssignments As IObjectDictionary, ByVal pobjConfig As IObject) As List(Of IObject)
            Dim lcolLevels As New List(Of String)
            For Each lobjLevel As IObject In ContainerDictionary.CreateConfiguration(DirectCast(pobjConfig.ToInterface("ISPFConfigurationItem"), ISPFConfigurationItem), SPFConfiguration.SPFConfigurationType.Query).Levels
                lcolLevels.Add(lobjLevel.UID)
            Next
            Dim lcolFound As New List(Of IObject)
            For Each lobjAssignment As IObject In pcolAssignments
                For Each lobjItem As IObject In lobjAssignment.GetEnd1Relationships().GetRels("SPFRoleAssignmentConfigItem").GetEnd2s()
                    If lcolLevels.Contains(lobjItem.UID) AndAlso Not lcolFound.Contains(lobjAssignment) Then lcolFound.Add(lobjAssignment)
                Next
            Next
            Return lcolFound
        End Function
    End Module

End Namespace
