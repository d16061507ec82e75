Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated

Namespace Utilities
    ''' <summary>
    ''' This class contains functionality for accessing Organization and Facility related information.
    ''' </summary>
    Public Class MMSOrganizationManager

        ''' <summary>
        ''' Throws when the IMMSOrg interface, its MMSOrgID property or a non-empty value is
        ''' missing. It never returns an empty ID.
        ''' </summary>
        Public Shared Function GetLoginUserOrgID() As String

            If SPFRequestContext.Instance.LoginUser.Interfaces.Contains("IMMSOrg") Then
                If SPFRequestContext.Instance.LoginUser.Interfaces("IMMSOrg").Properties.Contains("MMSOrgID") Then
                    Dim lstrOrgID As String = SPFRequestContext.Instance.LoginUser.Interfaces("IMMSOrg").Properties("MMSOrgID").ToDisplayValue
                    If Not String.IsNullOrEmpty(lstrOrgID) Then
                        Return lstrOrgID
                    End If
                End If
            End If

            ' Reached for any of the three missing cases, so the message does not say which one
            ' applied.
            Throw New Exception("Organization ID is not set for user: " & SPFRequestContext.Instance.LoginUser.SPFLoginName)

        End Function


        ''' <summary>
        ''' Get all organizations in the environment. This only fetches the root properties.
        ''' </summary>
        ''' <returns>IObjectDictionary containing all organizations and their properties.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetOrganizations() As IObjectDictionary
            Return Nothing
        End Function

        Public Shared Function GetOrganizationByID(ByVal pstrOrgID As String) As String
            Return Nothing
        End Function

    End Class
End Namespace
