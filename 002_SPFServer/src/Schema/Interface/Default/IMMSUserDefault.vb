' Adds user-specific behaviour to the create and delete life cycle of a user object. OnCreate
' keeps the login password in a field, and OnCreated reads it after the base creation to send the
' new-user notification. The login-name uniqueness check runs during creation validation with
' querying forced to be case-insensitive. Deletion and termination both remove the user's picture
' file through one shared helper.
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Utilities
Imports SPF.Common.DataAccessLayer
Imports SPF.Server.Schema.Model
Imports System.Data.SqlClient

Namespace Schema.Interface.Default
    Public Class IMMSUserDefault
        Inherits IMMSUserBase

#Region "IMMSUser Class"
        ''' <summary>
        ''' Set only in OnCreate and read only in OnCreated, so the notification relies on OnCreate
        ''' having run first on this same instance; otherwise the field is still Nothing.
        ''' </summary>
        Dim mstrPassword As String

#Region "Constructors"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region

#Region "Overrides"

        Public Overrides Sub OnCreate(ByVal e As CreateEventArgs)
            mstrPassword = CType(Interfaces("ISPFLoginUser"), ISPFLoginUser).SPFPassword
            MyBase.OnCreate(e)
        End Sub

        Public Overrides Sub OnCreated(ByVal e As SuppressibleEventArgs)
            MyBase.OnCreated(e)

            ' Send email notification for new username and password
            Dim objEmailUtility As New MMSEmailUtilities
            objEmailUtility.MMSSendNotificationForUserCreation(Me, mstrPassword)
        End Sub

        ' check user uniqueness when it is created

        ''' <summary>
        '''   Prevent user containing same loginName to be created
        '''   in Create.  Only do this check for createEvent
        ''' </summary>
        Public Overrides Sub OnCreatingValidation(ByVal e As CancelEventArgs)
            ' The base validation runs first; if it has already cancelled, the duplicate query is
            ' skipped and the base cancel exception is kept.
            MyBase.OnCreatingValidation(e)
            If e.Cancel = True Then
                Return
            End If
            Dim objUserLoginName As String = Interfaces("ISPFLoginUser").Properties("SPFLoginName").ToDisplayValue
            Dim strCurrentCaseSensitivity As DBConnection.CaseSensitivityOptions = SPFRequestContext.Instance.CaseSensitivity
            ' Case-insensitive comparison makes a new "JSmith" collide with an existing "jsmith";
            ' the caller's setting is saved above and put back at the end.
            SPFRequestContext.Instance.CaseSensitivity = DBConnection.CaseSensitivityOptions.No

            SPFRequestContext.Instance.QueryRequest.AddQueryInterface("ISPFLoginUser")
            ' The criterion is the operator followed by the value, e.g. "=jsmith". Any match
            ' cancels the create with error 1871, which carries the name as its argument.
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("ISPFLoginUser", "SPFLoginName", ("=" + objUserLoginName))
            Dim colphyObjectDictionary As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
            If colphyObjectDictionary.Count > 0 Then
                e.Cancel = True
                e.CancelException = New SPF.Server.SPFException(1871, "Object cannot be created. User with this Login name already exists.", New String() {objUserLoginName})
            End If
            SPFRequestContext.Instance.CaseSensitivity = strCurrentCaseSensitivity
        End Sub

        Public Overrides Sub OnDeleted(ByVal e As SuppressibleEventArgs)
            MyBase.OnDeleted(e)
            RemovePictureFileFromMMSViewDir()
        End Sub

        Public Overrides Sub OnTerminated(ByVal e As SuppressibleEventArgs)
            MyBase.OnTerminated(e)
            RemovePictureFileFromMMSViewDir()
        End Sub


        Private Sub RemovePictureFileFromMMSViewDir()
            Dim strProductPictureFile As String = ""
            ' If the MMSUserPictureFile property is missing or its value is empty, the picture
            ' directory is left untouched.
            If Me.Interfaces("IMMSUser").Properties("MMSUserPictureFile") IsNot Nothing Then
                strProductPictureFile = Me.Interfaces("IMMSUser").Properties("MMSUserPictureFile").ToDisplayValue
                If strProductPictureFile <> "" Then
                    Dim objMMSPictureFileUtilities As New MMSPictureFileUtilities
                    objMMSPictureFileUtilities.RemoveMMSPictureFileFromMMSViewDir(strProductPictureFile)
                End If
            End If
        End Sub
#End Region

#End Region
    End Class
End Namespace
