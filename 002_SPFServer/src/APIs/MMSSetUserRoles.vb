Imports System.Xml
Imports SPF.Server.Components.Core
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Context
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities

Namespace APIs
    ''' <summary>
    ''' Replace roles for existing user
    ''' </summary>
    Public Class MMSSetUserRoles
        Inherits ServerAPI

        ''' <summary>
        ''' Filled from SessionInfo/CalledFrom only when that node exists; otherwise it stays
        ''' Nothing.
        ''' </summary>
        Private mstrCalledFrom As String
        Private mstrUserUID As String = String.Empty
        ''' <summary>
        ''' Keys are the requested role UIDs, each with the value "ADMIN"; it stays Nothing when the
        ''' request has no RoleUID nodes, and the user then ends up with only the default roles from
        ''' GetDefaultCreateRoles.
        ''' </summary>
        Private mcolRoleUIDs As SortedList
        ''' <summary>
        ''' Holds the single domain key "ADMIN", added once however many RoleUID nodes arrive.
        ''' </summary>
        Private mcolRoleDomainUIDs As New SortedList
        ''' <summary>
        ''' An empty value leaves the user's default create and query factory relationships
        ''' untouched.
        ''' </summary>
        Private mstrDefaultFactoryUID As String = String.Empty

        Protected Overrides Sub OnDeSerialize()
            Dim reqHelper As New XMLRequestHelper()

            ' List of role UIDs
            If SPFRequestContext.Instance.Request.SelectNodes("/RoleUID").Count > 0 Then

                mcolRoleUIDs = New SortedList

                Dim xmn As XmlNode
                For Each xmn In SPFRequestContext.Instance.Request.SelectNodes("/RoleUID")
                    ' SortedList.Add throws ArgumentException when the same RoleUID appears twice,
                    ' so a duplicate fails the request during deserialization, before anything is
                    ' changed.
                    mcolRoleUIDs.Add(xmn.InnerText, "ADMIN")
                    If Not mcolRoleDomainUIDs.ContainsKey("ADMIN") Then
                        mcolRoleDomainUIDs.Add("ADMIN", "ADMIN")
                    End If
                Next
            End If

            ' Caller
            If reqHelper.XMLSelectSingleNode("SessionInfo/CalledFrom") IsNot Nothing Then
                mstrCalledFrom = reqHelper.XMLSelectSingleNodeValue("SessionInfo/CalledFrom")
            End If

            ' UID of user to assign roles to
            mstrUserUID = reqHelper.XMLSelectSingleNodeValue("UserUID")
            ' Only UserUID is mandatory; RoleUID, CalledFrom and DefaultFactoryUID are all
            ' optional.
            If String.IsNullOrEmpty(mstrUserUID) Then
                Throw New Exception("UserUID is required for this server API.")
            End If

            ' Default factory
            If reqHelper.XMLSelectSingleNode("DefaultFactoryUID") IsNot Nothing Then
                mstrDefaultFactoryUID = reqHelper.XMLSelectSingleNodeValue("DefaultFactoryUID")
            End If
        End Sub

        Protected Overrides Sub OnHandlerBody()
            Try
                ' The configuration top is used twice below: its Name is the last part of each new
                ' role assignment's identifier, and each new assignment is linked to it through
                ' SPFRoleAssignmentConfigItem.
                Dim topEl As IObject = SPFApplicationContext.Instance.ConfigurationTop

                ' Find target user
                Dim targetUser As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain(mstrUserUID, "ADMIN")
                ' This check runs before the transaction begins, so the exception finds no open
                ' transaction and the Catch block skips Rollback.
                If targetUser Is Nothing Then
                    Throw New Exception("Can't find user where UID = " & mstrUserUID)
                End If

                ' Roles requested for this user
                Dim userAssignments As IObjectDictionary
                If mcolRoleUIDs IsNot Nothing AndAlso mcolRoleUIDs.Count > 0 Then
                    userAssignments = SPFRequestContext.Instance.QueryRequest.GetObjectsByUIDsAndDomain(mcolRoleUIDs, mcolRoleDomainUIDs)
                Else
                    ' An empty dictionary rather than Nothing, so the default roles can still be
                    ' merged in below.
                    userAssignments = New ObjectDictionary
                End If

                ' Add default create/query roles
                Dim defaultCreateRoles As IObjectDictionary = GetDefaultCreateRoles()
                ' The default roles join the requested set, skipping any whose UID is already
                ' there; because removal below keeps every role in this set, these defaults are
                ' never removed by this API.
                For Each defaultRole As IObject In defaultCreateRoles
                    If Not MMSCommonUtilities.DictionaryContainsUID(userAssignments, defaultRole.UID) Then
                        userAssignments.Add(defaultRole)
                    End If
                Next

                ' Get a list of current role assignments
                Dim roleAssignmentsForUser As IRelDictionary
                Dim roleAssUserEnd1s As IObjectDictionary
                Dim roleAssUserEnd1Rels As IRelDictionary
                Dim roleAssUserEnd1RolesEnd2s As IObjectDictionary
                ' Snapshot of the current state, taken before any change and reused by both loops
                ' below: the user is end 2 of SPFRoleAssignmentUser rels, and their end 1 objects
                ' are the role assignments.
                roleAssignmentsForUser = targetUser.GetEnd2Relationships.GetRels("SPFRoleAssignmentUser")
                roleAssUserEnd1s = roleAssignmentsForUser.GetEnd1s
                ' The role assignments are end 1 of SPFRoleAssignmentRole rels, so the end 2
                ' objects in the next line are the roles the user currently holds.
                roleAssUserEnd1Rels = roleAssUserEnd1s.GetEnd1Relationships.GetRels("SPFRoleAssignmentRole")
                roleAssUserEnd1RolesEnd2s = roleAssUserEnd1Rels.GetEnd2s

                ' Run all changes within one transaction
                SPFRequestContext.Instance.Transaction.Begin()

                ' Remove any rel where role assignment role/user not in 
                ' user rel group
                For Each role As IObject In roleAssUserEnd1RolesEnd2s
                    ' Only IMMSRole roles can be removed; roles of other kinds stay assigned
                    ' whatever the request says.
                    If role.Interfaces.Contains("IMMSRole") Then
                        ' Not in the new assignments
                        If Not MMSCommonUtilities.DictionaryContainsUID(userAssignments, role.UID) Then
                            ' Find role assignment that matches the sought after end 2
                            For Each rel As IObject In roleAssUserEnd1Rels
                                ' Scans every role rel of the user's assignments for those
                                ' pointing at this role and deletes the assignment object at end
                                ' 1, not just the rel; if the user holds the role through two
                                ' assignments, both are deleted.
                                Dim roleAssignmentRole As IRel = DirectCast(rel.Interfaces("IRel"), IRel)
                                Dim end2 As IObject = roleAssignmentRole.GetEnd2()
                                If end2.UID = role.UID Then
                                    Dim end1 As IObject = roleAssignmentRole.GetEnd1()
                                    ' Every deletion in this method is bracketed by BeginUpdate
                                    ' and FinishUpdate.
                                    end1.BeginUpdate()
                                    end1.Delete()
                                    end1.FinishUpdate()
                                End If
                            Next
                        End If
                    End If
                Next

                ' Add any rel where role role/user not there before
                For Each userAssignment As IObject In userAssignments
                    ' Checked against the snapshot taken before the deletions, so a role gets a
                    ' new assignment only when no existing assignment pointed at it; a rerun with
                    ' the same roles creates nothing.
                    If Not MMSCommonUtilities.DictionaryContainsUID(roleAssUserEnd1RolesEnd2s, userAssignment.UID) Then
                        ' Example: a user named U1, role RL_Viewer and a configuration top named
                        ' CFG give "U1.RL_Viewer.CFG".
                        Dim roleAssignmentUIDDomainUID As String = targetUser.Name & "." & userAssignment.Name & "." & topEl.Name
                        Dim roleAssignmentSubstance As IObject = Utilities.GeneralUtilities.InstantiateObject("SPFRoleAssignment", roleAssignmentUIDDomainUID, "", "", False)
                        ' SPFIncludeSubConfigurations is set before FinishCreate, so the value is
                        ' part of the created assignment.
                        roleAssignmentSubstance.Interfaces("ISPFRoleAssignment").Properties("SPFIncludeSubConfigurations").SetValue(True)
                        roleAssignmentSubstance.GetClassDefinition.FinishCreate(roleAssignmentSubstance)

                        ' Each new assignment is end 1 of three relations, to the configuration
                        ' top, the role and the user; the user relation is what lets a later call
                        ' find it through the user's end 2 relationships.
                        Dim rel As IObject = GeneralUtilities.InstantiateRelation("SPFRoleAssignmentConfigItem", roleAssignmentSubstance, topEl, False)
                        rel.GetClassDefinition.FinishCreate(rel)

                        rel = GeneralUtilities.InstantiateRelation("SPFRoleAssignmentRole", roleAssignmentSubstance, userAssignment, False)
                        rel.GetClassDefinition.FinishCreate(rel)

                        rel = GeneralUtilities.InstantiateRelation("SPFRoleAssignmentUser", roleAssignmentSubstance, targetUser, False)
                        rel.GetClassDefinition.FinishCreate(rel)

                    End If
                Next

                ' Make a list of current default roles
                Dim currentDefaultRoles As IRelDictionary
                Dim defaultRolesEnd2s As IObjectDictionary
                ' The user is end 1 of SPFLoginUserDefaultRole rels and the default roles are at
                ' end 2.
                currentDefaultRoles = targetUser.GetEnd1Relationships.GetRels("SPFLoginUserDefaultRole")
                For Each currentDefaultRoleObject As IObject In currentDefaultRoles
                    Dim currentDefaultRoleRebel As IRel = DirectCast(currentDefaultRoleObject.Interfaces("IRel"), IRel)
                    Dim defaultRole As IObject = currentDefaultRoleRebel.GetEnd2()
                    ' The same IMMSRole restriction applies here: default role rels to other kinds
                    ' of role are left alone.
                    If defaultRole.Interfaces.Contains("IMMSRole") Then
                        ' Check against list we intend to assign
                        If Not MMSCommonUtilities.DictionaryContainsUID(userAssignments, defaultRole.UID) Then
                            ' Current default role is not in new default role list
                            DirectCast(currentDefaultRoleRebel, IObject).BeginUpdate()
                            ' Deletes the default role relation itself; the role object is
                            ' untouched.
                            DirectCast(currentDefaultRoleRebel, IObject).Delete()
                            DirectCast(currentDefaultRoleRebel, IObject).FinishUpdate()
                        End If
                    End If
                Next
                ' Read after the deletions, but the deleted roles are absent from userAssignments
                ' anyway, so the loop below cannot re-create them.
                defaultRolesEnd2s = currentDefaultRoles.GetEnd2s

                ' Add new default roles
                For Each roleInAssList As IObject In userAssignments
                    ' Every IMMSRole in the final set becomes a default role; entries without
                    ' IMMSRole get a role assignment above but no default role rel.
                    If roleInAssList.Interfaces.Contains("IMMSRole") Then
                        If Not MMSCommonUtilities.DictionaryContainsUID(defaultRolesEnd2s, roleInAssList.UID) Then
                            Dim defaultRoleRel As IObject
                            defaultRoleRel = GeneralUtilities.InstantiateRelation("SPFLoginUserDefaultRole", targetUser, roleInAssList, False)
                            defaultRoleRel.GetClassDefinition.FinishCreate(defaultRoleRel)
                        End If
                    End If
                Next

                ' Default factory
                If Not String.IsNullOrEmpty(mstrDefaultFactoryUID) Then

                    ' Find target factory
                    Dim targetConfig As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain(mstrDefaultFactoryUID, "SPFREFERENCE")
                    ' The factory is looked up in the SPFREFERENCE domain; an unknown UID throws
                    ' inside the transaction, so every role change made so far is rolled back.
                    If targetConfig Is Nothing Then
                        Throw New Exception("Can't find factory where UID = " & mstrDefaultFactoryUID)
                    End If

                    ' Enforce one default create and one default query factory for this user, default create factory must be target if exists
                    Dim currentDefaultCreates As IRelDictionary
                    Dim currentDefaultQueries As IRelDictionary
                    Dim defaultCreateAlreadyExists As Boolean = False
                    currentDefaultCreates = targetUser.GetEnd1Relationships.GetRels("SPFLoginUserDefaultCreateConfig")
                    currentDefaultQueries = targetUser.GetEnd1Relationships.GetRels("SPFLoginUserDefaultQueryConfig")
                    ' Example: create rels to F1 and F2 with F2 as the target delete F1, keep F2
                    ' and create nothing; with no create rels at all, one new rel to the target is
                    ' created.
                    If currentDefaultCreates.Count > 0 Then
                        For Each defaultCreateRel As IObject In currentDefaultCreates
                            ' Only the end 2 UID is compared with the requested UID; the domain is
                            ' not compared.
                            If DirectCast(defaultCreateRel.Interfaces("IRel"), IRel).GetEnd2().UID <> mstrDefaultFactoryUID Then
                                ' Delete any default create except target
                                defaultCreateRel.BeginUpdate()
                                defaultCreateRel.Delete()
                                defaultCreateRel.FinishUpdate()
                            Else
                                defaultCreateAlreadyExists = True
                            End If
                        Next
                    End If
                    If Not defaultCreateAlreadyExists Then
                        ' Add default create relationship
                        Dim defaultCreateRel As IObject
                        defaultCreateRel = GeneralUtilities.InstantiateRelation("SPFLoginUserDefaultCreateConfig", targetUser, targetConfig, False)
                        defaultCreateRel.GetClassDefinition.FinishCreate(defaultCreateRel)

                    End If

                    ' The query side repeats the create-side rule on its own, so afterwards both
                    ' the create and the query rel point at the target factory.
                    Dim defaultQueryAlreadyExists As Boolean = False
                    If currentDefaultQueries.Count > 0 Then
                        For Each defaultQueryRel As IObject In currentDefaultQueries
                            If DirectCast(defaultQueryRel.Interfaces("IRel"), IRel).GetEnd2().UID <> mstrDefaultFactoryUID Then
                                ' Delete any default query except target
                                defaultQueryRel.BeginUpdate()
                                defaultQueryRel.Delete()
                                defaultQueryRel.FinishUpdate()
                            Else
                                defaultQueryAlreadyExists = True
                            End If
                        Next
                    End If
                    If Not defaultQueryAlreadyExists Then
                        ' Add default query relationship
                        Dim defaultQueryRel As IObject
                        defaultQueryRel = GeneralUtilities.InstantiateRelation("SPFLoginUserDefaultQueryConfig", targetUser, targetConfig, False)
                        defaultQueryRel.GetClassDefinition.FinishCreate(defaultQueryRel)

                    End If

                End If

                ' Reached only when every step succeeded, so all the deletions and creations since
                ' Begin are committed together.
                SPFRequestContext.Instance.Transaction.Commit()

            Catch ex As Exception
                ' Guarded because failures before Begin, such as an unknown user, leave no
                ' transaction to roll back.
                If SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Rollback()
                End If
                Diagnostics.Tracing.Error(Diagnostics.TracingTypes.OtherMMSDataAccessAPI, ex)
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' The Reply element carries no data of its own.
        ''' </summary>
        Protected Overrides Sub OnSerialize()
            ' Everything changed must be returned, even if the client no longer has them open
            DisableSerializationOfModifiedItems = True
            ' Serialize a response node
            Dim parentElement As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
        End Sub

        ''' <summary>
        ''' Return a list of default create roles
        ''' </summary>
        ''' <remarks></remarks>
        Private Function GetDefaultCreateRoles() As IObjectDictionary
            ' Keys are four fixed role UIDs, each with the value "ADMIN", looked up in the single
            ' ADMIN domain; the result is always merged into the requested set in OnHandlerBody.
            Dim colUIDs As New SortedList
            Dim colDomainUIDs As New SortedList

            ' Add default roles
            colUIDs.Add("RL_MMSViewerRole", "ADMIN")
            colUIDs.Add("RL_MMSAuthoringRole", "ADMIN")
            colUIDs.Add("RL_MMSAdministrationRole", "ADMIN")
            colUIDs.Add("RL_Viewer", "ADMIN")

            ' Add default domain
            colDomainUIDs.Add("ADMIN", "ADMIN")

            ' Get Roles
            Return SPFRequestContext.Instance.QueryRequest.GetObjectsByUIDsAndDomain(colUIDs, colDomainUIDs)
        End Function

    End Class

End Namespace
