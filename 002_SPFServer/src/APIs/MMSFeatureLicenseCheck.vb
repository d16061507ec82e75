' Checks a license feature in or out for the current user and session. Deserialization requires
' LicenseFunction and LicenseFeature. The handler builds a "FEATURE=<feature>" request and calls
' Licensing.Token.Checkin or Checkout, raising SPFException 1353 or 1568 when the license call
' fails. It sets a success flag only after the call succeeds, and serialization returns that flag
' as the text of a Result element.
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
Public Class MMSFeatureLicenseCheck
    Inherits SPF.Server.Components.Core.APIs.ServerAPI
    Private mstrFunction As String
    Private mstrFeature As String
    ''' <summary>
    ''' Stays False unless OnHandlerBody reaches its end without throwing.
    ''' </summary>
    Private mbResult As Boolean = False
    Protected Overrides Sub OnDeSerialize()
        Dim objRequestHelper As New XMLRequestHelper
        mstrFunction = objRequestHelper.XMLSelectSingleNodeValue("LicenseFunction")
        If String.IsNullOrEmpty(mstrFunction) Then
            Throw New Exception("LicenseFunction is required in server API.")
        End If

        mstrFeature = objRequestHelper.XMLSelectSingleNodeValue("LicenseFeature")
        If String.IsNullOrEmpty(mstrFeature) Then
            Throw New Exception("LicenseFeature is required in server API.")
        End If
    End Sub

    Protected Overrides Sub OnHandlerBody()
        Try
            MyBase.OnHandlerBody()
            Dim mDetails As String = ""
            Dim mobjToken As New Licensing.Token()
            Dim mstrLoginName As String = SPFRequestContext.Instance.UserName
            ' For a LicenseFeature of "X" the request string is "FEATURE=X".
            Dim mstrFeatureRequest As String = "FEATURE=" & mstrFeature
            Dim mstrSessionID As String = SPFRequestContext.Instance.SessionID
            ' The comparison ignores case, so "checkin" or "CHECKIN" take this branch; the same
            ' holds for "Checkout" below.
            If String.Compare(mstrFunction, "CheckIn", True) = 0 Then
                If (Not mobjToken.Checkin(mstrLoginName, mstrSessionID, mstrFeatureRequest)) Then
                    Throw New SPFException(1353L, "Error in communicating with the license manager")
                End If
            ElseIf String.Compare(mstrFunction, "Checkout", True) = 0 Then
                If (mobjToken.Checkout(mstrLoginName, mstrSessionID, False, mstrFeatureRequest, False, mDetails) = False) Then
                    ' A non-empty details text left by Checkout becomes the $1 argument of error
                    ' 1568; with no details the generic error 1353 is raised instead.
                    If (mDetails <> "") Then
                        Throw New SPFException(1568L, "License error: $1", mDetails)
                    End If
                    Throw New SPFException(1353L, "Error in communicating with the license manager")
                End If
            Else
                ' Any other function name fails the request instead of returning a False result.
                Throw New Exception("Unknow license function: " & mstrFunction)
            End If
            mobjToken = Nothing
            mbResult = True
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Protected Overrides Sub OnSerialize()
        Dim objReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
        Dim objResult As XmlNode = objReply.OwnerDocument.CreateElement("Result")
        ' Boolean.ToString writes "True" or "False".
        objResult.InnerText = mbResult.ToString()
        objReply.AppendChild(objResult)
    End Sub
End Class
End Namespace
