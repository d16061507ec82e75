Imports System.Timers
Imports System.Xml
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Context
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities

Namespace APIs
    ''' <summary>
    ''' Looks up a machine by name and, when it has a linked-in object, takes it offline with
    ''' ExpirationType.ForcedLogout through MMSMachineStatusUtilities.
    ''' </summary>
    Public Class MMSSOIDeleteLinkedIn
        Inherits ServerAPI

        Private mstrMachineName As String = ""

        Protected Overrides Sub OnDeSerialize()
            Dim reqHelper As New Utilities.XMLRequestHelper()
            ' MachineName is the only parameter and must not be empty.
            mstrMachineName = reqHelper.XMLSelectSingleNodeValue("MachineName")
            If mstrMachineName = "" Then
                Throw New Exception("MachineName is not provided in the request")
            End If
        End Sub

        Protected Overrides Sub OnHandlerBody()
            Try
                ' The interface filter is added to the query request before RunByName, so only
                ' IMMSMachine objects match the name.
                SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSMachine")
                Dim Machines As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName(mstrMachineName)
                If Machines.Count > 0 Then
                    ' When several machines share the name, only the first returned is handled.
                    Dim localMachine As IObject = Machines(0)
                    Dim linkedIn As IObject = Utilities.MMSCommonUtilities.GetLinkedInForMachine(localMachine)
                    ' A machine with no linked-in object is left alone and the reply is still a
                    ' bare Reply element.
                    If Not linkedIn Is Nothing Then
                        Dim machineDisconnection As New MMSMachineStatusUtilities
                        machineDisconnection.OnMachineOffline(localMachine, ExpirationType.ForcedLogout)
                    End If
                End If
            Catch ex As Exception
                Diagnostics.Tracing.Error(Diagnostics.TracingTypes.OtherMMSDataAccessAPI, ex)
                Throw ex
            End Try

        End Sub

        Protected Overrides Sub OnSerialize()
            ' The reply carries no data beyond an empty Reply element.
            DisableSerializationOfModifiedItems = True
            Dim parentElement As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
        End Sub

    End Class
End Namespace
