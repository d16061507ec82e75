Imports SPF.Server.Components.Core
Imports SPF.Server.Utilities
Imports SPF.Server.Context
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema
Imports SPF.Server.Components
Imports SPF.Diagnostics
Imports System.Xml

Namespace APIs
    ''' <summary>
    ''' Server API that cleans up after expired sessions. With a linked-in session ID it processes
    ''' every linked-in record carrying that ID as ExpiredCacheMachine. Otherwise it uses a session
    ''' ID and a user login UID to process one expired user login.
    ''' </summary>
    Public Class MMSProcessExpiredData
        Inherits SPF.Server.Components.Core.APIs.ServerAPI

        Private mstrMMSLinkedInSessionID As String = String.Empty
        Private mstrSessionID As String = String.Empty
        Private mstrUserLoginUID As String = String.Empty
        ''' <summary>
        ''' SessionID and UserLoginUID are read only when no linked-in session ID is given, so the
        ''' two modes never mix.
        ''' </summary>
        Protected Overrides Sub OnDeSerialize()
            Dim objXMLHelper As New XMLRequestHelper
            mstrMMSLinkedInSessionID = objXMLHelper.XMLSelectSingleNodeValue("MMSLinkedInSessionID")
            If String.IsNullOrEmpty(mstrMMSLinkedInSessionID) Then
                mstrSessionID = objXMLHelper.XMLSelectSingleNodeValue("SessionID")
                mstrUserLoginUID = objXMLHelper.XMLSelectSingleNodeValue("UserLoginUID")
            End If
        End Sub

        Protected Overrides Sub OnHandlerBody()
            If Not String.IsNullOrEmpty(mstrMMSLinkedInSessionID) Then
                Dim objLinkedIns As List(Of IObject) = MMSCommonUtilities.GetLinkedInsBySessionID(mstrMMSLinkedInSessionID)
                For Each objLinkedIn As IObject In objLinkedIns
                    Tracing.Info(TracingTypes.SPFFramework, "Processing expired linked-in: " & objLinkedIn.Name)
                    ' If the request has no user name, the first record's creator becomes the user
                    ' name, and it stays that way for the rest of the loop.
                    If String.IsNullOrEmpty(SPFRequestContext.Instance.UserName) Then
                        SPFRequestContext.Instance.UserName = objLinkedIn.CreationUser
                    End If
                    Dim objStatusUtilities As New MMSMachineStatusUtilities
                    objStatusUtilities.ProcessExpiredLoginSession(objLinkedIn, ExpirationType.ExpiredCacheMachine)
                Next
            Else
                ' Both values are needed; if either is missing, the request silently does nothing.
                If Not String.IsNullOrEmpty(mstrSessionID) AndAlso Not String.IsNullOrEmpty(mstrUserLoginUID) Then
                    Tracing.Info(TracingTypes.SPFFramework, "Processing expired user login, UID=" & mstrUserLoginUID)
                    Dim objStatusUtilities As New MMSMachineStatusUtilities
                    objStatusUtilities.ProcessExpiredUserLogin(mstrSessionID, mstrUserLoginUID)
                End If
            End If

        End Sub

        Protected Overrides Sub OnSerialize()
            'Disable DeSerialization of Modified Items().
            Me.DisableSerializationOfModifiedItems = True

            ' The reply is only an empty Reply element.
            Dim objReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
        End Sub
    End Class
End Namespace
