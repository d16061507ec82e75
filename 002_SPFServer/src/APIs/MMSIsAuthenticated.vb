Imports System.ServiceModel
Imports System.Web
Imports SPF.Server.Components.Core
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities
Imports SPF.Diagnostics
Imports System.Xml
Imports System.Web.Services.Protocols

Namespace APIs

    Public Class MMSIsAuthenticated

#Region "  Methods  "

        Inherits ServerAPI

        ''' <summary>
        ''' Boolean authentication result, written to the reply as its ToString text, "True" or
        ''' "False".
        ''' </summary>
        Private mstrIsAuthenticated As Boolean
        ''' <summary>
        ''' Authentication type of the request user; left empty for requests on the local address
        ''' checked in OnHandlerBody.
        ''' </summary>
        Private mstrAuthType As String
        Private mstrAuthName As String

        Protected Overrides Sub OnDeSerialize()

        End Sub

        Protected Overrides Sub OnHandlerBody()

            ' Requests whose absolute URI starts with this fixed local prefix are always reported
            ' as not authenticated, with an empty type, while the identity name is still returned.
            If SPFRequestContext.Instance.RequestUrl.AbsoluteUri.StartsWith("http://localhost:1500") Then

                mstrAuthType = String.Empty
                mstrAuthName = SPFRequestContext.Instance.RequestUser.Identity.Name
                mstrIsAuthenticated = False
            Else


                ' For all other requests, the three values are copied from the request user's
                ' identity without change.
                mstrAuthType = SPFRequestContext.Instance.RequestUser.Identity.AuthenticationType
                mstrAuthName = SPFRequestContext.Instance.RequestUser.Identity.Name
                mstrIsAuthenticated = SPFRequestContext.Instance.RequestUser.Identity.IsAuthenticated

            End If

        End Sub

        Protected Overrides Sub OnSerialize()

            ' The reply has three elements in a fixed order: IsAuthenticated, AuthenticationType
            ' and IdentityName.
            Dim xmlElementReply As System.Xml.XmlElement = SPFRequestContext.Instance.Response.CreateElement("Reply")
            SPFRequestContext.Instance.Response.AppendChild(xmlElementReply)

            Dim xmlelement As XmlElement
            xmlelement = SPFRequestContext.Instance.Response.CreateElement("IsAuthenticated")
            xmlelement.InnerText = mstrIsAuthenticated.ToString
            xmlElementReply.AppendChild(xmlelement)

            xmlelement = SPFRequestContext.Instance.Response.CreateElement("AuthenticationType")
            xmlelement.InnerText = mstrAuthType
            xmlElementReply.AppendChild(xmlelement)


            xmlelement = SPFRequestContext.Instance.Response.CreateElement("IdentityName")
            xmlelement.InnerText = mstrAuthName
            xmlElementReply.AppendChild(xmlelement)

        End Sub

#End Region ' Methods

    End Class

End Namespace
