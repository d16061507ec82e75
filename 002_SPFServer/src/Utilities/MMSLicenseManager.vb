' Checks licenses out and back in through a Token for one MMS session, recording each successful
' checkout as a flagged LicenseItem in the session's LicensedItems list. Both constructors look
' the session up by ID through MMSSessionManager and create a fresh Token, and every public method
' depends on that lookup. With no matching session, checkout returns NONE, the count check returns
' True, and release and checkin do nothing. CheckinLicense clears an item's flag after a
' successful reply, and ReleaseCheckedoutLicenses runs it over the whole list.
Imports System.ServiceModel
Imports SPF.Server.Context
Imports SPF.Server.Licensing

Namespace Utilities
    Public Class MMSLicenseManager

        ''' <summary>
        ''' Does this object really need to be a constructor variable ...
        ''' </summary>
        ''' <remarks></remarks>
        Private mobjMMSSession As MMSSession = Nothing

        Private mobjToken As Token = Nothing
        Public Sub New()
            ' Without an explicit ID, the session of the current request is used.
            OnInitiate(SPFRequestContext.Instance.SessionID)
        End Sub
        Public Sub New(ByVal pstrSessionID As String)
            OnInitiate(pstrSessionID)
        End Sub

        Public Sub OnInitiate(ByVal pstrSessionID As String)
            ' Nothing when no session with this ID is registered, which turns the later calls into
            ' no-ops or default results.
            mobjMMSSession = MMSSessionManager.FindSessionBySessionID(pstrSessionID)
            mobjToken = New Token()
        End Sub

        Public Sub ReleaseCheckedoutLicenses()


            If mobjMMSSession Is Nothing OrElse mobjMMSSession.LicensedItems Is Nothing Then Return

            ' CheckinLicense throws on a failed reply, so the loop stops at the first failure and
            ' later items stay flagged; items are only unflagged, never removed from the list.
            For Each lobjLicenseItem As LicenseItem In mobjMMSSession.LicensedItems
                CheckinLicense(lobjLicenseItem)
            Next

        End Sub


        Public Sub CheckinLicense(ByVal pobjLicenseItem As LicenseItem)

            'Trap for the following conditions ...
            '
            If mobjMMSSession Is Nothing Then Return
            If pobjLicenseItem Is Nothing Then Return
            If pobjLicenseItem.LicenseType = MMSLicenseTypes.NONE Then Return
            ' Items already checked in are skipped, so a second release makes no second Checkin
            ' call for them.
            If Not pobjLicenseItem.LicenseCheckedOut Then Return

            Dim lstrUser As String = mobjMMSSession.UserName
            ' The key is the numeric enum value, so a type whose value is 7 yields FEATURE=7, the
            ' same form CheckoutLicense sends.
            Dim lstrFeature As String = "FEATURE=" & CType(pobjLicenseItem.LicenseType, Integer).ToString
            ' The session ID is sent as the machine instance, as in the checkout, so the checkin
            ' pairs with it.
            Dim lstrMachineInstance As String = mobjMMSSession.SessionID

            Dim lblnReply As Boolean
            lblnReply = mobjToken.Checkin(lstrUser, lstrMachineInstance, lstrFeature)

            If lblnReply = False Then
                Throw New SPFException(1353, "Error in communicating with the license manager")
            Else
                ' The flag is cleared only after a successful reply; on failure it stays set and
                ' the exception above propagates.
                pobjLicenseItem.LicenseCheckedOut = False
            End If

        End Sub

        Public Function CheckLicenseCount(ByVal peLicenseType As MMSLicenseTypes, ByVal pintRequiredCount As Integer) As Boolean

            'Trap for the following conditions ...
            '
            If mobjMMSSession Is Nothing Then Return True
            ' NONE needs no license, so the check passes without calling the Token.
            If peLicenseType = MMSLicenseTypes.NONE Then Return True

            Dim lstrUser As String = mobjMMSSession.UserName
            Dim lstrMachineInstance As String = mobjMMSSession.SessionID
            ' For a type whose value is 7 and a required count of 2 the key is KEYCOUNT=7=2;
            ' nothing is recorded in the session.
            Dim lstrProductKey As String = "KEYCOUNT=" & CType(peLicenseType, Integer) & "=" & pintRequiredCount.ToString

            Dim lstrStatusMessage As String = ""

            If mobjToken.Checkout(lstrUser, lstrMachineInstance, False, lstrProductKey, False, lstrStatusMessage) = False Then
                If lstrStatusMessage <> "" Then
                    Diagnostics.Tracing.Warning(Diagnostics.TracingTypes.ServerConsole, _
                        "License error: " + lstrStatusMessage)
                End If
                Return False
            End If

            Return True

        End Function

        Public Function CheckoutLicense(ByVal peLicenseType As MMSLicenseTypes) As MMSLicenseTypes

            'Trap for the following conditions ...
            '
            If mobjMMSSession Is Nothing Then Return MMSLicenseTypes.NONE
            If mobjMMSSession.LicensedItems Is Nothing Then Return MMSLicenseTypes.NONE
            If peLicenseType = MMSLicenseTypes.NONE Then Return MMSLicenseTypes.NONE

            'First, lets see if we already have this license ... in case of WCF.
            '
            For Each lobjLicenseItem As LicenseItem In mobjMMSSession.LicensedItems
                'Simply return this license ...
                '
                If lobjLicenseItem.LicenseType = peLicenseType Then
                    ' Only an item still flagged is reused; a checked-in item of the same type is
                    ' passed over and a new checkout appends a second item of that type.
                    If lobjLicenseItem.LicenseCheckedOut Then
                        Diagnostics.Tracing.Info(Diagnostics.TracingTypes.ServerConsole, _
                            "License for product " & CType(peLicenseType, Integer) & " has been checked out.")
                        Return peLicenseType
                    End If
                End If
            Next

            Dim lstrUser As String = mobjMMSSession.UserName
            Dim lstrMachineInstance As String = mobjMMSSession.SessionID
            Dim lstrStatusMessage As String = ""
            Dim lstrFeatureName As String = "FEATURE="

            Diagnostics.Tracing.Info(Diagnostics.TracingTypes.ServerConsole, _
                    "Checking out license for product " & CType(peLicenseType, Integer))

            Dim lCheckoutLicense As MMSLicenseTypes = MMSLicenseTypes.NONE
            If mobjToken.Checkout(lstrUser, lstrMachineInstance, False, lstrFeatureName & CType(peLicenseType, Integer), False, lstrStatusMessage) = False Then
                If lstrStatusMessage <> "" Then
                    ' Only K_PROCLIENT_C has a fallback: K_INSPECT_C is tried, and on success that
                    ' type is recorded and returned, so callers must use the return value rather
                    ' than the type they asked for.
                    If peLicenseType = MMSLicenseTypes.K_PROCLIENT_C Then
                        ''Need to try to checkout the K_INSPECT_C before we throw an error
                        If mobjToken.Checkout(lstrUser, lstrMachineInstance, False, lstrFeatureName & CType(MMSLicenseTypes.K_INSPECT_C, Integer), False, lstrStatusMessage) = False Then
                            If lstrStatusMessage <> "" Then
                                Throw New SPFException(1568, "License error: $1", lstrStatusMessage)
                            Else
                                Throw New SPFException(1353, "Error in communicating with the license manager")
                            End If
                        Else
                            lCheckoutLicense = MMSLicenseTypes.K_INSPECT_C
                        End If
                    End If
                Else
                    ' A failed call with an empty status message is treated as a communication
                    ' failure.
                    Throw New SPFException(1353, "Error in communicating with the license manager")
                End If
            Else
                lCheckoutLicense = peLicenseType
            End If

            ' When the first call failed with a message for a type other than K_PROCLIENT_C, the
            ' result stays NONE and nothing is recorded or thrown.
            If lCheckoutLicense <> MMSLicenseTypes.NONE Then
                Dim lobjLicenseItem As LicenseItem = New LicenseItem(lCheckoutLicense)
                lobjLicenseItem.LicenseCheckedOut = True
                mobjMMSSession.LicensedItems.Add(lobjLicenseItem)
            End If

            Diagnostics.Tracing.Info(Diagnostics.TracingTypes.ServerConsole, _
                        "Successfully Checked Out License: " + lCheckoutLicense.ToString)
            Return lCheckoutLicense

        End Function

    End Class
End Namespace
