' Returns the reports of one serial number between a start and an end date as serialized XML under
' a Reply element, sorted by a property the request names. OnDeSerialize reads the request values
' into fields and builds the comparer. OnHandlerBody can switch the request's query and create
' configuration to a named factory, then fetches and sorts the reports into a collection.
' OnSerialize writes that collection, so the body has to run before serialization. The
' request-wide IgnoreConfiguration flag is saved first and put back on both the normal and the
' exception path.
Imports System.IO
Imports System.Xml
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Context
Imports SPF.Server.CCM
Imports SPF.Server.Components
Imports SPF.Server.Configuration
Imports SPFConfiguration = SPF.Server.Components.Configuration.SPFConfiguration
Imports SPF.Server.Utilities
Imports SPF.Diagnostics

Namespace APIs

    ''' <summary>
    ''' This api will retrieve workstream reports for machines with a particular serial number
    ''' within a date range. 
    ''' </summary>
    Public Class MMSGetReportDataBySerialNumber
        Inherits ServerAPI

        ''' <summary>
        ''' Start and end of the date range, passed to the report query as the raw request text.
        ''' </summary>
        Private mstrStartDate As String = ""
        Private mstrEndDate As String = ""
        Private mstrSerialNo As String = String.Empty
        Private mstrFactoryName As String = String.Empty
        ''' <summary>
        ''' Filled by OnHandlerBody and read by OnSerialize; when no report matches, an empty
        ''' collection is serialized.
        ''' </summary>
        Private mcolWebReportDataResult As StructuredObjectCollection
        Private mobjMMSComparer As IComparer
        Private mstrSortProperty As String = ""
        Private mstrSortOrder As String = ""

        Protected Overrides Sub OnDeSerialize()

            Dim lobjXMLRequestHelper As New XMLRequestHelper
            mstrStartDate = lobjXMLRequestHelper.XMLSelectSingleNodeValue("StartDate")
            mstrEndDate = lobjXMLRequestHelper.XMLSelectSingleNodeValue("EndDate")
            mstrSerialNo = lobjXMLRequestHelper.XMLSelectSingleNodeValue("SerialNumber")
            mstrFactoryName = lobjXMLRequestHelper.XMLSelectSingleNodeValue("FactoryName")

            mstrSortProperty = lobjXMLRequestHelper.XMLSelectSingleNodeValue("SortProperty")
            ' Sorting falls back to CreationDate when no SortProperty is given.
            If String.IsNullOrEmpty(mstrSortProperty) Then mstrSortProperty = "CreationDate"

            mstrSortOrder = lobjXMLRequestHelper.XMLSelectSingleNodeValue("SortOrder")

            ' Only "ASC", in any letter case, gives ascending order. A missing value or any other
            ' text, such as "DESC" or "up", sorts descending.
            If String.IsNullOrEmpty(mstrSortOrder) OrElse mstrSortOrder.ToUpper() <> "ASC" Then
                mobjMMSComparer = New MMSClassComparer("IObject", mstrSortProperty, MMSSortOrder.Descending)
            Else
                mobjMMSComparer = New MMSClassComparer("IObject", mstrSortProperty, MMSSortOrder.Ascending)
            End If

        End Sub

        Protected Overrides Sub OnHandlerBody()

            ' Captured outside the Try so the catch block can restore the caller's value.
            Dim lblnTemp As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
            Try

                Dim lobjElapsedTimeLocal As New Timers.StopWatch
                lobjElapsedTimeLocal.Start()


                Dim lobjFactory As IObject = Nothing

                ' The factory is looked up only when a name is given. The query is limited to the
                ' IMMSFactory interface, and if several objects share the name, the first one
                ' wins.
                If Not String.IsNullOrEmpty(mstrFactoryName) Then
                    SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSFactory")
                    Dim lodFactories As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName(mstrFactoryName)

                    If lodFactories.Count > 0 Then lobjFactory = lodFactories(0)

                End If


                If Not lobjFactory Is Nothing Then
                    'Set the query and creation configuration to match 
                    'the current container. This will allow the server API
                    'to create objects in the correct domains.
                    Dim lobjConfigurationItem As ISPFConfigurationItem = lobjFactory.Interfaces("ISPFConfigurationItem")

                    ' The factory's configuration item yields separate query and create
                    ' configurations. Both are installed on the request context before the reports
                    ' are fetched, so the report query below runs inside that factory's
                    ' configuration.
                    Dim lobjQueryConfig As SPFConfiguration = ContainerDictionary.CreateConfiguration(lobjConfigurationItem, SPFConfiguration.SPFConfigurationType.Query)
                    Dim lobjCreateConfig As SPFConfiguration = ContainerDictionary.CreateConfiguration(lobjConfigurationItem, SPFConfiguration.SPFConfigurationType.Create)

                    SPFRequestContext.Instance.SetCreateConfiguration(lobjCreateConfig)
                    SPFRequestContext.Instance.SetQueryConfiguration(lobjQueryConfig)
                Else
                    ' With no factory name or no match, configuration is ignored for the rest of
                    ' this handler until the saved value is put back below.
                    SPFRequestContext.Instance.IgnoreConfiguration = True
                End If

                'Get all WorkStream reports
                Dim lobjReports As IObjectDictionary = MMSCommonUtilities.GetReportsBetweenDatesForSerialNumber(mstrStartDate, mstrEndDate, mstrSerialNo)
                mcolWebReportDataResult = New StructuredObjectCollection

                If lobjReports.Count > 0 Then
                    ' Sorting runs only when there are reports; the sorted dictionary is then
                    ' copied into the result collection.
                    lobjReports.Sort(mobjMMSComparer)
                    mcolWebReportDataResult.AddRange(lobjReports)
                End If

                lobjElapsedTimeLocal.Stop()
                Tracing.Info(TracingTypes.MMSServerModule, "Time elapsed for Server API MMSGetReportDataBySerialNumber: " & lobjElapsedTimeLocal.ToString)

                'Reset the original value to go back to the original configuration
                SPFRequestContext.Instance.IgnoreConfiguration = lblnTemp

            Catch ex As Exception
                ' Restores the flag before the error is traced and rethrown, so a failure does not
                ' leave configuration ignored for the rest of the request.
                SPFRequestContext.Instance.IgnoreConfiguration = lblnTemp
                Tracing.[Error](TracingTypes.MMSServerModule, ex)
                Throw ex
            End Try
        End Sub

        Protected Overrides Sub OnSerialize()

            ' A Reply element is appended to the response document. The serialized collection was
            ' created by the serializer outside that document, so it is imported with all its
            ' descendants before being attached.
            Dim lobjXMLReply As Xml.XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
            Dim lobjOutputXMLReply As Xml.XmlElement = SPFRequestContext.Instance.Serializer.Serialize(mcolWebReportDataResult, New EFXmlSerializationWriter())
            lobjXMLReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(lobjOutputXMLReply, True))

        End Sub

    End Class
End Namespace
