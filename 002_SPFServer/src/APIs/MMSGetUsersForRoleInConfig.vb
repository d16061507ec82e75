' Expands the users assigned to one or more roles within a factory, or within the configuration
' top when no factory is given. OnDeSerialize reads an optional FactoryUID and hands either a
' single Object or an Objects collection from the request to the base class's deserializers.
' OnHandlerBody turns whichever the base class holds into a dictionary, expands each role's users
' in the chosen factory and merges them. OnSerialize then writes the merged users under Reply.
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Utilities
Imports SPF.Server.Context
Imports SPF.Server.Configuration
Imports SPF.Server.DataAccess
Imports SPF.Server.Components
Imports System.Linq
Imports System.Xml
Imports System.Xml.Serialization

Namespace APIs
    Public Class MMSGetUsersForRoleInConfig
        Inherits ServerAPI

        Private mstrFactoryUID As String = String.Empty
        Private mobjResults As IObjectDictionary = Nothing

#Region "SPF Override Methods"

        Protected Overrides Sub OnDeSerialize()

            Dim objHelper As XMLRequestHelper = New XMLRequestHelper()
            mstrFactoryUID = objHelper.XMLSelectSingleNodeValue("FactoryUID")

            ' A single Object takes precedence, and the Objects collection is read only when no
            ' Object node exists; neither is required.
            If (SPFRequestContext.Instance.Request.SelectSingleNode("/Object") IsNot Nothing) Then
                DeSerializeObject(objHelper.XMLSelectSingleNode("Object"))

            ElseIf (SPFRequestContext.Instance.Request.SelectSingleNode("/Objects") IsNot Nothing) Then
                DeSerializeObjects(objHelper.XMLSelectSingleNode("Objects"))

            End If
        End Sub

        Protected Overrides Sub OnHandlerBody()
            Dim lobjFactory As IObject = Nothing

            ' A FactoryUID that is supplied must resolve to an SPFPlant object; an unknown UID
            ' stops the request instead of falling back to the configuration top.
            If Not String.IsNullOrEmpty(mstrFactoryUID) Then
                lobjFactory = MMSCommonUtilities.GetObjectByUID(mstrFactoryUID, "SPFPlant", "")
                If lobjFactory Is Nothing Then
                    Throw New Exception("Factory UID doesn't exist in the database. UID = " & mstrFactoryUID)
                End If
            End If

            If lobjFactory Is Nothing Then
                lobjFactory = SPFApplicationContext.Instance.ConfigurationTop
            End If

            Dim lobjObjects As IObjectDictionary = Nothing

            ' Read from the base class after OnDeSerialize has passed the request nodes to its
            ' deserializers.
            If (MyBase.ObjectItem IsNot Nothing) Then
                lobjObjects = New ObjectDictionary()
                lobjObjects.Add(MyBase.ObjectItem.GetObject())
            ElseIf (MyBase.ObjectCollection IsNot Nothing AndAlso MyBase.ObjectCollection.Count > 0) Then
                lobjObjects = MyBase.ObjectCollection.GetObjects()
            End If

            mobjResults = New ObjectDictionary()
            If lobjObjects IsNot Nothing Then
                For Each lobjMMSRole In lobjObjects

                    ' Objects without ISPFRole are skipped without error. When there are no roles,
                    ' the Reply holds an empty collection, because mobjResults is created before
                    ' the loop.
                    If lobjMMSRole.Interfaces.Contains("ISPFRole") Then
                        Dim objMMSRole As ISPFRole = CType(lobjMMSRole.Interfaces("ISPFRole"), ISPFRole)
                        Dim lobjUsers As IObjectDictionary = objMMSRole.ExpandUsersInConfig(lobjFactory)
                        mobjResults.AddRange(lobjUsers)
                    End If
                Next
            End If
        End Sub

        Protected Overrides Sub OnSerialize()
            Dim objResponseElement As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

            If (mobjResults IsNot Nothing) Then
                objResponseElement.AppendChild(SPFRequestContext.Instance.Response.ImportNode(SPFRequestContext.Instance.Serializer.Serialize(mobjResults, New EFXmlSerializationWriter), True))
            End If
        End Sub

#End Region

    End Class

End Namespace
