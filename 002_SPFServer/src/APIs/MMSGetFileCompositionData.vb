Imports SPF.Server.DataAccess
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Schema
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Components.Core.Schema.Interface.Generated
Imports SPF.Server.Context
Imports SPF.Server.Utilities
Imports SPF.Server.Schema.Model
Imports System.Xml
Imports System.Timers
Imports SPF.Diagnostics
Imports SPF.Server.Schema.Collections

Namespace APIs
''' <summary>
''' Handles a request in three steps that share state through fields. OnDeSerialize reads the class
''' definition UID, OnHandlerBody queries and expands the matching objects into mcolFileCompResult,
''' and OnSerialize writes that collection into the reply.
''' </summary>
Public Class MMSGetFileCompositionData
    Inherits ServerAPI
    Private mstrGraphDefUIDForData As String = "DGD_MMSFileCompositionGraph"
    Private mcolFileCompResult As StructuredObjectCollection
    Private mstrClassDefUID As String

    Protected Overrides Sub OnDeSerialize()
        Dim objXMLRequestHelper As New XMLRequestHelper()
        ' No check is made for a missing ClassDefUID; whatever value comes back is used directly
        ' as the ObjDefUID filter value.
        mstrClassDefUID = objXMLRequestHelper.XMLSelectSingleNodeValue("ClassDefUID")
    End Sub

    Protected Overrides Sub OnHandlerBody()
        Try
            Dim objTimer As New StopWatch()
            objTimer.Start()
            ' The query is filtered by ObjDefUID and the ISPFFileComposition interface, so the
            ' wildcard name in RunByName("*") lets every name pass those filters.
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", mstrClassDefUID)
            SPFRequestContext.Instance.QueryRequest.AddQueryInterface("ISPFFileComposition")
            Dim objCompax As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName("*")
            ' When nothing matches, mcolFileCompResult stays Nothing and no timing is logged;
            ' OnSerialize then substitutes an empty collection.
            If objCompax.Count > 0 Then
                Dim objCol As New StructuredObjectCollection()
                objCol.AddRange(objCompax)
                SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(objCol)
                ' The matched objects are queued with AddObjectsToExpand, then expanded through
                ' the file composition graph definition; the expanded tree becomes the result.
                mcolFileCompResult = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(mstrGraphDefUIDForData, True)
                objTimer.Stop()
                Tracing.Info(TracingTypes.Application, "Time elapsed for Server API MMSGetFileCompositionData: " & objTimer.ToString)
            End If
        Catch ex As Exception
            Tracing.Error(TracingTypes.Application, ex)
            Throw ex
        End Try
    End Sub

    Protected Overrides Sub OnSerialize()
        Dim objReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
        If mcolFileCompResult Is Nothing Then
            mcolFileCompResult = New StructuredObjectCollection()
        End If

        Dim objFileComposition As XmlElement
        Dim objFileWriter As MMSReporlSerializationWriter = New MMSReporlSerializationWriter("")
        ' The writer is told to leave out SPFFileType and SPFVault objects from the serialized
        ' output.
        objFileWriter.AddExcludedClass("SPFFileType")
        objFileWriter.AddExcludedClass("SPFVault")
        objFileComposition = SPFRequestContext.Instance.Serializer.Serialize(mcolFileCompResult, objFileWriter)
        ' ImportNode with deep = True copies the serialized element and all its children into the
        ' Response document, so it can be appended under Reply.
        objReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(objFileComposition, True))
    End Sub
End Class
End Namespace
