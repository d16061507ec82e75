' Stand-in for the server's administration console (a Windows Forms host that can't be had here): the
' snap-in contract and the host's tool strip items, as the snap-in calls them.

Namespace SPFSvrMgrInterfaces.SnapIn

    ''' <summary>
    ''' What a snap-in gives the console: its node, list view and commands.
    ''' </summary>
    Public Interface ISvrMgrSnapIn
        Sub DefaultFolderPath(ByVal pstrPath As String)
        Sub EnableMenuToolbars(ByVal pTreeNode As TreeNode)
        Sub ExecuteSnapinCommand(ByVal pstrMethod As String, ByRef rTreeNode As TreeNode, ByRef rListview As ListView)
        Sub ImportExportConfig(ByVal pstrFilePath As String, ByVal pImportExport As ImportExport)
        Sub Initialize(ByRef rTreeNode As TreeNode, ByRef rcolSPFToolStripItems As SPFToolStripItemCollection)
        Sub Listview_Display(ByRef rListview As ListView, ByVal pselTreeNode As TreeNode)
        Property MainForm As MainFormBase
        ReadOnly Property Nodename As String
        Sub UninstallCleanup()
    End Interface

End Namespace

''' <summary>
''' Direction of the console's configuration import/export.
''' </summary>
Public Enum ImportExport
    Import
    Export
End Enum

''' <summary>
''' The console's tool strip items; each item's Tag holds the name of the method it runs.
''' </summary>
Public Class SPFToolStripItemCollection
    Inherits System.Collections.ObjectModel.Collection(Of ToolStripItem)

    ''' <summary>
    ''' Enables the items whose method is pstrMethod.
    ''' </summary>
    Public Sub EnablebyMethod(ByVal pstrMethod As String)
        For Each lobjItem As ToolStripItem In Me
            If CStr(lobjItem.Tag) = pstrMethod Then lobjItem.Enabled = True
        Next
    End Sub

    Public Sub DisableAll()
        For Each lobjItem As ToolStripItem In Me
            lobjItem.Enabled = False
        Next
    End Sub
End Class

''' <summary>
''' Base of the console's main window.
''' </summary>
Public Class MainFormBase
    Inherits Form

    ''' <summary>
    ''' The tree node the user works on.
    ''' </summary>
    Public Property CurrentSelectedNode As TreeNode
End Class

''' <summary>
''' A console command carried out by a class of its own: the console creates it with the main window and
''' calls Execute.
''' </summary>
Public MustInherit Class SvrMgrAPI
    Private mobjMainForm As MainFormBase

    Public Sub New(ByRef robjMain As MainFormBase)
        mobjMainForm = robjMain
    End Sub

    Protected ReadOnly Property MainForm As MainFormBase
        Get
            Return mobjMainForm
        End Get
    End Property

    Public Sub Execute()
        ExecuteAPI()
    End Sub

    Protected MustOverride Sub ExecuteAPI()
End Class
