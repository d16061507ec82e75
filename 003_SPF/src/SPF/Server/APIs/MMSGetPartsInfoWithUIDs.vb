' Returns part information for a set of revision UIDs sent in the request. OnDeSerialize only
' gathers the UID strings, and OnHandlerBody does nothing. All lookup happens in OnSerialize,
' which validates the UIDs against SPFDesignDocRevision and hands the remaining ones to the
' inherited InflateRevisionList to fill a Parts element.
Imports System.Collections.Generic
Imports System.Web
Imports System.Xml
Imports SPF.Diagnostics
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Context

Namespace SPF.Server.APIs
    ''' <summary>
    ''' MMSGetPartsInfoWithUIDs
    ''' </summary>
    Public Class MMSGetPartsInfoWithUIDs
        Inherits MMSGetProductsFiltered

        Private mcolRevisionUIDs As List(Of String)
        Public Sub New()
            mcolRevisionUIDs = Nothing
        End Sub

        Protected Overrides Sub OnDeSerialize()
            ' The list is created only when matching nodes exist, so it stays Nothing for a
            ' request without them.
            If SPFRequestContext.Instance.Request.SelectNodes("/RevisionUID").Count > 0 Then
                Me.mcolRevisionUIDs = New List(Of String)
                For Each objRevisionUID As XmlNode In SPFRequestContext.Instance.Request.SelectNodes("/RevisionUID")
                    Me.mcolRevisionUIDs.Add(objRevisionUID.InnerText)
                Next
            End If
        End Sub

        Protected Overrides Sub OnHandlerBody()

        End Sub

        Protected Overrides Sub OnSerialize()
            Dim repNode As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
            Dim partsNode As XmlNode = repNode.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Parts"))
            ' Reply and Parts are written even when no UIDs were sent or none validate, which
            ' gives an empty Parts element.
            If Me.mcolRevisionUIDs IsNot Nothing AndAlso Me.mcolRevisionUIDs.Count > 0 Then
                Tracing.Info(TracingTypes.API, "number of revision UIDs: " & Me.mcolRevisionUIDs.Count)
                Dim objDBQueryUtils As New Utilities.MMSDBQueryUtilities
                Dim lcolValidatedUIDs As List(Of String) = objDBQueryUtils.MMSValidateUIDs(Me.mcolRevisionUIDs, "SPFDesignDocRevision")
                Tracing.Info(TracingTypes.API, "lcolValidatedUIDs count: " & lcolValidatedUIDs.Count)
                'Start inflating part list with Revisions.
                If lcolValidatedUIDs.Count > 0 Then
                    Me.InflateRevisionList(lcolValidatedUIDs, partsNode)
                End If
            End If
        End Sub
    End Class
End Namespace
