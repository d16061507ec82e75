' Stand-in for the engineering-data server: the base of every server API. The server runs a request
' by reading it (OnDeSerialize), doing the work (OnHandlerBody) and writing the reply (OnSerialize).
Imports System.Xml
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Components.Core.APIs

    ''' <summary>The object a request names (an &lt;Object&gt; element read by DeSerializeObject).</summary>
    Public Class RequestObjectItem
        Private ReadOnly mobjObject As IObject

        Friend Sub New(ByVal pobjObject As IObject)
            mobjObject = pobjObject
        End Sub

        Public Function GetObject() As IObject
            Return mobjObject
        End Function
    End Class

    ''' <summary>The objects a request names (an &lt;Objects&gt; element read by DeSerializeObjects).</summary>
    Public Class RequestObjectCollection
        Private ReadOnly mcolObjects As IObjectDictionary

        Friend Sub New(ByVal pcolObjects As IObjectDictionary)
            mcolObjects = pcolObjects
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mcolObjects.Count
            End Get
        End Property

        Public Function GetObjects() As IObjectDictionary
            Return mcolObjects
        End Function
    End Class

    Public MustInherit Class ServerAPI

        ''' <summary>The object read from the request, if any.</summary>
        Protected Property ObjectItem As RequestObjectItem

        ''' <summary>The objects read from the request, if any.</summary>
        Protected Property ObjectCollection As RequestObjectCollection

        ''' <summary>The objects the API returns.</summary>
        Protected Property BaseDictionary As IObjectDictionary

        ''' <summary>The object the API returns.</summary>
        Protected Property BaseItem As IObject

        ''' <summary>True leaves the objects this request changed out of the reply.</summary>
        Protected Property DisableSerializationOfModifiedItems As Boolean

        ''' <summary>Runs the three steps of the API in order.</summary>
        Public Sub Execute()
            OnDeSerialize()
            OnHandlerBody()
            OnSerialize()
        End Sub

        Protected Overridable Sub OnDeSerialize()
        End Sub

        Protected Overridable Sub OnHandlerBody()
        End Sub

        Protected Overridable Sub OnSerialize()
        End Sub

        ''' <summary>
        ''' Reads the object of an &lt;Object&gt; element (holding one object as the serializer writes
        ''' it, or itself holding the IObject element) into ObjectItem; no element gives Nothing.
        ''' </summary>
        Protected Sub DeSerializeObject(ByVal pobjNode As XmlNode)
            ObjectItem = Nothing
            If pobjNode Is Nothing Then Return
            Dim lobjElement As XmlElement = pobjNode.ChildNodes.OfType(Of XmlElement)().FirstOrDefault()
            If lobjElement Is Nothing Then Return
            If lobjElement.Name = "IObject" Then lobjElement = DirectCast(pobjNode, XmlElement)
            ObjectItem = New RequestObjectItem(ReadObject(lobjElement))
        End Sub

        ''' <summary>Reads the objects of an element holding objects as the serializer writes them (an &lt;Objects&gt; element) into ObjectCollection.</summary>
        Protected Sub DeSerializeObjects(ByVal pobjNode As XmlNode)
            Dim lcolObjects As New ObjectDictionary()
            If pobjNode IsNot Nothing Then
                For Each lobjElement As XmlElement In pobjNode.ChildNodes.OfType(Of XmlElement)()
                    lcolObjects.Add(ReadObject(lobjElement))
                Next
            End If
            ObjectCollection = New RequestObjectCollection(lcolObjects)
        End Sub

        ''' <summary>
        ''' The object an element names: the stored object of its OBID, or of its UID (in its domain,
        ''' when it gives one); when the store holds none, an object made from the element's values
        ''' (not stored).
        ''' </summary>
        Private Shared Function ReadObject(ByVal pobjElement As XmlElement) As IObject
            Dim lobjIdentity As XmlElement = TryCast(pobjElement.SelectSingleNode("IObject"), XmlElement)
            If lobjIdentity IsNot Nothing Then
                Dim lobjStored As IObject = Nothing
                If lobjIdentity.HasAttribute("OBID") Then lobjStored = SPF.Server.DataAccess.SPFStore.Current.GetByOBID(lobjIdentity.GetAttribute("OBID"))
                If lobjStored Is Nothing AndAlso lobjIdentity.HasAttribute("UID") Then
                    lobjStored = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain(lobjIdentity.GetAttribute("UID"), lobjIdentity.GetAttribute("DomainUID"))
                End If
                If lobjStored IsNot Nothing Then Return lobjStored
            End If
            Return SPF.Server.Utilities.GeneralUtilities.InstantiateObject(pobjElement)
        End Function

    End Class

End Namespace
