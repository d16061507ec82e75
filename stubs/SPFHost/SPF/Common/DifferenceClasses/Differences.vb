' Stand-in for the engineering-data server: the schema compare, which finds the differences between
' a schema file (a container in the serializer's form) and the store and turns them into load
' instructions (the same form, for the SPFLoader). The file of differences it writes:
'   <Differences [the container's attributes]>
'     <ClassDef UID>                     one element an object of the file that the store lacks or holds otherwise
'       <Interface><Property Value="the store's value" NewValue="the file's value"/></Interface>
'   </Differences>
' An object's IObject UID is always there (Value empty when the store lacks the object); of its other
' properties only those whose values differ.
Imports System.Xml
Imports SPF.Server.DataAccess
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Namespace SPF.Common.DifferenceClasses

    Public Class SchemaCompareUtilities
        ''' <summary>
        ''' Compares each object of the file with the store's object of its UID and class def; writes the
        ''' differences (new objects, and changed values when pblnIncludeUpdates; the stand-in compares no
        ''' deletes) to a new file and returns its path.
        ''' </summary>
        Public Function RunFileContextCompare(ByVal pstrFile As String, ByVal pblnIncludeDeletes As Boolean, ByVal pblnIncludeUpdates As Boolean) As String
            Dim lobjFile As New XmlDocument()
            lobjFile.Load(pstrFile)
            Dim lobjDifferences As New XmlDocument()
            Dim lobjRoot As XmlElement = DirectCast(lobjDifferences.AppendChild(lobjDifferences.CreateElement("Differences")), XmlElement)
            For Each lobjAttribute As XmlAttribute In lobjFile.DocumentElement.Attributes
                lobjRoot.SetAttribute(lobjAttribute.Name, lobjAttribute.Value)
            Next
            For Each lobjItem As XmlElement In lobjFile.DocumentElement.ChildNodes.OfType(Of XmlElement)()
                Dim lstrUID As String = lobjItem.SelectSingleNode("IObject/@UID")?.Value
                Dim lobjStored As IObject = SPFStore.Current.GetByUID(lstrUID).FirstOrDefault(Function(o) o.ClassDefinitionUID = lobjItem.Name)
                If lobjStored IsNot Nothing AndAlso Not pblnIncludeUpdates Then Continue For
                Dim lobjDifference As XmlElement = lobjDifferences.CreateElement(lobjItem.Name)
                For Each lobjInterface As XmlElement In lobjItem.ChildNodes.OfType(Of XmlElement)()
                    Dim lobjInterfaceDifference As XmlElement = lobjDifferences.CreateElement(lobjInterface.Name)
                    For Each lobjAttribute As XmlAttribute In lobjInterface.Attributes
                        Dim lstrStored As String = If(lobjStored Is Nothing, String.Empty, StoredValue(lobjStored, lobjInterface.Name, lobjAttribute.Name))
                        If lstrStored = lobjAttribute.Value AndAlso Not (lobjInterface.Name = "IObject" AndAlso lobjAttribute.Name = "UID") Then Continue For
                        Dim lobjProperty As XmlElement = DirectCast(lobjInterfaceDifference.AppendChild(lobjDifferences.CreateElement(lobjAttribute.Name)), XmlElement)
                        lobjProperty.SetAttribute("Value", lstrStored)
                        lobjProperty.SetAttribute("NewValue", lobjAttribute.Value)
                    Next
                    If lobjInterfaceDifference.HasChildNodes Then lobjDifference.AppendChild(lobjInterfaceDifference)
                Next
                ' An object the store holds as the file does has its UID alone.
                If lobjStored Is Nothing OrElse lobjDifference.SelectNodes("*/*").Count > 1 Then lobjRoot.AppendChild(lobjDifference)
            Next
            Dim lstrDifferencesFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "SchemaCompare_" & Guid.NewGuid().ToString("N") & ".xml")
            lobjDifferences.Save(lstrDifferencesFile)
            Return lstrDifferencesFile
        End Function

        ''' <summary>The store's value of the property on the interface of the object (empty when it has none).</summary>
        Private Shared Function StoredValue(ByVal pobjStored As IObject, ByVal pstrInterfaceDefUID As String, ByVal pstrPropertyDefUID As String) As String
            Dim lobjInterface As IInterface = pobjStored.Interfaces.Item(pstrInterfaceDefUID, False)
            Dim lobjProperty As IProperty = If(lobjInterface Is Nothing, Nothing, lobjInterface.Properties.Item(pstrPropertyDefUID, False))
            Return If(lobjProperty Is Nothing, String.Empty, If(lobjProperty.ToDisplayValue, String.Empty))
        End Function
    End Class

    Public Class PropertyDifference
        Public Property Value As String
        Public Property NewValue As String
    End Class

    Public Class InterfaceDifference
        Public ReadOnly Property Properties As New Hashtable()
    End Class

    Public Class ObjectDifference
        Public Property ClassDefinitionUID As String
        Public ReadOnly Property Interfaces As New Hashtable()
    End Class

    Public Class ObjectDifferenceCollection
        Inherits List(Of ObjectDifference)

        Public Sub New()
        End Sub

        ''' <summary>Reads the differences from a file the compare wrote.</summary>
        Public Sub New(ByVal pstrFile As String)
            Dim lobjFile As New XmlDocument()
            lobjFile.Load(pstrFile)
            ContainerProperties = New Hashtable()
            For Each lobjAttribute As XmlAttribute In lobjFile.DocumentElement.Attributes
                ContainerProperties(lobjAttribute.Name) = lobjAttribute.Value
            Next
            For Each lobjItem As XmlElement In lobjFile.DocumentElement.ChildNodes.OfType(Of XmlElement)()
                Dim lobjDifference As New ObjectDifference() With {.ClassDefinitionUID = lobjItem.Name}
                For Each lobjInterface As XmlElement In lobjItem.ChildNodes.OfType(Of XmlElement)()
                    Dim lobjInterfaceDifference As New InterfaceDifference()
                    For Each lobjProperty As XmlElement In lobjInterface.ChildNodes.OfType(Of XmlElement)()
                        lobjInterfaceDifference.Properties(lobjProperty.Name) = New PropertyDifference() With {.Value = lobjProperty.GetAttribute("Value"), .NewValue = lobjProperty.GetAttribute("NewValue")}
                    Next
                    lobjDifference.Interfaces(lobjInterface.Name) = lobjInterfaceDifference
                Next
                Add(lobjDifference)
            Next
        End Sub

        ''' <summary>The container's own attributes.</summary>
        Public Property ContainerProperties As IDictionary

        ''' <summary>
        ''' The load instructions that make the store match: a container with each object in the
        ''' serializer's form, its UID and the file's values of the properties that differ.
        ''' </summary>
        Public Function GetInstructions() As XmlDocument
            Dim lobjInstructions As New XmlDocument()
            Dim lobjContainer As XmlNode = lobjInstructions.AppendChild(lobjInstructions.CreateElement("Container"))
            For Each lobjDifference As ObjectDifference In Me
                Dim lobjItem As XmlNode = lobjContainer.AppendChild(lobjInstructions.CreateElement(lobjDifference.ClassDefinitionUID))
                For Each lobjInterface As DictionaryEntry In lobjDifference.Interfaces
                    Dim lobjElement As XmlElement = DirectCast(lobjItem.AppendChild(lobjInstructions.CreateElement(lobjInterface.Key.ToString())), XmlElement)
                    For Each lobjProperty As DictionaryEntry In DirectCast(lobjInterface.Value, InterfaceDifference).Properties
                        Dim lobjValues As PropertyDifference = DirectCast(lobjProperty.Value, PropertyDifference)
                        lobjElement.SetAttribute(lobjProperty.Key.ToString(), If(lobjValues.NewValue = String.Empty AndAlso lobjProperty.Key.ToString() = "UID", lobjValues.Value, lobjValues.NewValue))
                    Next
                Next
            Next
            Return lobjInstructions
        End Function
    End Class

End Namespace
