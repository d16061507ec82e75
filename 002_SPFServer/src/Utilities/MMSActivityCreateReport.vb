' Holds one report-upload activity entry. It is filled from a data row by column position and
' written to XML as USER, DATE and OPERATION attributes after the base class's own output. The
' machine name comes only from the constructor; the row supplies the user, the creation date and
' the report file name. GetKey appends these values to the base key, so a change in any one of
' them changes the key.
Imports SPF.Server.Schema.Model
Imports SPF.Server.Xml
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Interface


Namespace Utilities
    Public Class MMSActivityCreateReport
        Inherits MMSActivityMachineBase

#Region "Class Common Declarations"

#Region "Class Properties"
        ''' <summary>
        ''' Property to store CREATIONDATE value
        ''' </summary>
        ''' <remarks></remarks>
        Private _CREATIONDATE As String
        Public Property CREATIONDATE() As String
            Get
                Return _CREATIONDATE
            End Get
            Set(ByVal value As String)
                _CREATIONDATE = value
            End Set
        End Property

        ''' <summary>
        ''' Property to store REPORTFILENAME value
        ''' </summary>
        ''' <remarks></remarks>
        Private _REPORTFILENAME As String
        Public Property REPORTFILENAME() As String
            Get
                Return _REPORTFILENAME
            End Get
            Set(ByVal value As String)
                _REPORTFILENAME = value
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
            Me.SerializeAttribute("DATE", Me.CREATIONDATE)
            ' An empty or missing machine name drops the machine clause, giving "Upload report
            ' file for execution."; with "PC1" the text ends "from machine: 'PC1'.".
            If String.IsNullOrEmpty(Me.MachineName) Then
                Me.SerializeAttribute("OPERATION", "Upload report file for execution.")
            Else
                Me.SerializeAttribute("OPERATION", "Upload report file for execution from machine: '" & Me.MachineName & "'.")
            End If
        End Sub

#End Region

#Region "Overrides Methods"

        ''' <summary>
        ''' Columns are read by position: 0 user, 1 creation date, 2 report file name; the report
        ''' file name goes into the key but is not serialized.
        ''' </summary>
        Public Overrides Sub ConvertFromDataRow(ByVal pobjRow As System.Data.DataRow)
            Me.UserName = Me.GetDataRowItem(pobjRow, 0)
            Me.CREATIONDATE = Me.GetDataRowItem(pobjRow, 1)
            Me.REPORTFILENAME = Me.GetDataRowItem(pobjRow, 2)
        End Sub

        Public Overrides Function GetKey() As String
            ' Parts are joined with no separator, in the order base key, user, date, file name,
            ' machine.
            Return MyBase.GetKey() & Me.UserName & Me.CREATIONDATE & Me.REPORTFILENAME & Me.MachineName
        End Function

#End Region

    End Class
End Namespace
