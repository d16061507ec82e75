' Stand-in for the engineering-data server: the API that returns the object of a UID in a domain
' (request elements UID and DomainUID; the reply holds the object as the serializer writes it).
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Utilities

Namespace SPF.Server.Components.Core.APIs

    Public Class GetObjByUIDAndDomain
        Inherits ServerAPI

        Private mstrUID As String
        Private mstrDomainUID As String

        Protected Overrides Sub OnDeSerialize()
            Dim lobjRequest As New XMLRequestHelper()
            mstrUID = lobjRequest.XMLSelectSingleNodeValue("UID")
            mstrDomainUID = lobjRequest.XMLSelectSingleNodeValue("DomainUID")
        End Sub

        Protected Overrides Sub OnHandlerBody()
            BaseItem = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain(mstrUID, mstrDomainUID)
        End Sub

        Protected Overrides Sub OnSerialize()
            Dim lobjReply As System.Xml.XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
            lobjReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(SPFRequestContext.Instance.Serializer.Serialize(BaseItem, New EFXmlSerializationWriter()), True))
        End Sub
    End Class

End Namespace
