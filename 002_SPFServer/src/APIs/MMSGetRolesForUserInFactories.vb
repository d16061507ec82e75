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
    ''' Returns the roles a user holds across several factory configuration objects. OnDeSerialize
    ''' takes the user UID, falling back to the logged-in user when none is sent, and hands the
    ''' request's /Objects node to DeSerializeObjects. OnHandlerBody walks the objects in
    ''' ObjectCollection and gathers the user's valid roles for each one into BaseDictionary.
    ''' OnSerialize writes BaseDictionary under a Reply element.
    ''' </summary>
    Public Class MMSGetRolesForUserInFactories
        Inherits ServerAPI

#Region "Variables"
        Private mstrUserUID As String = ""
#End Region

#Region "Override Methods"
        Protected Overrides Sub OnDeSerialize()

            Dim lobjXMLHelper As XMLRequestHelper = New XMLRequestHelper
            mstrUserUID = lobjXMLHelper.XMLSelectSingleNodeValue("UserUID")
            If mstrUserUID = "" Then
                ' An empty or missing UserUID means the roles are computed for the logged-in user.
                mstrUserUID = SPFRequestContext.Instance.LoginUser.UID
            End If

            'Configuration object data
            If SPFRequestContext.Instance.Request.SelectSingleNode("/Objects") Is Nothing Then
                Throw New Exception("Factory objects are not passed in the request")
            End If
            ' /Objects is an absolute XPath, so it matches only when Objects is the root element
            ' of the request document; otherwise the check above throws.
            DeSerializeObjects(SPFRequestContext.Instance.Request.SelectSingleNode("/Objects"))

        End Sub

        Protected Overrides Sub OnHandlerBody()
            Try
                ' The user is resolved once by UID in the ADMIN domain, outside the loop, and the
                ' same user object is reused for every factory.
                Dim lobjUserObj As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain(mstrUserUID, "ADMIN")

                Dim lobjStopWatch As New System.Diagnostics.Stopwatch()
                lobjStopWatch.Start()
                ' BaseDictionary starts empty and each factory's roles are appended with AddRange,
                ' so the result combines the roles from all factories; a role valid in two
                ' factories is passed to AddRange twice.
                BaseDictionary = New ObjectDictionary
                For Each lobjObj As IObject In ObjectCollection.GetObjects()
                    ' Each request object is read through its ISPFConfigurationItem interface,
                    ' which GetValidRolesForConfig takes as the configuration to check.
                    Dim lobjConfigItem As ISPFConfigurationItem = DirectCast(lobjObj.Interfaces.Item("ISPFConfigurationItem"), ISPFConfigurationItem)
                    Dim lcolRoles As IObjectDictionary = DirectCast(lobjUserObj.Interfaces.Item("ISPFUser"), ISPFUser).GetValidRolesForConfig(lobjConfigItem)
                    BaseDictionary.AddRange(lcolRoles)
                Next
                lobjStopWatch.Stop()
                ' The traced time covers the whole loop over factories and is formatted as a
                ' TimeSpan string.
                Diagnostics.Tracing.Info(Diagnostics.TracingTypes.MMS, "Time to run MMSGetRolesForUserInFactories: " + lobjStopWatch.Elapsed.ToString)
            Catch lex As Exception
                ' A bare Throw rethrows the original exception with its stack trace intact.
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
