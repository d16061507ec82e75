' Guards and numbers product documents at creation time. OnCreatingValidation cancels creation
' unless the IMMSProdDocument interface holds a non-blank MMSProdDocRevisionUID. OnCreate fills
' MMSProdDocVersion only when it is blank. It takes the value from OnGetDocumentVersion, which
' scans existing MMSProdDocument objects with the same name and revision UID and returns the next
' two-digit version. The version is written before MyBase.OnCreate runs, so base creation sees it.
Namespace Schema.Interface.Default
    Public Class IMMSProdDocumentDefault
        Inherits Generated.IMMSProdDocumentBase

#Region "Constructors"

        Public Sub New(pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub

#End Region

#Region "Validate Events"

        Public Overrides Sub OnCreatingValidation(e As Model.CancelEventArgs)

            'Insert code to be executed before class is created
            MyBase.OnCreatingValidation(e)
            Dim blnHasProdRevUID As Boolean = False
            If Interfaces("IMMSProdDocument").Properties.Contains("MMSProdDocRevisionUID") Then
                Dim objProperty As Model.IProperty = Interfaces("IMMSProdDocument").Properties("MMSProdDocRevisionUID")
                ' A property that exists but displays as empty counts the same as a missing one,
                ' so creation is cancelled in both cases.
                If objProperty IsNot Nothing AndAlso Not String.IsNullOrEmpty(objProperty.ToDisplayValue) Then
                    blnHasProdRevUID = True
                End If
            End If
            If Not blnHasProdRevUID Then
                e.Cancel = True
                e.CancelMessage = "Product document " & Me.Name & " must have value for Product Revision UID."
            End If

        End Sub

        Public Overrides Sub OnCreate(e As Model.CreateEventArgs)

            'Insert code to be executed as part of the class creation process
            Dim blnHasDocVersion As Boolean = True
            If Interfaces("IMMSProdDocument").Properties.Contains("MMSProdDocVersion") Then
                Dim objProperty As Model.IProperty = Interfaces("IMMSProdDocument").Properties("MMSProdDocVersion")
                If objProperty IsNot Nothing AndAlso Not String.IsNullOrEmpty(objProperty.ToDisplayValue) Then
                    blnHasDocVersion = False
                End If
            End If

            ' The flag stays True, meaning a version must be generated, when the property is
            ' absent or blank; a version supplied by the caller is kept as is.
            If blnHasDocVersion Then
                Interfaces("IMMSProdDocument").Properties("MMSProdDocVersion").SetValue(OnGetDocumentVersion)
            End If

            MyBase.OnCreate(e)

        End Sub

#End Region

#Region "Private"

        Private Function OnGetDocumentVersion() As String
            Dim strProdRevUID As String = Interfaces("IMMSProdDocument").Properties("MMSProdDocRevisionUID").ToDisplayValue()
            ' Starts below any parsed value; Integer.TryParse yields 0 for text it cannot read, so
            ' such versions count as 0.
            Dim intLastVersion As Integer = -1
            Dim strNewVersion As String = "01"
            ' The three criteria restrict the advanced query to product documents that share this
            ' document's name and revision UID.
            Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSProdDocument")
            Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "Name", Me.Name)
            Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSProdDocument", "MMSProdDocRevisionUID", strProdRevUID)
            Dim objDeviceRevs As Schema.Collections.IObjectDictionary = Context.SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
            Dim enumRevs As Schema.Collections.IObjectEnumerator = objDeviceRevs.GetEnumerator()
            While enumRevs.MoveNext()
                Dim strLastVersion As String = enumRevs.Value.Interfaces("IMMSProdDocument").Properties("MMSProdDocVersion").ToDisplayValue()
                Dim intDevVersion As Integer = -1
                Integer.TryParse(strLastVersion, intDevVersion)
                If intDevVersion > intLastVersion Then
                    intLastVersion = intDevVersion
                End If
            End While
            enumRevs = Nothing
            ' Only a highest version above zero is incremented. Existing "01" and "03" give 3, so
            ' "04"; no matches, or only 0 and unreadable values, leave "01".
            If intLastVersion > 0 Then strNewVersion = (intLastVersion + 1).ToString("D2")
            Return strNewVersion
        End Function

#End Region

    End Class
End Namespace
