' Stand-in for the server's administration console (a Windows Forms host that can't be had here): its
' globals (set by the start from the console's settings), debug log, tracing and common helpers.

''' <summary>
''' The console's globals and common helpers.
''' </summary>
Public Module modCommon

#Region " Module Variables "

    Public gobjDebugLog As New clsDebugLog
    ''' <summary>Server manager XML: the sites and the console's mime types.</summary>
    Public ServerManagerXML As String = ""
    ''' <summary>Name of the site the console works on.</summary>
    Public ActiveSite As String = ""
    Public DefaultFolderPath As String = ""
    Public SPFInstallDir As String = ""
    Public SPFSrvMgrInstallDir As String = ""

#End Region

#Region " Methods "

    ''' <summary>
    ''' True when ActiveSite names a site of the server manager XML.
    ''' </summary>
    Public Function DoesActiveSiteExist() As Boolean
        Try
            If ActiveSite = "" OrElse Not File.Exists(ServerManagerXML) Then Return False
            Dim lobjDocument As New XmlDocument With {.XmlResolver = Nothing}
            lobjDocument.Load(ServerManagerXML)
            For Each lobjName As XmlNode In lobjDocument.SelectNodes("/configuration/application/sites/*/Name")
                If lobjName.InnerText = ActiveSite Then Return True
            Next
        Catch ex As Exception
            gobjDebugLog.LogError("DoesActiveSiteExist_modCommon", ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The list view's selected rows as properties: key, value (second column) and tag.
    ''' </summary>
    Public Function GetSelectedItems(ByVal pobjListView As ListView) As SvrMgrPropertiesCollection
        Dim lcolProperties As New SvrMgrPropertiesCollection
        For Each lobjItem As ListViewItem In pobjListView.SelectedItems
            Dim strValue As String = If(lobjItem.SubItems.Count > 1, lobjItem.SubItems(1).Text, "")
            lcolProperties.Add(New SvrMgrProperty(lobjItem.Text, strValue, CStr(lobjItem.Tag)))
        Next
        Return lcolProperties
    End Function

    Public Function GetString(ByVal penumString As SvrMgrStringEnums) As String
        Return SvrMgrResources.GetString(penumString)
    End Function

    ''' <summary>
    ''' Copies a folder's files and subfolders into another, overwriting files of the same name.
    ''' </summary>
    Public Sub CopyDirectory(ByVal pstrSource As String, ByVal pstrTarget As String)
        Directory.CreateDirectory(pstrTarget)
        For Each strFile As String In Directory.GetFiles(pstrSource)
            File.Copy(strFile, Path.Combine(pstrTarget, Path.GetFileName(strFile)), True)
        Next
        For Each strFolder As String In Directory.GetDirectories(pstrSource)
            CopyDirectory(strFolder, Path.Combine(pstrTarget, Path.GetFileName(strFolder)))
        Next
    End Sub

#End Region

End Module

''' <summary>
''' The console's log: one line per entry in LogFile (nothing is written while LogFile is empty).
''' </summary>
Public Class clsDebugLog
    Public Property LogFile As String = ""

    Public Sub LogError(ByVal pstrContext As String, ByVal pstrMessage As String)
        WriteEntry("ERROR", pstrContext, pstrMessage)
    End Sub

    Friend Sub WriteEntry(ByVal pstrLevel As String, ByVal pstrContext As String, ByVal pstrMessage As String)
        If LogFile = "" Then Exit Sub
        File.AppendAllText(LogFile, String.Format("{0:yyyy-MM-dd HH:mm:ss} {1} {2}: {3}{4}", Date.Now, pstrLevel, pstrContext, pstrMessage, Environment.NewLine))
    End Sub
End Class

''' <summary>
''' The console's trace, written to the debug log.
''' </summary>
Public NotInheritable Class Tracing
    Private Sub New()
    End Sub

    Public Shared Sub Info(ByVal penumType As TracingTypes, ByVal pstrMessage As String)
        gobjDebugLog.WriteEntry("INFO", penumType.ToString, pstrMessage)
    End Sub

    Public Shared Sub Warning(ByVal penumType As TracingTypes, ByVal pstrMessage As String)
        gobjDebugLog.WriteEntry("WARNING", penumType.ToString, pstrMessage)
    End Sub

    Public Shared Sub [Error](ByVal penumType As TracingTypes, ByVal pobjException As Exception)
        gobjDebugLog.WriteEntry("ERROR", penumType.ToString, pobjException.ToString)
    End Sub

    Public Shared Sub [Error](ByVal penumType As TracingTypes, ByVal pstrMessage As String, ByVal pobjException As Exception)
        gobjDebugLog.WriteEntry("ERROR", penumType.ToString, pstrMessage & If(pobjException Is Nothing, "", " " & pobjException.ToString))
    End Sub
End Class
