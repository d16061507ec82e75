Imports SPF.Server.Schema.Interface.Generated

Namespace Utilities
Public Class MMSEmailUtilities
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Sending email after creation of new user without providing the email recipient.
    ''' </summary>
    Public Sub MMSSendNotificationForUserCreation(ByVal pobjCreatedObject As IObject, ByVal pstrUserPassword As String)
        Dim colUser As Schema.Collections.IObjectDictionary = New Schema.Collections.ObjectDictionary
        colUser.Add(pobjCreatedObject)
        MMSSendNotificationForCreation(pobjCreatedObject, colUser, pstrUserPassword)
    End Sub

    ''' <summary>
    ''' Sends the creation notice for any object to one given user; no password is passed on, so a
    ''' password placeholder in the body is replaced with an empty string.
    ''' </summary>
    Public Sub MMSSendNotificationForCreation(ByVal pobjCreatedObject As IObject, ByVal pobjUser As IObject)
        Dim colUser As Schema.Collections.IObjectDictionary = New Schema.Collections.ObjectDictionary
        colUser.Add(pobjUser)
        MMSSendNotificationForCreation(pobjCreatedObject, colUser, String.Empty)
    End Sub

    ''' <summary>
    ''' Looks up the email definition for the object's class, builds one message from it and sends
    ''' that same message to every user in the dictionary who has an email address; it does nothing
    ''' if the object is Nothing or no definition is found.
    ''' </summary>
    Public Sub MMSSendNotificationForCreation(ByVal pobjCreatedObject As IObject, ByVal pobjUsers As Schema.Collections.IObjectDictionary, ByVal pstrUserPassword As String)
        If pobjCreatedObject Is Nothing Then
            Exit Sub
        End If

        Diagnostics.Tracing.Info(Diagnostics.TracingTypes.Web, "Preparing sending email for object creation, Name = '" + pobjCreatedObject.Name + "', Class = '" + pobjCreatedObject.ClassDefinitionUID + "'")
        ' The lookup key combines the notification type and the object's class, so each class
        ' needs its own stored definition.
        Dim oEmailDef As ISPFEmailDef = MMSGetEmailDefinition(pobjCreatedObject, MMSNotificationType.MMSObjectCreation)

        If oEmailDef Is Nothing Then
            Exit Sub
        Else
            Diagnostics.Tracing.Info(Diagnostics.TracingTypes.Web, "Found email definition: '" + oEmailDef.Name + "'")
        End If

        Dim oMessage As ISPFEmail = Nothing
        Dim oEmailServer As ISPFEmailServer = SPF.Server.Context.SPFRequestContext.Instance.EmailServer

        If Not (oEmailServer Is Nothing) Then
            ' The message stays Nothing when no email server is available; sending is then skipped
            ' below, because the loop also checks the server.
            oMessage = oEmailServer.NewMessage(True)
        End If

        If (Not oMessage Is Nothing) AndAlso (Not oEmailDef Is Nothing) Then
            oMessage.SPFSubject = oEmailDef.SPFSubjectText
            Dim strSPFBodyText As String = oEmailDef.SPFBodyText
            ' Stored body texts mark line breaks with $NL$, which becomes a CRLF pair before the
            ' placeholders are filled.
            strSPFBodyText = strSPFBodyText.Replace("$NL$", vbCrLf)

            oMessage.SPFBody = ReplaceBodyText(pobjCreatedObject, strSPFBodyText, pstrUserPassword)
        End If

        Dim user As Schema.Collections.IObjectEnumerator = pobjUsers.GetEnumerator
        Do While user.MoveNext()
            ' Every entry in the recipient dictionary is read through ISPFLoginUser to get its
            ' address.
            Dim oLoginUser As ISPFLoginUser = user.Value.Interfaces("ISPFLoginUser")
            ' Users with an empty address are skipped quietly rather than failing the whole send.
            If oEmailServer IsNot Nothing AndAlso Not String.IsNullOrEmpty(oLoginUser.SPFEmailAddress) Then
                Diagnostics.Tracing.Info(Diagnostics.TracingTypes.Web, "Sending email to '" + oLoginUser.SPFEmailAddress + "'")
                oEmailServer.SendEmail(oLoginUser.SPFEmailAddress, oMessage)
            End If
        Loop
        user = Nothing
    End Sub

    ''' <summary>
    ''' Runs a named query whose name is the enum member name followed by the class UID, for example
    ''' MMSObjectCreation and SPFLoginUser give MMSObjectCreationSPFLoginUser. Only the first result
    ''' is used, and Nothing is returned when the query finds none.
    ''' </summary>
    Private Function MMSGetEmailDefinition(ByVal pobjObject As IObject, ByVal peNotificationType As MMSNotificationType) As ISPFEmailDef
        Dim ocolEmailDefs As Schema.Collections.IObjectDictionary
        Dim oEmailDef As ISPFEmailDef = Nothing

        SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.AddQueryInterface("ISPFEmailDef")
        ocolEmailDefs = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.RunByName(peNotificationType.ToString + pobjObject.ClassDefinitionUID)

        If ocolEmailDefs.Count > 0 Then
            oEmailDef = ocolEmailDefs.Item(0).Interfaces("ISPFEmailDef")
        End If

        Return oEmailDef
    End Function

    ''' <summary>
    ''' Placeholders are filled only for SPFLoginUser objects; for any other class the text comes
    ''' back as it was given.
    ''' </summary>
    Private Function ReplaceBodyText(ByVal pobjObject As IObject, ByVal pstrSPFBodyText As String, ByVal pstrUserPassword As String) As String
        Dim text As String = pstrSPFBodyText

        If pobjObject.ClassDefinitionUID = "SPFLoginUser" Then
            Dim param As String = "$ISPFLoginUser.SPFLoginName"
            ' Fills the login name from the object's own property, or with an empty string when
            ' that interface or property is missing.
            text = text.Replace(param, GetProperty(pobjObject, param))

            param = "$ISPFLoginUser.SPFPassword"
            text = text.Replace(param, pstrUserPassword)

            text = OnReplaceSMARTQualityURL(text)
        End If

        Return text
    End Function

    ''' <summary>
    ''' Replaces $SMARTQualityURL with "SMART Quality: " followed by the configured URL. When the
    ''' app setting is missing, the label is still written, with an empty URL.
    ''' </summary>
    Private Function OnReplaceSMARTQualityURL(ByVal pstrBodyText As String) As String
        Dim strSMARTQualityURL As String = "SMARTQualityURL"
        Dim smartQualityURL As String = String.Empty

        Dim strReplacement As String = "$" + strSMARTQualityURL
        If pstrBodyText.Contains(strReplacement) Then
            If Not System.Configuration.ConfigurationManager.AppSettings(strSMARTQualityURL) Is Nothing Then
                smartQualityURL = System.Configuration.ConfigurationManager.AppSettings(strSMARTQualityURL)

                ' A URL that points at localhost is rewritten to use the host name of the MMS
                ' vault, so that links work for readers on other machines; if the vault or its
                ' host is not found, the URL is kept as configured.
                If smartQualityURL.ToLower.Contains("localhost") Then
                    Dim oObject As IObject = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain("VLT_MMSVault", "ADMIN")
                    If Not (oObject Is Nothing) Then
                        Dim host As ISPFHost = CType(oObject.Interfaces("ISPFVault"), ISPFVault).GetHost

                        If Not host Is Nothing Then
                            smartQualityURL = smartQualityURL.Replace("localhost", host.Name)
                        End If
                    End If
                End If
            End If

            Return pstrBodyText.Replace(strReplacement, "SMART Quality: " + smartQualityURL)
        Else
            Return pstrBodyText
        End If
    End Function

    ''' <summary>
    ''' Expects a name of the form $Interface.Property. The first character is dropped and the rest
    ''' is split on dots, so $ISPFLoginUser.SPFLoginName reads property SPFLoginName through
    ''' interface ISPFLoginUser and returns its display value, or an empty string.
    ''' </summary>
    Private Function GetProperty(ByVal pobjObject As IObject, ByVal pstrPropertyName As String) As String
        Dim value As String = String.Empty

        Dim text As String = pstrPropertyName.Substring(1)
        Dim properties() As String = text.Split(New Char() {"."c})

        If Not pobjObject.Interfaces(properties(0)) Is Nothing Then
            If Not pobjObject.Interfaces(properties(0)).Properties(properties(1)) Is Nothing Then
                value = pobjObject.Interfaces(properties(0)).Properties(properties(1)).ToDisplayValue
            End If
        End If

        Return value
    End Function
End Class
End Namespace
