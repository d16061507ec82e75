Imports System
Imports System.Xml
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Database
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model

Imports SPF.Server.Utilities

Namespace APIs
    ''' <summary>
    ''' Lists either user activities or notifications for a date range. The activity keywords decide
    ''' which.
    ''' </summary>
    Public Class MMSGetActivities
        Inherits ServerAPI

#Region "Private Variables"
        ''' <summary>
        ''' Handles a request for user activities or notifications within a date range and writes
        ''' the results under a Reply element. The request is read in OnDeSerialize, which fills
        ''' these fields and the notification flag. OnHandlerBody then builds and runs the matching
        ''' utility object, and OnSerialize writes that object's results and releases it. Because
        ''' the three overrides pass data only through these fields, the code needs them to run in
        ''' that order.
        ''' </summary>
        Private mstrStartDate As String = ""
        Private mstrEndDate As String = ""
        Private mstrUserName As String = ""
        Private mstrSortOrder As String = String.Empty
        Private mstrActivityKeyWords As String = String.Empty
        Private mbNotification As Boolean = False
        Private mobjActivitiesUtil As MMSActivityBaseUtilities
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

            ' A user name of "*" is stored as an empty string, and any other value is passed on
            ' unchanged.
            mstrUserName = lobjXMLRequest.XMLSelectSingleNodeValue("UserName")
            If mstrUserName = "*" Then
                mstrUserName = String.Empty
            End If

            ' The start and end dates are kept as strings and are not parsed or range-checked
            ' here. If either one is empty, an exception is thrown before any query runs.
            mstrStartDate = lobjXMLRequest.XMLSelectSingleNodeValue("StartDate")
            If mstrStartDate = "" Then
                Throw New Exception("Start Date is not provided in the request for MMSGetUserActivities")
            End If

            mstrEndDate = lobjXMLRequest.XMLSelectSingleNodeValue("EndDate")
            If mstrEndDate = "" Then
                Throw New Exception("End Data is not provided in the request for MMSGetUserActivities")
            End If

            ' Sort order and keywords are optional, so neither is checked for emptiness here.
            mstrSortOrder = lobjXMLRequest.XMLSelectSingleNodeValue("SortOrder")
            mstrActivityKeyWords = lobjXMLRequest.XMLSelectSingleNodeValue("ActivityKeyWords")

            If mstrActivityKeyWords = "*" Then
                mstrActivityKeyWords = String.Empty
            End If

            ' The check is case-sensitive and runs after "*" was mapped to empty, so "*" never
            ' selects notifications.
            If mstrActivityKeyWords.StartsWith("Notification") Then mbNotification = True
        End Sub

        Protected Overrides Sub OnHandlerBody()
            Try
                Dim lenumSortOrder As MMSSortOrder = MMSSortOrder.Ascending
                ' Any value that begins with DESC in any letter case, such as "desc" or
                ' "Descending", selects descending order. Every other value, including an empty or
                ' missing one, stays ascending.
                If Not String.IsNullOrEmpty(mstrSortOrder) AndAlso mstrSortOrder.ToUpper().StartsWith("DESC") Then
                    lenumSortOrder = MMSSortOrder.Descending
                End If

                ' The notification path uses only the dates and the sort order. User name and
                ' keywords are ignored.
                If mbNotification Then
                    ' The field is typed as the shared base class, so it is cast back to the
                    ' concrete type to call its specific fetch method.
                    mobjActivitiesUtil = New NotificationUtilities()
                    mobjActivitiesUtil.SortOrder = lenumSortOrder
                    CType(mobjActivitiesUtil, NotificationUtilities).GetNotifications(mstrStartDate, mstrEndDate)
                Else
                    ' The user name goes to the constructor, while the sort order and keywords are
                    ' set as properties before the fetch call.
                    mobjActivitiesUtil = New MMSUserActivityUtilities(mstrUserName)
                    mobjActivitiesUtil.SortOrder = lenumSortOrder
                    mobjActivitiesUtil.ActivityKeyWords = mstrActivityKeyWords
                    ' On this branch mbNotification is always False.
                    mobjActivitiesUtil.IsNotification = mbNotification
                    CType(mobjActivitiesUtil, MMSUserActivityUtilities).GetUserActivities(mstrStartDate, mstrEndDate)
                End If

            Catch ex As Exception
                ' The exception is traced under the server components category and then passed on,
                ' so the caller still sees the failure.
                Diagnostics.Tracing.Error(Diagnostics.TracingTypes.ServerComponents, ex)
                Throw ex
            End Try
        End Sub


        Protected Overrides Sub OnSerialize()

            ' A new Reply element is added to the response document and serves as the parent node
            ' for the serialized results.
            Dim lobjResponseHeader As XmlNode = SPFRequestContext.Instance.Response. _
                                                AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))


            ' This relies on OnHandlerBody having set the utility, and it is cleared after
            ' serializing.
            mobjActivitiesUtil.Serialize(lobjResponseHeader)

            ' The reference is cleared so that no results remain held after the reply has been
            ' written.
            mobjActivitiesUtil = Nothing
        End Sub

#End Region
    End Class
End Namespace
