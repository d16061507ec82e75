' Returns the programs linked to one factory. Deserialization requires a FactoryUID, and the
' handler looks that factory up in the SPFREFERENCE domain. The End2 objects of its
' MMSFactoryPrograms relationships go into the inherited BaseDictionary. Serialization writes,
' under a Reply element, only the items that MMSCommonUtilities.GetAccessibleItems keeps.
Imports System.Xml
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Utilities
Imports SPF.Server.Context
Imports SPF.Server.Schema.Helpers
Imports SPF.Diagnostics
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface.Generated
Namespace APIs
Public Class MMSFactoryGetRoutines
    Inherits ServerAPI
    Private mstrFactoryUID As String = ""

    Protected Overrides Sub OnDeSerialize()
        Dim objRequestHelper As New XMLRequestHelper
        mstrFactoryUID = objRequestHelper.XMLSelectSingleNodeValue("FactoryUID")
        ' An empty value and a missing node both stop the request here, because in VB comparing
        ' Nothing to "" yields True.
        If mstrFactoryUID = "" Then
            Throw New Exception("Factory UID is not provided in the request for MMSGetManagePageData")
        End If
    End Sub

    Protected Overrides Sub OnHandlerBody()
        Try
            Dim sw As New Timers.StopWatch
            sw.Start()

            Dim mobjFactory As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain(mstrFactoryUID, "SPFREFERENCE")
            ' If no factory matches the UID, BaseDictionary is left as it was and serialization
            ' still runs on it.
            If mobjFactory IsNot Nothing Then
                BaseDictionary = mobjFactory.GetEnd1Relationships.GetRels("MMSFactoryPrograms").GetEnd2s()
            End If

        Catch ex As Exception
            Tracing.Error(TracingTypes.CoreServerModulesL2, ex)
            Throw ex
        End Try
    End Sub

    Protected Overrides Sub OnSerialize()
        Dim objReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
        ' Filtering happens only at output, so the collection built by the handler stays
        ' unfiltered.
        objReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(SPFRequestContext.Instance.Serializer.Serialize(MMSCommonUtilities.GetAccessibleItems(BaseDictionary), New EFXmlSerializationWriter), True))
    End Sub
End Class
End Namespace
