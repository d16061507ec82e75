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

Namespace APIs

    Public Class MMSGetMachinesUtilizationOld

#Region "  Methods  "

        Inherits ServerAPI

        ''' <summary>
        ''' Requested machine UIDs with the domain value "MMSCore", or Nothing when the request has
        ''' no MachineUID nodes.
        ''' </summary>
        Private mcolMachineUIDs As SortedList
        ''' <summary>
        ''' Domain list for the machine lookup, holding the single entry "MMSCore".
        ''' </summary>
        Private mcolMachineDomainUIDs As SortedList = New SortedList
        ''' <summary>
        ''' Quoted, comma-joined UID string assembled during deserialization. Nothing else in this
        ''' class reads it.
        ''' </summary>
        Private mstrMachinesList As String = String.Empty
        Private mstrStartDate As String = ""
        Private mintDays As Integer = 1
        Private mcolResults As StructuredObjectCollection


        Protected Overrides Sub OnDeSerialize()

            Dim objXMLHelper As XMLRequestHelper = New XMLRequestHelper
            Dim strDays As String

            ' GetMachines requires a machine UID to process
            If SPFRequestContext.Instance.Request.SelectNodes("/MachineUID").Count > 0 Then
                Me.mcolMachineUIDs = New SortedList
                For Each node As XmlNode In SPFRequestContext.Instance.Request.SelectNodes("/MachineUID")
                    ' Assigning through the indexer replaces an existing key, so a UID sent twice
                    ' is kept once rather than raising an error.
                    Me.mcolMachineUIDs(node.InnerText) = "MMSCore"

                    If Not mcolMachineDomainUIDs.ContainsKey("MMSCore") Then
                        mcolMachineDomainUIDs.Add("MMSCore", "MMSCore")
                    End If
                    If Not String.IsNullOrEmpty(Me.mstrMachinesList) Then
                        Me.mstrMachinesList &= ","
                    End If
                    Me.mstrMachinesList &= "'" & node.InnerText & "'"
                Next
            End If
            If Me.mcolMachineUIDs Is Nothing OrElse Me.mcolMachineUIDs.Count < 1 Then
                Throw New Exception("Machine UIDs are not provided in the request for MMSGetMachinesUtilization")
            End If
            Me.mstrStartDate = objXMLHelper.XMLSelectSingleNodeValue("StartDate")
            If Me.mstrStartDate = "" Then
                Throw New Exception("Start Date is not provided in the request for MMSGetMachinesUtilization")
            End If
            strDays = objXMLHelper.XMLSelectSingleNodeValue("ReportDays")
            If strDays = "" Then
                Throw New Exception("Report Days is not provided in the request for MMSGetUsersUtilization")
            End If
            ' Non-numeric text makes TryParse return 0, which the next check rejects.
            Integer.TryParse(strDays, Me.mintDays)
            If Me.mintDays < 1 Then
                Throw New Exception("Report Days can not be less than 1 day.")
            End If
        End Sub

        Protected Overrides Sub OnHandlerBody()

            ' The caller's IgnoreConfiguration value is kept and restored in Finally after the
            ' handler forces it to True.
            Dim blnPrevIgnoreConfiguration As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
            Try
                SPFRequestContext.Instance.IgnoreConfiguration = True

                Dim strEndDate As String = String.Empty

                If Me.mintDays > 1 Then
                    Dim datetimeFormat As DateTimeFormatInfo = New DateTimeFormatInfo
                    strEndDate = DateTime.ParseExact(Me.mstrStartDate, "yyyyMMdd", datetimeFormat, DateTimeStyles.None).AddDays(Me.mintDays - 1).ToString("yyyyMMdd")
                End If

                ' Otherwise get the utilization for the IMMS objects IDs
                Dim objInputMachines As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.GetObjectsByUIDsAndDomain(Me.mcolMachineUIDs, Me.mcolMachineDomainUIDs)

                ' The requested machines form the top level of the result, and each one then gets
                ' its utilization objects attached.
                Me.mcolResults = New StructuredObjectCollection
                Me.mcolResults.AddRange(objInputMachines)

                For Each objStructuredItem As StructuredObject In Me.mcolResults
                    ' Add the interface data object and its children
                    Dim objMachineUtilization As IObjectDictionary = MMSCommonUtilities.GetUtilizationForMachine(objStructuredItem.IObject, Me.mstrStartDate, strEndDate)
                    If objMachineUtilization IsNot Nothing AndAlso objMachineUtilization.Count > 0 Then
                        ' Children are sorted on the IMMSUtilization date property so they come
                        ' out in date order.
                        objMachineUtilization.Sort("IMMSUtilization", "MMSUtilizationDateID")
                        objStructuredItem.Children.AddRange(objMachineUtilization)
                    End If
                Next

            Catch oException As Exception
                Tracing.Error(TracingTypes.ServerAPI, oException)
                Throw oException
            Finally
                SPFRequestContext.Instance.IgnoreConfiguration = blnPrevIgnoreConfiguration
            End Try

        End Sub

        Protected Overrides Sub OnSerialize()

            Dim xmlReplyElement As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
            ' A Nothing result is replaced with an empty collection so the Reply element still
            ' gets a serialized body.
            If Me.mcolResults Is Nothing Then
                Me.mcolResults = New StructuredObjectCollection
            End If

            Dim xmlElementUtilization As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(Me.mcolResults, New ExpandGraphSerializationWriter)

            xmlReplyElement.AppendChild(SPFRequestContext.Instance.Response.ImportNode(xmlElementUtilization, True))

        End Sub

#End Region ' Methods

    End Class

End Namespace
