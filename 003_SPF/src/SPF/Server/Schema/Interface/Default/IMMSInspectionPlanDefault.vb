Imports SPF.Common
Imports SPF.Diagnostics
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities

Namespace SPF.Server.Schema.Interface.Default
    ''' <summary>
    '''     The MMSInspectionPlan Interface is a user selectable object type which can be created as SPFObject.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Class IMMSInspectionPlanDefault
        Inherits IMMSInspectionPlanBase

#Region "Constructor"

        ''' <summary>
        ''' Creates a new instance of IMMSInspectionPlan.
        ''' </summary>
        '''
        ''' <param name="pblnInstantiateRequiredItems">
        '''     <para>
        '''         Indicates whether associated classes and interfaces that are marked as required
        '''         should automatically be instantiated.
        '''     </para>
        ''' </param>
        '''
        ''' <remarks>
        '''     <para>
        '''         Classes with cardinality <c>Single</c> and interfaces that are marked as required
        '''         are instantiated when an object of this type is created no matter what the value of
        '''         pblnInstantiateRequiredItems is. However, this flag controls whether items marked
        '''         <c>Multiple</c> or optional are automatically instantiated.
        '''     </para>
        ''' </remarks>

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)

            MyBase.New(pblnInstantiateRequiredItems)

        End Sub

#End Region

#Region "Event Handlers"
        ''' <summary>
        '''     Method invoked during validation of an object which is being created.
        ''' </summary>
        ''' <param name="e">Event arguments</param>

        Public Overrides Sub OnCreatingValidation(ByVal e As CancelEventArgs)
            ' The base validation runs first. Creation is cancelled when the plan has no
            ' MMSPlanProdRevUID property, or its display value is empty.
            MyBase.OnCreatingValidation(e)
            Dim blnHasProdRevUID As Boolean = False
            ' Contains is checked before indexing, so a plan without the property is rejected like
            ' one with an empty value.
            If Me.Interfaces("IMMSInspectionPlan").Properties.Contains("MMSPlanProdRevUID") Then
                Dim objProp As Model.IProperty
                objProp = Interfaces("IMMSInspectionPlan").Properties("MMSPlanProdRevUID")
                If objProp IsNot Nothing Then
                    Dim strValue As String
                    strValue = objProp.ToDisplayValue()
                    If Not String.IsNullOrEmpty(strValue) Then
                        blnHasProdRevUID = True
                    End If
                End If
            End If
            If Not blnHasProdRevUID Then
                ' If product revision not specified, cancel creation of plan.
                e.Cancel = True
                e.CancelMessage = "Inspection plan " & Name & " must have value for Product Revision UID."
            End If

        End Sub
        ''' <summary>
        '''     Method invoked immediately after an object is initially created.
        ''' </summary>
        ''' <param name="e">Event arguments</param>

        Public Overrides Sub OnCreate(ByVal e As CreateEventArgs)
            ' This must run before the revision is generated. It may copy the UID of a related
            ' SPFDesignDocRevision into MMSPlanProdRevUID, and the version query filters on that
            ' UID.
            Dim strProdRevUID As String = OnCheckProductRevisionUID()
            ' True here means no revision was supplied. It becomes False only when
            ' MMSPlannerRevision has a non-empty display value.
            Dim blnHasVersion As Boolean = True

            If Me.Interfaces("IMMSInspectionPlan").Properties.Contains("MMSPlannerRevision") Then
                Dim objProp As Model.IProperty
                objProp = Interfaces("IMMSInspectionPlan").Properties("MMSPlannerRevision")
                If objProp IsNot Nothing Then
                    Dim strValue As String
                    strValue = objProp.ToDisplayValue()
                    If Not String.IsNullOrEmpty(strValue) Then
                        blnHasVersion = False
                    End If
                End If
            End If

            If blnHasVersion Then
                ' If version not specified, generate based on previous document revisions
                Interfaces("IMMSInspectionPlan").Properties("MMSPlannerRevision").SetValue(OnGetDocumentVersion(strProdRevUID))
            End If

            ' The base handler runs after the generated revision has been set.
            MyBase.OnCreate(e)
        End Sub

        ''' <summary>
        '''     Method invoked during validation before an object is deleted.
        ''' </summary>
        ''' <param name="e">Event arguments</param>

        Public Overrides Sub OnDeleting(e As CancelEventArgs)
            MyBase.OnDeleting(e)

            ' The related version objects are captured before the delete runs, because
            ' OnRemovePlanForPlanVersions in OnDeleted works only from this captured set.
            mobjPlanVersions = GetEnd2Relationships().GetRels("MMSInspectionPlanVersionsPlan").GetEnd1s()
        End Sub

        ''' <summary>
        '''     Method invoked during validation before an object is terminated.
        ''' </summary>
        ''' <param name="e">Event arguments</param>

        Public Overrides Sub OnTerminating(ByVal e As CancelEventArgs)
            MyBase.OnTerminating(e)

            ' The set is captured before termination for the same reason, for use in OnTerminated.
            mobjPlanVersions = GetEnd2Relationships().GetRels("MMSInspectionPlanVersionsPlan").GetEnd1s()
        End Sub

        ''' <summary>
        '''     Method invoked immediately after an object is deleted.
        ''' </summary>
        ''' <param name="e">Event arguments</param>

        Public Overrides Sub OnDeleted(ByVal e As SuppressibleEventArgs)
            MyBase.OnDeleted(e)

            ' True deletes the shared version object, while OnTerminated passes False to terminate
            ' it instead.
            OnRemovePlanForPlanVersions(True)
        End Sub

        ''' <summary>
        '''     Method invoked immediately after an object is terminated.
        ''' </summary>
        ''' <param name="e">Event arguments</param>

        Public Overrides Sub OnTerminated(ByVal e As SuppressibleEventArgs)
            MyBase.OnTerminated(e)

            OnRemovePlanForPlanVersions(False)
        End Sub

        ''' <summary>
        '''     Method invoked when a new relationship is being added to this object.
        ''' </summary>
        ''' <param name="e">Event arguments</param>

        Public Overrides Sub OnRelationshipAdding(ByVal e As RelEventArgs)
            ' File attachments being added are counted, so that OnRelationshipAdded can load the
            ' plan file once per batch.
            If e.Rel.DefUID = "SPFFileComposition" Then
                mintFilesAdded = mintFilesAdded + 1
            End If
        End Sub

        ''' <summary>
        '''     Method invoked when a new relationship has been added to this object.
        ''' </summary>
        ''' <param name="e">Event arguments</param>

        Public Overrides Sub OnRelationshipAdded(ByVal e As RelEventArgs)
            If e.Rel.DefUID = "MMSInspectionPlanVersionsPlan" Then
                Dim objEnd1 As IObject
                objEnd1 = e.Rel.GetEnd1()
                If objEnd1 IsNot Nothing Then
                    Dim intVer As Integer = 0
                    ' When the property exists, the stored counter is incremented and written
                    ' through a direct database update, without BeginUpdate. An unparsable value
                    ' makes TryParse leave 0, so it becomes "1". A value of "07" becomes "8", with
                    ' no padding.
                    If objEnd1.Interfaces("IMMSInspectionPlanVersions").Properties("MMSIPVersionsLastVersion") IsNot Nothing Then
                        'Increment the last version attribute
                        Dim strLastVer As String = objEnd1.Interfaces("IMMSInspectionPlanVersions").Properties("MMSIPVersionsLastVersion").ToDisplayValue

                        If Not Integer.TryParse(strLastVer, intVer) Then
                            Tracing.Warning(TracingTypes.Infrastructure, "Failed to convert value to integer: " & strLastVer)
                        End If

                        intVer = intVer + 1
                        Dim objDBu As New MMSDBQueryUtilities

                        objDBu.UpdatePropertyValue(objEnd1.OBID, "MMSIPVersionsLastVersion", intVer.ToString)
                    Else
                        ' When the property is missing, the counter is seeded with the number of
                        ' plans on the version object. Three plans give "3".
                        intVer = objEnd1.GetEnd1Relationships().GetRels("MMSInspectionPlanVersionsPlan").Count
                        SPFRequestContext.Instance.Transaction.Begin()
                        objEnd1.BeginUpdate()
                        objEnd1.Interfaces("IMMSInspectionPlanVersions").Properties("MMSIPVersionsLastVersion", True).SetValue(intVer.ToString())
                        objEnd1.FinishUpdate()
                        SPFRequestContext.Instance.Transaction.Commit()
                    End If

                End If
            ElseIf e.Rel.DefUID = "SPFFileComposition" Then
                ' Loading runs only when the counter is 1, and each earlier Added event lowers it
                ' by one. If three Adding events come before the Added events, the counter goes 3,
                ' then 2, then 1, and the plan loads once.
                If mintFilesAdded > 1 Then
                    'Do not perment task execution on add relationship if more than one files are added at the same time
                    mintFilesAdded = mintFilesAdded - 1
                ElseIf mintFilesAdded > 0 Then
                    'Running at the last will result the processing running only once when multi-selection of attchment added.
                    Dim objUtility As New MMSInspectionPlanUtilities
                    objUtility.LoadInspectionPlanFile(Me)
                End If
            End If
        End Sub

        ''' <summary>
        '''     Method invoked when a relationship has been removed from this object.
        ''' </summary>
        ''' <param name="e">Event arguments</param>

        Public Overrides Sub OnRelationshipRemoved(ByVal e As RelEventArgs)
            ' Removing an attachment ending in .XML or .IP (any case) deletes the plan's feature,
            ' dimension and datum objects. This is skipped while the plan itself is being deleted
            ' or terminated.
            If e.Rel.DefUID = "SPFFileComposition" Then
                Dim objFile As IObject = e.Rel.GetEnd1()
                Dim strDocFileName As String = objFile.Interfaces("ISPFFile").Properties("SPFLocalFileName").ToDisplayValue

                If strDocFileName.EndsWith(".XML", StringComparison.InvariantCultureIgnoreCase) OrElse strDocFileName.EndsWith(".IP", StringComparison.InvariantCultureIgnoreCase) Then
                    'For inspection plan, if the XML file is removed, need to remove all that plan object and terminate the plan.

                    If ObjectUpdateState <> ObjectUpdateStates.Deleting AndAlso ObjectUpdateState <> ObjectUpdateStates.Terminating Then
                        'Only do this when the object is not in deletion
                        OnDeletePlanPlanGraph()
                    End If

                End If
            End If
        End Sub
#End Region

#Region "Private Functions"

        ''' <summary>
        ''' Remove the plan id from the plan verion setting.
        ''' </summary>
        ''' <param name="pbDelete"></param>
        ''' <remarks></remarks>
        Private Sub OnRemovePlanForPlanVersions(ByVal pbDelete As Boolean)
            ' Only the first captured version object is considered. It is deleted or terminated
            ' only when no plan with a different UID is still related to it. Errors are rolled
            ' back and logged, not rethrown.
            Try
                Dim objPlanVersion As IObject = Nothing
                Dim objPlans As IObjectDictionary = Nothing
                If mobjPlanVersions.Count > 0 Then
                    objPlanVersion = mobjPlanVersions.Item(0)
                    objPlans = objPlanVersion.GetEnd1Relationships.GetRels("MMSInspectionPlanVersionsPlan").GetEnd2s()
                End If

                Dim blnCheckRevision As Boolean = False
                If objPlans IsNot Nothing AndAlso objPlans.Count > 0 Then
                    Dim enumPlan As IObjectEnumerator
                    enumPlan = objPlans.GetEnumerator()
                    While (enumPlan.MoveNext())
                        ' The plan being removed may still be listed, so it is excluded by UID.
                        If enumPlan.Value.UID <> UID Then
                            'There still have product type attached
                            blnCheckRevision = True
                            Exit While
                        End If
                    End While
                    enumPlan = Nothing
                End If

                ' If no other plan remains, the version object is removed.
                If Not blnCheckRevision AndAlso objPlanVersion IsNot Nothing Then
                    'RemoveObject this version                    
                    SPFRequestContext.Instance.Transaction.Begin()
                    objPlanVersion.BeginUpdate()
                    If pbDelete Then
                        objPlanVersion.Delete()
                    Else
                        objPlanVersion.Terminate()
                    End If
                    objPlanVersion.FinishUpdate()
                    SPFRequestContext.Instance.Transaction.Commit()
                End If

            Catch ex As Exception
                ' A rollback happens only when a transaction is open, because the failure may come
                ' before Begin or after Commit.
                If SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Rollback()
                End If
                Tracing.[Error](TracingTypes.Infrastructure, ex)
            End Try
        End Sub

        ''' <summary>
        ''' Delete all the related feature, dimension and datum objects of the plan.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub OnDeletePlanPlanGraph()
            ' The plan is expanded with the MMSPlanPlanGraph graph definition. Only MMSFeature,
            ' MMSDimension and MMSDatum children directly under each result are deleted. All
            ' deletes share one transaction, so any failure rolls back every delete and is logged,
            ' not rethrown.
            Try
                SPFRequestContext.Instance.Transaction.Begin()
                Dim objObjectCollection As New StructuredObjectCollection()
                objObjectCollection.Add(CType(Me, IObject))
                'Make sure all the properties, assocaites and relationships are populated
                SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(objObjectCollection)

                Dim objResultCollection As StructuredObjectCollection = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew("MMSPlanPlanGraph", False)
                For Each objStructuredObject As StructuredObject In objResultCollection

                    For Each objSchemaItem As StructuredObject In objStructuredObject.Children
                        If objSchemaItem.IObject.ClassDefinitionUID = "MMSFeature" OrElse
                            objSchemaItem.IObject.ClassDefinitionUID = "MMSDimension" OrElse
                            objSchemaItem.IObject.ClassDefinitionUID = "MMSDatum" Then
                            objSchemaItem.IObject.BeginUpdate()
                            objSchemaItem.IObject.Delete()
                            objSchemaItem.IObject.FinishUpdate()
                        End If

                    Next

                Next
                SPFRequestContext.Instance.Transaction.Commit()
            Catch ex As Exception
                If SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Rollback()
                End If
                Tracing.[Error](TracingTypes.Infrastructure, ex)
            End Try
        End Sub

        ''' <summary>
        ''' Get the next document version from the existing plans with the same name and product revision.
        ''' </summary>
        ''' <param name="pstrProdRevUID"></param>
        ''' <remarks></remarks>
        Private Function OnGetDocumentVersion(ByVal pstrProdRevUID As String) As String
            ' Only revisions that parse to a value above 0 count. A value that fails to parse
            ' becomes 0 through TryParse. If nothing counts, the result is "01". For example, "01"
            ' and "03" give "04", and "99" gives "100".
            Dim intMaxVersion As Integer = -1
            Dim strResult As String = "01"
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSInspectionPlan")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "Name", Name)
            ' With an empty UID, plans of the same name are matched across all product revisions.
            If Not String.IsNullOrEmpty(pstrProdRevUID) Then
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSInspectionPlan", "MMSPlanProdRevUID", pstrProdRevUID)
            End If
            Dim objPlans As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
            Dim enumPans As IObjectEnumerator
            enumPans = objPlans.GetEnumerator()
            While (enumPans.MoveNext())
                Dim strVer As String
                strVer = enumPans.Value.Interfaces("IMMSInspectionPlan").Properties("MMSPlannerRevision").ToDisplayValue
                Dim intVer As Integer = -1
                Integer.TryParse(strVer, intVer)
                If intVer > intMaxVersion Then
                    intMaxVersion = intVer
                End If
            End While
            enumPans = Nothing
            If intMaxVersion > 0 Then
                strResult = (intMaxVersion + 1).ToString("D2")
            End If

            Return strResult
        End Function

        ''' <summary>
        ''' Get the product revision UID, which could be input value, or relationship vlaue.
        ''' </summary>
        ''' <remarks></remarks>
        Private Function OnCheckProductRevisionUID() As String
            ' A value already set on the plan wins. Otherwise the UID of the first related
            ' SPFDesignDocRevision is used. The result is empty when there is neither.
            Dim strProdRevUID As String = String.Empty

            If Me.Interfaces("IMMSInspectionPlan").Properties.Contains("MMSPlanProdRevUID") Then
                Dim objProp As Model.IProperty
                objProp = Interfaces("IMMSInspectionPlan").Properties("MMSPlanProdRevUID")
                If objProp IsNot Nothing Then
                    strProdRevUID = objProp.ToDisplayValue()
                End If
            End If
            'if product revision UID is empty, try to find out if there is a revision attached
            If String.IsNullOrEmpty(strProdRevUID) Then
                Dim objRevisions As IObjectDictionary
                objRevisions = GetEnd2Relationships().GetRels("MMSProductRevisionInspectionPlan").GetEnd1s()
                Dim enumRevs As IObjectEnumerator
                enumRevs = objRevisions.GetEnumerator()
                While (enumRevs.MoveNext())
                    If enumRevs.Value.ClassDefinitionUID = "SPFDesignDocRevision" Then
                        strProdRevUID = enumRevs.Value.UID
                        ' The found UID is written back so the plan stores it.
                        Interfaces("IMMSInspectionPlan").Properties("MMSPlanProdRevUID").SetValue(strProdRevUID)
                        Exit While
                    End If
                End While
                enumRevs = Nothing
            End If

            Return strProdRevUID
        End Function
#End Region

#Region "Private Members"

        Private mobjPlanVersions As IObjectDictionary

        Private mintFilesAdded As Integer = 0 ' Used to keep track of files being added in batch

#End Region

    End Class
End Namespace
