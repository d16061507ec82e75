Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Utilities
Imports SPF.Server.Context
Imports SPF.Server.Configuration
Imports SPF.Server.DataAccess
Imports SPF.Server.Components
Imports System.Linq
Imports System.Xml
Imports System.Xml.Serialization
Imports SPF.Diagnostics

Namespace APIs

    ''' <summary>
    ''' Returns the client methods the login user can reach in the top configuration. The list is
    ''' narrowed by licence for thick-client and web sessions and is returned unfiltered otherwise.
    ''' </summary>
    Public Class MMSGetClientMethods
        Inherits SPF.Server.Components.Core.APIs.ServerAPI

        Private mobjMMSClientMethods As IObjectDictionary = Nothing

        #Region "SPF Override Methods"

        ''' <summary>
        ''' Nothing is read from the request, because the user and the configuration come from the
        ''' request and application contexts.
        ''' </summary>
        Protected Overrides Sub OnDeSerialize()

        End Sub

        Protected Overrides Sub OnHandlerBody()
            Try
                'initialize required object and variables for further processing
                Dim objMMSDBQueryUtilities As New MMSDBQueryUtilities
                Dim lobjAccessibleMMSClientMethods As IObjectDictionary

                lobjAccessibleMMSClientMethods = objMMSDBQueryUtilities.GetMMSClientMethodsForUserInConfig(SPFRequestContext.Instance.LoginUser.UID, SPFApplicationContext.Instance.ConfigurationTop().UID)
                Tracing.Info(TracingTypes.MMS, "lobjAccessibleMMSClientMethods count:" & lobjAccessibleMMSClientMethods.Count)

                Dim lobjCurrentSession As MMSSession = MMSSessionManager.GetCurrentSession

                ' Without a session there is no caller type to filter by, so every accessible
                ' method is returned.
                If lobjCurrentSession IsNot Nothing Then

                    'methods for current session literally describes the session type and session is created at login time
                    'session can be created in two ways:
                    '1. during login, a particular application call logon API to create session and pass session id along with login result
                    '2. during login, a particular application can call logon API without sessionID, in this case logon API itself creates session and returns sessionID

                    'in 1st cases current session should be not found because no session is set for current thread and current thread has just returned from Login API result

                    'in 2nd case there will be session set to current thread because session is created along with current thread (For example: same thread will be used for multiple API
                    'calls in a session. Hence logonAPI(first call in a session) itself is executed on the same thread so current thread will have reference to session object).
                    'Even the 2nd case can happen in any other API as well. But same above description holdson because session and thread lifetime.

                    MethodsWithRequiredLicense(lobjCurrentSession, lobjAccessibleMMSClientMethods)

                Else
                    mobjMMSClientMethods = lobjAccessibleMMSClientMethods
                End If

                ' Every branch above assigns mobjMMSClientMethods, so it is not Nothing here.
                Tracing.Info(TracingTypes.MMS, "mobjMMSClientMethods count: " & mobjMMSClientMethods.Count)
            Catch ex As Exception
                Tracing.Error(TracingTypes.MMS, ex)
                Throw ex
            End Try
        End Sub

        Protected Overrides Sub OnSerialize()
            'set response - serialized Client Methods assigned to thick, web or connect client
            Dim objResponseElement As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

            'if any method is found, then append it to response XML
            If (Not mobjMMSClientMethods Is Nothing) Then
                ' The Reply element is always written, and it stays empty when no method list was
                ' built.
                objResponseElement.AppendChild(SPFRequestContext.Instance.Response.ImportNode(SPFRequestContext.Instance.Serializer.Serialize(mobjMMSClientMethods, New EFXmlSerializationWriter), True))
            End If
        End Sub

        #End Region

        #Region "Helper Methods"

        ' to return client methods with applicable licences for particular clients
        Private Sub MethodsWithRequiredLicense(ByVal pobjCurrentSession As MMSSession, ByVal pobjAccessibleMMSClientMethods As IObjectDictionary)

            ' The thick client checks out one licence for the whole set, the strongest that any
            ' method needs. The type CheckoutLicense actually returns, not the one requested, then
            ' decides which methods are kept.
            If pobjCurrentSession.CalledFrom = "MMSThickClient" Then
                mobjMMSClientMethods = New ObjectDictionary()

                Dim objMMSLicenseManager As New MMSLicenseManager
                Dim lobjRequiredLicense As MMSLicenseTypes

                lobjRequiredLicense = LicenseRequiredForMethods(pobjAccessibleMMSClientMethods)
                Tracing.Info(TracingTypes.MMS, "lobjRequiredLicense type: " & lobjRequiredLicense.ToString())

                Dim lobjCheckedoutLicense As MMSLicenseTypes = objMMSLicenseManager.CheckoutLicense(lobjRequiredLicense)

                For Each lobjMMSClientMethod In pobjAccessibleMMSClientMethods
                    If HasLicenseForMethod(lobjMMSClientMethod, lobjCheckedoutLicense) Then
                        mobjMMSClientMethods.Add(lobjMMSClientMethod)
                    End If
                Next

            ElseIf pobjCurrentSession.CalledFrom = "MMSWeb" Then
                ' The web client checks a licence for each method. Only product view and Pulse
                ' view map to a licence type here, so every other method reaches the checkout
                ' below with NONE.
                mobjMMSClientMethods = New ObjectDictionary()
                Dim objMMSLicenseManager As New MMSLicenseManager

                For Each lobjMMSMethod In pobjAccessibleMMSClientMethods
                    Dim lobjSPFMethod As ISPFMethod = CType(lobjMMSMethod.Interfaces("ISPFMethod"), ISPFMethod)
                    Dim lobjMMSLicensedType As MMSLicenseTypes = MMSLicenseTypes.NONE

                    If lobjSPFMethod.SPFArgument1 = "Product" AndAlso lobjSPFMethod.SPFArgument3 = "View" Then
                        lobjMMSLicensedType = MMSLicenseTypes.K_WEBPRODVIEW_C
                    ElseIf lobjSPFMethod.SPFArgument1 = "Pulse" AndAlso lobjSPFMethod.SPFArgument3 = "View" Then
                        lobjMMSLicensedType = MMSLicenseTypes.K_ENV_VIEW_C
                    ElseIf lobjSPFMethod.SPFArgument1 = "Factory" AndAlso lobjSPFMethod.SPFArgument3 = "Create" Then
                        'Check for license count for factory.
                        Dim llngFactoryCount As Integer = MMSCommonUtilities.GetMMSFactories.Count
                        Tracing.Info(TracingTypes.MMS, "Get license count for factory, factory count is: " & llngFactoryCount)

                        If objMMSLicenseManager.CheckLicenseCount(MMSLicenseTypes.K_FACTORY_COUNT_C, llngFactoryCount) Then
                            Tracing.Info(TracingTypes.MMS, "License count for factory is greater than factory count.")
                            'If factory count is within the range of licensed count then create button should be enabled.
                            mobjMMSClientMethods.Add(lobjMMSMethod)
                        Else
                            'Factory count has reached the licensed count. Do not add create method
                            'since factory count should not be greater than licensed count.
                            Tracing.Info(TracingTypes.MMS, "Factory count has reached the licensed count.")
                        End If
                        Continue For
                    End If

                    ' A method is kept only when the checkout hands back exactly the type that was
                    ' asked for.
                    If objMMSLicenseManager.CheckoutLicense(lobjMMSLicensedType) = lobjMMSLicensedType Then
                        mobjMMSClientMethods.Add(lobjMMSMethod)
                    End If
                Next

            Else
                ' Other callers get the accessible methods with no licence filtering.
                mobjMMSClientMethods = pobjAccessibleMMSClientMethods
            End If

        End Sub

        ' to assign required license to any method
        Private Function HasLicenseForMethod(ByVal pobjMMSClientMethod As IObject, ByVal pobjLicensedType As MMSLicenseTypes) As Boolean

            ' PROCLIENT covers both method levels, INSPECT covers only inspect-level methods, and
            ' any other checked-out type admits nothing.
            Dim lobjSPFMethod As ISPFMethod = CType(pobjMMSClientMethod.Interfaces("ISPFMethod"), ISPFMethod)
            Select Case LicenseRequiredForMethod(lobjSPFMethod)
                Case MMSLicenseTypes.K_INSPECT_C
                    Return (pobjLicensedType = MMSLicenseTypes.K_PROCLIENT_C OrElse pobjLicensedType = MMSLicenseTypes.K_INSPECT_C)
                Case MMSLicenseTypes.K_PROCLIENT_C
                    Return (pobjLicensedType = MMSLicenseTypes.K_PROCLIENT_C)
            End Select

            Return False
        End Function

        ' to return the license required for list of client methods
        Private Function LicenseRequiredForMethods(ByVal pobjMethods As IObjectDictionary) As MMSLicenseTypes

            ' Returns PROCLIENT at the first method that needs it. An empty set, or one with only
            ' inspect-level methods, yields INSPECT. Objects without ISPFMethod are not counted.
            For Each lobjMethod In pobjMethods
                If lobjMethod.Interfaces.Contains("ISPFMethod") Then
                    Dim lobjSPFMethod As ISPFMethod = CType(lobjMethod.Interfaces("ISPFMethod"), ISPFMethod)
                    If LicenseRequiredForMethod(lobjSPFMethod) = MMSLicenseTypes.K_PROCLIENT_C Then
                        Return MMSLicenseTypes.K_PROCLIENT_C
                    End If
                End If
            Next

            Return MMSLicenseTypes.K_INSPECT_C

        End Function

        ' to return the license required for any client method
        Private Function LicenseRequiredForMethod(ByVal pobjSPFMethod As ISPFMethod) As MMSLicenseTypes

            'For update and read-only methods create and execute
            Select Case pobjSPFMethod.SPFArgument1

                ' Only changing actions need PROCLIENT: Create, Edit, Update and Delete, plus
                ' Revise for Product. Any other action, Workflow, and unlisted SPFArgument1 values
                ' all need INSPECT.
                Case "InspectionPlan", "MMSInspectionPlan"
                    Select Case pobjSPFMethod.SPFArgument3
                        Case "Create", "Edit", "Update", "Delete"
                            Return MMSLicenseTypes.K_PROCLIENT_C
                        Case Else
                            Return MMSLicenseTypes.K_INSPECT_C
                    End Select

                Case "Routine", "MMSProgram"
                    Select Case pobjSPFMethod.SPFArgument3
                        Case "Create", "Edit", "Update", "Delete"
                            Return MMSLicenseTypes.K_PROCLIENT_C
                        Case "Execute", "View"
                            Return MMSLicenseTypes.K_INSPECT_C
                        Case Else
                            Return MMSLicenseTypes.K_INSPECT_C
                    End Select

                Case "Product"
                    Select Case pobjSPFMethod.SPFArgument3

                        Case "Revise", "Create", "Edit", "Update", "Delete"
                            Return MMSLicenseTypes.K_PROCLIENT_C
                        Case Else
                            Return MMSLicenseTypes.K_INSPECT_C
                    End Select

                Case "Workflow"
                    Return MMSLicenseTypes.K_INSPECT_C

                Case Else
                    Return MMSLicenseTypes.K_INSPECT_C

            End Select
        End Function

        #End Region

    End Class
End Namespace
