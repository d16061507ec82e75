' Stand-in for Microsoft.Web.Administration (IIS 7 configuration), which can't be had here. It reads and
' writes one applicationHost.config file in the folder ServerManager.ConfigurationFolder names (the console
' stand-in sets it from its IISConfigFolder setting). The file has IIS's own layout:
'   configuration/system.applicationHost/sites/site[@name]/application[@path]/virtualDirectory[@path,@physicalPath]
'   configuration/system.webServer/<section>                          (server level)
'   configuration/location[@path="Site/app"]/system.webServer/<section> (one site, application or folder)
' Only the members the snap-in and the console stand-in call are here.

''' <summary>
''' The IIS configuration of this machine, read when created; changes are written by CommitChanges.
''' </summary>
Public NotInheritable Class ServerManager
    Implements IDisposable

#Region " Module Variables "

    Private Const APPLICATION_HOST_FILE As String = "applicationHost.config"

    Private mstrPath As String
    Private mobjDocument As XmlDocument

#End Region

#Region " Properties "

    ''' <summary>
    ''' Folder holding applicationHost.config (stand-in only: IIS keeps it in a fixed folder).
    ''' </summary>
    Public Shared Property ConfigurationFolder As String = ""

    ''' <summary>
    ''' Full path of the configuration file the stand-in works on.
    ''' </summary>
    Public Shared ReadOnly Property ConfigurationFile As String
        Get
            Return Path.Combine(ConfigurationFolder, APPLICATION_HOST_FILE)
        End Get
    End Property

    Public ReadOnly Property Sites As SiteCollection
        Get
            Return New SiteCollection(mobjDocument.SelectSingleNode("/configuration/system.applicationHost/sites"))
        End Get
    End Property

#End Region

#Region " Methods "

    Public Sub New()
        mstrPath = ConfigurationFile
        mobjDocument = New XmlDocument
        mobjDocument.XmlResolver = Nothing
        mobjDocument.Load(mstrPath)
    End Sub

    ''' <summary>
    ''' Configuration of a site or of a path in it, given as "Site name/virtual path".
    ''' </summary>
    Public Function GetWebConfiguration(ByVal pstrSiteName As String) As Configuration
        Return New Configuration(mobjDocument, pstrSiteName.TrimEnd("/"c))
    End Function

    Public Sub CommitChanges()
        mobjDocument.Save(mstrPath)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjDocument = Nothing
    End Sub

#End Region

End Class

''' <summary>
''' The sites of the configuration, found by name (Nothing when absent).
''' </summary>
Public NotInheritable Class SiteCollection
    Private mobjSitesNode As XmlNode

    Friend Sub New(ByVal pobjSitesNode As XmlNode)
        mobjSitesNode = pobjSitesNode
    End Sub

    Default Public ReadOnly Property Item(ByVal pstrName As String) As Site
        Get
            If mobjSitesNode Is Nothing Then Return Nothing
            For Each lobjSite As XmlElement In mobjSitesNode.SelectNodes("site")
                If String.Equals(lobjSite.GetAttribute("name"), pstrName, StringComparison.OrdinalIgnoreCase) Then
                    Return New Site(lobjSite)
                End If
            Next
            Return Nothing
        End Get
    End Property
End Class

Public NotInheritable Class Site
    Private mobjElement As XmlElement

    Friend Sub New(ByVal pobjElement As XmlElement)
        mobjElement = pobjElement
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return mobjElement.GetAttribute("name")
        End Get
    End Property

    Public ReadOnly Property Applications As ApplicationCollection
        Get
            Return New ApplicationCollection(Me, mobjElement)
        End Get
    End Property
End Class

''' <summary>
''' The applications of a site, found by path such as "/" or "/PlantA" (Nothing when absent).
''' </summary>
Public NotInheritable Class ApplicationCollection
    Private mobjSite As Site
    Private mobjSiteElement As XmlElement

    Friend Sub New(ByVal pobjSite As Site, ByVal pobjSiteElement As XmlElement)
        mobjSite = pobjSite
        mobjSiteElement = pobjSiteElement
    End Sub

    Default Public ReadOnly Property Item(ByVal pstrPath As String) As Application
        Get
            For Each lobjApplication As XmlElement In mobjSiteElement.SelectNodes("application")
                If String.Equals(lobjApplication.GetAttribute("path"), pstrPath, StringComparison.OrdinalIgnoreCase) Then
                    Return New Application(mobjSite, lobjApplication)
                End If
            Next
            Return Nothing
        End Get
    End Property
End Class

Public NotInheritable Class Application
    Private mobjSite As Site
    Private mobjElement As XmlElement

    Friend Sub New(ByVal pobjSite As Site, ByVal pobjElement As XmlElement)
        mobjSite = pobjSite
        mobjElement = pobjElement
    End Sub

    Public ReadOnly Property Path As String
        Get
            Return mobjElement.GetAttribute("path")
        End Get
    End Property

    Public ReadOnly Property VirtualDirectories As VirtualDirectoryCollection
        Get
            Return New VirtualDirectoryCollection(mobjElement)
        End Get
    End Property

    ''' <summary>
    ''' Configuration at this application's path, e.g. "Default Web Site/PlantA".
    ''' </summary>
    Public Function GetWebConfiguration() As Configuration
        Return New Configuration(mobjElement.OwnerDocument, (mobjSite.Name & Path).TrimEnd("/"c))
    End Function
End Class

''' <summary>
''' The virtual directories of an application, found by path such as "/" or "/MMSViewDir".
''' </summary>
Public NotInheritable Class VirtualDirectoryCollection
    Private mobjApplicationElement As XmlElement

    Friend Sub New(ByVal pobjApplicationElement As XmlElement)
        mobjApplicationElement = pobjApplicationElement
    End Sub

    Default Public ReadOnly Property Item(ByVal pstrPath As String) As VirtualDirectory
        Get
            For Each lobjDirectory As XmlElement In mobjApplicationElement.SelectNodes("virtualDirectory")
                If String.Equals(lobjDirectory.GetAttribute("path"), pstrPath, StringComparison.OrdinalIgnoreCase) Then
                    Return New VirtualDirectory(lobjDirectory)
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public Function Add(ByVal pstrPath As String, ByVal pstrPhysicalPath As String) As VirtualDirectory
        Dim lobjDirectory As XmlElement = mobjApplicationElement.OwnerDocument.CreateElement("virtualDirectory")
        lobjDirectory.SetAttribute("path", pstrPath)
        lobjDirectory.SetAttribute("physicalPath", pstrPhysicalPath)
        mobjApplicationElement.AppendChild(lobjDirectory)
        Return New VirtualDirectory(lobjDirectory)
    End Function
End Class

Public NotInheritable Class VirtualDirectory
    Private mobjElement As XmlElement

    Friend Sub New(ByVal pobjElement As XmlElement)
        mobjElement = pobjElement
    End Sub

    Public Property PhysicalPath As String
        Get
            Return mobjElement.GetAttribute("physicalPath")
        End Get
        Set(ByVal Value As String)
            mobjElement.SetAttribute("physicalPath", Value)
        End Set
    End Property
End Class
