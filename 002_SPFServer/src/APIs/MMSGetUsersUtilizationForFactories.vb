' Returns utilization records for every user that has the IMMSUser interface, over a span of days
' from a given start date. It follows the same deserialize, handle and serialize order as the
' per-user variant but takes no user list. The handler queries IMMSUser objects by name, wraps
' them in a structured collection and attaches each user's sorted utilization records as children.
' OnSerialize then writes the collection under Reply.
Imports System
Imports System.Globalization
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Schema
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Utilities
Imports SPF.Server.Context
Imports SPF.Server.Configuration
Imports SPF.Server.DataAccess
Imports SPF.Server.Schema.Model
Imports SPF.Diagnostics

Namespace APIs

    Public Class MMSGetUsersUtilizationForFactories
        Inherits SPF.Server.Components.Core.APIs.ServerAPI

        Private mstrStartDate As String = ""
        Private mintDays As Integer = 1
        Private mcolResults As StructuredObjectCollection

#Region "SPF Override Methods"

        Protected Overrides Sub OnDeSerialize()

            Dim objHelper As New XMLRequestHelper()

            '// Start Date & Report Days
            mstrStartDate = objHelper.XMLSelectSingleNodeValue("StartDate")
            If (mstrStartDate = "") Then
                Throw New Exception("Start Date is not provided in the request for MMSGetUsersUtilization")
            End If

            Dim lstrReportDays = objHelper.XMLSelectSingleNodeValue("ReportDays")
            If (lstrReportDays = "") Then
                Throw New Exception("Report Days is not provided in the request for MMSGetUsersUtilization")
            End If

            ' If ReportDays is not an integer, TryParse leaves mintDays at 0, and no end date is
            ' computed.
            Integer.TryParse(lstrReportDays, mintDays)

        End Sub

        Protected Overrides Sub OnHandlerBody()
            Try
                Dim lstrEventualEndDate As String = String.Empty
                ' With ReportDays 3, the end date is two days after the start, which gives an
                ' inclusive three-day span written as yyyyMMdd.
                If mintDays > 1 Then
                    Dim ldtfiDate As New DateTimeFormatInfo()
                    lstrEventualEndDate = Date.ParseExact(mstrStartDate, "yyyyMMdd", ldtfiDate, System.Globalization.DateTimeStyles.None) _
                                          .AddDays(mintDays - 1) _
                                          .ToString("yyyyMMdd")
                End If

                ' Adding the interface filter to the shared QueryRequest before RunByName limits
                ' the name search to IMMSUser objects.
                SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSUser")

                Dim lcolUsers As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName("*")

                'Here we need to build StructuredObject Collection to get Utilization Data and Reports Data at one client request
                mcolResults = New StructuredObjectCollection
                mcolResults.AddRange(lcolUsers)

                For Each lobjStructuredObject As StructuredObject In mcolResults

                    Dim lcolUtilizations As IObjectDictionary = MMSCommonUtilities.GetUtilizationForUser(lobjStructuredObject.IObject, mstrStartDate, lstrEventualEndDate)
                    ' Users with no records stay in the result without children, and the records
                    ' that are attached are ordered by MMSUserUtilizationDateID.
                    If (lcolUtilizations.Count > 0) Then
                        lcolUtilizations.Sort("IMMSUserUtilization", "MMSUserUtilizationDateID")
                        lobjStructuredObject.Children.AddRange(lcolUtilizations)
                    End If

                Next

            Catch ex As Exception
                Tracing.Error(TracingTypes.MMS, ex)
                Throw ex
            End Try
        End Sub

        Protected Overrides Sub OnSerialize()

            Dim objResponseElement As System.Xml.XmlNode
            objResponseElement = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

            ' An empty collection is serialized when there is no result, so the Reply is never
            ' left bare.
            If mcolResults Is Nothing Then
                mcolResults = New StructuredObjectCollection()
            End If

            Dim lxmlNode = SPFRequestContext.Instance.Serializer.Serialize(mcolResults, New ExpandGraphSerializationWriter)
            objResponseElement.AppendChild(SPFRequestContext.Instance.Response.ImportNode(lxmlNode, True))

        End Sub

#End Region

    End Class
End Namespace
