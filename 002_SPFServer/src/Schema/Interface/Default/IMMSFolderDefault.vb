' Blocks linking a product document to a folder that does not belong to a product revision.
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities

Namespace Schema.Interface.Default
    Public Class IMMSFolderDefault
        Inherits IMMSFolderBase

#Region "Constructor"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region

        Public Overrides Sub OnRelationshipAdding(ByVal e As Model.RelEventArgs)
            MyBase.OnRelationshipAdding(e)

            ' If the base handler already cancelled the add, the folder check is skipped.
            If e.Cancel Then Return

            If e.Rel.DefUID = CMMSFolderProdDocument Then
                Dim loDBQueryUtil = New MMSDBQueryUtilities
                ' The check runs only for the product-document relationship definition. On failure
                ' the add is cancelled with a message and an SPFException that carries that
                ' message and code 9999.
                If Not loDBQueryUtil.IsAProductRevisionFolder(UID) Then
                    e.Cancel = True
                    e.CancelMessage = "Folder does not belong to any Product Revision."
                    Dim loException As Exception = New SPF.Server.SPFException(9999, e.CancelMessage)
                    e.CancelException = loException
                End If
            End If
        End Sub

    End Class
End Namespace
