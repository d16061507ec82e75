' Stand-in for the engineering-data server: the serializer that writes objects and object trees as
' the XML of a reply, and the writers that decide what is written. The project's writers derive from
' EFXmlSerializationWriter and write through its WriteStartElement/WriteAttribute/WriteEndElement.
Imports System.Xml
Imports SPF.Server.Schema.Model

Namespace SPF.Server.Components.Core.Serialization

    Public Class Serializer
        ''' <summary>Writes the objects or object tree with the writer and returns the element written.</summary>
        Public Function Serialize(ByVal pobjItems As Object, ByVal pobjWriter As EFXmlSerializationWriter) As XmlElement
            Throw New NotImplementedException("Serializer.Serialize: requests (issue 6)")
        End Function
    End Class

    Public Class EFSerializerEventArgs
        Inherits EventArgs
    End Class

    Public Class EFXmlSerializationWriter
        Private ReadOnly mobjDocument As New XmlDocument()
        Private ReadOnly mcolOpen As New Stack(Of XmlNode)

        Public Sub New()
            mcolOpen.Push(mobjDocument)
        End Sub

        Public Sub New(ByVal pstrColumnSetName As String)
            Me.New()
        End Sub

        Public Sub New(ByVal pstrCollectionName As String, ByVal pstrColumnSetName As String, ByVal pblnIncludeRels As Boolean)
            Me.New()
        End Sub

        Public Sub New(ByVal pblnIncludeRels As Boolean, ByVal pblnIncludeProperties As Boolean)
            Me.New()
        End Sub

        Public Sub New(ByVal pblnIncludeRels As Boolean, ByVal pblnIncludeProperties As Boolean, ByVal pstrCollectionName As String)
            Me.New()
        End Sub

        ''' <summary>What has been written so far.</summary>
        Friend ReadOnly Property Document As XmlDocument
            Get
                Return mobjDocument
            End Get
        End Property

        Protected Sub WriteStartElement(ByVal pstrName As String)
            Dim lobjElement As XmlElement = mobjDocument.CreateElement(pstrName)
            mcolOpen.Peek().AppendChild(lobjElement)
            mcolOpen.Push(lobjElement)
        End Sub

        Protected Sub WriteAttribute(ByVal pstrName As String, ByVal pstrValue As String)
            DirectCast(mcolOpen.Peek(), XmlElement).SetAttribute(pstrName, pstrValue)
        End Sub

        Protected Sub WriteEndElement()
            mcolOpen.Pop()
        End Sub

        ''' <summary>Writes one level of an object tree.</summary>
        Protected Overridable Sub WriteStructureLevel(ByVal pobjStructure As StructuredObjectCollection)
            Throw New NotImplementedException("EFXmlSerializationWriter.WriteStructureLevel: requests (issue 6)")
        End Sub

        ''' <summary>Writes the extra values of an object.</summary>
        Protected Overridable Sub WriteDynProperties(ByRef pobjProperties As DynamicCollection, ByVal e As EFSerializerEventArgs)
            Throw New NotImplementedException("EFXmlSerializationWriter.WriteDynProperties: requests (issue 6)")
        End Sub
    End Class

    ''' <summary>Writes the object trees of a graph expansion.</summary>
    Public Class ExpandGraphSerializationWriter
        Inherits EFXmlSerializationWriter
    End Class

End Namespace
