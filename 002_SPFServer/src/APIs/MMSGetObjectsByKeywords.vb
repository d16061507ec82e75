' Finds objects of a requested class that match a list of keywords. OnDeSerialize collects the
' class UID and every Keyword node, OnHandlerBody passes both to
' MMSDBQueryUtilities.MMSGetObjectsByKeywords, and OnSerialize writes any matches under a Reply
' element.
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Schema
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Utilities
Imports SPF.Server.Context
Imports SPF.Server.Configuration
Imports SPF.Server.DataAccess
Imports System.Xml

Namespace APIs
    Public Class MMSGetObjectsByKeywords
        Inherits ServerAPI

        Private mobjKeywords As List(Of String) = Nothing
        Private mstrClassDefUID As String = String.Empty
        ''' <summary>
        ''' Set only by OnHandlerBody and read only by OnSerialize.
        ''' </summary>
        Private mobjObjects As IObjectDictionary = Nothing

#Region "SPF Override Methods"

        Protected Overrides Sub OnDeSerialize()
            Dim objHelper As XMLRequestHelper = New XMLRequestHelper()

            mstrClassDefUID = objHelper.XMLSelectSingleNodeValue("ClassDefUID")
            If String.IsNullOrEmpty(mstrClassDefUID) Then
                Throw New Exception("ClassDefUID is not provided in the request for MMSGetObjectsByKeywords")
            End If

            ' Each Keyword node is kept in request order, repeats included.
            Dim nodeKeyword As XmlNodeList = objHelper.XMLSelectNodes("/Keyword")
            If (nodeKeyword.Count() > 0) Then
                mobjKeywords = New List(Of String)
                For Each objKeyword As XmlNode In nodeKeyword
                    mobjKeywords.Add(objKeyword.InnerText)
                Next
            End If

            ' mobjKeywords stays Nothing when no Keyword node exists, so this check catches both
            ' the missing case and the empty case.
            If mobjKeywords Is Nothing OrElse mobjKeywords.Count < 1 Then
                Throw New Exception("There is no Keyword provided in the request for MMSGetRoutinesByKeywords")
            End If

        End Sub

        Protected Overrides Sub OnHandlerBody()
            Dim objMMSDBQueryUtilities As MMSDBQueryUtilities = New MMSDBQueryUtilities()
            mobjObjects = objMMSDBQueryUtilities.MMSGetObjectsByKeywords(mstrClassDefUID, mobjKeywords)
        End Sub

        Protected Overrides Sub OnSerialize()
            Dim objResponseElement As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

            ' A missing or empty result still produces an empty Reply element rather than an
            ' error.
            If (mobjObjects IsNot Nothing AndAlso mobjObjects.Count > 0) Then
                objResponseElement.AppendChild(SPFRequestContext.Instance.Response.ImportNode(SPFRequestContext.Instance.Serializer.Serialize(mobjObjects, New EFXmlSerializationWriter), True))
            End If
        End Sub

#End Region

    End Class
End Namespace
