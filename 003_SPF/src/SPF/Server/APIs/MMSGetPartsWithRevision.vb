' Returns parts with their revisions for the products chosen by the inherited filtered query. No
' request fields are read here. OnHandlerBody fills mcolProductUIDs from the query result and
' passes it to InflateProductListWithParts. OnSerialize later uses the same list with
' InflatePartListWithRevisions to fill a Parts element under Reply.
Imports System.Collections.Generic
Imports System.Web
Imports System.Xml
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Context

Namespace SPF.Server.APIs
    ''' <summary>
    ''' MMSGetPartsWithRevision
    ''' </summary>
    Public Class MMSGetPartsWithRevision
        Inherits MMSGetProductsFiltered


        Private mcolProductUIDs As List(Of String)
        Public Sub New()
            mcolProductUIDs = Nothing
        End Sub

        Protected Overrides Sub OnDeSerialize()
            'Do nothing at this point.
        End Sub

        ''' <summary>
        ''' Now find Parts and Revision for products above.
        ''' </summary>
        Protected Overrides Sub OnHandlerBody()
            Me.mcolProductUIDs = New List(Of String)
            Dim dtProducts As DataTable = Me.QueryFilteredProductLists()
            If dtProducts IsNot Nothing AndAlso dtProducts.Rows.Count > 0 Then
                With dtProducts
                    For Each row As DataRow In .Rows
                        ' Only the first column is used and DBNull cells are skipped, so rows that
                        ' all hold DBNull there yield an empty list.
                        If Not TypeOf (row.Item(0)) Is DBNull Then
                            mcolProductUIDs.Add(row.Item(0).ToString)
                        End If
                    Next
                End With
            End If
            ' This runs even when the list is empty; OnSerialize then skips inflation and leaves
            ' Parts empty.
            Me.InflateProductListWithParts(mcolProductUIDs)
        End Sub

        Protected Overrides Sub OnSerialize()
            Dim repNode As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
            Dim partsNode As XmlNode = repNode.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Parts"))
            If Me.mcolProductUIDs IsNot Nothing AndAlso Me.mcolProductUIDs.Count > 0 Then
                Me.InflatePartListWithRevisions(Me.mcolProductUIDs, partsNode)
            End If
        End Sub

    End Class
End Namespace
