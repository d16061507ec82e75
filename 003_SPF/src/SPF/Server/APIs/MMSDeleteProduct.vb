' Deletes a product either whole or by selected revisions, reusing the deletion helpers of
' MMSDeleteObject. OnDeSerialize reads a product ID, the three include flags and any RevisionUID
' nodes. Inside one transaction, OnHandlerBody either deletes the first part master found for the
' product through DeletePartMaster, or loads the listed revisions from the SPFAUTHORING domain and
' deletes them through DeletePartRevisions. Failures are rolled back, logged and rethrown, and the
' reply is an empty Reply element.
Imports SPF.Utilities
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities

Namespace SPF.Server.APIs
Public Class MMSDeleteProduct
    Inherits MMSDeleteObject
    Private mstrProductID As String = ""
    ''' <summary>
    ''' The base class's flag fields are private, so these separate copies hold the values that this
    ''' class parses and passes to the inherited helpers.
    ''' </summary>
    Private mbIncludePlans As Boolean = False
    Private mbIncludeRoutines As Boolean = False
    Private mbIncludeProdDocs As Boolean = False
    ''' <summary>
    ''' Maps each requested revision UID to its domain UID. It stays Nothing when there is no
    ''' RevisionUID node, and that selects whole-product deletion.
    ''' </summary>
    Private mcolRevisionUIDs As SortedList = Nothing
    Private mcolDomainUIDs As SortedList = Nothing
    Private mstrTransition As String

    Protected Overrides Sub OnDeSerialize()
        Dim objXMLHelper As New XMLRequestHelper
        mstrProductID = objXMLHelper.XMLSelectSingleNodeValue("ProductID")
        Dim sValue As String = objXMLHelper.XMLSelectSingleNodeValue("IncludePlans")
        Boolean.TryParse(sValue, mbIncludePlans)
        sValue = objXMLHelper.XMLSelectSingleNodeValue("IncludeRoutines")
        Boolean.TryParse(sValue, mbIncludeRoutines)
        sValue = objXMLHelper.XMLSelectSingleNodeValue("IncludeProdDocs")
        Boolean.TryParse(sValue, mbIncludeProdDocs)
        If SPFRequestContext.Instance.Request.SelectNodes("/RevisionUID").Count > 0 Then
            mcolRevisionUIDs = New SortedList
            mcolDomainUIDs = New SortedList
            For Each objRevisionNode As Xml.XmlNode In SPFRequestContext.Instance.Request.SelectNodes("/RevisionUID")
                ' Every revision is looked up in the SPFAUTHORING domain. SortedList.Add throws
                ' ArgumentException if the same revision UID appears twice.
                mcolRevisionUIDs.Add(objRevisionNode.InnerText, "SPFAUTHORING")

                If Not mcolDomainUIDs.ContainsKey("SPFAUTHORING") Then

                    mcolDomainUIDs.Add("SPFAUTHORING", "SPFAUTHORING")
                End If
            Next
        End If
        mstrTransition = objXMLHelper.XMLSelectSingleNodeValue("DeleteTransition")
    End Sub

    Protected Overrides Sub OnHandlerBody()
        Try
            SPFRequestContext.Instance.Transaction.Begin()
            If mcolRevisionUIDs Is Nothing Then
                'When using get thin client mode and doing deep delete there is no revision UID.
                'All revisions of a specific part need to be delete.
                Dim objParts As Schema.Collections.IObjectDictionary = TCIntCommonUtilities.GetParts(mstrProductID, String.Empty)
                Dim objEnumerator As Schema.Collections.IObjectEnumerator = objParts.GetEnumerator
                While objEnumerator.MoveNext
                    ' Only the first SPFDesignDocMaster among the parts is deleted; Exit While
                    ' stops the scan after it.
                    If objEnumerator.Value.ClassDefinitionUID = "SPFDesignDocMaster" Then
                        Dim objCADFiles As List(Of String) = Nothing
                        Dim pobjSPFDocumentMaster As ISPFDocumentMaster = objEnumerator.Value.Interfaces.Item("ISPFDocumentMaster")
                        If objEnumerator.Value.Interfaces.Contains("IMMSAssemblyChild") Then
                            'Check whether this child is used by another product (assembly).
                            Dim objParentProducts As IObjectDictionary = objEnumerator.Value.GetEnd2Relationships.GetRels("MMSAssemblyAssemblyChild").GetEnd1s
                            objCADFiles = OnRemoveChildFromParent(objParentProducts, pobjSPFDocumentMaster)
                        End If
                        DeletePartMaster(pobjSPFDocumentMaster, mbIncludePlans, mbIncludeRoutines, mbIncludeProdDocs)
                        If objCADFiles IsNot Nothing Then
                            ' Writes the edited parent CAD file from the temp folder back to its
                            ' vault path.
                            Dim bTrace As Boolean = FileUtilities.CompressFile(objCADFiles(0), objCADFiles(1), False)
                        End If
                        Exit While
                    End If
                End While
                objEnumerator = Nothing
            Else
                ' Fetches the revision objects for the UID and domain lists built in
                ' OnDeSerialize.
                Dim colRevisions As Schema.Collections.IObjectDictionary = SPFRequestContext.Instance.QueryRequest.GetObjectsByUIDsAndDomain(mcolRevisionUIDs, mcolDomainUIDs)
                DeletePartRevisions(colRevisions, mbIncludePlans, mbIncludeRoutines, mbIncludeProdDocs)
            End If
            SPFRequestContext.Instance.Transaction.Commit()
        Catch ex As Exception
            If SPFRequestContext.Instance.Transaction.InTransaction Then
                SPFRequestContext.Instance.Transaction.Rollback()
            End If
            Diagnostics.Tracing.Error(Diagnostics.TracingTypes.PLMService, ex)
            Throw ex
        End Try
    End Sub

    Protected Overrides Sub OnSerialize()
        Dim objReplyNode As Xml.XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

    End Sub


End Class
End Namespace
