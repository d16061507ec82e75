' Fills in the organization ID on a new org object before the base create runs.
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities

Namespace Schema.Interface.Default

    Public Class IMMSOrgDefault
        Inherits IMMSOrgBase

#Region "Constructor"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region

        Public Overrides Sub OnCreate(ByVal e As Model.CreateEventArgs)

            ' A property that exists but has an empty display value is treated like a missing one
            ' and set to the logged-in user's org ID; a non-empty value is kept.
            If Not Me.Interfaces(CIMMSOrg).Properties.Contains(MMSCommonUtilities.CMMSOrgID) OrElse String.IsNullOrEmpty((Me.Interfaces(CIMMSOrg).Properties(MMSCommonUtilities.CMMSOrgID).ToDisplayValue)) Then
                'if not set in the incoming object, get from context data
                Me.Interfaces(CIMMSOrg).Properties(MMSCommonUtilities.CMMSOrgID).SetValue(MMSOrganizationManager.GetLoginUserOrgID())

            End If

            MyBase.OnCreate(e)
        End Sub
    End Class


End Namespace
