' Stand-in for the engineering-data server: writes configurations (and domains) for the login reply
' under the collection and element names given.
Imports SPF.Server.Components.Core.Serialization

Namespace SPF.Server.Components.Login.Serialization

    Public Class DomainandConfigSerializationWriter
        Inherits EFXmlSerializationWriter

        ''' <summary>Writes the objects under the collection element named, each as an element of the name given.</summary>
        Public Sub New(ByVal pstrCollectionName As String, ByVal pstrElementName As String)
            MyBase.New(False, True, pstrCollectionName)
            ObjectElementName = pstrElementName
        End Sub
    End Class

End Namespace
