' Stand-in for the server's administration console (a Windows Forms host that can't be had here): its
' dialogs. Modal ones show through ShowDialog, which hands the dialog to modHelp.DialogAnswer when a test
' has set it (tests only; the start leaves it empty and the dialog is shown).

''' <summary>
''' Property grid dialog over a SvrMgrPropertiesCollection; OK keeps the edited values.
''' </summary>
Public Class frmPropGrid
    Inherits Form

    Private mobjProperties As SvrMgrPropertiesCollection
    Private mobjGrid As PropertyGrid

    Public Sub New(ByVal pobjProperties As SvrMgrPropertiesCollection)
        mobjProperties = pobjProperties
        Text = GetString(SvrMgrStringEnums.PropertiesTitle)
        Size = New Drawing.Size(460, 340)
        StartPosition = FormStartPosition.CenterParent
        mobjGrid = New PropertyGrid With {.Dock = DockStyle.Fill, .ToolbarVisible = False}
        Dim lobjButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
        Dim lobjCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim lobjOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        lobjButtons.Controls.Add(lobjCancel)
        lobjButtons.Controls.Add(lobjOK)
        Controls.Add(mobjGrid)
        Controls.Add(lobjButtons)
        AcceptButton = lobjOK
        CancelButton = lobjCancel
        mobjGrid.SelectedObject = mobjProperties
    End Sub

    Public ReadOnly Property PropertiesCollection As SvrMgrPropertiesCollection
        Get
            Return mobjProperties
        End Get
    End Property

    Public Shadows Function ShowDialog() As DialogResult
        If DialogAnswer IsNot Nothing Then Return DialogAnswer(Me)
        Return MyBase.ShowDialog()
    End Function
End Class

''' <summary>
''' The console's general properties dialog (not used by every node).
''' </summary>
Public Class frmProperties
    Inherits Form
End Class

''' <summary>
''' Non-modal "please wait" window.
''' </summary>
Public Class frmStatus
    Inherits Form

    Public Sub New(ByVal pstrMessage As String)
        Text = GetString(SvrMgrStringEnums.StatusTitle)
        Size = New Drawing.Size(380, 110)
        StartPosition = FormStartPosition.CenterScreen
        FormBorderStyle = FormBorderStyle.FixedDialog
        ControlBox = False
        Controls.Add(New Label With {.Text = pstrMessage, .Dock = DockStyle.Fill, .TextAlign = Drawing.ContentAlignment.MiddleCenter})
    End Sub
End Class

''' <summary>
''' Help window: one topic of the console's help file.
''' </summary>
Public Class frmHelp
    Inherits Form

    Public ReadOnly Property TopicText As String

    Public Sub New(ByVal pstrTitle As String, ByVal pstrTopicText As String)
        Text = pstrTitle
        TopicText = pstrTopicText
        Size = New Drawing.Size(520, 360)
        StartPosition = FormStartPosition.CenterParent
        Dim lobjClose As New Button With {.Text = "Close", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Bottom}
        Controls.Add(New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill, .Text = pstrTopicText})
        Controls.Add(lobjClose)
        AcceptButton = lobjClose
        CancelButton = lobjClose
        ActiveControl = lobjClose
    End Sub

    Public Shadows Function ShowDialog() As DialogResult
        If DialogAnswer IsNot Nothing Then Return DialogAnswer(Me)
        Return MyBase.ShowDialog()
    End Function
End Class
