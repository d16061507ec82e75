' Stand-in for the engineering-data server: the layer of its mail definitions (ISPFEmailDef), the
' subject and body text of the mail sent for an event.
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Namespace SPF.Server.Schema.Interface.Default

    ''' <summary>The ISPFEmailDef layer of a mail definition.</summary>
    Public Class ISPFEmailDefDefault
        Inherits InterfaceBase
        Implements ISPFEmailDef

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFEmailDef", pblnInstantiateRequiredItems)
        End Sub

        Public ReadOnly Property SPFSubjectText As String Implements ISPFEmailDef.SPFSubjectText
            Get
                Return GetText("SPFSubjectText")
            End Get
        End Property

        Public ReadOnly Property SPFBodyText As String Implements ISPFEmailDef.SPFBodyText
            Get
                Return GetText("SPFBodyText")
            End Get
        End Property
    End Class

End Namespace
