' Extends the base activity record with machine and user names; the constructor sets only the
' machine name, and Serialize writes nothing beyond the base output.
Namespace Utilities
''' <summary>
''' Base store class for activity of a machine.
''' </summary>
Public Class MMSActivityMachineBase
    Inherits MMSActivityBase

    Public Property MachineName As String
    Public Property UserName As String

    Public Sub New(ByVal pstrMachineName As String, ByVal peActivityType As MMSActvityTypes)
        MyBase.New(peActivityType)
        Me.MachineName = pstrMachineName
    End Sub

    Public Overrides Sub Serialize(ByVal pobjNode As System.Xml.XmlNode)
        MyBase.Serialize(pobjNode)
    End Sub
End Class
End Namespace
