' Returns, for each requested user, that user's utilization records over a span of days that
' starts at a given date. OnDeSerialize collects the user UIDs, the start date and the day count.
' OnHandlerBody loads the users, wraps them in a structured collection and attaches each user's
' utilization records to it as sorted children. OnSerialize writes the whole collection under
' Reply, so users and their records come back in one response.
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
Imports System
Imports System.Globalization

Namespace APIs

    Public Class MMSGetUsersUtilization
        Inherits SPF.Server.Components.Core.APIs.ServerAPI

        ''' <summary>
        ''' Keys are user UIDs and values are their domain UIDs; every user is mapped to the same
        ''' domain, which is also the only entry in mcolUserDomainUIDs.
        ''' </summary>
        Private mcolUserUIDs As SortedList
        Private mcolUserDomainUIDs As New SortedList
        Private mstrStartDate As String = ""
        Private mintDays As Integer = 1
        Private mcolResults As StructuredObjectCollection

#Region "SPF Override Methods"

        Protected Overrides Sub OnDeSerialize()

            Dim objHelper As New XMLRequestHelper()

            'User UID and Domain UID
            If (SPFRequestContext.Instance.Request.SelectNodes("/UserUID").Count > 0) Then
                mcolUserUIDs = New SortedList
                For Each objUnitNode As System.Xml.XmlNode In SPFRequestContext.Instance.Request.SelectNodes("/UserUID")
                    ' SortedList.Add throws on a repeated key, so a UserUID listed twice fails the
                    ' request.
                    mcolUserUIDs.Add(objUnitNode.InnerText, "ADMIN")
                    If Not mcolUserDomainUIDs.ContainsKey("ADMIN") Then
                        mcolUserDomainUIDs.Add("ADMIN", "ADMIN")
                    End If
                Next
            End If
            If (mcolUserUIDs Is Nothing OrElse mcolUserUIDs.Count() < 1) Then
                Throw New Exception("User UIDs are not provided in the request for MMSGetUsersUtilization")
            End If

            '// Start Date & Report Days
            mstrStartDate = objHelper.XMLSelectSingleNodeValue("StartDate")
            If (mstrStartDate = "") Then
                Throw New Exception("Start Date is not provided in the request for MMSGetUsersUtilization")
            End If

            Dim lstrReportDays = objHelper.XMLSelectSingleNodeValue("ReportDays")
            If (lstrReportDays = "") Then
                Throw New Exception("Report Days is not provided in the request for MMSGetUsersUtilization")
            End If

            ' A value that is not an integer makes TryParse set mintDays to 0, which, like 1,
            ' means OnHandlerBody computes no end date.
            Integer.TryParse(lstrReportDays, mintDays)

        End Sub

        Protected Overrides Sub OnHandlerBody()
            Try
                Dim lstrEventualEndDate As String = String.Empty
                ' The end date is inclusive: StartDate, parsed as yyyyMMdd, plus ReportDays minus
                ' one. With ReportDays 7 the span is the start day and the six days after it. For
                ' one day or fewer, the end date stays empty and is passed that way to
                ' GetUtilizationForUser.
                If mintDays > 1 Then
                    Dim ldtfiDate As New DateTimeFormatInfo()
                    lstrEventualEndDate = Date.ParseExact(mstrStartDate, "yyyyMMdd", ldtfiDate, System.Globalization.DateTimeStyles.None) _
                                          .AddDays(mintDays - 1) _
                                          .ToString("yyyyMMdd")
                End If

                Dim lcolUsers As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.GetObjectsByUIDsAndDomain(mcolUserUIDs, mcolUserDomainUIDs)

                'Here we need to build StructuredObject Collection to get Utilization Data and Reports Data at one client request
                mcolResults = New StructuredObjectCollection
                mcolResults.AddRange(lcolUsers)

                ' Each structured object wraps one loaded user. Its records are sorted by
                ' MMSUserUtilizationDateID and then attached as children, and users with no
                ' records stay in the result without children.
                For Each lobjStructuredObject As StructuredObject In mcolResults

                    Dim lcolUtilizations As IObjectDictionary = MMSCommonUtilities.GetUtilizationForUser(lobjStructuredObject.IObject, mstrStartDate, lstrEventualEndDate)
                    If lcolUtilizations IsNot Nothing AndAlso lcolUtilizations.Count > 0 Then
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

            ' If the handler failed or never ran, an empty collection is serialized so the Reply
            ' still carries a collection.
            If mcolResults Is Nothing Then
                mcolResults = New StructuredObjectCollection()
            End If

            Dim lxmlNode = SPFRequestContext.Instance.Serializer.Serialize(mcolResults, New ExpandGraphSerializationWriter)
            objResponseElement.AppendChild(SPFRequestContext.Instance.Response.ImportNode(lxmlNode, True))

        End Sub

#End Region

    End Class
End Namespace
