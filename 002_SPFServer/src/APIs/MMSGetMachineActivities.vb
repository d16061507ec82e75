' Returns the activities recorded for one machine between two dates, optionally filtered by user
' and keywords and sorted in either direction. OnDeSerialize validates and stores the request
' values. OnHandlerBody hands them to an MMSMachineActivityUtilities instance that runs the query.
' OnSerialize lets that same instance write its results under the Reply element and then drops the
' reference.
Imports System
Imports System.Xml
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Database
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Context

Imports SPF.Server.Utilities

Namespace APIs
    Public Class MMSGetMachineActivities
        Inherits ServerAPI

#Region "Private Variables"
        Private mstrStartDate As String = ""
        Private mstrEndDate As String = ""
        Private mstrUserName As String = ""
        Private mstrMachineUID As String = ""
        Private mstrSortOrder As String = String.Empty
        Private mstrActivityKeyWords As String = String.Empty
        ''' <summary>
        ''' Created in the handler body and used again in OnSerialize, so it carries the query
        ''' results between the two steps.
        ''' </summary>
        Private mobjMachineActivitiesUtil As MMSMachineActivityUtilities
#End Region

#Region ".Net components generated code"
#End Region

#Region "Constructor"
#End Region

#Region "Finalizer"
#End Region

#Region "Constants"
#End Region

#Region "Enumerations"
#End Region

#Region "Properties"
#End Region

#Region "Private Methods"
#End Region

#Region "API Methods"
#End Region

#Region "Friend Methods"
#End Region

#Region "Overrides"
        Protected Overrides Sub OnDeSerialize()

            ' Get the request node for processing
            Dim lobjXMLRequest As XMLRequestHelper = New XMLRequestHelper()

            mstrUserName = lobjXMLRequest.XMLSelectSingleNodeValue("UserName")
            ' "*" is turned into an empty string, so an asterisk and an absent user name reach the
            ' query the same way.
            If mstrUserName = "*" Then
                mstrUserName = String.Empty
            End If

            mstrMachineUID = lobjXMLRequest.XMLSelectSingleNodeValue("MachineUID")
            ' VB's = treats Nothing as equal to "", so a null value also fails these
            ' required-field checks.
            If mstrMachineUID = "" Then
                Throw New Exception("MachineUID is not provided in the request for MMSGetMachineActivities")
            End If

            mstrStartDate = lobjXMLRequest.XMLSelectSingleNodeValue("StartDate")
            If mstrStartDate = "" Then
                Throw New Exception("Start Date is not provided in the request for MMSGetMachineActivities")
            End If

            mstrEndDate = lobjXMLRequest.XMLSelectSingleNodeValue("EndDate")
            If mstrEndDate = "" Then
                Throw New Exception("End Data is not provided in the request for MMSGetMachineActivities")
            End If

            ' Sort order and keywords are optional and are not checked here.
            mstrSortOrder = lobjXMLRequest.XMLSelectSingleNodeValue("SortOrder")
            mstrActivityKeyWords = lobjXMLRequest.XMLSelectSingleNodeValue("ActivityKeyWords")

            If mstrActivityKeyWords = "*" Then
                mstrActivityKeyWords = String.Empty
            End If

        End Sub

        Protected Overrides Sub OnHandlerBody()
            Try
                Dim lenumSortOrder As MMSSortOrder = MMSSortOrder.Ascending
                ' Case-insensitive prefix test: "desc" or "Descending" sort descending, while an
                ' empty value or anything else, such as "DOWN", stays ascending.
                If Not String.IsNullOrEmpty(mstrSortOrder) AndAlso mstrSortOrder.ToUpper().StartsWith("DESC") Then
                    lenumSortOrder = MMSSortOrder.Descending
                End If
                mobjMachineActivitiesUtil = New MMSMachineActivityUtilities(mstrMachineUID)
                mobjMachineActivitiesUtil.SortOrder = lenumSortOrder
                mobjMachineActivitiesUtil.ActivityKeyWords = mstrActivityKeyWords
                ' The dates are passed on as the request's strings; any parsing happens inside the
                ' utility.
                mobjMachineActivitiesUtil.GetMachineActivities(mstrUserName, mstrStartDate, mstrEndDate)

            Catch ex As Exception
                Diagnostics.Tracing.Error(Diagnostics.TracingTypes.ServerComponents, ex)
                Throw ex
            End Try
        End Sub


        Protected Overrides Sub OnSerialize()

            Dim lobjResponseHeader As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

            mobjMachineActivitiesUtil.Serialize(lobjResponseHeader)

            mobjMachineActivitiesUtil = Nothing
        End Sub

#End Region
    End Class
End Namespace
