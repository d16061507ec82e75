' Starts the file download for one product revision, either directly or as a scheduler task, and
' replies with a status word. OnDeSerialize requires ProductID and ProductRevision and reads the
' optional SaveDownloadFiles and RunAsSchedulerTask flags. OnHandlerBody resolves the revision
' with TCIntCommonUtilities and passes it to TCIntFileUtilities, all inside one transaction.
' OnSerialize writes the status as the text of a Reply element.
Imports System.Web
Imports System.Xml
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Utilities

Namespace SPF.Server.APIs
    Public Class MMSPcDmisCADConversion
        Inherits ServerAPI
        Private mstrProductID As String = ""
        Private mstrProductRevision As String = ""
        Private mbSaveDownloadFiles As Boolean = False
        Private mbRunAsSchedulerTask As Boolean = False
        ''' <summary>
        ''' Starts True and is the value OnSerialize turns into Successful or Error.
        ''' </summary>
        Private mbSuccessfulStatus As Boolean = True

        Protected Overrides Sub OnDeSerialize()
            Dim objHelper As New XMLRequestHelper

            mstrProductID = objHelper.XMLSelectSingleNodeValue("ProductID")
            If String.IsNullOrWhiteSpace(mstrProductID) Then
                Throw New Exception("Product ID is not provided in the server request for MMSPcDmisCADConversion")
            End If
            mstrProductRevision = objHelper.XMLSelectSingleNodeValue("ProductRevision")
            If String.IsNullOrWhiteSpace(mstrProductRevision) Then
                Throw New Exception("ProductRevision is not provided in the server request for MMSPcDmisCADConversion")
            End If
            ' Each flag stays False unless its node holds text Boolean.TryParse accepts, such as
            ' true or False.
            If Not String.IsNullOrEmpty(objHelper.XMLSelectSingleNodeValue("SaveDownloadFiles")) Then Boolean.TryParse(objHelper.XMLSelectSingleNodeValue("SaveDownloadFiles"), mbSaveDownloadFiles)
            If Not String.IsNullOrEmpty(objHelper.XMLSelectSingleNodeValue("RunAsSchedulerTask")) Then Boolean.TryParse(objHelper.XMLSelectSingleNodeValue("RunAsSchedulerTask"), mbRunAsSchedulerTask)
        End Sub


        Protected Overrides Sub OnHandlerBody()
            Try
                ' The lookup and the download call share one transaction, committed only after the
                ' download call returns.
                SPFRequestContext.Instance.Transaction.Begin()
                Me.BaseItem = TCIntCommonUtilities.GetAssemblyByProductIDAndRevision(mstrProductID, mstrProductRevision)

                If Me.BaseItem IsNot Nothing Then
                    Dim objFileUtils As New TCIntFileUtilities
                    ' A direct run passes True as the third argument, while the scheduler variant
                    ' takes only the item and the save flag.
                    If Not mbRunAsSchedulerTask Then
                        objFileUtils.RunTCFileDownloadTask(BaseItem, mbSaveDownloadFiles, True)
                    Else
                        objFileUtils.RunTCFileDownloadTaskAsSchedulerTask(BaseItem, mbSaveDownloadFiles)
                    End If

                Else
                    ' Thrown inside the Try, so a revision that was not found is also reported
                    ' through the wrapped exception below.
                    Throw New Exception("Failed to find product revision, Product ID = " & mstrProductID & " Product Revision = " & mstrProductRevision)
                End If

                SPFRequestContext.Instance.Transaction.Commit()

            Catch ex As Exception
                ' Every failure, including a revision that was not found, rolls back an open
                ' transaction. It is then rethrown as SPFException with the original as the inner
                ' exception, so callers see one error type.
                If SPFRequestContext.Instance.Transaction.InTransaction Then SPFRequestContext.Instance.Transaction.Rollback()
                Throw New SPFException(1329L, "There was an error updating the database", ex)
            End Try

        End Sub

        Protected Overrides Sub OnSerialize()
            DisableSerializationOfModifiedItems = True
            Dim replyNode As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
            If mbSuccessfulStatus Then
                replyNode.InnerText = "Successful"
            Else
                replyNode.InnerText = "Error"
            End If
        End Sub
    End Class
End Namespace
