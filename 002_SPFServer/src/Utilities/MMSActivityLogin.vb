' Holds one login activity entry. It is filled from a data row by column position and written to
' XML as USER, DATE and OPERATION attributes after the base class's output. Unlike the execute and
' report entries, its OPERATION text always carries the machine clause. GetKey combines the base
' key with the user, login time, source and machine.
Imports SPF.Server.Schema.Model
Imports SPF.Server.Xml
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Interface


Namespace Utilities
    Public Class MMSActivityLogin
        Inherits MMSActivityMachineBase

#Region "Class Common Declarations"

#Region "Class Properties"
        ''' <summary>
        ''' Property to store LoginTime value
        ''' </summary>
        ''' <remarks></remarks>
        Private _LoginTime As String
        Public Property LoginTime() As String
            Get
                Return _LoginTime
            End Get
            Set(ByVal value As String)
                _LoginTime = value
            End Set
        End Property

        ''' <summary>
        ''' Property to store LoginSource value
        ''' </summary>
        ''' <remarks></remarks>
        Private _LoginSource As String
        Public Property LoginSource() As String
            Get
                Return _LoginSource
            End Get
            Set(ByVal value As String)
                _LoginSource = value
            End Set
        End Property

#End Region

#Region "Class Constructor"
        Public Sub New(ByVal pstrMachineName As String, ByVal peActivityType As MMSActvityTypes)
            MyBase.New(pstrMachineName, peActivityType)
        End Sub

#End Region

#End Region

#Region "SPFSerializable Implementation"

        Public Overrides Sub Serialize(ByVal pobjNode As System.Xml.XmlNode)
            MyBase.Serialize(pobjNode)
            Me.SerializeAttribute("USER", Me.UserName)
            Me.SerializeAttribute("DATE", Me.LoginTime)
            ' There is no empty check here: with source "Web" and no machine name, the text is
            ' "Login: Web from machine: ''.".
            Me.SerializeAttribute("OPERATION", "Login: " & Me.LoginSource & " from machine: '" & Me.MachineName & "'.")
        End Sub

#End Region

#Region "Overrides Methods"

        ''' <summary>
        ''' Columns by position: 0 user, 1 login time, 2 login source; the machine name stays as it
        ''' was given to the constructor.
        ''' </summary>
        Public Overrides Sub ConvertFromDataRow(ByVal pobjRow As System.Data.DataRow)
            Me.UserName = Me.GetDataRowItem(pobjRow, 0)
            Me.LoginTime = Me.GetDataRowItem(pobjRow, 1)
            Me.LoginSource = Me.GetDataRowItem(pobjRow, 2)
        End Sub

        Public Overrides Function GetKey() As String
            ' Parts are joined with no separator, in the order shown.
            Return MyBase.GetKey() & Me.UserName & Me.LoginTime & Me.LoginSource & Me.MachineName
        End Function

#End Region

    End Class

End Namespace
