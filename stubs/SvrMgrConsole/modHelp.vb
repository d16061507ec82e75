' Stand-in for the server's administration console (a Windows Forms host that can't be had here): message
' boxes and help.

''' <summary>
''' The console's message boxes and help window.
''' </summary>
Public Module modHelp

#Region " Module Variables "

    ''' <summary>The console's help file (XML: help/topic[@id,@title] holding each topic's text).</summary>
    Public HelpFilePath As String = ""

    ''' <summary>
    ''' Tests only: when set, a modal dialog or message box is handed to it (the form, or the message
    ''' text) instead of being shown, and its answer is the dialog's result. The start leaves it empty.
    ''' </summary>
    Public DialogAnswer As Func(Of Object, DialogResult)

#End Region

#Region " Methods "

    Public Function SPFMsgBox(ByVal pstrMessage As String) As MsgBoxResult
        Return SPFMsgBox(pstrMessage, MsgBoxStyle.OkOnly)
    End Function

    Public Function SPFMsgBox(ByVal penumError As SvrMgrErrorEnums, ByVal penumStyle As MsgBoxStyle) As MsgBoxResult
        Return SPFMsgBox(SvrMgrResources.GetString(penumError), penumStyle)
    End Function

    ''' <summary>
    ''' Shows the message with the buttons and icon of the style (MsgBoxStyle and MessageBox share their
    ''' values).
    ''' </summary>
    Public Function SPFMsgBox(ByVal pstrMessage As String, ByVal penumStyle As MsgBoxStyle) As MsgBoxResult
        If DialogAnswer IsNot Nothing Then Return CType(DialogAnswer(pstrMessage), MsgBoxResult)
        Return CType(MessageBox.Show(pstrMessage, SvrMgrResources.GetString(SvrMgrStringEnums.StatusTitle),
                                     CType(penumStyle And &H7, MessageBoxButtons), CType(penumStyle And &H70, MessageBoxIcon)), MsgBoxResult)
    End Function

    ''' <summary>
    ''' Shows one topic of the help file, or says what is missing.
    ''' </summary>
    Public Sub DisplayHelp(ByVal pstrHelpFile As String, ByVal penumTopic As HelpIdEnums)
        Try
            If Not File.Exists(pstrHelpFile) Then
                SPFMsgBox(SvrMgrResources.GetStringWithParameters(SvrMgrStringEnums.HelpFileMissing, pstrHelpFile), MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            Dim lobjDocument As New XmlDocument With {.XmlResolver = Nothing}
            lobjDocument.Load(pstrHelpFile)
            For Each lobjTopic As XmlElement In lobjDocument.SelectNodes("/help/topic")
                If lobjTopic.GetAttribute("id") = CInt(penumTopic).ToString Then
                    Using lobjHelp As New frmHelp(lobjTopic.GetAttribute("title"), lobjTopic.InnerText.Trim)
                        lobjHelp.ShowDialog()
                    End Using
                    Exit Sub
                End If
            Next
            SPFMsgBox(SvrMgrResources.GetStringWithParameters(SvrMgrStringEnums.HelpTopicMissing, pstrHelpFile, CInt(penumTopic)), MsgBoxStyle.Exclamation)
        Catch ex As Exception
            gobjDebugLog.LogError("DisplayHelp_modHelp", ex.Message)
        End Try
    End Sub

#End Region

End Module
