Imports System.ServiceModel
Imports SPF.Server.Components.Core
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities
Imports SPF.Diagnostics
Imports System.Collections.Generic
Imports System.Xml
Imports System.Globalization
Imports System.Collections.Specialized

Namespace APIs

    Public Class MMSGetMachinesUtilizationForFactories

#Region "  Methods  "

        Inherits ServerAPI

        ''' <summary>
        ''' Start date in yyyyMMdd form, as required by the ParseExact call in the handler.
        ''' </summary>
        Private mstrStartDate As String = ""
        ''' <summary>
        ''' Number of report days including the start date, where 1 means only the start date.
        ''' </summary>
        Private mintDays As Integer = 1
        ''' <summary>
        ''' Result tree: accessible factories at the top, their machines below them, and each
        ''' machine's sorted utilization objects below that.
        ''' </summary>
        Private mcolUtilizationResults As StructuredObjectCollection


        Protected Overrides Sub OnDeSerialize()

            Dim objXMLHelper As XMLRequestHelper = New XMLRequestHelper
            Dim strDays As String

            Me.mstrStartDate = objXMLHelper.XMLSelectSingleNodeValue("StartDate")
            If Me.mstrStartDate = "" Then
                Throw New Exception("Start Date is not provided in the request for MMSGetMachinesUtilizationForFactories")
            End If
            strDays = objXMLHelper.XMLSelectSingleNodeValue("ReportDays")
            If strDays = "" Then
                Throw New Exception("Report Days is not provided in the request for MMSGetMachinesUtilizationForFactories")
            End If
            ' A non-numeric ReportDays leaves mintDays at 0 after TryParse, so the check below
            ' rejects it.
            Integer.TryParse(strDays, Me.mintDays)
            If Me.mintDays < 1 Then
                Throw New Exception("Report Days can not be less than 1 day.")
            End If
        End Sub

        Protected Overrides Sub OnHandlerBody()

            ' The current IgnoreConfiguration value is saved so the Finally block can restore it
            ' after the handler turns it on, whether the handler succeeds or throws.
            Dim bIgnoreConfiguration As Boolean = SPFRequestContext.Instance.IgnoreConfiguration

            Try

                SPFRequestContext.Instance.IgnoreConfiguration = True

                Dim strEndDate As String = String.Empty

                ' With ReportDays 2 the end date is the start plus 1 day, while ReportDays 1
                ' leaves it empty, meaning a single-date lookup.
                If Me.mintDays > 1 Then
                    Dim datetimeFormat As DateTimeFormatInfo = New DateTimeFormatInfo
                    strEndDate = DateTime.ParseExact(Me.mstrStartDate, "yyyyMMdd", datetimeFormat, DateTimeStyles.None).AddDays(Me.mintDays - 1).ToString("yyyyMMdd")
                End If

                ' create a container to aggregate the results
                Me.mcolUtilizationResults = New StructuredObjectCollection

                ' Start By Adding All Factories
                Dim colFactories As IObjectDictionary = MMSCommonUtilities.GetAccessibleFactoriesForLoginUser()

                ' Every factory accessible to the login user becomes a top-level entry, even when
                ' it contains no machines.
                Me.mcolUtilizationResults.AddRange(colFactories)
                Dim colFactoriesUIDs As StringCollection = New StringCollection
                Dim objFactoryEnumerator As IObjectEnumerator = colFactories.GetEnumerator()
                ' Factory UIDs are collected so all their machines can be fetched in one call
                ' instead of once per factory.
                While objFactoryEnumerator.MoveNext()
                    colFactoriesUIDs.Add(objFactoryEnumerator.Value.UID)
                End While
                objFactoryEnumerator = Nothing

                Dim objDBUtilities As MMSDBQueryUtilities = New MMSDBQueryUtilities
                Dim objMachinesInFactories As IObjectDictionary = objDBUtilities.GetAllMachinesInFactories(colFactoriesUIDs)
                If objMachinesInFactories IsNot Nothing AndAlso objMachinesInFactories.Count > 0 Then
                    ' Each factory scans the full machine list again, which needs a new enumerator
                    ' per factory. Work therefore grows with factories × machines.
                    For Each objFactory As StructuredObject In Me.mcolUtilizationResults
                        Dim objMachineEnumerator As IObjectEnumerator = objMachinesInFactories.GetEnumerator()
                        While objMachineEnumerator.MoveNext()
                            ' A machine belongs under the factory whose UID equals the machine's
                            ' Config value. A machine matching none of the factories is never
                            ' added.
                            If objMachineEnumerator.Value.Config = objFactory.IObject.UID Then
                                Dim objMachineUtilization As StructuredObject = objFactory.Children.Add(objMachineEnumerator.Value)
                                ' Add the interface data object and its children
                                Dim objUtilizations As IObjectDictionary = MMSCommonUtilities.GetUtilizationForMachine(objMachineUtilization.IObject, Me.mstrStartDate, strEndDate)
                                If objUtilizations.Count > 0 Then
                                    ' Utilization objects are sorted on the IMMSUtilization date
                                    ' property before being added, so the children come out in
                                    ' date order.
                                    objUtilizations.Sort("IMMSUtilization", "MMSUtilizationDateID")
                                    objMachineUtilization.Children.AddRange(objUtilizations)
                                End If
                            End If
                        End While ' Machine
                        objMachineEnumerator = Nothing
                    Next ' Factory
                End If

            Catch oException As Exception
                Tracing.Error(TracingTypes.ServerAPI, oException)
                Throw oException
            Finally
                SPFRequestContext.Instance.IgnoreConfiguration = bIgnoreConfiguration
            End Try

        End Sub

        Protected Overrides Sub OnSerialize()

            ' The Reply element is added to the response document, and the serialized tree is
            ' imported into it because the serializer builds its XML separately.
            Dim xmlReplyElement As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

            Dim xmlElementUtilization As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(Me.mcolUtilizationResults, New ExpandGraphSerializationWriter)

            xmlReplyElement.AppendChild(SPFRequestContext.Instance.Response.ImportNode(xmlElementUtilization, True))

        End Sub

#End Region ' Methods

    End Class

End Namespace
