' Stand-in for the server's administration console (a Windows Forms host that can't be had here): the main
' window. It loads a snap-in assembly, shows the snap-in's node, list view and tool strip, and hands each
' tool strip command to the snap-in, or, when a SvrMgrAPI class of the snap-in bears the command's name,
' creates that class with this window and runs it.

Imports System.Reflection
Imports SPFServerManager.SPFSvrMgrInterfaces.SnapIn

''' <summary>
''' The console's main window with one snap-in.
''' </summary>
Public Class frmConsole
    Inherits MainFormBase

#Region " Module Variables "

    ''' <summary>Commands the console enables on every snap-in node; the snap-in enables its own.</summary>
    Private Shared ReadOnly HOST_COMMANDS As String() = {"EditProperties", "NodeHelp"}

    Private mobjSnapInAssembly As Assembly
    Private mobjSnapIn As ISvrMgrSnapIn
    Private mobjSnapInNode As TreeNode
    Private mcolToolStripItems As New SPFToolStripItemCollection
    Private mobjTreeView As TreeView
    Private mobjListView As ListView
    Private mobjToolStrip As ToolStrip

#End Region

#Region " Properties "

    Public ReadOnly Property SnapIn As ISvrMgrSnapIn
        Get
            Return mobjSnapIn
        End Get
    End Property

    Public ReadOnly Property SnapInNode As TreeNode
        Get
            Return mobjSnapInNode
        End Get
    End Property

    Public ReadOnly Property ListView As ListView
        Get
            Return mobjListView
        End Get
    End Property

    Public ReadOnly Property ToolStripItems As SPFToolStripItemCollection
        Get
            Return mcolToolStripItems
        End Get
    End Property

#End Region

#Region " Methods "

    Public Sub New()
        Text = "Server Manager"
        Size = New Drawing.Size(760, 420)
        mobjToolStrip = New ToolStrip With {.Dock = DockStyle.Top}
        mobjTreeView = New TreeView With {.Dock = DockStyle.Fill, .HideSelection = False}
        mobjListView = New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
        mobjListView.Columns.Add("Name", 180)
        mobjListView.Columns.Add("Value", 360)
        Dim lobjSplit As New SplitContainer With {.Dock = DockStyle.Fill, .FixedPanel = FixedPanel.Panel1}
        lobjSplit.Panel1.Controls.Add(mobjTreeView)
        lobjSplit.Panel2.Controls.Add(mobjListView)
        Controls.Add(lobjSplit)
        Controls.Add(mobjToolStrip)
        lobjSplit.SplitterDistance = 220
        AddHandler mobjTreeView.AfterSelect, Sub(sender, e) SelectNode(e.Node)
    End Sub

    ''' <summary>
    ''' Loads the snap-in assembly, makes its node and tool strip items (pstrCommands: "method=text"
    ''' pairs separated by ";") and initializes it.
    ''' </summary>
    Public Sub LoadSnapIn(ByVal pstrAssemblyPath As String, ByVal pstrCommands As String)
        mobjSnapInAssembly = Assembly.LoadFrom(pstrAssemblyPath)
        Dim lobjType As Type = mobjSnapInAssembly.GetTypes().First(Function(t) GetType(ISvrMgrSnapIn).IsAssignableFrom(t) AndAlso Not t.IsAbstract)
        mobjSnapIn = CType(Activator.CreateInstance(lobjType), ISvrMgrSnapIn)
        mobjSnapIn.MainForm = Me
        mobjSnapIn.DefaultFolderPath(DefaultFolderPath)

        For Each strCommand As String In pstrCommands.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim strParts As String() = strCommand.Split("="c)
            Dim lobjItem As New ToolStripButton(strParts(1).Trim) With {.Tag = strParts(0).Trim, .Enabled = False}
            AddHandler lobjItem.Click, Sub(sender, e) RunCommand(CStr(CType(sender, ToolStripItem).Tag))
            mcolToolStripItems.Add(lobjItem)
            mobjToolStrip.Items.Add(lobjItem)
        Next

        mobjSnapInNode = New TreeNode(mobjSnapIn.Nodename)
        mobjTreeView.Nodes.Add(mobjSnapInNode)
        mobjSnapIn.Initialize(mobjSnapInNode, mcolToolStripItems)
    End Sub

    ''' <summary>
    ''' What selecting a node does: the tool strip is set for it and its list is displayed.
    ''' </summary>
    Public Sub SelectNode(ByVal pobjNode As TreeNode)
        mcolToolStripItems.DisableAll()
        For Each strCommand As String In HOST_COMMANDS
            mcolToolStripItems.EnablebyMethod(strCommand)
        Next
        mobjSnapIn.EnableMenuToolbars(pobjNode)
        mobjListView.Items.Clear()
        mobjSnapIn.Listview_Display(mobjListView, pobjNode)
    End Sub

    ''' <summary>
    ''' What a tool strip item does: runs the snap-in's SvrMgrAPI class of that name, else hands the
    ''' command to the snap-in; then the selected node's list is displayed again.
    ''' </summary>
    Public Sub RunCommand(ByVal pstrMethod As String)
        Try
            Dim lobjAPIType As Type = mobjSnapInAssembly.GetTypes().FirstOrDefault(Function(t) t.Name = pstrMethod AndAlso GetType(SvrMgrAPI).IsAssignableFrom(t) AndAlso Not t.IsAbstract)
            If lobjAPIType IsNot Nothing Then
                CType(Activator.CreateInstance(lobjAPIType, New Object() {Me}), SvrMgrAPI).Execute()
            Else
                mobjSnapIn.ExecuteSnapinCommand(pstrMethod, CurrentSelectedNode, mobjListView)
            End If
            If CurrentSelectedNode IsNot Nothing Then SelectNode(CurrentSelectedNode)
        Catch ex As Exception
            gobjDebugLog.LogError("RunCommand_frmConsole", ex.ToString)
        End Try
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        If mobjSnapInNode IsNot Nothing AndAlso mobjTreeView.SelectedNode Is Nothing Then mobjTreeView.SelectedNode = mobjSnapInNode
    End Sub

#End Region

End Class
