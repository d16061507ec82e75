Imports System.Xml
Imports SPF.Server.Components.Core
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Context
Imports SPF.Server.Utilities
Imports SPF.Server.Schema.Interface.Generated

Namespace APIs
    ''' <summary>
    ''' Loads a set of users by UID from the ADMIN domain and passes them, with a start and end
    ''' date, to MMSChartUtilities to build report chart data, which is serialized as the reply.
    ''' </summary>
    Public Class MMSGetUsersReportData
        Inherits ServerAPI

        ''' <summary>
        ''' Keys are the requested user UIDs, each with the value "ADMIN"; it stays Nothing when the
        ''' request has no UserUID nodes, which makes OnDeSerialize throw.
        ''' </summary>
        Private mcolUserUIDs As SortedList
        ''' <summary>
        ''' Holds the single domain key "ADMIN", added once however many users are requested; it is
        ''' the domain list paired with mcolUserUIDs.
        ''' </summary>
        Private mcolUserDomainUIDs As New SortedList
        Private mstrStartDate As String = ""
        Private mstrEndDate As String = ""
        Private mcolChartDataResult As StructuredObjectCollection
        ''' <summary>
        ''' Defaults to True, so when CurrentFactoryOnly is missing or unparsable the handler leaves
        ''' IgnoreConfiguration as it found it.
        ''' </summary>
        Private mbCurrentFactoryOnly As Boolean = True
        Protected Overrides Sub OnDeSerialize()

            Dim reqHelper As New XMLRequestHelper()

            Dim xmn As XmlNode
            If SPFRequestContext.Instance.Request.SelectNodes("/UserUID").Count > 0 Then

                mcolUserUIDs = New SortedList

                For Each xmn In SPFRequestContext.Instance.Request.SelectNodes("/UserUID")
                    ' SortedList.Add throws ArgumentException when the same UserUID appears twice,
                    ' so a duplicate fails the request during deserialization.
                    mcolUserUIDs.Add(xmn.InnerText, "ADMIN")
                    If Not mcolUserDomainUIDs.ContainsKey("ADMIN") Then
                        mcolUserDomainUIDs.Add("ADMIN", "ADMIN")
                    End If
                Next

            End If

            If mcolUserUIDs Is Nothing OrElse mcolUserUIDs.Count < 1 Then
                Throw New Exception("User UIDs are not provided in the request for MMSGetUsersReportData")
            End If

            ' Both dates are kept as raw strings and handed unparsed to MMSGetUsersReportData;
            ' only emptiness is checked here.
            mstrStartDate = reqHelper.XMLSelectSingleNodeValue("StartDate")
            If mstrStartDate = "" Then
                Throw New Exception("Start Date is not provided in the request for MMSGetUsersReportData")
            End If

            mstrEndDate = reqHelper.XMLSelectSingleNodeValue("EndDate")
            If mstrEndDate = "" Then
                Throw New Exception("End Data is not provided in the request for MMSGetUsersReportData")
            End If

            Dim strTemp As String
            strTemp = reqHelper.XMLSelectSingleNodeValue("CurrentFactoryOnly")
            If Not String.IsNullOrEmpty(strTemp) Then
                Dim bTemp As Boolean
                ' Boolean.TryParse accepts "true" or "false" in any letter case: "False" makes the
                ' handler ignore configuration, while "no" fails to parse and leaves the default
                ' True.
                If Boolean.TryParse(strTemp, bTemp) Then mbCurrentFactoryOnly = bTemp
            End If
        End Sub


        Protected Overrides Sub OnHandlerBody()
            Dim bOriginalIgnoreConfiguration As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
            Try
                ' Configuration is ignored only when the caller asked for data beyond the current
                ' factory; either way, the Finally block restores the saved value.
                If Not mbCurrentFactoryOnly Then
                    SPF.Server.Context.SPFRequestContext.Instance.IgnoreConfiguration = True
                End If
                Dim chartUtility As New MMSChartUtilities
                ' The comparer, set to CreationDate on IObject in ascending order, is attached to
                ' the utility before the report method runs.
                chartUtility.MMSComparer = New MMSClassComparer("IObject", "CreationDate", MMSSortOrder.Ascending)

                Dim objects As IObjectDictionary
                objects = SPFRequestContext.Instance.QueryRequest.GetObjectsByUIDsAndDomain(mcolUserUIDs, mcolUserDomainUIDs)

                mcolChartDataResult = chartUtility.MMSGetUsersReportData(objects, mstrStartDate, mstrEndDate)

            Catch ex As Exception
                Diagnostics.Tracing.Error(Diagnostics.TracingTypes.OtherMMSDataAccessAPI, ex)
                Throw ex
            Finally
                SPFRequestContext.Instance.IgnoreConfiguration = bOriginalIgnoreConfiguration
            End Try
        End Sub

        ' Serialize
        Protected Overrides Sub OnSerialize()
            ' Serialize a response node
            Dim parentElement As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

            ' Ensures the serializer always gets a collection, so the reply has a body even when
            ' no chart data was produced.
            If mcolChartDataResult Is Nothing Then
                mcolChartDataResult = New StructuredObjectCollection
            End If
            Dim parentElementChartData As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(mcolChartDataResult, New MMSReporlSerializationWriter("SPFLoginUser"))
            parentElement.AppendChild(SPFRequestContext.Instance.Response.ImportNode(parentElementChartData, True))
        End Sub
    End Class
End Namespace
