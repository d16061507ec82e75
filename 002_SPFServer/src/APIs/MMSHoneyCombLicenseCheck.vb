' Checks HoneyComb client licenses in or out for the current user and session. Deserialization
' requires LicenseFunction and reads ClientLicensedFeature and an optional SessionInfo/CalledFrom.
' CheckIn releases the named feature. Checkout tries the ProClient feature first, falls back to
' Inspect, and records which one was granted. Only for Checkout does the Reply carry a
' ClientLicensedFeature element naming that feature.
Imports System.Xml
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Utilities
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Helpers
Imports SPF.Diagnostics
Imports SPF.Core.Exceptions
Imports SPF.Server.Runtime
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Interface.Generated

Namespace APIs
Public Class MMSHoneyCombLicenseCheck
    Inherits SPF.Server.Components.Core.APIs.ServerAPI
    Private mstrCalledFrom As String = String.Empty
    Private mstrFunction As String = String.Empty
    Private mstrClientLicensedFeature As String = String.Empty
    ''' <summary>
    ''' Feature numbers appended to "FEATURE=" in license requests; the request values
    ''' "K_PROCLIENT_C" and "K_INSPECT_C" select them by name.
    ''' </summary>
    Private Const K_PROCLIENT_C As Integer = 232
    Private Const K_INSPECT_C As Integer = 233

    Protected Overrides Sub OnDeSerialize()
        Dim objRequestHelper As New XMLRequestHelper
        mstrFunction = objRequestHelper.XMLSelectSingleNodeValue("LicenseFunction")
        If String.IsNullOrEmpty(mstrFunction) Then
            Throw New Exception("LicenseFunction is required in server API.")
        End If
        ' Optional at this stage. CheckIn throws later if the value is missing or not one of the
        ' two names, and Checkout ignores the input and overwrites it with the feature it obtains.
        mstrClientLicensedFeature = objRequestHelper.XMLSelectSingleNodeValue("ClientLicensedFeature")
        ' Checking that the node exists first means CalledFrom keeps String.Empty when
        ' SessionInfo/CalledFrom is absent.
        If objRequestHelper.XMLSelectSingleNode("SessionInfo/CalledFrom") IsNot Nothing Then
            mstrCalledFrom = objRequestHelper.XMLSelectSingleNodeValue("SessionInfo/CalledFrom")
        End If
    End Sub

    Protected Overrides Sub OnHandlerBody()
        Try
            Dim mDetails As String = ""
            Dim mobjToken As New Licensing.Token()
            Dim mstrLoginName As String = SPFRequestContext.Instance.UserName
            Dim mstrSessionID As String = SPFRequestContext.Instance.SessionID
            Dim mstrFeatureRequest As String = "FEATURE="
            If String.Compare(mstrFunction, "CheckIn", True) = 0 Then
                If mstrClientLicensedFeature = "K_PROCLIENT_C" Then
                    ' An Integer appended with &= becomes text, so K_PROCLIENT_C yields the
                    ' request "FEATURE=232".
                    mstrFeatureRequest &= K_PROCLIENT_C
                ElseIf mstrClientLicensedFeature = "K_INSPECT_C" Then
                    mstrFeatureRequest &= K_INSPECT_C
                Else
                    Throw New Exception("ClientLicensedFeature is either not passed in or invalid server API.")
                End If

                If (Not mobjToken.Checkin(mstrLoginName, mstrSessionID, mstrFeatureRequest)) Then
                    Throw New SPFException(1353L, "Error in communicating with the license manager")
                End If
            ElseIf String.Compare(mstrFunction, "Checkout", True) = 0 Then
                'Try first ProClient license
                If (mobjToken.Checkout(mstrLoginName, mstrSessionID, False, mstrFeatureRequest & K_PROCLIENT_C, False, mDetails) = False) Then
                    ' The fallback to Inspect happens only when the first Checkout leaves details
                    ' text. A failure with empty details raises 1353 at once, without trying
                    ' Inspect.
                    If (mDetails <> "") Then
                        'If license error with ProClient see if we can get Inspect License
                        If (mobjToken.Checkout(mstrLoginName, mstrSessionID, False, mstrFeatureRequest & K_INSPECT_C, False, mDetails) = False) Then
                            ' The details tested here come from the second Checkout, so error 1568
                            ' reports the Inspect failure.
                            If (mDetails <> "") Then
                                Throw New SPFException(1568L, "License error: $1", mDetails)
                            End If
                            Throw New SPFException(1353L, "Error in communicating with the license manager")
                        End If
                        mstrClientLicensedFeature = "K_INSPECT_C" 'We have been able to get Inspect License
                    Else
                        Throw New SPFException(1353L, "Error in communicating with the license manager")
                    End If
                Else
                    mstrClientLicensedFeature = "K_PROCLIENT_C" 'We have been able to get ProClient License
                End If
            Else
                ' Function names are compared ignoring case, and any other name fails the request.
                Throw New Exception("Unknow license function: " & mstrFunction)
            End If
            mobjToken = Nothing
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Protected Overrides Sub OnSerialize()
        Dim objReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
        ' CheckIn replies with an empty Reply element; after a successful Checkout the element
        ' holds "K_PROCLIENT_C" or "K_INSPECT_C".
        If String.Compare(mstrFunction, "Checkout", True) = 0 Then
            Dim objFeature As XmlNode = objReply.OwnerDocument.CreateElement("ClientLicensedFeature")
            objFeature.InnerText = mstrClientLicensedFeature
            objReply.AppendChild(objFeature)
        End If
    End Sub
End Class
End Namespace
