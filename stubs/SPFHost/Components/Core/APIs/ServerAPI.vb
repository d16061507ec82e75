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

        ''' <summary>Reads the object of an &lt;Object&gt; element into ObjectItem.</summary>
        Protected Sub DeSerializeObject(ByVal pobjNode As XmlNode)
            Throw New NotImplementedException("ServerAPI.DeSerializeObject: requests (issue 6)")
        End Sub

        ''' <summary>Reads the objects of an &lt;Objects&gt; element into ObjectCollection.</summary>
        Protected Sub DeSerializeObjects(ByVal pobjNode As XmlNode)
            Throw New NotImplementedException("ServerAPI.DeSerializeObjects: requests (issue 6)")
        End Sub

    End Class

End Namespace
