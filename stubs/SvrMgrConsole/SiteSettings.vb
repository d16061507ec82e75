' Stand-in for the server's administration console (a Windows Forms host that can't be had here): reading
' a site's connection string and writing its app settings, in .config files of the usual layout
' (configuration/connectionStrings/add, configuration/appSettings/add[@key,@value]).

''' <summary>
''' The connection string of a site's .config file: its first connectionStrings entry ("" when none).
''' </summary>
Public Class clsConnectionString
    Private mstrConnectionString As String = ""

    Public Sub New(ByVal pstrConfigFile As String)
        Dim lobjDocument As New XmlDocument With {.XmlResolver = Nothing}
        lobjDocument.Load(pstrConfigFile)
        Dim lobjNode As XmlNode = lobjDocument.SelectSingleNode("/configuration/connectionStrings/add/@connectionString")
        If lobjNode IsNot Nothing Then mstrConnectionString = lobjNode.Value
    End Sub

    Public ReadOnly Property SPFConnectionString As String
        Get
            Return mstrConnectionString
        End Get
    End Property
End Class

''' <summary>
''' Writes the app settings of a site whose database the connection string names.
''' </summary>
Public Class clsUpdateSiteProperties
    Private mstrConnectionString As String

    Public Sub New(ByVal pstrConnectionString As String)
        mstrConnectionString = pstrConnectionString
    End Sub

    ''' <summary>
    ''' Sets the value of the key in configuration/appSettings, adding the key (and appSettings) when
    ''' missing, and saves the file.
    ''' </summary>
    Public Sub OnUpdateAppSetting(ByVal pstrConfigFile As String, ByVal pstrKey As String, ByVal pstrValue As String)
        Dim lobjDocument As New XmlDocument With {.XmlResolver = Nothing}
        lobjDocument.Load(pstrConfigFile)
        Dim lobjSettings As XmlElement = lobjDocument.DocumentElement.Item("appSettings")
        If lobjSettings Is Nothing Then
            lobjSettings = lobjDocument.CreateElement("appSettings")
            lobjDocument.DocumentElement.AppendChild(lobjSettings)
        End If
        Dim lobjAdd As XmlElement = Nothing
        For Each lobjNode As XmlElement In lobjSettings.SelectNodes("add")
            If lobjNode.GetAttribute("key") = pstrKey Then
                lobjAdd = lobjNode
                Exit For
            End If
        Next
        If lobjAdd Is Nothing Then
            lobjAdd = lobjDocument.CreateElement("add")
            lobjAdd.SetAttribute("key", pstrKey)
            lobjSettings.AppendChild(lobjAdd)
        End If
        lobjAdd.SetAttribute("value", pstrValue)
        lobjDocument.Save(pstrConfigFile)
    End Sub
End Class
