' Reacts to the lifecycle of measurement routine objects. Creation is cancelled without a
' non-blank MMSProgramProdRevUID, and OnCreate resolves that UID, falling back to a related design
' document revision. OnCreate also gives the routine the next version number among routines of the
' same name. OnDeleting and OnTerminating snapshot the related program-versions objects into
' mobjProgramVersions. After removing the picture file, OnDeleted and OnTerminated use that
' snapshot to delete or terminate the versions object once no other routine belongs to it. The
' relationship handlers keep pending counters that the -ing events raise and the -ed events lower,
' and an added MMSProgramVersionsProgram link advances the versions object's last-version counter;
' further private helpers remove machine or factory links, delete plan graph items and hand
' routines or machines to the auto-push utilities.
Imports SPF.Server.Schema.Interface

Namespace Schema.Interface.Default

    Public Class IMMSProgramDefault

        Inherits Generated.IMMSProgramBase

#Region "Constructors"

        ''' <summary>
        ''' Program-versions objects found at End1 of this routine's MMSProgramVersionsProgram
        ''' relationships. OnDeleting or OnTerminating fills it, and
        ''' OnRemoveProgramForProgramVersions reads it later, so it must be set before the
        ''' post-deletion events run.
        ''' </summary>
        Dim mobjProgramVersions As SPF.Server.Schema.Collections.IObjectDictionary

        ' Update machine property RoutineFileAdded flag
        Dim mbRoutineFileChanges As Boolean = False
        ''' <summary>
        ''' Count of SPFFileComposition adds and removes that have started but whose matching Added
        ''' or Removed event has not yet arrived. It is lowered there but never below zero.
        ''' </summary>
        Dim mintRoutineFileChanges As Integer = 0

        ' Update machine property ProgramRelationshipAdded flag
        Dim mintRelationshipsAdded As Integer = 0

        ' Update machine property ProgramRelationshipRemoved flag
        Dim mintRelationshipRemoved As Integer = 0

        ''' <summary>
        ''' Machines captured by GetRelatedMachines; stays Nothing while auto-push is off.
        ''' </summary>
        Dim mobjMachinesRelated As SPF.Server.Schema.Collections.IObjectDictionary = Nothing
        ''' <summary>
        ''' Cached auto-push option as "TRUE" or "FALSE"; empty means IsAutoPush has not read the
        ''' option yet.
        ''' </summary>
        Dim mstrAutoPush As String = String.Empty
        Dim mstrOldName As String = String.Empty
        Dim mobjMachineRoutineRelsToRemove As List(Of String) = Nothing
        ''' <summary>
        ''' Set by OnRelationshipRemoving when the file being detached from the routine is an
        ''' MMSFile whose local name ends in .PRG.
        ''' </summary>
        Dim mbRoutineFileRemoved As Boolean = False

        Public Sub New(pblnInstantiateRequiredItems As Boolean)

            MyBase.New(pblnInstantiateRequiredItems)

        End Sub

#End Region

#Region "Validate Events"

        ''' <summary>
        ''' Check MMSProgramProdRevUID before new MMSProgram is created 
        ''' </summary>
        ''' <param name="e">Provides information about a Cancelable event.</param>
        Public Overrides Sub OnCreatingValidation(e As Model.CancelEventArgs)

            'Insert code to be executed before class is created
            MyBase.OnCreatingValidation(e)
            Dim blnHasProdRevUID As Boolean = False
            If Interfaces("IMMSProgram").Properties.Contains("MMSProgramProdRevUID") Then
                Dim objProperty As Model.IProperty = Interfaces("IMMSProgram").Properties("MMSProgramProdRevUID")
                ' A property that exists but displays blank cancels creation just like a missing
                ' one, and the cancel message names the routine.
                If objProperty IsNot Nothing AndAlso Not String.IsNullOrEmpty(objProperty.ToDisplayValue) Then
                    blnHasProdRevUID = True
                End If
            End If
            If Not blnHasProdRevUID Then
                e.Cancel = True
                e.CancelMessage = "Measurement routine " & Me.Name & " must have value for Product Revision UID."
            End If

        End Sub

        Public Overrides Sub OnCreate(e As Model.CreateEventArgs)
            'Insert code to be executed as part of the class creation process
            Dim strMMSProgramProdRevUID As String = OnCheckProductRevisionUID()
            ' True here means no version was supplied, so one must be generated; a non-blank
            ' version from the caller is left untouched.
            Dim blnHasVersion As Boolean = True
            If Interfaces("IMMSProgram").Properties.Contains("MMSProgramVersion") Then
                Dim objProperty As Model.IProperty = Interfaces("IMMSProgram").Properties("MMSProgramVersion")
                If objProperty IsNot Nothing AndAlso Not String.IsNullOrEmpty(objProperty.ToDisplayValue) Then
                    blnHasVersion = False
                End If
            End If

            If blnHasVersion Then
                ' The revision UID from OnCheckProductRevisionUID scopes the version query; if it
                ' is blank, the query counts every routine with this name.
                Interfaces("IMMSProgram").Properties("MMSProgramVersion").SetValue(OnGetDocumentVersion(strMMSProgramProdRevUID))
            End If

            ' The version, and any revision UID found through relationships, are set before base
            ' creation runs.
            MyBase.OnCreate(e)

        End Sub

        Public Overrides Sub OnDeleting(e As Model.CancelEventArgs)

            ' Get relationships before deletion
            MyBase.OnDeleting(e)
            ' This routine is End2 of MMSProgramVersionsProgram, so GetEnd1s yields the owning
            ' versions objects. OnRemoveProgramForProgramVersions works from this snapshot in the
            ' post-event.
            mobjProgramVersions = Me.GetEnd2Relationships().GetRels("MMSProgramVersionsProgram").GetEnd1s()

        End Sub

#End Region


        Public Overrides Sub OnTerminating(e As Model.CancelEventArgs)

            ' Get relationships before deletion
            MyBase.OnTerminating(e)
            ' Same snapshot for termination, consumed by OnTerminated.
            mobjProgramVersions = Me.GetEnd2Relationships().GetRels("MMSProgramVersionsProgram").GetEnd1s()

        End Sub

        ''' <summary>
        ''' Remove related program versions after Measurement Routine is deleted
        ''' </summary>
        ''' <param name="e">Provides information about a suppressible event.</param>
        Public Overrides Sub OnDeleted(e As Model.SuppressibleEventArgs)

            ' Remove picture file from MMSView folder
            MyBase.OnDeleted(e)
            RemovePictureFileFromMMSViewDir()
            ' True deletes the versions object, matching a delete of the routine.
            OnRemoveProgramForProgramVersions(True)

        End Sub

        Public Overrides Sub OnTerminated(e As Model.SuppressibleEventArgs)

            ' Remove picture file from MMSView folder
            MyBase.OnTerminated(e)
            RemovePictureFileFromMMSViewDir()
            ' False terminates rather than deletes the versions object, matching termination of
            ' the routine.
            OnRemoveProgramForProgramVersions(False)

        End Sub

#Region "Relationship Handlers"
        Public Overrides Sub OnRelationshipAdding(e As Model.RelEventArgs)

            MyBase.OnRelationshipAdding(e)

            'Increment add mms program relationships counter if need.
            If e.Rel.DefUID = "MMSMachinePrograms" Then
                ' Raised here and lowered in OnRelationshipAdded, so a nonzero value means machine
                ' links are still being added.
                mintRelationshipsAdded = mintRelationshipsAdded + 1
            ElseIf e.Rel.DefUID = "SPFFileComposition" Then
                mintRoutineFileChanges = mintRoutineFileChanges + 1
            End If

        End Sub

        Public Overrides Sub OnRelationshipRemoving(e As Model.RelEventArgs)

            MyBase.OnRelationshipRemoving(e)

            'Increment remove mms program relationships counter if need.
            If e.Rel.DefUID = "MMSMachinePrograms" Then

                mintRelationshipRemoved = mintRelationshipRemoved + 1

            ElseIf e.Rel.DefUID = "SPFFileComposition" Then

                ' The file change counter is shared by adds and removes, so both directions raise
                ' it.
                mintRoutineFileChanges = mintRoutineFileChanges + 1
                Dim obj1 As Schema.Interface.Generated.IObject = e.Rel.GetEnd1
                Dim strLocalFileName As String = obj1.Interfaces("ISPFFile").Properties("SPFLocalFileName").ToDisplayValue
                ' Only an MMSFile end with a .PRG name flags a removal, compared
                ' case-insensitively, so "ROUTINE.prg" qualifies and "ROUTINE.pdf" does not.
                If obj1.ClassDefinitionUID = "MMSFile" AndAlso strLocalFileName.EndsWith(".PRG", StringComparison.InvariantCultureIgnoreCase) Then
                    mbRoutineFileRemoved = True
                End If

            End If

        End Sub


        Public Overrides Sub OnRelationshipRemoved(e As Model.RelEventArgs)

            MyBase.OnRelationshipRemoved(e)

            'Decrement remove mms program relationships counter if need.
            If e.Rel.DefUID = "MMSMachinePrograms" Then
                ' Both branches subtract one, so the net rule is to decrement only while positive;
                ' an unmatched Removed event leaves the counter at zero.
                If mintRelationshipRemoved > 1 Then
                    mintRelationshipRemoved = mintRelationshipRemoved - 1
                ElseIf mintRelationshipRemoved > 0 Then
                    mintRelationshipRemoved = mintRelationshipRemoved - 1
                End If
            ElseIf e.Rel.DefUID = "MMSFactoryPrograms" Then
            ElseIf e.Rel.DefUID = "SPFFileComposition" Then
                ' Same floor-at-zero decrement for the shared file change counter.
                If mintRoutineFileChanges > 1 Then
                    mintRoutineFileChanges = mintRoutineFileChanges - 1
                ElseIf mintRoutineFileChanges > 0 Then
                    mintRoutineFileChanges = mintRoutineFileChanges - 1
                End If
            End If

        End Sub

        Public Overrides Sub OnRelationshipAdded(e As Model.RelEventArgs)

            MyBase.OnRelationshipAdded(e)

            'Decrement add mms program relationships counter if need.        
            If e.Rel.DefUID = "MMSMachinePrograms" Then
                If mintRelationshipsAdded > 1 Then
                    mintRelationshipsAdded = mintRelationshipsAdded - 1
                ElseIf mintRelationshipsAdded > 0 Then
                    mintRelationshipsAdded = mintRelationshipsAdded - 1
                End If
            ElseIf e.Rel.DefUID = "SPFFileComposition" Then
                ' Same floor-at-zero decrement as in OnRelationshipRemoved.
                If mintRoutineFileChanges > 1 Then
                    mintRoutineFileChanges = mintRoutineFileChanges - 1
                ElseIf mintRoutineFileChanges > 0 Then
                    mintRoutineFileChanges = mintRoutineFileChanges - 1
                End If
            ElseIf e.Rel.DefUID = "MMSProgramVersionsProgram" Then
                ' End1 of this relationship is the program-versions object the routine was just
                ' attached to.
                Dim objProgramVersions As Schema.Interface.Generated.IObject = e.Rel.GetEnd1()
                If objProgramVersions IsNot Nothing Then
                    Dim iLastVersion As Integer = 0
                    ' When the property is present, the stored last version is read, increased by
                    ' one and written straight to the database by OBID, so "4" becomes "5".
                    If objProgramVersions.Interfaces("IMMSProgramVersions").Properties("MMSProgramVersionsLastVersion") IsNot Nothing Then
                        Dim strLastVersion As String = objProgramVersions.Interfaces("IMMSProgramVersions").Properties("MMSProgramVersionsLastVersion").ToDisplayValue()
                        ' A value that cannot be parsed is only logged; TryParse leaves 0, so the
                        ' counter restarts at "1".
                        If Not Integer.TryParse(strLastVersion, iLastVersion) Then
                            SPF.Diagnostics.Tracing.Warning(Diagnostics.TracingTypes.Exceptions, "Failed to convert value to integer: " & strLastVersion)
                        End If
                        iLastVersion = iLastVersion + 1
                        Dim objUtility As New Utilities.MMSDBQueryUtilities()
                        ' Written as plain integer text, without the two-digit padding used for
                        ' routine versions.
                        objUtility.UpdatePropertyValue(objProgramVersions.OBID, "MMSProgramVersionsLastVersion", iLastVersion.ToString)
                    Else
                        ' Without the property, the counter is seeded from how many
                        ' MMSProgramVersionsProgram links the versions object has, so three links
                        ' give "3".
                        iLastVersion = objProgramVersions.GetEnd1Relationships().GetRels("MMSProgramVersionsProgram").Count
                        ' This write runs in its own transaction, with BeginUpdate and
                        ' FinishUpdate around the property change.
                        Context.SPFRequestContext.Instance.Transaction.Begin()
                        objProgramVersions.BeginUpdate()

                        objProgramVersions.Interfaces("IMMSProgramVersions").Properties("MMSProgramVersionsLastVersion", True).SetValue(iLastVersion.ToString)

                        objProgramVersions.FinishUpdate()
                        Context.SPFRequestContext.Instance.Transaction.Commit()
                    End If

                End If
            End If

        End Sub

#End Region

#Region "Private"

        ''' <summary>
        ''' Removes the routine's picture from the MMSView folder through MMSPictureFileUtilities; a
        ''' missing property or a blank file name means there is nothing to remove.
        ''' </summary>
        Private Sub RemovePictureFileFromMMSViewDir()
            Dim strPictureFileName As String = ""
            ' Remove picture file from MMSView folder if needed
            If Me.Interfaces("IMMSProgram").Properties("MMSProgramPictureFile") IsNot Nothing Then
                strPictureFileName = Me.Interfaces("IMMSProgram").Properties("MMSProgramPictureFile").ToDisplayValue()
                If strPictureFileName <> "" Then
                    Dim objPictureUtil As New SPF.Server.Utilities.MMSPictureFileUtilities()
                    objPictureUtil.RemoveMMSPictureFileFromMMSViewDir(strPictureFileName)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Detaches a routine from the batch programs of one machine inside a single transaction;
        ''' any exception is traced and the transaction rolled back.
        ''' </summary>
        Private Sub OnRemoveProgramFromMachine(pstrProgramUID As String, pstrMachineUID As String)

            Try

                Context.SPFRequestContext.Instance.Transaction.Begin()
                Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSBatchProgram")

                ' The two comparisons keep only batch programs reached from this machine through
                ' MMSMachineBatchProgram that also hold this routine through
                ' MMSBatchProgramComposition.
                Context.SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSMachineBatchProgram", SPF.Server.DataAccess.ExpandRelationDirection.Inverse, "IObject~UID~=~" + pstrMachineUID)
                Context.SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSBatchProgramComposition", SPF.Server.DataAccess.ExpandRelationDirection.Forward, "IObject~UID~=~" + pstrProgramUID)

                Dim objProgramGroups As Schema.Collections.IObjectDictionary = Context.SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
                If objProgramGroups.Count > 0 Then

                    Dim objRels As Schema.Collections.IRelDictionary = objProgramGroups.GetEnd1Relationships().GetRels("MMSBatchProgramComposition")
                    Dim objRelEnumerator As Schema.Collections.IObjectEnumerator = objRels.GetEnumerator()
                    While objRelEnumerator.MoveNext()
                        Dim objRel As Schema.Interface.Generated.IRel = CType(objRelEnumerator.Value.Interfaces("IRel"), Schema.Interface.Generated.IRel)
                        ' A found batch program may compose other routines too, so only the
                        ' composition relationship whose UID2 equals this routine's UID is
                        ' terminated.
                        If objRel.UID2 = pstrProgramUID Then
                            objRelEnumerator.Value.BeginUpdate()
                            objRelEnumerator.Value.Terminate()
                            objRelEnumerator.Value.FinishUpdate()
                        End If
                    End While
                    objRelEnumerator = Nothing
                End If
                Context.SPFRequestContext.Instance.Transaction.Commit()

            Catch ex As Exception
                Diagnostics.Tracing.Error(Diagnostics.TracingTypes.Exceptions, ex)
                Context.SPFRequestContext.Instance.Transaction.Rollback()

            End Try

        End Sub


        ''' <summary>
        ''' Removes a routine from every machine of one factory. The query runs under configurations
        ''' built from the factory's configuration item, with configuration checks switched off.
        ''' </summary>
        Private Sub OnRemoveProgramFromFactory(ByVal pobjFactory As SPF.Server.Schema.Interface.Generated.IObject, _
                                                ByVal pstrProgramUID As String)

            ' The caller's configuration settings are captured before the Try, so the Finally
            ' block can restore them even when the query or termination fails.
            Dim blnIgnore As Boolean = Context.SPFRequestContext.Instance.IgnoreConfiguration
            Dim objCreateConfig As SPF.Server.SPFConfiguration = Context.SPFRequestContext.Instance.CreateConfiguration()
            Dim objQueryConfig As SPF.Server.SPFConfiguration = Context.SPFRequestContext.Instance.QueryConfiguration()
            Try
                Context.SPFRequestContext.Instance.Transaction.Begin()
                Context.SPFRequestContext.Instance.IgnoreConfiguration = True
                Dim objInstance As SPF.Server.Schema.Interface.Generated.ISPFConfigurationItem = _
                    CType(pobjFactory.Interfaces("ISPFConfigurationItem"), Schema.Interface.Generated.ISPFConfigurationItem)
                Dim objQueryConfiguration As SPF.Server.SPFConfiguration = _
                              SPF.Server.Schema.Collections.ContainerDictionary.CreateConfiguration(objInstance, SPF.Server.SPFConfiguration.SPFConfigurationType.BGQueryType)
                Dim objCreateConfiguration As SPF.Server.SPFConfiguration = _
                              SPF.Server.Schema.Collections.ContainerDictionary.CreateConfiguration(objInstance, SPF.Server.SPFConfiguration.SPFConfigurationType.BGCreateType)

                Context.SPFRequestContext.Instance.SetCreateConfiguration(objCreateConfiguration)
                Context.SPFRequestContext.Instance.SetQueryConfiguration(objQueryConfiguration)

                Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSMachine")
                Context.SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSFactoryMachines", SPF.Server.DataAccess.ExpandRelationDirection.Inverse, "IObject~UID~=~" + pobjFactory.UID)
                ' Selects machines attached to the factory through MMSFactoryMachines that also
                ' hold the routine through MMSMachinePrograms.
                Context.SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSMachinePrograms", SPF.Server.DataAccess.ExpandRelationDirection.Forward, "IObject~UID~=~" + pstrProgramUID)

                Dim objProgramGroups As Schema.Collections.IObjectDictionary = Context.SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
                If objProgramGroups.Count > 0 Then

                    Dim objRels As Schema.Collections.IRelDictionary = objProgramGroups.GetEnd1Relationships().GetRels("MMSMachinePrograms")
                    Dim objRelEnumerator As Schema.Collections.IObjectEnumerator = objRels.GetEnumerator()
                    While objRelEnumerator.MoveNext()
                        Dim objRel As Schema.Interface.Generated.IRel = CType(objRelEnumerator.Value.Interfaces("IRel"), Schema.Interface.Generated.IRel)
                        ' Only the MMSMachinePrograms link to this routine is terminated; the
                        ' machine's links to other routines stay.
                        If objRel.UID2 = pstrProgramUID Then
                            objRelEnumerator.Value.BeginUpdate()
                            objRelEnumerator.Value.Terminate()
                            objRelEnumerator.Value.FinishUpdate()
                        End If
                    End While
                    objRelEnumerator = Nothing
                End If
                Context.SPFRequestContext.Instance.Transaction.Commit()

            Catch ex As Exception
                Diagnostics.Tracing.Error(Diagnostics.TracingTypes.Exceptions, ex)
                ' Rollback is attempted only while a transaction is still open.
                If Context.SPFRequestContext.Instance.Transaction.InTransaction Then Context.SPFRequestContext.Instance.Transaction.Rollback()

            Finally
                Context.SPFRequestContext.Instance.IgnoreConfiguration = blnIgnore
                Context.SPFRequestContext.Instance.SetCreateConfiguration(objCreateConfig)
                Context.SPFRequestContext.Instance.SetQueryConfiguration(objQueryConfig)

            End Try

        End Sub


        ''' <summary>
        ''' Deletes or terminates the captured versions object only when this routine was its last
        ''' member; pbDelete chooses Delete over Terminate.
        ''' </summary>
        Private Sub OnRemoveProgramForProgramVersions(ByVal pbDelete As Boolean)

            Try
                Dim objProgramVersions As SPF.Server.Schema.Interface.Generated.IObject = Nothing
                Dim objProgramGroups As SPF.Server.Schema.Collections.IObjectDictionary = Nothing
                ' Only the first captured versions object is considered. With none captured,
                ' objProgramVersions stays Nothing and nothing is removed.
                If mobjProgramVersions.Count > 0 Then
                    objProgramVersions = mobjProgramVersions(0)
                    objProgramGroups = objProgramVersions.GetEnd1Relationships().GetRels("MMSProgramVersionsProgram").GetEnd2s()
                End If

                Dim blnDeleteProgramVersions As Boolean = False
                If objProgramGroups IsNot Nothing AndAlso objProgramGroups.Count > 0 Then
                    Dim objProgramGroupsEnum As SPF.Server.Schema.Collections.IObjectEnumerator = objProgramGroups.GetEnumerator
                    While objProgramGroupsEnum.MoveNext
                        ' True here means another routine still belongs to the versions object, so
                        ' it is kept. With routines A and B in one versions object, deleting A
                        ' keeps it, while deleting a sole routine removes it.
                        If objProgramGroupsEnum.Value.UID <> Me.UID Then
                            blnDeleteProgramVersions = True
                            Exit While
                        End If
                    End While
                    objProgramGroupsEnum = Nothing
                End If

                If blnDeleteProgramVersions = False AndAlso objProgramVersions IsNot Nothing Then

                    Context.SPFRequestContext.Instance.Transaction.Begin()

                    objProgramVersions.BeginUpdate()
                    If pbDelete = True Then
                        objProgramVersions.Delete()
                    Else
                        objProgramVersions.Terminate()
                    End If
                    objProgramVersions.FinishUpdate()

                    Context.SPFRequestContext.Instance.Transaction.Commit()
                End If

            Catch ex As Exception
                ' The exception is rolled back if still open and traced but not rethrown, so a
                ' failed cleanup does not interrupt OnDeleted or OnTerminated.
                If Context.SPFRequestContext.Instance.Transaction.InTransaction Then
                    Context.SPFRequestContext.Instance.Transaction.Rollback()
                End If

                Diagnostics.Tracing.Error(Diagnostics.TracingTypes.Exceptions, ex)

            End Try

        End Sub

        ''' <summary>
        ''' Hands this routine to the auto-push utility only when GetMachine returns at least one
        ''' entry.
        ''' </summary>
        Private Sub OnAutoPushProgram()
            Dim objProgramGroups As SPF.Server.Schema.Collections.IObjectDictionary = GetMachine()
            If objProgramGroups.Count > 0 Then
                Dim objProgramDownloadUtilities As New SPF.Server.Utilities.MMSProgramDownloadUtilities()
                objProgramDownloadUtilities.AutoPushProgram(Me)
            End If

        End Sub

        Private Sub OnAutoPushMachine(ByVal pobjMachine As Schema.Interface.Generated.IObject)

            If pobjMachine IsNot Nothing Then
                Dim objProgramDownloadUtilities As New SPF.Server.Utilities.MMSProgramDownloadUtilities()
                objProgramDownloadUtilities.AutoPushProgramsForMachine(pobjMachine)
            End If

        End Sub

        ''' <summary>
        ''' Captures related machines into mobjMachinesRelated only when auto-push is enabled.
        ''' Configuration checks are switched off during the lookup and set to False afterwards.
        ''' </summary>
        Private Sub GetRelatedMachines()
            If IsAutoPush() Then
                Context.SPFRequestContext.Instance.IgnoreConfiguration = True
                mobjMachinesRelated = GetMachine()
                Context.SPFRequestContext.Instance.IgnoreConfiguration = False
            End If
        End Sub

        Private Sub OnAutoPushMachines(ByVal pobjMachines As Schema.Collections.IObjectDictionary)
            If pobjMachines IsNot Nothing AndAlso pobjMachines.Count > 0 Then
                Dim objProgramDownloadUtilities As New SPF.Server.Utilities.MMSProgramDownloadUtilities()
                objProgramDownloadUtilities.AutoPushProgramsForMachines(pobjMachines)
            End If

        End Sub

        ''' <summary>
        ''' The option is read once per instance and cached as text, with an empty string marking
        ''' the not-yet-read state.
        ''' </summary>
        Private Function IsAutoPush() As Boolean
            If String.IsNullOrEmpty(mstrAutoPush) Then
                Dim blnAuto As Boolean = SPF.Server.Utilities.MMSCommonUtilities.MMSOptionsForAutoPush()
                If blnAuto Then
                    mstrAutoPush = "TRUE"
                Else
                    mstrAutoPush = "FALSE"
                End If
            End If
            Return mstrAutoPush = "TRUE"
        End Function

        ''' <summary>
        ''' Expands this routine through the DGD_MMSRoutinePlanGraph graph definition and deletes
        ''' feature, dimension and datum objects in one transaction, rolling back and tracing on
        ''' failure.
        ''' </summary>
        Private Sub OnDeleteRoutinePlanGraph()

            Try

                Context.SPFRequestContext.Instance.Transaction.Begin()

                Dim objObjectCollection As New Schema.Model.StructuredObjectCollection
                objObjectCollection.Add(Me)

                Context.SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(objObjectCollection)
                Dim objCollection As SPF.Server.Schema.Model.StructuredObjectCollection = Context.SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew("DGD_MMSRoutinePlanGraph", False)
                For Each objRoot As Schema.Model.StructuredObject In objCollection

                    ' Only direct children of each returned root are examined; deeper descendants
                    ' are not visited by this loop.
                    For Each objChild As Schema.Model.StructuredObject In objRoot.Children
                        If objChild.IObject.ClassDefinitionUID = "MMSFeature" OrElse objChild.IObject.ClassDefinitionUID = "MMSDimension" OrElse objChild.IObject.ClassDefinitionUID = "MMSDatum" Then
                            objChild.IObject.BeginUpdate()
                            objChild.IObject.Delete()
                            objChild.IObject.FinishUpdate()
                        End If
                    Next
                Next
                Context.SPFRequestContext.Instance.Transaction.Commit()

            Catch ex As Exception
                If Context.SPFRequestContext.Instance.Transaction.InTransaction Then
                    Context.SPFRequestContext.Instance.Transaction.Rollback()
                End If

                Diagnostics.Tracing.Error(Diagnostics.TracingTypes.Exceptions, ex)
            End Try

        End Sub

        ''' <summary>
        ''' Returns the highest parsed MMSProgramVersion among routines with this name, plus one, as
        ''' two digits, or "01" when nothing above zero is found; "02" and "07" give "08".
        ''' </summary>
        Private Function OnGetDocumentVersion(pstrProdRevUID As String) As String

            Dim iLastVersion As Integer = -1
            Dim strNewVersion As String = "01"
            Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSProgram")
            Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "Name", Me.Name)
            ' A blank revision UID drops this filter, widening the match to all routines with the
            ' name.
            If Not String.IsNullOrEmpty(pstrProdRevUID) Then Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSProgram", "MMSProgramProdRevUID", pstrProdRevUID)
            Dim objPrograms As Schema.Collections.IObjectDictionary = Context.SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
            Dim enumPrograms As Schema.Collections.IObjectEnumerator = objPrograms.GetEnumerator()
            While enumPrograms.MoveNext()
                Dim strLastVersion As String = enumPrograms.Value.Interfaces("IMMSProgram").Properties("MMSProgramVersion").ToDisplayValue()
                Dim intProgramVersion As Integer = -1
                Integer.TryParse(strLastVersion, intProgramVersion)
                If intProgramVersion > iLastVersion Then
                    iLastVersion = intProgramVersion
                End If
            End While
            enumPrograms = Nothing
            If iLastVersion > 0 Then strNewVersion = (iLastVersion + 1).ToString("D2")

            Return strNewVersion

        End Function

        ''' <summary>
        ''' Returns the routine's product revision UID, looking it up through
        ''' MMSProductRevisionPartProgram relationships when the property is blank. It returns an
        ''' empty string if neither source has one.
        ''' </summary>
        Private Function OnCheckProductRevisionUID() As String

            Dim strResult As String = String.Empty
            If Interfaces("IMMSProgram").Properties.Contains("MMSProgramProdRevUID") Then
                Dim objProperty As Model.IProperty = Interfaces("IMMSProgram").Properties("MMSProgramProdRevUID")
                If objProperty IsNot Nothing Then strResult = objProperty.ToDisplayValue()
            End If

            If String.IsNullOrEmpty(strResult) Then
                Dim objProductRevisionColls As Schema.Collections.IObjectDictionary = Me.GetEnd2Relationships.GetRels("MMSProductRevisionPartProgram").GetEnd1s()
                Dim objProductRevisionsEnum As Schema.Collections.IObjectEnumerator = objProductRevisionColls.GetEnumerator
                While objProductRevisionsEnum.MoveNext
                    ' The first related object of class SPFDesignDocRevision wins, and its UID is
                    ' also written back into MMSProgramProdRevUID so the routine stores it.
                    If objProductRevisionsEnum.Value.ClassDefinitionUID = "SPFDesignDocRevision" Then
                        strResult = objProductRevisionsEnum.Value.UID
                        Me.Interfaces("IMMSProgram").Properties("MMSProgramProdRevUID").SetValue(strResult)
                        Exit While
                    End If
                End While

                objProductRevisionsEnum = Nothing
            End If

            Return strResult

        End Function

#End Region

    End Class

End Namespace
