' Holds one start-of-routine-execution activity entry, the counterpart of the end-execute entry,
' with the start time as its DATE. Its fields come from a data row by column position. Serialize
' adds USER, DATE and OPERATION attributes after the base class's output, naming the program and,
' when present, the machine. GetKey combines the base key with the user, execution OBID, start
' time and machine.
Imports SPF.Server.Schema.Model
Imports SPF.Server.Xml
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Interface


Namespace Utilities
    Public Class MMSActivityStartExecute
        Inherits MMSActivityMachineBase

#Region "Class Common Declarations"

#Region "Class Properties"
        ''' <summary>
        ''' Property to store ExecuteOBID value
        ''' </summary>
        ''' <remarks></remarks>
        Private _ExecuteOBID As String
        ''' <summary>
        ''' Filled from column 2 and part of the key, but never written to XML.
        ''' </summary>
        Public Property ExecuteOBID() As String
            Get
                Return _ExecuteOBID
            End Get
            Set(ByVal value As String)
                _ExecuteOBID = value
            End Set
        End Property

        ''' <summary>
        ''' Property to store ExecutedProgram value
        ''' </summary>
        ''' <remarks></remarks>
        Private _ExecutedProgram As String

        Public Property ExecutedProgram() As String
            Get
                Return _ExecutedProgram
            End Get
            Set(ByVal value As String)
                _ExecutedProgram = value
            End Set
        End Property

        ''' <summary>
        ''' Property to store StartTime value
        ''' </summary>
        ''' <remarks></remarks>
        Private _StartTime As String

        Public Property StartTime() As String
            Get
                Return _StartTime
            End Get
            Set(ByVal value As String)
                _StartTime = value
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
            Me.SerializeAttribute("DATE", Me.StartTime)
            ' An empty machine name drops the "on machine" clause; a Nothing ExecutedProgram
            ' becomes empty text through &, giving "Start execute routine: ''.".
            If String.IsNullOrEmpty(Me.MachineName) Then
                Me.SerializeAttribute("OPERATION", "Start execute routine: '" & Me.ExecutedProgram & "'.")
            Else
                Me.SerializeAttribute("OPERATION", "Start execute routine: '" & Me.ExecutedProgram & "' on machine: '" & Me.MachineName & "'.")
            End If
        End Sub

#End Region

#Region "Overrides Methods"

        ''' <summary>
        ''' Columns: 0 user, 1 start time, 2 OBID; ExecutedProgram is not touched here.
        ''' </summary>
        Public Overrides Sub ConvertFromDataRow(ByVal pobjRow As System.Data.DataRow)
            Me.UserName = Me.GetDataRowItem(pobjRow, 0)
            Me.StartTime = Me.GetDataRowItem(pobjRow, 1)
            Me.ExecuteOBID = Me.GetDataRowItem(pobjRow, 2)
        End Sub

        Public Overrides Function GetKey() As String
            ' Joined without separators, in the order base key, user, OBID, start time, machine.
            Return MyBase.GetKey() & Me.UserName & Me.ExecuteOBID & Me.StartTime & Me.MachineName
        End Function

#End Region

    End Class


End Namespace
