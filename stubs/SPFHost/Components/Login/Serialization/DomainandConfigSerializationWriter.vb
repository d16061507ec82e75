' Stand-in for the engineering-data server: writes configurations (and domains) for the login reply
' under the collection and element names given.
Imports SPF.Server.Components.Core.Serialization

Namespace SPF.Server.Components.Login.Serialization

    Public Class DomainandConfigSerializationWriter
        Inherits EFXmlSerializationWriter

        Public Sub New(ByVal pstrCollectionName As String, ByVal pstrElementName As String)
            MyBase.New()
        End Sub
    End Class

End Namespace
