' Adds server-side behaviour to the external product interface on a document master. After an
' update that changes the name, OnUpdate pushes the master's current name down to its revisions
' and their versions. Deletion and termination both call RemovePictureFileFromMMSViewDir, which
' deletes up to four picture files named by the product's picture properties from the Products
' folder under the MMS view directory. The view directory is looked up lazily and shared across
' those four calls through a ByRef argument. Each picture path is normalised and checked to lie
' within the Products folder before any file is touched.
Imports SPF.Diagnostics
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Schema.Interface.Default

    Public Class IMMSExternalProductDefault
        Inherits SPF.Server.Schema.Interface.Generated.IMMSExternalProductBase

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub

#Region "Overrides"

#Region "Server Update"

        ''' <summary>
        ''' The base handler runs first; nothing here happens when events are suppressed or while a
        ''' new revision is being created or finished.
        ''' </summary>
        Public Overrides Sub OnUpdate(e As SPF.Server.Schema.Model.UpdateEventArgs)
            MyBase.OnUpdate(e)

            If Not e.SuppressEvents Then
                If Not ObjectUpdateState = ObjectUpdateStates.UPTCreateNewRevision And Not ObjectUpdateState = ObjectUpdateStates.UPTFinishCreateNewRevision Then
                    If Interfaces("IObject").Properties.Contains("Name") Then
                        ' More than one value on Name is taken as the signal that the name changed
                        ' in this update; a single value leaves revisions alone.
                        If Interfaces("IObject").Properties("Name").PropertyValues.Count > 1 Then
                            Dim objMaster As ISPFDocumentMaster = DirectCast(Interfaces("ISPFDocumentMaster"), ISPFDocumentMaster)
                            Dim objRevDictionary As SPF.Server.Schema.Collections.IObjectDictionary = objMaster.GetDocumentRevisions()
                            For Each objRevision As Schema.Interface.Generated.IObject In objRevDictionary
                                ' Only revisions whose name differs are touched, and only their
                                ' versions are checked, so a revision already carrying the name
                                ' keeps its versions as they are.
                                If objRevision.Name <> Name Then
                                    Dim objPrdRevision As ISPFDocumentRevision = DirectCast(objRevision.Interfaces("ISPFDocumentRevision"), Schema.Interface.Generated.ISPFDocumentRevision)
                                    Dim objVersions As SPF.Server.Schema.Collections.IObjectDictionary = objPrdRevision.GetDocumentVersions
                                    For Each objVer As Schema.Interface.Generated.IObject In objVersions
                                        If objVer.Name <> Name Then
                                            ' Each rename is wrapped in BeginUpdate/FinishUpdate
                                            ' so it goes through the normal update cycle of the
                                            ' version or revision object.
                                            objVer.BeginUpdate()
                                            objVer.Name = Name
                                            objVer.FinishUpdate()
                                        End If
                                    Next
                                    objRevision.BeginUpdate()
                                    objRevision.Name = Name
                                    objRevision.FinishUpdate()
                                End If
                            Next
                        End If
                    End If
                End If
            End If

        End Sub

        Public Overrides Sub OnDeleted(ByVal e As SuppressibleEventArgs)
            MyBase.OnDeleted(e)
            RemovePictureFileFromMMSViewDir()
        End Sub

        Public Overrides Sub OnTerminated(ByVal e As SuppressibleEventArgs)
            MyBase.OnTerminated(e)
            RemovePictureFileFromMMSViewDir()
        End Sub

        ''' <summary>
        ''' The empty string makes the first RemovePicture call that finds a picture name fetch the
        ''' view directory; later calls reuse it through the ByRef argument.
        ''' </summary>
        Private Sub RemovePictureFileFromMMSViewDir()
            Dim pstrViewDir As String = String.Empty

            'Remove 4 pictures from MMS Views dir
            RemovePicture("MMSProductPictureFile", pstrViewDir)
            RemovePicture("MMSProductPictureFile2", pstrViewDir)
            RemovePicture("MMSProductPictureFile3", pstrViewDir)
            RemovePicture("MMSProductPictureFile4", pstrViewDir)
        End Sub

        Private Sub RemovePicture(pstrPropertyDef As String, ByRef pstrViewDir As String)

            ' A missing or Nothing property means there is no picture to remove for that slot.
            If Not Interfaces("IMMSExternalProduct").Properties.Contains(pstrPropertyDef) OrElse _
                          Interfaces("IMMSExternalProduct").Properties(pstrPropertyDef) Is Nothing Then
                Return
            End If

            Dim strOldPicName As String = Interfaces("IMMSExternalProduct").Properties(pstrPropertyDef).ToDisplayValue
            If Not String.IsNullOrEmpty(strOldPicName) Then
                ' Stored names use forward slashes; converting them makes them combine as
                ' backslash-separated relative paths under Products.
                Dim strOldPic As String = strOldPicName.Replace("/", "\")
                If String.IsNullOrEmpty(pstrViewDir) Then
                    pstrViewDir = Utilities.MMSCommonUtilities.GetMMSViewDirFolder
                End If
                ' GetFullPath resolves any ".." segments, so the check below compares real
                ' locations.
                Dim strProductsDir As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(pstrViewDir, "Products"))
                Dim strOldPicPath As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(strProductsDir, strOldPic))
                ' The trailing separator stops a sibling folder such as "Products2" from passing
                ' the prefix test; for example, a name "../x.png" resolves to the view directory
                ' itself, fails the check and only logs a warning.
                Dim strProductsPrefix As String = strProductsDir.TrimEnd(System.IO.Path.DirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
                If Not strOldPicPath.StartsWith(strProductsPrefix, StringComparison.OrdinalIgnoreCase) Then
                    Tracing.Warning(TracingTypes.Framework, "Picture file is outside of View Dir, not removed: " & strOldPicName)
                    Return
                End If
                ' A picture already absent from disk is skipped without a message; errors from
                ' Delete are not caught here.
                If System.IO.File.Exists(strOldPicPath) Then
                    System.IO.File.Delete(strOldPicPath)
                    Tracing.Info(TracingTypes.Framework, "Removed file from View Dir: " & strOldPicPath)
                End If
            End If
        End Sub


#End Region

#End Region


    End Class

End Namespace
