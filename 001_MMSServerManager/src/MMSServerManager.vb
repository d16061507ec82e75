' Plugs the Metrology Management System node into the server manager host through ISvrMgrSnapIn
' and hands the node's work to a clsMMSFileService. The host must call Initialize first, because
' it stores the shared toolbar item collection and creates the file service that Listview_Display
' and ExecuteSnapinCommand delegate to. EnableMenuToolbars, ExecuteSnapinCommand and Initialize
' log and swallow their own exceptions. Listview_Display catches nothing, so a call made before
' Initialize throws to the host.
Option Strict Off
Option Explicit On

Imports SPFServerManager
Imports SPFServerManager.SPFSvrMgrInterfaces.SnapIn
Imports System.Windows.Forms

Public Class MMSServerManager
    Implements ISvrMgrSnapIn
    ''' <summary>
    ''' Created in Initialize. Listview_Display and ExecuteSnapinCommand use it without checking for
    ''' Nothing.
    ''' </summary>
    Private mobjFileService As clsMMSFileService
    ''' <summary>
    ''' Toolbar items owned by the host, kept so that EnableMenuToolbars can switch on the upgrade
    ''' command.
    ''' </summary>
    Private mcolSPFToolStripItems As SPFToolStripItemCollection
    Private _MainForm As MainFormBase
    Public Sub DefaultFolderPath(ByVal pstrPath As String) Implements ISvrMgrSnapIn.DefaultFolderPath

    End Sub
    Public Sub EnableMenuToolbars(ByVal pTreeNode As TreeNode) Implements ISvrMgrSnapIn.EnableMenuToolbars
        Try
            ' MainForm must be assigned before this call. If it is Nothing, this assignment throws
            ' and the error is only logged.
            MainForm.CurrentSelectedNode = pTreeNode

            ' Only the node whose text equals Nodename enables the UpgradeMMS command. Any other
            ' node leaves the toolbar items as they are.
            Select Case pTreeNode.Text
                Case "Metrology Management System"
                    mcolSPFToolStripItems.EnablebyMethod("UpgradeMMS")
            End Select

        Catch ex As Exception
            gobjDebugLog.LogError("EnableMenuToolbars_MMSFileService", ex.Message)
        End Try
    End Sub
    Public Sub ExecuteSnapinCommand(ByVal pstrMethod As String, ByRef rTreeNode As System.Windows.Forms.TreeNode, ByRef rListview As System.Windows.Forms.ListView) Implements ISvrMgrSnapIn.ExecuteSnapinCommand
        Try
            '=====================================================================
            ' Program       : ExecuteSnapinCommand
            ' Description   : Executes the specified SPF command.
            '======================================================================
            Select Case pstrMethod.ToUpper
                ' The method name is upper-cased first, so "EditProperties" and "editproperties"
                ' both land here. Names not listed do nothing.
                Case "EDITPROPERTIES"
                    mobjFileService.EditProperties(rListview, rTreeNode)

                Case "NODEHELP"
                    DisplayHelp(HelpFilePath, HelpIdEnums.STR_MMSHELP)
            End Select

        Catch ex As Exception
            gobjDebugLog.LogError("ExecuteSnapinCommand_MMSFileService", ex.Message)
        End Try

    End Sub
    Public Sub ImportExportConfig(ByVal pstrFilePath As String, ByVal pImportExport As SPFServerManager.ImportExport) Implements SPFServerManager.SPFSvrMgrInterfaces.SnapIn.ISvrMgrSnapIn.ImportExportConfig

    End Sub
    Public Sub Initialize(ByRef rTreeNode As System.Windows.Forms.TreeNode, ByRef rcolSPFToolStripItems As SPFToolStripItemCollection) Implements ISvrMgrSnapIn.Initialize
        Try
            mcolSPFToolStripItems = rcolSPFToolStripItems
            mobjFileService = New clsMMSFileService
        Catch ex As Exception
            gobjDebugLog.LogError("Initialize_MMSFileService", ex.Message)
        End Try
    End Sub
    Public Sub Listview_Display(ByRef rListview As System.Windows.Forms.ListView, ByVal pselTreeNode As System.Windows.Forms.TreeNode) Implements ISvrMgrSnapIn.Listview_Display
        ' No Try here. ListViewDisplay handles its own errors, but if Initialize has not run, the
        ' call throws to the caller.
        mobjFileService.ListViewDisplay(rListview)
    End Sub
    Public Property MainForm() As MainFormBase Implements ISvrMgrSnapIn.MainForm
        Get
            Return _MainForm
        End Get
        Set(ByVal Value As MainFormBase)
            _MainForm = Value
        End Set
    End Property

    Public ReadOnly Property Nodename() As String Implements ISvrMgrSnapIn.Nodename
        Get
            ' Must match the text tested in EnableMenuToolbars, or the upgrade command is never
            ' enabled.
            Return "Metrology Management System"
        End Get
    End Property

    Public Sub UninstallCleanup() Implements ISvrMgrSnapIn.UninstallCleanup
        Try


        Catch ex As Exception
            gobjDebugLog.LogError("UninstallCleanup_MMSFileService", ex.Message)
        End Try
    End Sub
End Class
