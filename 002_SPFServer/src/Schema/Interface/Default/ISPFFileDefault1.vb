' Before a file is deleted, fills in its vault local path and vault host name from its
' SPFFileVault relationship when either is missing, so the file carries its vault location while
' deletion proceeds.
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities


Namespace Schema.Interface.Default
    Public Class ISPFFileDefault1
        Inherits ISPFFileDefault

#Region "ISPFFile"

#Region "Constructors"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region

#Region "Overrides"

        Public Overrides Sub OnDeleting(ByVal e As CancelEventArgs)
            MyBase.OnDeleting(e)
            Dim objFileInterface As IInterface = Me.Interfaces("ISPFFile")
            Dim objFileDefault As ISPFFileDefault = CType(objFileInterface, ISPFFileDefault)
            ' If either value is empty, both are overwritten from the vault; when both are already
            ' set, no query is made.
            If String.IsNullOrEmpty(objFileDefault.SPFFileVaultLocalPath) OrElse String.IsNullOrEmpty(objFileDefault.SPFVaultHostName) Then
                Dim objMMSDBQueryUtilities1 As New MMSDBQueryUtilities
                Dim objVaultPhysical As IObjectDictionary = objMMSDBQueryUtilities1.MMSGetEnd2s(Me.UID, "SPFFileVault", "ADMIN")

                If objVaultPhysical IsNot Nothing AndAlso objVaultPhysical.Count > 0 Then
                    ' Only the first related vault is used; with no related vault, the empty
                    ' values stay as they are.
                    Dim objVault As ISPFVault = CType(objVaultPhysical.Item(0).Interfaces("ISPFVault"), ISPFVault)
                    objFileDefault.SPFFileVaultLocalPath = objVault.SPFLocalPath
                    objFileDefault.SPFVaultHostName = objVault.GetHost.Name
                End If
            End If
        End Sub

#End Region

#End Region
    End Class
End Namespace
