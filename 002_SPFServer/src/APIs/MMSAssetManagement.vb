Imports SPF.Server.Components.Core
Imports SPF.Server.Utilities
Imports SPF.Server.Context
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema
Imports SPF.Server.Components
Imports System.Xml
Imports SPF.Diagnostics
Namespace APIs
    ''' <summary>
    ''' Server API that records a machine status change for a machine in a factory, or for the
    ''' ShutdownMachines status takes the listed machines offline. OnDeSerialize copies the request
    ''' values into fields, OnHandlerBody acts on them, and OnSerialize builds the reply.
    ''' mstrSessionStateValue and mobjLastLinkedIn carry the result of the login check from the
    ''' handler into the reply.
    ''' </summary>
    Public Class MMSAssetManagement
        Inherits SPF.Server.Components.Core.APIs.ServerAPI

        ''' <summary>
        ''' Raw request values as returned by XMLSelectSingleNodeValue; nothing checks them here, so
        ''' the factory and machine UIDs are only tested by the lookups in OnHandlerBody.
        ''' </summary>
        Private mstrFactoryUID As String
        Private mstrStatusType As String
        Private mstrMachineUID As String
        Private mstrUID As String
        Private mstrUserUID As String
        ''' <summary>
        ''' Compared with "TRUE" after ToUpper in PreMachineLoginValidation, so "true" and "True"
        ''' also force the logout; any other value leaves an existing session in place.
        ''' </summary>
        Private mstrForceLogout As String
        ''' <summary>
        ''' Session state of the machine's last linked-in record. A non-blank value means another
        ''' session is still active: OnHandlerBody then writes no status record, and OnSerialize
        ''' reports a failed StartLogin. It starts empty, so statuses that skip the login check
        ''' always proceed.
        ''' </summary>
        Private mstrSessionStateValue As String = String.Empty
        ''' <summary>
        ''' Set only by PreMachineLoginValidation; OnSerialize adds it to the reply when a
        ''' StartLogin fails.
        ''' </summary>
        Private mobjLastLinkedIn As SPF.Server.Schema.Interface.Generated.IObject = Nothing

        ''' <summary>
        ''' All six values are read for every status type, including ShutdownMachines, which uses
        ''' only StatusType.
        ''' </summary>
        Protected Overrides Sub OnDeSerialize()
            Dim objXMLHelper As New XMLRequestHelper
            mstrFactoryUID = objXMLHelper.XMLSelectSingleNodeValue("FactoryUID")
            mstrStatusType = objXMLHelper.XMLSelectSingleNodeValue("StatusType")
            mstrMachineUID = objXMLHelper.XMLSelectSingleNodeValue("MachineUID")
            mstrUID = objXMLHelper.XMLSelectSingleNodeValue("UID")
            mstrUserUID = objXMLHelper.XMLSelectSingleNodeValue("UserUID")
            mstrForceLogout = objXMLHelper.XMLSelectSingleNodeValue("ForceLogout")
        End Sub

        Protected Overrides Sub OnHandlerBody()

            Try
                ' ShutdownMachines needs no factory, user or machine UID; OnShutdownMachines reads
                ' the machines from the request document itself.
                If mstrStatusType = "ShutdownMachines" Then
                    SPFRequestContext.Instance.IgnoreConfiguration = True
                    OnShutdownMachines()
                    SPFRequestContext.Instance.IgnoreConfiguration = False
                Else
                    ' The factory, user and machine lookups run with IgnoreConfiguration set. It
                    ' is turned back off only just before the status record is processed, so
                    ' PreMachineLoginValidation also runs with it set.
                    SPFRequestContext.Instance.IgnoreConfiguration = True
                    Dim oFactory As IObject = MMSCommonUtilities.GetObjectByUID(mstrFactoryUID, "SPFPlant", "")
                    If oFactory Is Nothing Then
                        'Factory can't be null.
                        Throw New Exception("Factory UID doesn't exist in the database. UID = " + mstrFactoryUID)
                    End If

                    ' A user named in the request takes precedence. If UserUID is empty or does
                    ' not resolve, the request's own login user is used, and that user's name
                    ' becomes the request's user name.
                    Dim objLoginUser As IObject = Nothing
                    If Not String.IsNullOrEmpty(mstrUserUID) Then
                        objLoginUser = MMSCommonUtilities.GetObjectByUID(mstrUserUID, "SPFLoginUser", "")
                    End If
                    If objLoginUser Is Nothing Then
                        objLoginUser = SPFRequestContext.Instance.LoginUser
                    End If
                    SPFRequestContext.Instance.UserName = objLoginUser.Name

                    ' The machine must exist for every status other than ShutdownMachines; a UID
                    ' that does not resolve throws before any status is processed.
                    Dim oMachine As IObject = MMSCommonUtilities.GetObjectByUID(mstrMachineUID, "MMSMachine", "")
                    If oMachine Is Nothing Then
                        'Machine can't be null.
                        Throw New Exception("Machine UID doesn't exist in the database. UID = " + mstrMachineUID)
                    End If

                    ' Only the two login statuses check for an existing session, and that check
                    ' may fill mstrSessionStateValue, which the next test reads.
                    If mstrStatusType = "StartLogin" OrElse mstrStatusType = "StartMachineLogin" Then
                        PreMachineLoginValidation(oMachine)
                    End If
                    ' Example: StartLogin finds an active session and ForceLogout is "false", so
                    ' the value stays set and nothing is recorded. With ForceLogout "TRUE" the
                    ' session's license is checked in and the value is cleared, so the status is
                    ' processed.
                    If String.IsNullOrWhiteSpace(mstrSessionStateValue) Then
                        SPFRequestContext.Instance.IgnoreConfiguration = False
                        Dim objMMSDataLoadingUtilities As New MMSDataLoadingUtilities()
                        objMMSDataLoadingUtilities.ProcessMachineStatusRecord(mstrStatusType, oFactory, oMachine, mstrUID, objLoginUser)
                    End If

                End If

            Catch ex As Exception
                ' The error is traced and then rethrown, so the framework still sees the request
                ' fail.
                Tracing.Error(TracingTypes.SPFFramework, ex)
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Decides whether a login may proceed. If the machine has no linked-in record, or the
        ''' record has no session ID, it returns with mstrSessionStateValue still empty, and the
        ''' login goes ahead without any cleanup. Otherwise the session service's state for that ID
        ''' decides.
        ''' </summary>
        Private Sub PreMachineLoginValidation(pobjMachine As IObject)
            mobjLastLinkedIn = MMSCommonUtilities.GetLinkedInForMachine(pobjMachine)
            If mobjLastLinkedIn Is Nothing Then
                Return
            Else
                Tracing.Info(TracingTypes.SPFFramework, "Status Type='" & mstrStatusType & "'. There is linked in record found for this machine: " & pobjMachine.Name)
            End If
            Dim strSessionID As String = mobjLastLinkedIn.Interfaces.Item("IMMSLinkedIn").Properties.Item("MMSLinkedInSessionID").ToDisplayValue()
            If String.IsNullOrEmpty(strSessionID) Then
                Tracing.Warning(TracingTypes.SPFFramework, "Session ID is not found for linked-in record for machine: " & pobjMachine.Name)
                Return
            End If
            ' A blank state from the application-wide session service means the session no longer
            ' exists.
            mstrSessionStateValue = SPFApplicationContext.Instance.SessionStateService.GetSessionState(strSessionID)
            ' An active session is ended only when ForceLogout is TRUE. Its state is then cleared,
            ' so the rest of the request treats the machine as free.
            If Not String.IsNullOrWhiteSpace(mstrSessionStateValue) AndAlso mstrForceLogout.ToUpper() = "TRUE" Then
                OnForceSessionLogout()
                mstrSessionStateValue = String.Empty
            End If

            ' Whenever a linked-in record was found but no active session is left, either because
            ' the state was blank or because it was forced out, the machine is taken offline with
            ' ExpiredScheduler before the new status is processed.
            If String.IsNullOrWhiteSpace(mstrSessionStateValue) Then
                'Under hood cleanup for the machine
                Dim objStatusUtilities As New MMSMachineStatusUtilities
                objStatusUtilities.OnMachineOffline(pobjMachine, ExpirationType.ExpiredScheduler)
            End If
        End Sub

        ''' <summary>
        ''' Ends the session held in mstrSessionStateValue by checking in the license token of its
        ''' user. The login name, client host and caller are read from the session XML. The host
        ''' falls back to this server's machine name, and the caller falls back to MMSThickClient,
        ''' when those nodes are absent. A failed check-in throws SPFException 1353.
        ''' </summary>
        Private Sub OnForceSessionLogout()
            Dim objXMLDoc As New XmlDocument
            'mstrSessionStateValue would start with the keyword EXPIRED when the session expiration thread sets it to EXPIRED and this is not yet cleaned up
            'In that case we should ignore the EXPIRED keyword and force the logout of the session
            If mstrSessionStateValue.StartsWith("EXPIRED") Then
                ' Drops the 7-character EXPIRED prefix so the rest parses as XML; for example
                ' "EXPIRED<s/>" loads as "<s/>".
                objXMLDoc.LoadXml(mstrSessionStateValue.Substring(7))
            Else
                objXMLDoc.LoadXml(mstrSessionStateValue)
            End If
            ' Unlike the host and the caller, the login name has no fallback, so the session XML
            ' must carry this attribute.
            Dim mstrLoginName As String = objXMLDoc.DocumentElement.SelectSingleNode("//SPFLoginUser/ISPFLoginUser/@SPFLoginName").Value
            Dim strClient As String = Environment.MachineName
            If objXMLDoc.DocumentElement.SelectSingleNode("//ClientHostName") IsNot Nothing Then
                strClient = objXMLDoc.DocumentElement.SelectSingleNode("//ClientHostName").InnerText
            End If
            Dim strCalledFrom As String = "MMSThickClient"
            If objXMLDoc.DocumentElement.SelectSingleNode("//CalledFrom") IsNot Nothing Then
                strCalledFrom = objXMLDoc.DocumentElement.SelectSingleNode("//CalledFrom").InnerText
            End If
            Dim objToken As New Licensing.Token()

            If Not objToken.Checkin(mstrLoginName, strClient, strCalledFrom) Then
                Throw New SPFException(1353, "Error in communicating with the license manager")
            End If

        End Sub
        ''' <summary>
        ''' Every node that the absolute path /MachineUID matches is looked up as a machine and
        ''' taken offline as ForcedLogout. UIDs that do not resolve are skipped, and only a trace
        ''' entry marks each machine that is shut down.
        ''' </summary>
        Private Sub OnShutdownMachines()
            If SPFRequestContext.Instance.Request.SelectNodes("/MachineUID").Count > 0 Then
                For Each objMachine As XmlNode In SPFRequestContext.Instance.Request.SelectNodes("/MachineUID")
                    Dim oMachine As IObject = MMSCommonUtilities.GetObjectByUID(objMachine.InnerText, "MMSMachine", "")
                    If oMachine IsNot Nothing Then
                        Tracing.Info(TracingTypes.SPFFramework, "Shutting down machine: '" & oMachine.Name & "'")
                        'Under hood cleanup for the machine
                        Dim objStatusUtilities As New MMSMachineStatusUtilities
                        objStatusUtilities.OnMachineOffline(oMachine, ExpirationType.ForcedLogout)
                    End If
                Next

            End If
        End Sub


        ''' <summary>
        ''' Only StartLogin gets a reply body. It contains Reply/LoginStatus holding Successful, or
        ''' holding Failed with a Message, an optional CalledFrom, a User and an optional
        ''' ClientHostName. In the failed case the serialized linked-in record is also placed
        ''' directly under Reply. StartMachineLogin runs the same check but returns nothing.
        ''' </summary>
        Protected Overrides Sub OnSerialize()
            'Disable DeSerialization of Modified Items().
            Me.DisableSerializationOfModifiedItems = True

            If mstrStatusType = "StartLogin" Then
                Dim objReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
                Dim objStatus As XmlNode = objReply.AppendChild(SPFRequestContext.Instance.Response.CreateElement("LoginStatus"))
                If String.IsNullOrWhiteSpace(mstrSessionStateValue) Then
                    objStatus.InnerText = "Successful"
                Else
                    Dim objXMLDoc As New XmlDocument
                    ' The EXPIRED prefix is stripped here too, as in OnForceSessionLogout, before
                    ' the XML is parsed.
                    objXMLDoc.LoadXml(If(mstrSessionStateValue.StartsWith("EXPIRED"), mstrSessionStateValue.Substring(7), mstrSessionStateValue))
                    objStatus.InnerText = "Failed"
                    Dim objMessage As XmlNode = objStatus.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Message"))
                    objMessage.InnerText = "There is an existing active login session"
                    If objXMLDoc.SelectSingleNode("//CalledFrom") IsNot Nothing Then
                        Dim objCalledFrom As XmlNode = objStatus.AppendChild(SPFRequestContext.Instance.Response.CreateElement("CalledFrom"))
                        objCalledFrom.InnerText = objXMLDoc.SelectSingleNode("//CalledFrom").InnerText
                    End If

                    Dim objUser As XmlNode = objStatus.AppendChild(SPFRequestContext.Instance.Response.CreateElement("User"))
                    objUser.InnerText = objXMLDoc.SelectSingleNode("//SPFLoginUser/ISPFLoginUser/@SPFLoginName").Value
                    If objXMLDoc.SelectSingleNode("//ClientHostName") IsNot Nothing Then
                        Dim objClientHostName As XmlNode = objStatus.AppendChild(SPFRequestContext.Instance.Response.CreateElement("ClientHostName"))
                        objClientHostName.InnerText = objXMLDoc.SelectSingleNode("//ClientHostName").InnerText
                    End If
                    ' The state is filled only after a linked-in record has been found, so in this
                    ' branch the record is set. ImportNode with True copies the serialized element
                    ' and its whole subtree into the response document before it is appended.
                    If mobjLastLinkedIn IsNot Nothing Then
                        Dim element As Xml.XmlElement = SPFRequestContext.Instance.Serializer.Serialize(mobjLastLinkedIn, New SPF.Server.Components.Core.Serialization.EFXmlSerializationWriter)
                        objReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(element, True))
                    End If
                End If
            End If
        End Sub


    End Class
End Namespace
