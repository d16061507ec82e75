' Server API handler that overrides the deserialize, handler-body and serialize hooks of
' ServerAPI. The handler body saves the request's IgnoreConfiguration flag and restores it in a
' Finally block. Inside, any error is traced and an open transaction is rolled back. The reply is
' a single Reply element appended to the response document. Private helpers query design document
' revisions to copy product IDs onto them, and forward change notifications to
' MMSChangemanagementNotification.
Imports SPF.Diagnostics
Imports SPF.Server.APIs
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Context
Imports SPF.Server.MMS.ChangeManagement
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Namespace SPF.Server.APIs
    Public Class TestTCIntServerAPI
        Inherits ServerAPI

#Region " Public Methods "

        Protected Overrides Sub OnDeSerialize()
        End Sub

        Protected Overrides Sub OnHandlerBody()
            ' Captured before any work so the Finally block can restore the flag even when the
            ' body throws.
            Dim blnIgnoreConfig As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
            Try

                Try

                Catch ex As Exception

                    Tracing.Error(TracingTypes.Framework, ex)
                    ' Rollback is guarded so it runs only while a transaction is still open.
                    If SPFRequestContext.Instance.Transaction.InTransaction Then SPFRequestContext.Instance.Transaction.Rollback()

                End Try

            Finally
                SPFRequestContext.Instance.IgnoreConfiguration = blnIgnoreConfig
            End Try

        End Sub

        Protected Overrides Sub OnSerialize()
            ' The reply carries no data beyond this element, appended directly under the response
            ' document.
            Dim xnMain As System.Xml.XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
        End Sub

#End Region

#Region " Private Methods "
        Private Sub TestAssemblyFunction()
        End Sub

        ''' <summary>
        ''' For each matching revision, the master's original title is copied into ProductID on the
        ''' revision and into MMSProductProductID on the master. The master's title then becomes
        ''' title-name; for example, title "P100" with name "A1" becomes "P100-A1".
        ''' </summary>
        Private Sub SetProductIDOnRevision()
            ' Query criteria build up on the shared request QueryRequest and are used by the
            ' RunByAdvancedQuery call below, so they must be added before it runs.
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "SPFDesignDocRevision")
            SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSExternalProductRevision")
            Dim objResults As SPF.Server.Schema.Collections.IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
            Dim dicTitles As New System.Collections.Generic.Dictionary(Of String, String)

            For Each objObj As SPF.Server.Schema.Interface.Generated.IObject In objResults
                If objObj.ClassDefinitionUID = "SPFDesignDocRevision" Then
                    Dim objRevision As ISPFDocumentRevision = DirectCast(objObj.Interfaces("ISPFDocumentRevision"), ISPFDocumentRevision)
                    Dim objMaster As ISPFDocumentMaster = objRevision.GetDocumentMaster
                    ' The dictionary keeps each master's title from before the rename below, so
                    ' later revisions of the same master still get the original. For example,
                    ' revisions R1 and R2 of master "P100"/"A1": R1 stores "P100" and the master
                    ' becomes "P100-A1", and R2 still receives ProductID "P100", not "P100-A1".
                    Dim blnFirst As Boolean = Not dicTitles.ContainsKey(objMaster.UID)
                    If blnFirst Then dicTitles.Add(objMaster.UID, objMaster.SPFTitle)
                    objRevision.BeginUpdate()
                    objRevision.Interfaces("IMMSExternalProductRevision").Properties("ProductID").SetValue(dicTitles(objMaster.UID))
                    objRevision.FinishUpdate()
                    ' The master is written only on its first encounter, so the name suffix is
                    ' appended once however many revisions it has.
                    If blnFirst Then
                        objMaster.BeginUpdate()
                        objMaster.Interfaces("IMMSExternalProduct", True).Properties("MMSProductProductID").SetValue(objMaster.SPFTitle)
                        objMaster.SPFTitle = objMaster.SPFTitle & "-" & objMaster.Name
                        objMaster.FinishUpdate()
                    End If
                End If
            Next
        End Sub

        Private Sub SendChangeManagerNotification(ByVal pobjImpactedItem As SPF.Server.Schema.Model.StructuredObject)
            Dim objNotificationUtil As MMSChangemanagementNotification = New MMSChangemanagementNotification()
            ' The current item is passed as Nothing; BuildImpactedItemsString does not read that
            ' argument.
            objNotificationUtil.SendChangeManagerNotification(pobjImpactedItem, Nothing)
        End Sub

#End Region


    End Class
End Namespace
