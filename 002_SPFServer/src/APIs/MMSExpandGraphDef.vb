' Expands a graph definition from starting objects sent in the request and returns the expanded
' result. OnDeSerialize takes the starting objects from an /Objects node or a single /Object node,
' along with the graph definition UID and two flags. OnHandlerBody looks those objects up again in
' the database, registers them as expansion roots, runs the expansion and keeps the result in a
' field that OnSerialize writes out. The request-wide IgnoreConfiguration setting is changed only
' while the handler body runs and is then put back.
Imports System
Imports System.Xml
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities

Namespace APIs
    Public Class MMSExpandGraphDef
        Inherits ServerAPI

#Region "Private Variables"
        Private mbIgnoreConfig As Boolean = False
        Private mstrGraphDefUID As String
        Private mbIncludeRel As Boolean = False
        Private mcolResults As StructuredObjectCollection
#End Region

#Region ".Net components generated code"
#End Region

#Region "Constructor"
#End Region

#Region "Finalizer"
#End Region

#Region "Constants"
#End Region

#Region "Enumerations"
#End Region

#Region "Properties"
#End Region

#Region "Private Methods"
#End Region

#Region "API Methods"
#End Region

#Region "Friend Methods"
#End Region

#Region "Overrides"
        Protected Overrides Sub OnDeSerialize()
            ' /Objects takes precedence, and /Object is read only when no /Objects node exists;
            ' with neither, the handler body starts from no objects.
            If SPFRequestContext.Instance.Request.SelectSingleNode("/Objects") IsNot Nothing Then
                DeSerializeObjects(SPFRequestContext.Instance.Request.SelectSingleNode("/Objects"))
            ElseIf SPFRequestContext.Instance.Request.SelectSingleNode("/Object") IsNot Nothing Then
                DeSerializeObject(SPFRequestContext.Instance.Request.SelectSingleNode("/Object"))
            End If

            ' Get the request node for processing
            Dim lobjXMLRequest As XMLRequestHelper = New XMLRequestHelper

            mstrGraphDefUID = lobjXMLRequest.XMLSelectSingleNodeValue("GraphDefUID")
            Dim lstrIgnoreConfig As String = lobjXMLRequest.XMLSelectSingleNodeValue("IgnoreConfig")
            ' Boolean.TryParse overwrites the field with False when the text is missing or not a
            ' boolean, so "TRUE" gives True but "yes" or an empty value gives False.
            Boolean.TryParse(lstrIgnoreConfig, mbIgnoreConfig)

            Dim lstrInclueRel As String = lobjXMLRequest.XMLSelectSingleNodeValue("IncludeRel")
            Boolean.TryParse(lstrInclueRel, mbIncludeRel)
        End Sub


        Protected Overrides Sub OnHandlerBody()
            ' Saved so the Finally block can restore it whatever happens during the expansion.
            Dim lblnIgnoreConfig As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
            'set ignore config per request
            SPFRequestContext.Instance.IgnoreConfiguration = mbIgnoreConfig
            Try
                Dim lcolResults As StructuredObjectCollection
                Try
                    lcolResults = New StructuredObjectCollection()
                    If ObjectCollection IsNot Nothing AndAlso ObjectCollection.Count > 0 Then
                        Dim lcolUIDs As List(Of String) = New List(Of String)
                        Dim lstrDomainUID As String = String.Empty
                        For Each lobjObject As IObject In ObjectCollection.GetObjects()
                            lcolUIDs.Add(lobjObject.UID)
                            ' Overwritten on every pass, so the query uses the domain of the last
                            ' object in the collection.
                            lstrDomainUID = lobjObject.DomainUID
                        Next
                        ' ArrayList.Adapter wraps the list for the IList-based call without
                        ' copying it.
                        Dim lcolTempResults As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUIDCollection(ArrayList.Adapter(lcolUIDs), lstrDomainUID)
                        lcolResults.AddRange(lcolTempResults)
                    ElseIf ObjectItem IsNot Nothing AndAlso ObjectItem.GetObject IsNot Nothing Then
                        ' Without an object collection, a single /Object may have been sent.
                        Dim lcolFound As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(ObjectItem.GetObject.UID)
                        ' Only the first match is used as a starting object; no match leaves the
                        ' start set empty.
                        If lcolFound IsNot Nothing AndAlso lcolFound.Count > 0 Then
                            lcolResults.Add(lcolFound(0))
                        End If
                    End If

                    ' The expansion call takes no start objects as an argument, so they are handed
                    ' over here first through the query request.
                    SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(lcolResults)

                    mcolResults = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(mstrGraphDefUID, mbIncludeRel)

                Catch ex As Exception
                    Throw ex
                End Try
            Finally
                'reset ignore configuration to original state.
                'NOTE: This property actually belongs to QueryClientService which is per request so
                'this does sound a harmless operation here
                SPFRequestContext.Instance.IgnoreConfiguration = lblnIgnoreConfig
            End Try
        End Sub

        Protected Overrides Sub OnSerialize()
            Dim lobjResponseHeader As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

            ' Get the response node for processing
            Dim lxmlEle As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(mcolResults, New ExpandGraphSerializationWriter)

            ' ImportNode with deep set to True copies the whole serialized subtree into the
            ' response document, which AppendChild requires for a node created by another
            ' document.
            lobjResponseHeader.AppendChild(SPFRequestContext.Instance.Response.ImportNode(lxmlEle, True))
        End Sub
#End Region
    End Class
End Namespace
