' Deletes a factory's picture file from the view directory once the factory is deleted or
' terminated. Both handlers call the base first and then the shared removal routine.
Imports SPF.Diagnostics
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.DataAccess
Imports SPF.Server.QueryEngine
Imports SPF.Server.Context
Imports SPF.Server.Utilities


Namespace Schema.Interface.Default
    Public Class IMMSFactoryDefault
        Inherits IMMSFactoryBase

#Region "Constructor"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region

        Public Overrides Sub OnDeleted(ByVal e As Model.SuppressibleEventArgs)
            MyBase.OnDeleted(e)

            RemovePictureFileFromMMSViewDir()
        End Sub

        Public Overrides Sub OnTerminated(ByVal e As Model.SuppressibleEventArgs)
            MyBase.OnTerminated(e)
            RemovePictureFileFromMMSViewDir()
        End Sub

        Private Sub RemovePictureFileFromMMSViewDir()

            Dim lstrPictureFile = ""
            ' The removal needs a non-null picture property with a non-empty display value;
            ' otherwise nothing is touched.
            If Me.Interfaces(MMSCommonUtilities.CIMMSFactory).Properties(MMSCommonUtilities.CMMSFactoryPictureFile) IsNot Nothing Then
                lstrPictureFile = Me.Interfaces(MMSCommonUtilities.CIMMSFactory).Properties(MMSCommonUtilities.CMMSFactoryPictureFile).ToDisplayValue()
                If lstrPictureFile <> "" Then
                    Dim loPictureFileUtil As New MMSPictureFileUtilities()
                    ' The display value is passed as it is to the picture utility, which does the
                    ' actual removal.
                    loPictureFileUtil.RemoveMMSPictureFileFromMMSViewDir(lstrPictureFile)
                End If
            End If

        End Sub

    End Class


End Namespace
