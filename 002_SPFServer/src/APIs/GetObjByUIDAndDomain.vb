Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Utilities
Imports SPF.Diagnostics
Imports SPF.Server.Context

Namespace APIs
    ''' <summary>
    ''' Customizes the core lookup API only in serialization. The parse and handler overrides below
    ''' just call the base class.
    ''' </summary>
    Public Class GetObjByUIDAndDomain
        Inherits SPF.Server.Components.Core.APIs.GetObjByUIDAndDomain

        Protected Overrides Sub OnDeSerialize()
            MyBase.OnDeSerialize()
        End Sub

        Protected Overrides Sub OnHandlerBody()
            MyBase.OnHandlerBody()
        End Sub

        ''' <summary>
        ''' Overriden to return only Reply/Container element.
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub OnSerialize()
            ' With BaseItem set, the base output is used unchanged. Otherwise the response gets a
            ' Reply element holding one empty Container, so the caller still receives a
            ' well-formed reply.
            If Not BaseItem Is Nothing Then
                MyBase.OnSerialize()
            Else
                ' return only Reply/Container node
                Dim nodeReply As Xml.XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
                Dim nodeContainer As Xml.XmlNode = nodeReply.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Container"))
            End If
        End Sub
    End Class

End Namespace
