Imports System.Xml
Imports SPF.Server.DataAccess
Imports SPF.Server.Components.Dataviews.Data
Imports SPF.Server.Components.Dataviews
Imports SPF.Diagnostics
Imports SPF.Server.Components
Imports SPF.Server.Context
Imports SPF.Server.Services
Imports System.Xml.XPath
Imports SPF.Server.Schema.Definitions.Generated
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Utilities
Imports SPF.Server.Licensing
Imports SPF.Server.Components.Login
Imports SPF.Server.Components.Login.APIs
Imports SPF.Server.Components.Core
Imports SPF.Utilities
Imports SPF.Server.Schema
Imports SPF.Server.Components.Core.Schema
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports System.Text
Imports System.Web
Imports SPF.Server.Components.Login.Serialization
Imports System.Security.Cryptography
Imports System.Web.Services
Imports SPF.Utilities.Common.ConfigArhc
Imports SpfTypes = SPF.Server.Schema.Definitions.Generated.SPFTypes
Imports SPF.Server.Schema.Definitions
Imports SPF.Server.Components.SpfClient.APIs

Namespace APIs

    Partial Public Class ValidateUser
        Inherits SPF.Server.Components.Login.APIs.ValidateUser

        ''' <summary>
        ''' Set True only after the domain-autologon branch of OnHandlerBody completes. OnSerialize
        ''' reads it to build the reply with OnSerializeDomainLogon instead of the base serializer.
        ''' </summary>
        Private mbMMSDomainLogon As Boolean = False
        ''' <summary>
        ''' User whose relationships OnResolveCommandLineConfigRolesEtAl and SetRelData read.
        ''' OnSerializeDomainLogon writes the user, config and role sections only when it is set,
        ''' and ResolveDefaultScopeAndRoles falls back to it when LoginUser is Nothing.
        ''' </summary>
        Private mobjUser As ISPFLoginUser
        ''' <summary>
        ''' Objects serialized as the user section of the domain reply.
        ''' OnResolveCommandLineConfigRolesEtAl appends the user's UoM display set and organization
        ''' relationships, together with the objects at their far ends.
        ''' </summary>
        Private mcolUser As ObjectDictionary
        Private mcolRoles As IObjectDictionary
        ''' <summary>
        ''' Default query configurations of mobjUser. OnResolveCommandLineConfigRolesEtAl never
        ''' leaves this empty, because it falls back to ConfigurationTop.
        ''' </summary>
        Private mcolQueryConfigs As IObjectDictionary
        ''' <summary>
        ''' Default create configuration, which likewise falls back to ConfigurationTop when the
        ''' user has none.
        ''' </summary>
        Private mobjCreateConfig As IObject
        ''' <summary>
        ''' Both flags are passed unchanged to the license check-out in OnAllocateLicense.
        ''' </summary>
        Private mblnFromTool As Boolean = False
        Private mblnP2P As Boolean = False

        Protected Overrides Sub OnHandlerBody()
            Dim objHelper As New XMLRequestHelper

            ' A non-empty UserAction turns the call into a side operation that returns before any
            ' login work. Only the three values below are recognized; any other value falls
            ' through to a normal login.
            Dim strUserAction As String = objHelper.XMLSelectSingleNodeValue("UserAction")
            If Not String.IsNullOrEmpty(strUserAction) Then
                If strUserAction = "MMSLockMMSUser" Then
                    Dim strUserName_Lock As String = objHelper.XMLSelectSingleNodeValue("UserName")
                    ' Locking runs before the schema check and session handling. An unknown name
                    ' is not an error.
                    LockUser(strUserName_Lock)
                    Return
                ElseIf strUserAction = "SendResetCode" Then
                    Try
                        Dim strUserName_Reset As String = objHelper.XMLSelectSingleNodeValue("UserName")
                        SendResetCode(strUserName_Reset)
                    Catch ex As Exception
                        Tracing.Error(TracingTypes.Login, "Failed to send password reset code", ex)
                        Throw ex
                    End Try
                    Return
                ElseIf strUserAction = "ResetPassword" Then
                    Try
                        ' The password change runs in its own transaction. On failure it is rolled
                        ' back only if still open, then the error is traced and rethrown.
                        SPFRequestContext.Instance.Transaction.Begin()

                        Dim newPassword As String = objHelper.XMLSelectSingleNodeValue("NewPassword")
                        Dim resetCode As String = objHelper.XMLSelectSingleNodeValue("ResetCode")
                        ResetPassword(newPassword, resetCode)

                        SPFRequestContext.Instance.Transaction.Commit()
                    Catch ex As Exception
                        If SPFRequestContext.Instance.Transaction.InTransaction Then
                            SPFRequestContext.Instance.Transaction.Rollback()
                        End If

                        Tracing.Error(TracingTypes.Login, "Failed to reset user password.", ex)
                        Throw ex
                    End Try

                    Return
                End If
            End If

            ' Every login path below runs after this schema check.
            MMSSchemaUtilities.CheckAndUpdateSchema()

            Try

                ' MMSWeb callers skip this step. For other callers, an earlier login session with
                ' the same caller type and user name is handled first. A valid session from the
                ' same host has its linked-ins cleaned up and is kept, while a valid session from
                ' another host is left untouched. An invalid session is cleaned up and removed.
                If Me.CalledFrom <> "MMSWeb" Then
                    Dim objExistingSession As MMSSession = MMSSessionManager.FindLoginSession(Me.CalledFrom, Me.UserName)
                    If Not objExistingSession Is Nothing Then
                        '	This is the case where login session already exists. This could probably be because of a crash at client side.
                        '	In this case, we allow 2nd login if hostname of both the sessions is same.
                        If objExistingSession.IsValidSession Then
                            If objExistingSession.HostName = Me.HostName Then
                                MMSSessionManager.CleanupLinkedInsForSession(objExistingSession, ExpirationType.ExpiredForNewLogin)
                            End If
                        Else
                            '	Existing login session is invalid.
                            '	We create the second session in this case.
                            MMSSessionManager.CleanupLinkedInsForSession(objExistingSession, ExpirationType.ExpiredForNewLogin)
                            MMSSessionManager.RemoveUserLoginSession(objExistingSession.SessionID, False)
                        End If
                    End If
                End If

                Dim authType As String
                Dim identName As String
                Dim bAuthenticated As Boolean

                ' For requests to the local URL prefix checked here, the identity is treated as
                ' unauthenticated with an empty authentication type. The domain-autologon branch
                ' therefore cannot be taken, and OnCheckMMSUser always runs.
                If SPFRequestContext.Instance.RequestUrl.AbsoluteUri.StartsWith("http://localhost:1500") Then
                    authType = ""
                    identName = SPFRequestContext.Instance.RequestUser.Identity.Name
                    bAuthenticated = False
                Else
                    authType = SPFRequestContext.Instance.RequestUser.Identity.AuthenticationType
                    identName = SPFRequestContext.Instance.RequestUser.Identity.Name
                    bAuthenticated = SPFRequestContext.Instance.RequestUser.Identity.IsAuthenticated
                End If
                ' Domain autologon needs all four conditions: the password verifies against the
                ' AUTOLOGON marker, a user name is given, the request identity is authenticated,
                ' and IdentityMatchesUser accepts the pair. If any condition fails, the request
                ' goes to the normal login.
                If SecurityUtilities.VerifyPassword(Me.Password, "AUTOLOGON") AndAlso Me.UserName <> "" AndAlso bAuthenticated AndAlso IdentityMatchesUser(identName, Me.UserName) Then
                    ' MMS Domain account login.
                    Tracing.Info(TracingTypes.General, "MMS Domain account login, user name = " & Me.UserName & ", AuthType = " & authType)
                    OnProcessAuthenticatedLogin()
                    ' Set only after OnProcessAuthenticatedLogin returns, so an exception there
                    ' leaves the flag False.
                    mbMMSDomainLogon = True
                Else
                    Tracing.Info(TracingTypes.General, "Identity.AuthenticationType: " & authType.ToString() & ", Identity.Name: " & identName.ToString() & ", Identity.IsAuthenticated: " & bAuthenticated.ToString())

                    ' The lock and interface checks run only when the identity is unauthenticated
                    ' or has no authentication type. Authenticated requests that carry a type go
                    ' straight to the base login.
                    If Not bAuthenticated OrElse authType = "" Then
                        OnCheckMMSUser()
                    End If
                    MyBase.OnHandlerBody()
                End If
            Catch ex As Exception
                Tracing.Error(TracingTypes.Login, ex)
                Throw ex
            End Try
        End Sub

        Protected Overrides Sub OnSerialize()
            ' The reply builder follows the branch taken in OnHandlerBody.
            If mbMMSDomainLogon Then
                OnSerializeDomainLogon()
            Else
                MyBase.OnSerialize()
            End If

            ' The comparison is case-insensitive. Callers other than VBCLIENT and WEBCLIENT get a
            ' login session registered under the request's session ID, and then have the configs
            ' and roles in the reply replaced. This must follow serialization, because
            ' ResolveDefaultScopeAndRoles removes nodes that serialization wrote.
            If Me.CalledFrom.ToUpper <> "VBCLIENT" AndAlso Me.CalledFrom.ToUpper <> "WEBCLIENT" Then
                MMSSessionManager.CreateAndAddUserLoginSession(Me.UserName, Me.HostName, Me.CalledFrom, SPFRequestContext.Instance.SessionID)

                ResolveDefaultScopeAndRoles()
            End If
        End Sub

        Private Function IdentityMatchesUser(ByVal pstrIdentName As String, ByVal pstrUserName As String) As Boolean
            If String.IsNullOrEmpty(pstrIdentName) Then Return False
            If String.Equals(pstrIdentName, pstrUserName, StringComparison.OrdinalIgnoreCase) Then Return True
            If pstrIdentName.EndsWith("\" & pstrUserName, StringComparison.OrdinalIgnoreCase) Then Return True
            Return pstrIdentName.StartsWith(pstrUserName & "@", StringComparison.OrdinalIgnoreCase)
        End Function

        Private Sub OnCheckMMSUser()
            Dim bIsLocked As Boolean = False
            ' An unknown user name passes here without error, leaving any rejection to the base
            ' login.
            Dim objUser As IObject = SPFRequestContext.Instance.GetLoginUser(Me.UserName)
            If objUser IsNot Nothing Then
                If objUser.Interfaces.Item("IMMSUser") IsNot Nothing Then
                    If objUser.Interfaces.Item("IMMSUser").Properties.Item("MMSUserIsLocked") IsNot Nothing Then
                        ' The lock flag comes from parsing the property's display value. A missing
                        ' interface or property, or text that is not a Boolean, leaves it False.
                        Boolean.TryParse(objUser.Interfaces.Item("IMMSUser").Properties.Item("MMSUserIsLocked").ToDisplayValue, bIsLocked)
                    End If
                End If
                If bIsLocked Then Throw New Exception("MMS User " & Me.UserName & " is locked.")

                ' Checked after the lock test: MMSThickClient and MMSWeb callers also need the
                ' IMMSUser interface, while other callers do not.
                If Me.CalledFrom = "MMSThickClient" OrElse Me.CalledFrom = "MMSWeb" Then
                    If Not objUser.Interfaces.Contains("IMMSUser") Then Throw New Exception("Not a valid user to login to Smart Quality.")
                End If
            End If
        End Sub

        ''' <summary>
        ''' Set the IMMSUser.MMSUserIsLocked instance property value to True for the first object of type IMMSUser found with SPFLoginName equal to the name given.
        ''' </summary>
        ''' <param name="pstrUserLock"></param>
        ''' <remarks></remarks>
        Private Sub LockUser(ByVal pstrUserLock As String)
            Try
                Dim objUser As IObject = Nothing
                SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSUser")
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("ISPFLoginUser", "SPFLoginName", pstrUserLock)
                ' The query returns IMMSUser objects filtered on SPFLoginName. The loop then keeps
                ' only the first one whose display value equals the given name. If nothing
                ' matches, nothing is changed and no error is raised.
                Dim colUsers As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
                If colUsers.Count > 0 Then
                    Dim objUserEnum As IObjectEnumerator = colUsers.GetEnumerator
                    While objUserEnum.MoveNext
                        If objUserEnum.Value.Interfaces.Item("ISPFLoginUser").Properties.Item("SPFLoginName").ToDisplayValue = pstrUserLock Then
                            objUser = objUserEnum.Value
                            Exit While
                        End If
                    End While
                    objUserEnum = Nothing
                End If
                If Not objUser Is Nothing Then
                    ' The transaction is opened only once a user is found. The catch rolls back
                    ' only if a transaction is open, so a failing query is just traced and
                    ' rethrown.
                    SPFRequestContext.Instance.Transaction.Begin()
                    objUser.BeginUpdate()
                    objUser.Interfaces.Item("IMMSUser").Properties.Item("MMSUserIsLocked").SetValue(True)
                    objUser.FinishUpdate()
                    SPFRequestContext.Instance.Transaction.Commit()
                End If

            Catch ex As Exception
                If SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Rollback()
                End If
                Tracing.Error(TracingTypes.Login, ex)
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' The checks run in order, and each one throws before any token exists. The user must
        ''' exist, the account's email address must be non-empty and contain "@", and an email
        ''' server must be configured.
        ''' </summary>
        Private Sub SendResetCode(pstrUserName As String)
            Dim objUser As IObject = SPFRequestContext.Instance.GetLoginUser(pstrUserName)
            If objUser Is Nothing Then
                Throw New Exception("User name is not found in the database.")
            End If

            Dim objLogonUser As ISPFLoginUser = objUser.Interfaces.Item("ISPFLoginUser")
            If String.IsNullOrEmpty(objLogonUser.SPFEmailAddress) OrElse Not objLogonUser.SPFEmailAddress.Contains("@") Then
                Throw New Exception("User doesn't have an email address set in the account.")
            End If

            Dim objEmailServer As ISPFEmailServer = SPFRequestContext.Instance.EmailServer
            If objEmailServer Is Nothing Then
                Throw New Exception("Email server is not configured to send out email.")
            End If

            ' The string returned by AddTokenToCache is the code sent in the email. ResetPassword
            ' later looks the user up by this code.
            Dim strToken As String = PasswordResetCache.AddTokenToCache(objUser)
            Dim objEmail As ISPFEmail = objEmailServer.NewMessage(True)
            objEmail.SPFSubject = "SMART Quality verification code"

            Dim sbMsgBody As StringBuilder = New StringBuilder
            sbMsgBody.AppendLine("")
            sbMsgBody.AppendLine("Use this code for SMART Quality verification:")
            sbMsgBody.AppendLine("")
            sbMsgBody.AppendLine(strToken)
            sbMsgBody.AppendLine("")
            sbMsgBody.AppendLine("")
            ' The five-minute figure is message text only; this method sets no expiry itself.
            sbMsgBody.AppendLine("The code will be expired in 5 minutes.")

            objEmail.SPFBody = sbMsgBody.ToString

            objEmailServer.SendEmail(objLogonUser.SPFEmailAddress, objEmail)
        End Sub

        Private Sub ResetPassword(pstrNewPassword As String, pstrResetToken As String)
            ' A token with no cache entry raises an error asking for a new request. Otherwise the
            ' cached object is taken as the user.
            Dim objCache As Object = PasswordResetCache.Cache.GetCacheData(pstrResetToken)
            If objCache Is Nothing Then
                Throw New Exception("Token has expired or not valid. Please re-submit password reset request.")
            End If

            Dim objUser As IObject = objCache

            If Not objUser Is Nothing Then
                Dim objLogonUser As ISPFLoginUser = objUser.Interfaces.Item("ISPFLoginUser")
                ' The user's stored SPFPassword is passed as the old password, so the caller needs
                ' only the reset code, not the current password. This runs inside the transaction
                ' opened by OnHandlerBody.
                objLogonUser.ChangeUserPassword(objLogonUser.SPFPassword, pstrNewPassword)
            End If

        End Sub
        Private Sub OnAllocateLicense(ByVal pblnDisableAutoLogin As Boolean)
            ' A license is checked out only when no UseToken was given. A failed check-out with
            ' error text raises SPFException 1568, with the text in place of $1. A failed
            ' check-out with no text raises 1353.
            If Me.UseToken = "" Then

                Dim strError As String = ""

                Dim objToken As Token = New Token()
                If Not objToken.Checkout(Me.UserName, Me.HostName, mblnFromTool, Me.CalledFrom, mblnP2P, strError) Then
                    If strError <> "" Then
                        Throw New SPFException(1568, "License error: $1", New String() {strError})
                    End If
                    Throw New SPFException(1353, "Error in communicating with the license manager")
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds the reply directly instead of through the base serializer. Without mobjUser, the
        ''' Reply holds only SPFViewURL. With it, the children follow in this order: user objects;
        ''' QueryConfigs, CreateConfig and Roles when set; SpecRels for VBCLIENT or WEBCLIENT
        ''' callers; then SessionID.
        ''' </summary>
        Protected Sub OnSerializeDomainLogon()
            Dim objTypeNode As Xml.XmlElement
            Dim objTypeParentNode As Xml.XmlElement
            Dim strHostName As String = String.Empty
            objTypeParentNode = SPFRequestContext.Instance.Response.CreateElement("Reply")
            SPFRequestContext.Instance.Response.AppendChild(objTypeParentNode)

            Dim objSPFViewURLNode As Xml.XmlElement = SPFRequestContext.Instance.Response.CreateElement("SPFViewURL")
            objSPFViewURLNode.InnerText = "http://test"
            objTypeParentNode.AppendChild(objSPFViewURLNode)

            If Not mobjUser Is Nothing Then

                ' Every application domain's UID is added as an override domain on the query
                ' request before the user collection is serialized.
                Dim objDomainEnum As IObjectEnumerator = SPFApplicationContext.Instance.Domains.GetEnumerator
                While objDomainEnum.MoveNext
                    SPFRequestContext.Instance.QueryRequest.AddOverrideDomain(objDomainEnum.Value.UID)
                End While
                objDomainEnum = Nothing

                Dim objStopWatch As Stopwatch = New Stopwatch
                objStopWatch.Start()
                objTypeNode = SPFRequestContext.Instance.Serializer.Serialize(mcolUser, New EFXmlSerializationWriter())
                objTypeParentNode.AppendChild(SPFRequestContext.Instance.Response.ImportNode(objTypeNode, True))
                objStopWatch.Stop()

                If Not mcolQueryConfigs Is Nothing Then
                    objTypeNode = SPFRequestContext.Instance.Serializer.Serialize(mcolQueryConfigs, New DomainandConfigSerializationWriter("QueryConfigs", "ConfigurationQuery"))
                    objTypeParentNode.AppendChild(SPFRequestContext.Instance.Response.ImportNode(objTypeNode, True))
                End If

                If Not mobjCreateConfig Is Nothing Then
                    objTypeNode = SPFRequestContext.Instance.Serializer.Serialize(mobjCreateConfig, New DomainandConfigSerializationWriter("CreateConfig", "ConfigurationCreate"))
                    objTypeParentNode.AppendChild(SPFRequestContext.Instance.Response.ImportNode(objTypeNode, True))
                End If

                If Not mcolRoles Is Nothing Then
                    objTypeNode = SPFRequestContext.Instance.Serializer.Serialize(mcolRoles, New EFXmlSerializationWriter(False, False, "Roles"))
                    objTypeParentNode.AppendChild(SPFRequestContext.Instance.Response.ImportNode(objTypeNode, True))
                End If

                ' Writes one Specs element per dictionary entry, with the value as Abst and the
                ' key as Spec, followed by two fixed pairs.
                If Me.CalledFrom.ToUpper = "VBCLIENT" OrElse Me.CalledFrom.ToUpper = "WEBCLIENT" Then
                    Dim objSpecRelDefNode As Xml.XmlNode
                    With objTypeParentNode
                        objSpecRelDefNode = .AppendChild(SPFRequestContext.Instance.Response.CreateElement("SpecRels"))
                        Dim objSpecRelDefs As IDictionary(Of String, String) = SPFApplicationContext.Instance.GetSpecializationRelDefs
                        For Each objSpecRel As KeyValuePair(Of String, String) In objSpecRelDefs
                            Dim objSpecRelNode As Xml.XmlElement = objSpecRelDefNode.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Specs"))
                            objSpecRelNode.SetAttribute("Abst", objSpecRel.Value)
                            objSpecRelNode.SetAttribute("Spec", objSpecRel.Key)
                        Next
                        Dim objSpecRelNode1 As Xml.XmlElement = objSpecRelDefNode.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Specs"))
                        objSpecRelNode1.SetAttribute("Abst", "SPFRevisionVersions")
                        objSpecRelNode1.SetAttribute("Spec", "EDG_LatestVersion")
                        Dim objSpecRelNode2 As Xml.XmlElement = objSpecRelDefNode.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Specs"))
                        objSpecRelNode2.SetAttribute("Abst", "SPFDocumentRevisions")
                        objSpecRelNode2.SetAttribute("Spec", "EDG_AllRevisions")
                    End With
                End If

                Dim objSessionNode As Xml.XmlElement = SPFRequestContext.Instance.Response.CreateElement("SessionID")
                objTypeParentNode.AppendChild(objSessionNode)
                objSessionNode.InnerText = SPFRequestContext.Instance.SessionID

                ' Stores the response's inner XML, as it stands at this point, as session state
                ' under the session ID. This must therefore stay the last step.
                SPFApplicationContext.Instance.SessionStateService.AddSessionState(SPFRequestContext.Instance.SessionID, SPFRequestContext.Instance.Response.InnerXml)
            End If
        End Sub

        ''' <summary>
        ''' Fills the user collection, configs and roles for the domain reply from mobjUser's
        ''' relationships. If the user has no default query config or no default create config, a
        ''' relationship to CF_ConfigurationTop is created and committed for each missing one.
        ''' ConfigurationTop is then used for that request.
        ''' </summary>
        Private Sub OnResolveCommandLineConfigRolesEtAl()
            'Get User's default UoM rel
            Dim objRel As IRel = mobjUser.GetEnd1Relationships.GetRel("SPFLoginUserDefaultUoMDisplaySet")
            If Not objRel Is Nothing Then
                mcolUser.Add(objRel)
                mcolUser.Add(objRel.GetEnd2)
            End If

            'Get User's user organization rel
            objRel = mobjUser.GetEnd1Relationships.GetRel("SPFUserOrganization")
            If Not objRel Is Nothing Then
                mcolUser.Add(objRel)
                mcolUser.Add(objRel.GetEnd2)
            End If

            'get user's query configs
            mcolQueryConfigs = mobjUser.GetEnd1Relationships.GetRels("SPFLoginUserDefaultQueryConfig").GetEnd2s

            If mcolQueryConfigs.Count = 0 Then
                ' A transaction is begun only if none is open, but Commit is called either way. An
                ' outer transaction already in progress is therefore committed here too.
                If Not SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Begin()
                End If

                CreateConfigRel(False)

                SPFRequestContext.Instance.Transaction.Commit()

                mcolQueryConfigs.Add(SPFApplicationContext.Instance.ConfigurationTop)
            End If

            'get user's defualt create config
            objRel = mobjUser.GetEnd1Relationships.GetRel("SPFLoginUserDefaultCreateConfig")
            If Not objRel Is Nothing Then
                mobjCreateConfig = objRel.GetEnd2
            End If

            If mobjCreateConfig Is Nothing Then
                If Not SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Begin()
                End If

                CreateConfigRel(True)

                SPFRequestContext.Instance.Transaction.Commit()
                mobjCreateConfig = SPFApplicationContext.Instance.ConfigurationTop
            End If

            ' Roles are taken from the user's defaults without any config filtering.
            mcolRoles = mobjUser.GetDefaultRoles
        End Sub

        ''' <summary>
        ''' Creates and saves a relationship from mobjUser to CF_ConfigurationTop. True gives a
        ''' default create config relationship, and False gives a default query config one. Both
        ''' callers open the transaction first.
        ''' </summary>
        Private Sub CreateConfigRel(ByVal pblnCreateMode As Boolean)
            Dim objRelDef As IClassDef
            objRelDef = SPFRequestContext.Instance.ProcessCache.Item("Rel").ToInterface("IClassDef")
            Dim objReturnedRel As IObject = objRelDef.BeginCreate
            SetRelData(objReturnedRel, pblnCreateMode)
            objRelDef.FinishCreate(objReturnedRel)
        End Sub

        Private Sub SetRelData(ByVal pobjIObject As IObject, ByVal pblnCreateMode As Boolean)
            Dim objConfigTop As IObject
            Dim objRel As IRel

            ' End 1 is the user and end 2 is the configuration top revision object, each
            ' identified by OBID, DomainUID and UID. The relationship itself takes the user's
            ' domain, with the user's name as creator.
            objConfigTop = SPFRequestContext.Instance.QueryRequest.GetObject(GetObjType.Rev, "CF_ConfigurationTop")
            objRel = pobjIObject.ToInterface("IRel")

            objRel.OBID1 = mobjUser.OBID
            objRel.DomainUID1 = mobjUser.DomainUID
            objRel.UID1 = mobjUser.UID

            objRel.OBID2 = objConfigTop.OBID
            objRel.DomainUID2 = objConfigTop.DomainUID
            objRel.UID2 = objConfigTop.UID

            If pblnCreateMode Then
                objRel.DefUID = "SPFLoginUserDefaultCreateConfig"
            Else
                objRel.DefUID = "SPFLoginUserDefaultQueryConfig"
            End If

            objRel.DomainUID = mobjUser.DomainUID
            objRel.CreationUser = mobjUser.Name
        End Sub

        ''' <summary>
        ''' The second part of the login API processing which resolves the user's default scope and roles
        ''' and replaces the configs and roles in the response with them.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ResolveDefaultScopeAndRoles()
            ' Prefers Me.LoginUser and falls back to mobjUser. With neither, it returns before
            ' opening a transaction and leaves the reply as serialized.
            Try
                Dim objLoginUser As ISPFLoginUser = Me.LoginUser
                If objLoginUser Is Nothing Then objLoginUser = mobjUser
                If objLoginUser Is Nothing Then Return
                SPFRequestContext.Instance.Transaction.Begin()

                '-- find user's default scope
                Dim objDefaultScopeConfig As IObject = MMSCommonUtilities.ResolveUserDefaultScope(objLoginUser, Nothing)
                ' When no default scope is resolved, ConfigurationTop is used instead.
                If objDefaultScopeConfig Is Nothing Then
                    objDefaultScopeConfig = SPFApplicationContext.Instance.ConfigurationTop
                End If

                '-- GET VALID ROLES FOR THIS CONFIG 
                Dim objRoles As IObjectDictionary = CType(objLoginUser, ISPFUser).GetValidRolesForConfig(objDefaultScopeConfig.Interfaces("ISPFConfigurationItem"))
                Tracing.Info(TracingTypes.Login, "Number of validate roles for config <" & objDefaultScopeConfig.Name & "> is " & objRoles.Count)
                '-- GET DEFAULT CREATE ROLES
                Dim objDefaultCreateRoles As IObjectDictionary = MMSCommonUtilities.GetDefaultCreateRoles
                '-- GET DEFAULT CREATE ROLE AND MAP IF CONFIGURED
                Dim objRoleEnum As IObjectEnumerator = objDefaultCreateRoles.GetEnumerator
                ' Adds each default create role not already present by UID, so no role is
                ' duplicated. For example, valid roles {A, B} and default create roles {B, C} give
                ' {A, B, C}.
                While objRoleEnum.MoveNext
                    If Not MMSCommonUtilities.DictionaryContainsUID(objRoles, objRoleEnum.Value.UID) Then
                        objRoles.Add(objRoleEnum.Value)
                    End If
                End While
                objRoleEnum = Nothing

                '-- remove existing configs and roles from response node
                Dim nRoot As XmlNode = SPFRequestContext.Instance.Response.SelectSingleNode("Reply")
                Dim nConfig As XmlNode = nRoot.SelectSingleNode("QueryConfigs")
                nRoot.RemoveChild(nConfig)
                Dim nCreateConfig As XmlNode = nRoot.SelectSingleNode("ConfigurationCreate")
                nRoot.RemoveChild(nCreateConfig)
                Dim nRoles As XmlNode = nRoot.SelectSingleNode("Roles")
                nRoot.RemoveChild(nRoles)

                'add default config
                Dim colConfigs As IObjectDictionary = New ObjectDictionary()
                ' The replacement QueryConfigs lists only the default scope, and the same scope is
                ' written as the create config.
                colConfigs.Add(objDefaultScopeConfig)
                Dim xmlConfig As System.Xml.XmlElement = SPFRequestContext.Instance.Serializer.Serialize(colConfigs, New DomainandConfigSerializationWriter("QueryConfigs", "ConfigurationQuery"))
                nRoot.AppendChild(SPFRequestContext.Instance.Response.ImportNode(xmlConfig, True))
                'add default createscope
                xmlConfig = SPFRequestContext.Instance.Serializer.Serialize(objDefaultScopeConfig, New DomainandConfigSerializationWriter("CreateConfig", "ConfigurationCreate"))
                nRoot.AppendChild(SPFRequestContext.Instance.Response.ImportNode(xmlConfig, True))
                'add roles
                Dim xmlRoles As System.Xml.XmlElement = SPFRequestContext.Instance.Serializer.Serialize(objRoles, New EFXmlSerializationWriter(False, False, "Roles"))
                nRoot.AppendChild(SPFRequestContext.Instance.Response.ImportNode(xmlRoles, True))

                ' Committed only after the reply is rebuilt. Any failure above rolls back, traces
                ' and rethrows.
                SPFRequestContext.Instance.Transaction.Commit()
            Catch ex As Exception
                If SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Rollback()
                End If
                Tracing.Error(TracingTypes.Login, ex)
                Throw ex
            End Try
        End Sub
    End Class
End Namespace
