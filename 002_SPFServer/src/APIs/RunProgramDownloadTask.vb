' Queues MMS programs for download through MMSProgramDownloadUtilities. OnDeSerialize reads either
' an Objects list or a single Object, plus the PushAllForMachine, FactoryUID and FileCompressed
' values. OnHandlerBody turns whatever programs were supplied into a dictionary and passes it,
' with those flags, to PushProgramsForDownload. When no program is supplied, the push-all flag is
' forced on. Configuration filtering is disabled for the call and restored afterwards, and any
' failure is wrapped in SPFException 1329 with the original as inner exception.
Imports System.Xml
Imports SPF.Diagnostics
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.DataAccess
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities

Namespace APIs
Public Class RunProgramDownloadTask
    Inherits ServerAPI

    Private mobjScheduler As ISPFScheduler = Nothing
    Private mobjSchedulerTask As ISPFSchedulerTask = Nothing
    ''' <summary>
    ''' Set by the PushAllForMachine node or forced to True in OnHandlerBody when no programs were
    ''' selected.
    ''' </summary>
    Private mbPushAllForMachine As Boolean = False
    Private mbFileCompressed As Boolean = True
    Private mstrFactoryUID As String

    Protected Overrides Sub OnDeSerialize()
        ' A root /Objects node takes precedence over /Object; whichever is present is deserialized
        ' for the handler to read as ObjectCollection or ObjectItem.
        If SPFRequestContext.Instance.Request.SelectSingleNode("/Objects") IsNot Nothing Then
            DeSerializeObjects(SPFRequestContext.Instance.Request.SelectSingleNode("/Objects"))
        ElseIf SPFRequestContext.Instance.Request.SelectSingleNode("/Object") IsNot Nothing Then
            DeSerializeObject(SPFRequestContext.Instance.Request.SelectSingleNode("/Object"))
        End If
        If SPFRequestContext.Instance.Request.SelectSingleNode("/PushAllForMachine") IsNot Nothing Then
            ' The comparison ignores case: "true" or "TRUE" sets the flag, while "yes" or "1"
            ' leaves it False.
            If String.Compare(SPFRequestContext.Instance.Request.SelectSingleNode("/PushAllForMachine").InnerText, "TRUE", True) = 0 Then
                mbPushAllForMachine = True
            End If
        End If
        Dim pxmlRequestHelper As New XMLRequestHelper
        mstrFactoryUID = pxmlRequestHelper.XMLSelectSingleNodeValue("FactoryUID")

        Dim pstrFileCompressed As String = pxmlRequestHelper.XMLSelectSingleNodeValue("FileCompressed")
        ' TryParse sets the result to False when it fails, so it parses into a local first.
        ' A missing or unparsable FileCompressed therefore keeps the default of True.
        Dim pbFileCompressed As Boolean
        If Boolean.TryParse(pstrFileCompressed, pbFileCompressed) Then mbFileCompressed = pbFileCompressed
    End Sub

    Protected Overrides Sub OnHandlerBody()
        Dim pbOldIgnoreConfig As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
        Try
            SPFRequestContext.Instance.IgnoreConfiguration = True
            Dim pDicSelectedPrograms As IObjectDictionary = Nothing
            ' A single deserialized object is preferred over a collection when both are present.
            If ObjectItem IsNot Nothing Then
                pDicSelectedPrograms = New ObjectDictionary()
                pDicSelectedPrograms.Add(ObjectItem.GetObject())
            ElseIf ObjectCollection IsNot Nothing AndAlso ObjectCollection.Count > 0 Then
                pDicSelectedPrograms = ObjectCollection.GetObjects
            End If

            ' With no programs, for example an empty /Objects node, pDicSelectedPrograms stays
            ' Nothing or empty and the push-all flag is switched on.
            If pDicSelectedPrograms Is Nothing OrElse pDicSelectedPrograms.Count < 1 Then
                mbPushAllForMachine = True
            End If

            Dim putility As MMSProgramDownloadUtilities = New MMSProgramDownloadUtilities
            putility.FileCompressed = mbFileCompressed
            ' The second argument is fixed at True; the factory UID is passed through exactly as
            ' read from the request.
            putility.PushProgramsForDownload(pDicSelectedPrograms, True, mbPushAllForMachine, mstrFactoryUID)

        Catch ex As Exception
            ' Any failure is rethrown as SPFException 1329, with the original exception kept as
            ' the inner exception.
            Throw New SPF.Server.SPFException(1329, "There was an error validating the objects", ex)
        Finally
            SPFRequestContext.Instance.IgnoreConfiguration = pbOldIgnoreConfig
        End Try
    End Sub

    Protected Overrides Sub OnSerialize()
        Dim pnodReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
    End Sub


End Class

End Namespace
