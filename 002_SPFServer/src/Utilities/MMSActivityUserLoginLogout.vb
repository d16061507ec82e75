' Turns a login or logout row into an activity entry, with the activity type deciding which time
' field is filled and which is serialized. ConvertFromDataRow and Serialize must agree: column 1
' goes to LoginTime for UserLogin and to LogoutTime for UserLogout, and Serialize reads back that
' same field.
Namespace Utilities
''' <summary>
''' Store the user login information for activity.
''' </summary>
Public Class MMSActivityUserLoginLogout
    Inherits MMSActivityBase

    Public Property UserName As String
    Public Property LoginTime As String
    Public Property LogoutTime As String
    Public Property LoginSource As String

    Public Sub New(ByVal peActivityType As MMSActvityTypes)
        MyBase.New(peActivityType)
    End Sub

    Public Overrides Sub Serialize(ByVal pobjNode As System.Xml.XmlNode)
        MyBase.Serialize(pobjNode)
        SerializeAttribute("USER", UserName)
        ' Other types get USER but no DATE or OPERATION.
        If ActivityType = MMSActvityTypes.UserLogin Then
            SerializeAttribute("DATE", LoginTime)
            SerializeAttribute("OPERATION", "Login: " + LoginSource)
        End If
        If ActivityType = MMSActvityTypes.UserLogout Then
            SerializeAttribute("DATE", LogoutTime)
            SerializeAttribute("OPERATION", "Logout: " + LoginSource)
        End If
    End Sub

    Public Overrides Sub ConvertFromDataRow(ByVal pobjRow As DataRow)
        UserName = GetDataRowItem(pobjRow, 0)
        If Me.ActivityType = MMSActvityTypes.UserLogin Then
            LoginTime = GetDataRowItem(pobjRow, 1)
        End If
        If Me.ActivityType = MMSActvityTypes.UserLogout Then
            LogoutTime = GetDataRowItem(pobjRow, 1)
        End If
        LoginSource = GetDataRowItem(pobjRow, 2)
    End Sub

    ''' <summary>
    ''' Any type other than UserLogin keys on LogoutTime, which only UserLogout fills.
    ''' </summary>
    Public Overrides Function GetKey() As String
        If Me.ActivityType = MMSActvityTypes.UserLogin Then
            Return MyBase.GetKey() + UserName + LoginTime + LoginSource
        Else
            Return MyBase.GetKey() + UserName + LogoutTime + LoginSource
        End If
    End Function
End Class
End Namespace
