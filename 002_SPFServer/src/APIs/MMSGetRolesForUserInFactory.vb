Imports SPF.Server.DataAccess
Imports SPF.Server.Components
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities
Imports SPF.Server.Context

Namespace APIs
    ''' <summary>
    ''' Returns the roles one user may hold for a single configuration item. OnDeSerialize requires
    ''' both a user UID and a configuration UID. OnHandlerBody resolves the configuration in the
    ''' SPFREFERENCE domain and the user in the ADMIN domain, then asks the user's ISPFUser
    ''' interface for the valid roles. OnSerialize writes the resulting BaseDictionary under a Reply
    ''' element.
    ''' </summary>
    Public Class MMSGetRolesForUserInFactory
        Inherits ServerAPI

#Region "Variables"
        Private mstrUserUID As String = ""
        Private mstrConfigUID As String = ""
#End Region

#Region "Override Methods"
        Protected Overrides Sub OnDeSerialize()

            Dim lobjXMLHelper As XMLRequestHelper = New XMLRequestHelper
            ' Unlike MMSGetRolesForUserInFactories, an empty UserUID does not fall back to the
            ' logged-in user; it is rejected.
            mstrUserUID = lobjXMLHelper.XMLSelectSingleNodeValue("UserUID")
            If mstrUserUID = "" Then
                Throw New Exception("User UID is not provided in the request")
            End If

            mstrConfigUID = lobjXMLHelper.XMLSelectSingleNodeValue("ConfigUID")
            If mstrConfigUID = "" Then
                Throw New Exception("Configuration UID is not provided in the request")
            End If

        End Sub

        Protected Overrides Sub OnHandlerBody()
            Try
                Dim lobjConfigObj As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain(mstrConfigUID, "SPFREFERENCE")

                Dim lobjUserObj As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain(mstrUserUID, "ADMIN")
                ' The dictionary returned for this configuration becomes BaseDictionary unchanged,
                ' and OnSerialize writes it out.
                BaseDictionary = DirectCast(lobjUserObj.Interfaces.Item("ISPFUser"), ISPFUser).GetValidRolesForConfig(DirectCast(lobjConfigObj.Interfaces.Item("ISPFConfigurationItem"), ISPFConfigurationItem))

            Catch lex As Exception
                Throw
            End Try
        End Sub

        Protected Overrides Sub OnSerialize()
            Dim lnodeReply As Xml.XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
            Dim lnodeData As System.Xml.XmlElement = SPFRequestContext.Instance.Serializer.Serialize(BaseDictionary, New EFXmlSerializationWriter())
            lnodeReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(lnodeData, True))

        End Sub
#End Region

    End Class
End Namespace
