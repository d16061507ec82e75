Imports SPF.Common
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Context
Imports SPF.ServerModule.AppLayer.QueryManager
Imports SPF.Common.Interface
Imports System.Xml
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Query
Imports SPF.Server.Logger
Imports SPF.Server.ObjectWrapper
Imports SPF.Server.Utilities

Namespace Utilities
Partial Public Class MMSDataLoadingUtilities


#Region "User/Machine Login/Logout"

    ''' <summary>
    ''' Handles one login or logout node of the MMS data XML. Both kinds require a GUID. A login
    ''' needs at least one machine, a start time, and either a user login UID or a user name. A
    ''' logout needs an end time and an existing MMSLoginKindRecord with that GUID. Writes run in
    ''' their own transaction, which is rolled back on any exception before the exception is
    ''' rethrown.
    ''' </summary>
    Private Sub OnProcessLogInRecordNode(ByVal pobjMMSDataContainer As SPF.Server.Schema.Collections.ContainerDictionary, ByVal pnodLogInRecord As XmlNode, ByVal pbIsLogin As Boolean, ByVal pobjMMSMachines As SPF.Server.Schema.Collections.IObjectDictionary)
        Dim strStartTime As String = String.Empty
        Dim strEndTime As String = String.Empty
        Dim nodTemp As XmlNode = Nothing
        Try
            Dim strUserName As String = String.Empty
            Dim strSourceType As String = String.Empty
            Dim strUserLoginRecordUID As String = String.Empty
            Dim objMMSUser As SPF.Server.Schema.Interface.Generated.IObject = Nothing
            Dim strMachineLoginUID As String = ""


            ' Get Guid for both Login-record and Logout-record
            nodTemp = pnodLogInRecord.SelectSingleNode("GUID")
            If Not nodTemp Is Nothing Then
                strMachineLoginUID = nodTemp.Attributes.GetNamedItem("Value").Value
            End If
            If String.IsNullOrEmpty(strMachineLoginUID) Then
                Dim ex As New Exception("GUID value is required but is not given for Machine login/logout.")
                SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.MMSDataLoading, ex)
                Throw ex
            End If

            If pbIsLogin Then
                ' A login cannot fall back to related machines the way a logout can, so it fails
                ' here without at least one machine.
                If pobjMMSMachines Is Nothing OrElse pobjMMSMachines.Count = 0 Then
                    Throw New Exception("Unable to find one or more valid MMS Machines for this login record.")
                End If

                'get the start time from the data element

                'Log-in record information
                nodTemp = pnodLogInRecord.SelectSingleNode("StartRecord")
                If Not nodTemp Is Nothing Then
                    strStartTime = nodTemp.Attributes.GetNamedItem("Time").Value
                End If
                'Checking required attribute: Machine Login - Start-Time
                If String.IsNullOrEmpty(strStartTime) Then
                    Dim ex As New Exception("This is a Login record but has no start time in MMS Data XML file.")
                    SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.MMSDataLoading, ex)
                    Throw ex
                End If

                Dim objLogin As SPF.Server.Schema.Interface.Generated.IObject

                'get the user
                nodTemp = pnodLogInRecord.SelectSingleNode("UserLogin")
                If Not nodTemp Is Nothing Then
                    If Not nodTemp.Attributes.GetNamedItem("GUID") Is Nothing Then
                        strUserLoginRecordUID = nodTemp.Attributes.GetNamedItem("GUID").Value
                    End If
                End If

                nodTemp = pnodLogInRecord.SelectSingleNode("User")
                If Not nodTemp Is Nothing Then
                    If Not nodTemp.Attributes.GetNamedItem("Name") Is Nothing Then
                        strUserName = nodTemp.Attributes.GetNamedItem("Name").Value
                    End If
                End If

                objLogin = Nothing
                ' At least one of the two is required. When both are present, the user login UID
                ' wins and the name serves only as a fallback.
                If String.IsNullOrEmpty(strUserLoginRecordUID) AndAlso String.IsNullOrEmpty(strUserName) Then
                    Dim ex As New Exception("Neither user loing UID, nor user name is given for the machine login record.")
                    SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.MMSDataLoading, ex)
                    Throw ex
                End If

                Dim objUsers As SPF.Server.Schema.Collections.IObjectDictionary


                If Not String.IsNullOrEmpty(strUserLoginRecordUID) Then
                    objUsers = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.RunByUID(strUserLoginRecordUID)
                    If objUsers.Count = 0 Then
                        Dim ex As New Exception("Cann't find User Login Record with UID=" + strUserLoginRecordUID)
                        SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.MMSDataLoading, ex)
                        Throw ex
                    End If
                    objLogin = objUsers(0)
                    ' RunByUID can return an object of any class, so the class is checked before
                    ' the object is used as a user login record.
                    If objLogin.ClassDefinitionUID <> "MMSLoginKindRecord" Then
                        Dim ex As New Exception("The UID given is not for MMSLoginKindRecord. UID=" + strUserLoginRecordUID + " ClassDefUID=" + objLogin.ClassDefinitionUID)
                        SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.MMSDataLoading, ex)
                        Throw ex
                    End If

                    ' When a user login UID is given, the creator of that record decides the user.
                    ' Any User Name from the XML is overwritten here. If no user is found for that
                    ' creator, the block below retries the same name and throws.
                    strUserName = objLogin.CreationUser
                    objMMSUser = MMSCommonUtilities.GetMMSUser(strUserName)
                End If

                'If objMMSUser is Nothing and username is not empty, then get user by name
                '   If objMMSUser is still Nothing then throw error
                If objMMSUser Is Nothing AndAlso Not String.IsNullOrEmpty(strUserName) Then
                    objMMSUser = MMSCommonUtilities.GetMMSUser(strUserName)
                    If objMMSUser Is Nothing Then
                        Dim ex As New Exception("Cann't find user with name=" + strUserName)
                        SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.MMSDataLoading, ex)
                        Throw ex
                    End If
                End If

                'get the source type
                nodTemp = pnodLogInRecord.SelectSingleNode("Source")
                If Not nodTemp Is Nothing Then
                    strSourceType = nodTemp.Attributes.GetNamedItem("Type").Value
                End If

                '------------------- START: MB-2030 -------------------
                'Get any other linked-in record. According to SR deployment mode, they should be just machine related
                '   Compare with current LinkedIn time (according to Server). If the other LinkedIn record is newer/Fresher
                '   than this login action, then don't create LinkedIn for this login.
                'If yes, check and ensure there is a linked-in record for this machine prior to this login time,
                '          then remove it and create new one.
                'If no,  then just attach new login record to the current linked-in if any.
                'NOTE: This makes the workflow of MPs runs parallel with this process.
                'Get the linked-in record for this machine
                '   If it is exists and is older than this login time, remove the link to machine at least

                Dim blShouldCreateNewLinkedIn As Boolean = True
                ' Every machine is checked before anything is created. If even one machine already
                ' has a linked-in that is not older than this login's start time, no new linked-in
                ' is made for any of the machines. Machines whose linked-in is older are taken
                ' offline with ExpiredForNewLogin, whatever the other machines show.
                For Each objTempMachine As SPF.Server.Schema.Interface.Generated.IObject In pobjMMSMachines
                    Dim objLinkedInOnMachine As SPF.Server.Schema.Interface.Generated.IObject
                    objLinkedInOnMachine = MMSCommonUtilities.GetLinkedInForMachine(objTempMachine)
                    If objLinkedInOnMachine Is Nothing Then
                        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "There is no linked in record for this machine: " + objTempMachine.Name)
                        Continue For
                    End If
                    'if linked-in exists, then check whether it is older
                    ' If yes, remove the link to machine only, at machine offline behaviour
                    ' If not, then just record the info, so that there will be no additional linked-in for this login action.
                    Dim blIsOlderLinkedIn As Boolean = IsOlderLinkedIn(objLinkedInOnMachine, strStartTime)
                    If blIsOlderLinkedIn Then
                        ' These offline updates run before Transaction.Begin below. The rollback
                        ' in the Catch block covers only what happens after that Begin.
                        Dim objMachineStatusUtilities As New MMSMachineStatusUtilities()
                        ' The linked-in is reported as removed after OnMachineOffline. The name
                        ' logged is the one read before that call.
                        objMachineStatusUtilities.OnMachineOffline(objTempMachine, ExpirationType.ExpiredForNewLogin)
                        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "Removed LinkedIn Record " + objLinkedInOnMachine.Name + " from Machine: " + objTempMachine.Name)
                    End If
                    If Not blIsOlderLinkedIn Then
                        blShouldCreateNewLinkedIn = False
                        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "There is another linked in record more recent than this login record, therefore no new linked in record will be created.")
                    End If
                Next

                ' Create machine login record for connected machines
                SPF.Server.Context.SPFRequestContext.Instance.Transaction.Begin()
                ' This is set inside the transaction and before any object is created, so
                ' everything created below carries this user.
                OnSetCreationUser(strUserName)
                ' The first machine in the dictionary becomes the primary machine that the
                ' linked-in and login record are related to first. The full dictionary is passed
                ' so the rest get the same relations.
                OnUserMachineLogin(pobjMMSDataContainer, pobjMMSMachines(0), strStartTime, objMMSUser, strMachineLoginUID, strSourceType, objLogin, pobjMMSMachines, blShouldCreateNewLinkedIn)
                SPF.Server.Context.SPFRequestContext.Instance.Transaction.Commit()
            Else
                ' Logout Record
                nodTemp = pnodLogInRecord.SelectSingleNode("EndRecord")
                If Not nodTemp Is Nothing Then
                    strEndTime = nodTemp.Attributes.GetNamedItem("Time").Value
                End If
                'Check required attribute: Machine Logout - End time
                If String.IsNullOrEmpty(strEndTime) Then
                    Dim ex As New Exception("This is a Logout record but has no end time in MMS Data XML file.")
                    SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.MMSDataLoading, ex)
                    Throw ex
                End If

                Dim objLogout As SPF.Server.Schema.Interface.Generated.IObject = Nothing
                ' On logout the GUID is not a new identifier. It must be the UID of the
                ' MMSLoginKindRecord created when the matching login was loaded.
                Dim objLogouts As SPF.Server.Schema.Collections.IObjectDictionary = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.RunByUID(strMachineLoginUID)
                If objLogouts.Count = 0 Then
                    Dim ex As New Exception("Cann't find Machine Login Record with UID=" + strMachineLoginUID)
                    SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.MMSDataLoading, ex)
                    Throw ex
                End If
                objLogout = objLogouts(0)

                ' Same class check as on login. A GUID that belongs to some other object is
                ' rejected before anything is updated.
                If objLogout.ClassDefinitionUID <> "MMSLoginKindRecord" Then
                    Dim ex As New Exception("The UID given is not for MMSLoginKindRecord. UID=" + strMachineLoginUID + " ClassDefUID=" + objLogout.ClassDefinitionUID)
                    SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.MMSDataLoading, ex)
                    Throw ex
                End If

                ' Use the machines given, or those related to the login record through 'MMSLoginRecordMachine'

                Dim objTargetMachines As SPF.Server.Schema.Collections.IObjectDictionary = pobjMMSMachines
                ' Machines given in the XML take precedence. Only when none are given are the
                ' machines related to the login record through MMSLoginRecordMachine used.
                If objTargetMachines Is Nothing OrElse objTargetMachines.Count = 0 Then
                    objTargetMachines = objLogout.GetEnd1Relationships().GetRels("MMSLoginRecordMachine").GetEnd2s()
                End If
                If objTargetMachines Is Nothing OrElse objTargetMachines.Count = 0 Then
                    Throw New Exception("Unable to find one or more valid MMS Machines for this logout record using login UID=" + strMachineLoginUID)
                End If

                'Create Machine Logout Record
                SPF.Server.Context.SPFRequestContext.Instance.Transaction.Begin()
                ' Objects changed by the logout are attributed to the user who created the login
                ' record, not to the caller.
                OnSetCreationUser(objLogout.CreationUser)
                ' Passing Nothing for the linked-in makes OnUserMachineLogout look it up from the
                ' login record itself.
                OnUserMachineLogout(objTargetMachines(0), strEndTime, objLogout, Nothing)
                SPF.Server.Context.SPFRequestContext.Instance.Transaction.Commit()
            End If
        Catch ex As Exception
            ' Validation failures thrown before Begin leave no transaction open, so a rollback
            ' happens only when a Begin was reached.
            If SPF.Server.Context.SPFRequestContext.Instance.Transaction.InTransaction Then
                SPF.Server.Context.SPFRequestContext.Instance.Transaction.Rollback()
            End If
            Throw ex
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Create Machine Login Records
    ''' </summary>
    ''' <param name="pobjMMSDataContainer"></param>
    ''' <param name="pobjMachine"></param>
    ''' <param name="pstrLogInTime"></param>
    ''' <param name="pobjMMSUser"></param>
    ''' <param name="pstrUID"></param>
    ''' <param name="pstrSourceType">machine login record</param>
    ''' <param name="pobjUserLoginRecord">The user login record that the machine login relates to</param>
    ''' <param name="pobjMMSMachines">Machines to which this user logged in</param>
    ''' <param name="pbShouldCreateNewLinked"></param>
    ''' <remarks>One linked-in record is created for all machines connected by the specified user, no matter who is primary user</remarks>
    Private Sub OnUserMachineLogin(ByVal pobjMMSDataContainer As SPF.Server.Schema.Collections.ContainerDictionary, ByVal pobjMachine As SPF.Server.Schema.Interface.Generated.IObject, ByVal pstrLogInTime As String, ByVal pobjMMSUser As SPF.Server.Schema.Interface.Generated.IObject, ByVal pstrUID As String, ByVal pstrSourceType As String, ByVal pobjUserLoginRecord As SPF.Server.Schema.Interface.Generated.IObject, ByVal pobjMMSMachines As SPF.Server.Schema.Collections.IObjectDictionary, pbShouldCreateNewLinked As Boolean)
        'user used to create linked-in obj when necessary
        'machine to create linked-in between machine and user, and machine with type of primary as well
        'server time used to create object, and set as current linked time. if this functionality is performed by agent, client script, or mp, the current server time will be used.  otherwise, the created time will be used.

        'We assume there is only one set of user login machine and machine logins under the same user login are available at one moment.

        Dim objLinkedIn As SPF.Server.Schema.Interface.Generated.IObject = Nothing
        ' When this is False, the login record and its machine relations are still created. It
        ' simply gets no linked-in, so no MMSLinkedInMachine or MMSLinkedInLoginRecord relation is
        ' made for it.
        If pbShouldCreateNewLinked Then
            'create linked-in object

            Dim strLinkedInName As String = "LinkedIn-" + pstrLogInTime
            ' The name is "LinkedIn-" followed by the raw start time text from the XML. Two logins
            ' with the same start time text get the same name.
            objLinkedIn = pobjMMSDataContainer.CreateObject("MMSLinkedIn", strLinkedInName, "", "", "")
            objLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState").SetValue("{970BF40D-A4A9-49D4-B2CE-3D46F36F07E1}") 'Idle
            ' MPState is set before FinishCreate so the linked-in is created already in the Idle
            ' state.
            objLinkedIn.GetClassDefinition().FinishCreate(objLinkedIn)
            SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "Created LinkedIn Record = '" + strLinkedInName + "' for Machine: '" + pobjMachine.Name + "'")

            'relate linked-in to user 
            Dim objLinkedInUserRelation As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("MMSLinkedInUser", objLinkedIn, pobjMMSUser)
            objLinkedInUserRelation.GetClassDefinition().FinishCreate(objLinkedInUserRelation)
            SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "Related LinkedIn Record = '" + strLinkedInName + "' to User = '" + pobjMMSUser.Name + "'")

            'relate linked-in to machine to indicate primary machine
            Dim objLinkedInMachine As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("MMSLinkedInMachine", objLinkedIn, pobjMachine)
            objLinkedInMachine.GetClassDefinition().FinishCreate(objLinkedInMachine)
            SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "Related LinkedIn Record " + strLinkedInName + " to Machine: " + pobjMachine.Name)
        End If

        'create login record and relate it to machines
        'build the unique name part for the machine login
        'create an object name string that is the object class name - the product name - the identifier given in the machine tag

        'Create NEW MMSLoginKindRecord object
        Dim strLoginName As String = "Login-" + pstrLogInTime
        ' The UID is the GUID from the XML record. A later logout record with the same GUID finds
        ' this object through RunByUID, so this value must not be replaced with a generated one.
        Dim objLoginRecord As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateObject("MMSLoginKindRecord", strLoginName, "", "", pstrUID)

        ' Set Optional Attributes
        '1. MMSLoginKindRecordStartTime
        Dim strStartTime As String = SPF.SPFDate.CreateServer(pstrLogInTime).ToServerString()
        objLoginRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordStartTime").SetValue(strStartTime)
        '2. MMSLoginKindRecordEndTime
        ' end time, that is, the login end time is a session end time, setting it to empty for now. no specific end time is available.
        Dim strEndTime As String = SPF.SPFDate.CreateServer("").ToServerString()
        objLoginRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").SetValue(strEndTime)

        '3. MMSLoginKindRecordSource
        If Not String.IsNullOrEmpty(pstrSourceType) Then
            objLoginRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordSource").SetValue(pstrSourceType)
        End If

        objLoginRecord.GetClassDefinition().FinishCreate(objLoginRecord)
        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "Creating Login Record = '" + strLoginName + "'")

        'relate login record to machine
        Dim objLoginMachine As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("MMSLoginRecordMachine", objLoginRecord, pobjMachine)
        objLoginMachine.GetClassDefinition().FinishCreate(objLoginMachine)
        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "Related Login Record = '" + strLoginName + "' to Machine = '" + pobjMachine.Name + "'")

        ' The primary machine is skipped by UID because it was already related above. Each other
        ' machine gets its own MMSLoginRecordMachine relation, plus an MMSLinkedInMachine relation
        ' when a linked-in was created.
        If Not pobjMMSMachines Is Nothing AndAlso pobjMMSMachines.Count > 1 Then
            For Each objRelatedMachine As SPF.Server.Schema.Interface.Generated.IObject In pobjMMSMachines
                If objRelatedMachine.UID <> pobjMachine.UID Then
                    Dim objLoginMachine2 As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("MMSLoginRecordMachine", objLoginRecord, objRelatedMachine)
                    objLoginMachine2.GetClassDefinition().FinishCreate(objLoginMachine2)
                    If Not objLinkedIn Is Nothing Then
                        Dim objLinkedInMachine2 As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("MMSLinkedInMachine", objLinkedIn, objRelatedMachine)
                        objLinkedInMachine2.GetClassDefinition().FinishCreate(objLinkedInMachine2)
                    End If
                End If
            Next
        End If

        'Set User Login of Current Login Record
        'Record the User Login UID in current login record
        If Not pobjUserLoginRecord Is Nothing Then
            objLoginRecord.Interfaces("IMMSLoginMachineGroup").Properties("MMSUserLoginUID").SetValue(pobjUserLoginRecord.UID)
        End If

        If pobjUserLoginRecord Is Nothing Then
            'Related login record to user
            Dim objLoginUser As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("MMSLoginRecordUser", objLoginRecord, pobjMMSUser)
            objLoginUser.GetClassDefinition().FinishCreate(objLoginUser)
            SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "Related login record = '" + objLoginRecord.Name + "' to user = '" + pobjMMSUser.Name + "'")
        End If


        If Not objLinkedIn Is Nothing Then
            'relate linked-in to machine login
            Dim objLinkedInLogin As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("MMSLinkedInLoginRecord", objLinkedIn, objLoginRecord)
            objLinkedInLogin.GetClassDefinition().FinishCreate(objLinkedInLogin)
            SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "Related linked-in = '" + objLinkedIn.Name + "' to login record = '" + objLoginRecord.Name + "'")
        End If
    End Sub

    ''' <summary>
    ''' Closes the login record's end time if it is still open. Then it deletes the linked-in,
    ''' either the one given or the one found from the login record, and removes that session's
    ''' linked-in cache. The machine parameter is not read here.
    ''' </summary>
    Private Sub OnUserMachineLogout(ByVal pobjMMSMachine As SPF.Server.Schema.Interface.Generated.IObject, ByVal pstrLogOutTime As String, ByVal pobjLoginRecord As SPF.Server.Schema.Interface.Generated.IObject, ByVal pobjLinkedIn As SPF.Server.Schema.Interface.Generated.IObject)
        'we are provided an input a string giving the logout-time, and we have to find the linkedin for the login record
        'and remove it

        'Update Login Record
        If Not pobjLoginRecord Is Nothing Then
            ' An end time that is already set is kept. A repeated logout for the same record
            ' leaves the first end time in place and still goes on to remove the linked-in.
            If Not MMSCommonUtilities.RecordHasEndingTime(pobjLoginRecord) Then
                pobjLoginRecord.BeginUpdate()
                '2. MMSLoginKindRecordEndTime
                Dim strEndTime As String = SPF.SPFDate.CreateServer(pstrLogOutTime).ToServerString()
                pobjLoginRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").SetValue(strEndTime)
                pobjLoginRecord.FinishUpdate()
            End If
        End If

        Dim objLinkedIn As SPF.Server.Schema.Interface.Generated.IObject = pobjLinkedIn
        If objLinkedIn Is Nothing Then
            objLinkedIn = MMSCommonUtilities.GetLinkedInForLogin(pobjLoginRecord)
        End If

        'if a linked-in is identified
        '  remove the linked-in
        If Not objLinkedIn Is Nothing Then
            'No need to decide the creation user as both internal and custom User are allowed to make this change.

            Dim strSessionID As String = SPF.Server.Context.SPFRequestContext.Instance.SessionID
            If Not objLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInSessionID") Is Nothing Then
                ' This is read before the Delete below, because the key belongs to the linked-in
                ' that is about to be removed.
                Dim strLinkedInSessionID As String = objLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInSessionID").ToDisplayValue()
                If Not String.IsNullOrEmpty(strLinkedInSessionID) Then
                    strSessionID = strLinkedInSessionID
                End If
            End If

            objLinkedIn.BeginUpdate()
            objLinkedIn.Delete()
            objLinkedIn.FinishUpdate()

            'Remove linkedIn cache
            MMSSessionManager.LinkedInsCache.RemoveCacheData(strSessionID)
        End If
    End Sub


    ' As of MB SR, deployment mode is 2. Machine Login/logout will contain user login
    Private Sub OnMachineLogin(ByVal pobjMMSDataContainer As SPF.Server.Schema.Collections.ContainerDictionary, ByVal pobjMachine As SPF.Server.Schema.Interface.Generated.IObject, ByVal pobjUserLoginRecord As SPF.Server.Schema.Interface.Generated.IObject, ByVal pobjMMSUser As SPF.Server.Schema.Interface.Generated.IObject, ByVal pstrUID As String, ByVal pstrServerTime As String)
        'user used to create linked-in obj when necessary
        'machine to create linked-in between machine and user, and machine with type of primary as well
        'server time used to create object, and set as current linked time. if this functionality is performed by agent, client script, or mp, the current server time will be used.  otherwise, the created time will be used.

        'We assume there is only one set of user login machine and machine logins under the same user login are available at one moment.

        'Create NEW MMSLinkedIn object
        Dim strLinkedInName As String = "LinkedIn-" + pstrServerTime
        Dim objLinkedIn As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateObject("MMSLinkedIn", strLinkedInName, "", "", pstrUID)
        objLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState").SetValue("{970BF40D-A4A9-49D4-B2CE-3D46F36F07E1}") 'Idle
        objLinkedIn.GetClassDefinition().FinishCreate(objLinkedIn)
        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "Created LinkedIn Record = '" + strLinkedInName + "' for Machine = '" + pobjMachine.Name + "'")

        'relate linked-in to user 
        Dim objLinkedInUserRelation As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("MMSLinkedInUser", objLinkedIn, pobjMMSUser)
        objLinkedInUserRelation.GetClassDefinition().FinishCreate(objLinkedInUserRelation)
        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "Related LinkedIn Record = '" + strLinkedInName + "' to User = '" + pobjMMSUser.Name + "'")

        'relate linked-in to machine to indicate primary machine
        Dim objLinkedInMachine As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("MMSLinkedInMachine", objLinkedIn, pobjMachine)
        objLinkedInMachine.GetClassDefinition().FinishCreate(objLinkedInMachine)
        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "Related LinkedIn Record = '" + strLinkedInName + "' to Machine = '" + pobjMachine.Name + "'")

        'get machine login record from user login record, then relate machine login record to machine
        If Not pobjUserLoginRecord Is Nothing Then
            ' Only the first machine reached for a user login record gets the
            ' MMSLoginRecordMachine relation. Later calls for the same record add no machine
            ' relation.
            If pobjUserLoginRecord.GetEnd1Relationships().GetRels("MMSLoginRecordMachine").Count = 0 Then
                Dim objLoginRecordMachineRelation As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("MMSLoginRecordMachine", pobjUserLoginRecord, pobjMachine)
                objLoginRecordMachineRelation.GetClassDefinition().FinishCreate(objLoginRecordMachineRelation)
                SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "Related Login Record = '" + pobjUserLoginRecord.Name + "' to Machine = '" + pobjMachine.Name + "'")
            End If
        End If

        If Not objLinkedIn Is Nothing AndAlso Not pobjUserLoginRecord Is Nothing Then
            'relate linked-in to machine login
            Dim objLinkedInLogin As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("MMSLinkedInLoginRecord", objLinkedIn, pobjUserLoginRecord)
            objLinkedInLogin.GetClassDefinition().FinishCreate(objLinkedInLogin)
            SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "Related linked-in '" + objLinkedIn.Name + "' to login record '" + pobjUserLoginRecord.Name + "'")
        End If
    End Sub

    ' As of second rev of MB SR, logout will be a machine logout. Login/logout will be the same
    ' As of MB SR, deployment mode is 2. Machine Login/logout will contain user login
    ' As of MB SR Rev H, machine login will contain machine login, user and session id.
    Private Sub OnMachineLoginNew(ByVal pobjMMSDataContainer As SPF.Server.Schema.Collections.ContainerDictionary, ByVal pobjMachine As SPF.Server.Schema.Interface.Generated.IObject, ByVal pobjUserLoginRecord As SPF.Server.Schema.Interface.Generated.IObject, ByVal pobjMMSUser As SPF.Server.Schema.Interface.Generated.IObject, ByVal pstrMachineLoginUID As String, ByVal pstrServerTime As String)
        'linkedin, machine login
        'create linked-in
        'related -> machine
        'related -> user
        'create machine login
        'related -> machine
        'related -> linked-in
        'related <-> user login

        ' No status field changes made by MMS Data Loading for Login/logout

        Dim strLinkedInName As String = "LinkedIn-" + pstrServerTime
        Dim objLinkedIn As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateObject("MMSLinkedIn", strLinkedInName, "", "", "")

        objLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInMPState").SetValue("{970BF40D-A4A9-49D4-B2CE-3D46F36F07E1}")  'Idle
        objLinkedIn.GetClassDefinition().FinishCreate(objLinkedIn)
        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "Created LinkedIn Record '" + strLinkedInName + "' for Machine: '" + pobjMachine.Name + "'")

        'relate linked-in to machine to indicate primary machine
        Dim objLinkedInMachine As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("MMSLinkedInMachine", objLinkedIn, pobjMachine)
        objLinkedInMachine.GetClassDefinition().FinishCreate(objLinkedInMachine)
        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "Related LinkedIn Record '" + strLinkedInName + "' to Machine: '" + pobjMachine.Name + "'")

        'related linked-in to user
        Dim objLinkedInUserRelation As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("MMSLinkedInUser", objLinkedIn, pobjMMSUser)
        objLinkedInUserRelation.GetClassDefinition().FinishCreate(objLinkedInUserRelation)
        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "Related LinkedIn Record '" + strLinkedInName + "' to User: '" + pobjMMSUser.Name + "'")

        'create machine login record
        Dim strMachineLoginName As String = "MachineLogin-" + pstrServerTime
        Dim objMachineLogin As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateObject("MMSLoginKindRecord", strMachineLoginName, "", "", pstrMachineLoginUID)

        ' Set Optional Attributes
        'Login Start Time, should use the time given from .xml file
        ' UID is assigned from the Machine Login element of the data xml file itself (clients do this)
        Dim strLoginStartTime As String = SPF.SPFDate.CreateServer(pstrServerTime).ToServerString()
        objMachineLogin.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordStartTime").SetValue(strLoginStartTime)

        'New requirement, log-in should always be 'ended' as it is no startup state concept
        Dim strLoginEndTime As String = SPF.SPFDate.CreateServer("").ToServerString()
        objMachineLogin.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").SetValue(strLoginEndTime)

        objMachineLogin.GetClassDefinition().FinishCreate(objMachineLogin)
        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "Creating Machine Login Record: '" + strMachineLoginName + "', UID: '" + pstrMachineLoginUID + "'")

        'relate login record to machine
        Dim objMachineLoginMachineRelation As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("MMSLoginRecordMachine", objMachineLogin, pobjMachine)
        objMachineLoginMachineRelation.GetClassDefinition().FinishCreate(objMachineLoginMachineRelation)
        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "Related Machine Login Record '" + objMachineLogin.Name + "' to Machine: '" + pobjMachine.Name + "'")

        'linkin <-> machine login
        If Not objLinkedIn Is Nothing AndAlso Not objMachineLogin Is Nothing Then
            'relate linked-in to machine login
            Dim objLinkedInLogin As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("MMSLinkedInLoginRecord", objLinkedIn, objMachineLogin)
            objLinkedInLogin.GetClassDefinition().FinishCreate(objLinkedInLogin)
            SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "Related linked-in '" + objLinkedIn.Name + "' to machine login '" + objMachineLogin.Name + "'")
        End If

        'Related the user login record to machine login
        If Not objMachineLogin Is Nothing AndAlso Not pobjUserLoginRecord Is Nothing Then
            'relate user login to machine login
            Dim objUserLoginMachineLogins As SPF.Server.Schema.Interface.Generated.IObject = pobjMMSDataContainer.CreateRelation("MMSUserLoginMachineLogins", pobjUserLoginRecord, objMachineLogin)
            objUserLoginMachineLogins.GetClassDefinition().FinishCreate(objUserLoginMachineLogins)
            SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.MMSDataLoading, "Related user login '" + pobjUserLoginRecord.Name + "' to machine login '" + objMachineLogin.Name + "'")
        End If
    End Sub

    'MMS DATA LOADING LOGOUT HANDLING
    ''' <summary>
    ''' Logout Process
    ''' </summary>
    ''' <param name="pobjLinkedInOrLoginRecord"></param>
    ''' <param name="pstrLogoutTime"></param>
    ''' <remarks></remarks>
    Private Sub OnMachineLogOut(ByVal pobjLinkedInOrLoginRecord As SPF.Server.Schema.Interface.Generated.IObject, ByVal pstrLogoutTime As String)
        Dim strSessionID As String = SPF.Server.Context.SPFRequestContext.Instance.SessionID
        Dim objLoginKindRecord As SPF.Server.Schema.Interface.Generated.IObject = Nothing
        Dim objLinkedIn As SPF.Server.Schema.Interface.Generated.IObject = Nothing
        If Not pobjLinkedInOrLoginRecord Is Nothing Then
            'Get Linked-In
            'Get Login-Kind Record If is available
            If pobjLinkedInOrLoginRecord.ClassDefinitionUID = "MMSLoginKindRecord" Then
                objLoginKindRecord = pobjLinkedInOrLoginRecord
                If Not MMSCommonUtilities.RecordHasEndingTime(objLoginKindRecord) Then
                    objLoginKindRecord.BeginUpdate()
                    '2. MMSLoginKindRecordEndTime
                    Dim strEndTime As String = SPF.SPFDate.CreateServer(pstrLogoutTime).ToServerString()
                    objLoginKindRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").SetValue(strEndTime)
                    objLoginKindRecord.FinishUpdate()
                End If
                objLinkedIn = MMSCommonUtilities.GetLinkedInForLogin(objLoginKindRecord)
            ElseIf pobjLinkedInOrLoginRecord.ClassDefinitionUID = "MMSLinkedIn" Then
                objLinkedIn = pobjLinkedInOrLoginRecord
            End If

            '   If linked-in exists
            'Remove Linked-In
            If Not objLinkedIn Is Nothing Then
                'Use the session id of the linked-in if it is given and differs from the current one
                If Not objLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInSessionID") Is Nothing Then
                    Dim strLinkedInSessionID As String = objLinkedIn.Interfaces("IMMSLinkedIn").Properties("MMSLinkedInSessionID").ToDisplayValue()
                    ' The linked-in's own session ID is used only when it is non-empty and differs
                    ' from the current one. Otherwise the current request's session ID stays the
                    ' key.
                    If Not String.IsNullOrEmpty(strLinkedInSessionID) AndAlso strLinkedInSessionID <> strSessionID Then
                        strSessionID = strLinkedInSessionID
                    End If
                End If

                objLinkedIn.BeginUpdate()
                objLinkedIn.Delete()
                objLinkedIn.FinishUpdate()
            End If
        End If
        'Remove linkedIn cache
        MMSSessionManager.LinkedInsCache.RemoveCacheData(strSessionID)
    End Sub

#End Region
End Class
End Namespace
