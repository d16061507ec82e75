' Stand-in for Microsoft.Web.Administration (IIS 7 configuration), which can't be had here: sections of the
' applicationHost.config file ServerManager works on. A path's section is kept under
' <location path="Site/app"> (the server level directly under configuration); reading a collection also
' gives the entries it inherits from the levels above, as IIS does, and Add writes at the path's own level.

''' <summary>
''' The configuration seen at one path ("" for the server, "Default Web Site", "Default Web Site/PlantA").
''' </summary>
Public NotInheritable Class Configuration
    Private mobjDocument As XmlDocument
    Private mstrLocationPath As String

    Friend Sub New(ByVal pobjDocument As XmlDocument, ByVal pstrLocationPath As String)
        mobjDocument = pobjDocument
        mstrLocationPath = pstrLocationPath
    End Sub

    ''' <summary>
    ''' A section by its path, e.g. "system.webServer/staticContent".
    ''' </summary>
    Public Function GetSection(ByVal pstrSectionPath As String) As ConfigurationSection
        Return New ConfigurationSection(mobjDocument, mstrLocationPath, pstrSectionPath)
    End Function
End Class

Public NotInheritable Class ConfigurationSection
    Private mobjDocument As XmlDocument
    Private mstrLocationPath As String
    Private mstrSectionPath As String

    Friend Sub New(ByVal pobjDocument As XmlDocument, ByVal pstrLocationPath As String, ByVal pstrSectionPath As String)
        mobjDocument = pobjDocument
        mstrLocationPath = pstrLocationPath
        mstrSectionPath = pstrSectionPath
    End Sub

    Public Function GetCollection() As ConfigurationElementCollection
        Return New ConfigurationElementCollection(mobjDocument, mstrLocationPath, mstrSectionPath)
    End Function
End Class

''' <summary>
''' The entries of a section's collection (for staticContent, its mimeMap elements).
''' </summary>
Public NotInheritable Class ConfigurationElementCollection
    Implements IEnumerable

    Private mobjDocument As XmlDocument
    Private mstrLocationPath As String
    Private mstrSectionPath As String

    Friend Sub New(ByVal pobjDocument As XmlDocument, ByVal pstrLocationPath As String, ByVal pstrSectionPath As String)
        mobjDocument = pobjDocument
        mstrLocationPath = pstrLocationPath
        mstrSectionPath = pstrSectionPath
    End Sub

    ''' <summary>
    ''' Element name of the collection's entries: IIS's schema names "mimeMap" for staticContent and
    ''' "add" for the other collections.
    ''' </summary>
    Private ReadOnly Property EntryName As String
        Get
            If String.Equals(mstrSectionPath, "system.webServer/staticContent", StringComparison.OrdinalIgnoreCase) Then Return "mimeMap"
            Return "add"
        End Get
    End Property

    ''' <summary>
    ''' The section element at one location path, made when pblnCreate is set and it is missing.
    ''' </summary>
    Private Function GetSectionElement(ByVal pstrLocationPath As String, ByVal pblnCreate As Boolean) As XmlElement
        Dim lobjParent As XmlElement = mobjDocument.DocumentElement
        If pstrLocationPath <> "" Then
            Dim lobjLocation As XmlElement = Nothing
            For Each lobjNode As XmlElement In lobjParent.SelectNodes("location")
                If String.Equals(lobjNode.GetAttribute("path"), pstrLocationPath, StringComparison.OrdinalIgnoreCase) Then
                    lobjLocation = lobjNode
                    Exit For
                End If
            Next
            If lobjLocation Is Nothing Then
                If Not pblnCreate Then Return Nothing
                lobjLocation = mobjDocument.CreateElement("location")
                lobjLocation.SetAttribute("path", pstrLocationPath)
                lobjParent.AppendChild(lobjLocation)
            End If
            lobjParent = lobjLocation
        End If
        For Each strName As String In mstrSectionPath.Split("/"c)
            Dim lobjChild As XmlElement = lobjParent.Item(strName)
            If lobjChild Is Nothing Then
                If Not pblnCreate Then Return Nothing
                lobjChild = mobjDocument.CreateElement(strName)
                lobjParent.AppendChild(lobjChild)
            End If
            lobjParent = lobjChild
        Next
        Return lobjParent
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Dim lcolEntries As New List(Of ConfigurationElement)
        ' The server level first, then each level down to the path itself.
        Dim strLevel As String = ""
        Dim lcolLevels As New List(Of String) From {""}
        For Each strPart As String In mstrLocationPath.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
            strLevel = If(strLevel = "", strPart, strLevel & "/" & strPart)
            lcolLevels.Add(strLevel)
        Next
        For Each strLocation As String In lcolLevels
            Dim lobjSection As XmlElement = GetSectionElement(strLocation, False)
            If lobjSection Is Nothing Then Continue For
            For Each lobjEntry As XmlElement In lobjSection.SelectNodes(EntryName)
                lcolEntries.Add(New ConfigurationElement(lobjEntry))
            Next
        Next
        Return lcolEntries.GetEnumerator()
    End Function

    Public Function CreateElement() As ConfigurationElement
        Return New ConfigurationElement(mobjDocument.CreateElement(EntryName))
    End Function

    Public Sub Add(ByVal pobjElement As ConfigurationElement)
        GetSectionElement(mstrLocationPath, True).AppendChild(pobjElement.Element)
    End Sub
End Class

''' <summary>
''' One entry; its attributes are read and set by name.
''' </summary>
Public NotInheritable Class ConfigurationElement
    Friend ReadOnly Element As XmlElement

    Friend Sub New(ByVal pobjElement As XmlElement)
        Element = pobjElement
    End Sub

    Default Public Property Item(ByVal pstrAttributeName As String) As Object
        Get
            If Not Element.HasAttribute(pstrAttributeName) Then Return Nothing
            Return Element.GetAttribute(pstrAttributeName)
        End Get
        Set(ByVal Value As Object)
            Element.SetAttribute(pstrAttributeName, CStr(Value))
        End Set
    End Property
End Class
