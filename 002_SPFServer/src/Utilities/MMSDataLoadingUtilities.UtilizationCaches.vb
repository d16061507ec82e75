' Keeps the per-machine and per-user record containers in the shared utilization cache in step
' with machine status events. Login-kind start events look up a login record by UID and cache a
' new RecordContainer under the machine UID, the user UID or both. The other start events only
' append a record to a container that is already cached, so a login start for that machine or user
' must come first or those records are dropped. End events either evict whole cache entries
' (logins) or strip one record type from the container. The public method passes XML status
' records on to LoadMachineStatusData.
Imports SPF.Common
Imports SPF.Server.Context
Imports SPF.Server.Core
Imports SPF.Server.Interface
Imports SPF.Server.Metadata
Imports System.ServiceModel
Imports System.Web.Services
Imports System.Web
Imports SPF.Server.Schema.Interface.Generated
Imports System.Xml.Schema
Imports System.Xml
Imports System.Collections.Generic
Imports System.ComponentModel.Composition
Imports SPF.Server.MetadataCache
Imports SPF.Server.Configuration
Imports System.Runtime.Caching

Namespace Utilities


    Partial Public Class MMSDataLoadingUtilities

        ''' <summary>
        ''' Dispatches on the status string, so the status type picks the record class to look up
        ''' and the UtilizationRecordType to add or remove. Every named branch dereferences
        ''' pobjMachine or pobjUser (or both) without a check, so callers must supply whichever the
        ''' branch uses. Only the fallback branch tests them for Nothing.
        ''' </summary>
        Private Sub OnProcessedMachineStatusRecord(ByVal pstrStatusType As String, ByVal peUtilizationRecordType As UtilizationRecordType, ByVal pstrUID As String, ByVal pobjMachine As SPF.Server.Schema.Interface.Generated.IObject, ByVal pobjUser As SPF.Server.Schema.Interface.Generated.IObject)

            Select Case pstrStatusType
                Case "StartLogin"
                    ' The UID is resolved against the MMSLoginKindRecord class. When no object is
                    ' found, nothing is cached, and later execute, exception, idle, using and
                    ' service events for this machine or user find no container and do nothing.
                    Dim objLoginRecord As SPF.Server.Schema.Interface.Generated.IObject = MMSCommonUtilities.GetObjectByUID(pstrUID, "MMSLoginKindRecord", "")
                    Dim objRecordContainer As RecordContainer
                    If objLoginRecord IsNot Nothing Then
                        ' Each new container is tagged with the session ID of the request that
                        ' reported the login start.
                        objRecordContainer = New RecordContainer(SPFRequestContext.Instance.SessionID)
                        objRecordContainer.AddRecord(UtilizationRecordType.LoginRecord, objLoginRecord)
                        ' One RecordContainer instance is passed for both the machine key and the
                        ' user key, with UtilizationCache.OnRemoveCache registered as the removal
                        ' callback for each entry.
                        UtilizationCache.Cache.AddCacheData(pobjMachine.UID, objRecordContainer, AddressOf UtilizationCache.OnRemoveCache)
                        UtilizationCache.Cache.AddCacheData(pobjUser.UID, objRecordContainer, AddressOf UtilizationCache.OnRemoveCache)
                    End If

                Case "EndLogin"
                    ' Both keys are evicted here. This mirrors StartLogin and ends the machine's
                    ' and the user's containers together.
                    UtilizationCache.Cache.RemoveCacheData(pobjMachine.UID)
                    UtilizationCache.Cache.RemoveCacheData(pobjUser.UID)

                Case "StartUserLogin"
                    Dim objArguments As New List(Of Object)
                    objArguments.Add(SPFRequestContext.Instance.RequestSettings)
                    objArguments.Add(pstrUID)
                    ' Tracks the user login per session under a key such as "USERLOGIN_abc" for
                    ' session "abc". The stored list holds the request settings first and the
                    ' record UID second. UserLoginRemovedCallback is registered for when the entry
                    ' leaves the cache.
                    MMSSessionManager.UserLoginsCache.AddCacheData("USERLOGIN_" + SPFRequestContext.Instance.SessionID, objArguments, AddressOf MMSSessionManager.UserLoginsCache.UserLoginRemovedCallback)
                    Dim objLoginRecord As SPF.Server.Schema.Interface.Generated.IObject = MMSCommonUtilities.GetObjectByUID(pstrUID, "MMSLoginKindRecord", "")
                    Dim objRecordContainer As RecordContainer
                    If objLoginRecord IsNot Nothing Then
                        objRecordContainer = New RecordContainer(SPFRequestContext.Instance.SessionID)
                        ' A user login stores a UserLoginRecord under the user UID only. A machine
                        ' container, if any, is left untouched.
                        objRecordContainer.AddRecord(UtilizationRecordType.UserLoginRecord, objLoginRecord)
                        UtilizationCache.Cache.AddCacheData(pobjUser.UID, objRecordContainer, AddressOf UtilizationCache.OnRemoveCache)
                    End If
                Case "EndUserLogin"
                    ' Rebuilds the same session-based key used in StartUserLogin, so it only
                    ' matches when the end event arrives in the same session as the start.
                    MMSSessionManager.UserLoginsCache.RemoveCacheData("USERLOGIN_" + SPFRequestContext.Instance.SessionID)
                    UtilizationCache.Cache.RemoveCacheData(pobjUser.UID)


                Case "StartMachineLogin"
                    Dim objLoginRecord As SPF.Server.Schema.Interface.Generated.IObject = MMSCommonUtilities.GetObjectByUID(pstrUID, "MMSLoginKindRecord", "")
                    Dim objRecordContainer As RecordContainer
                    If objLoginRecord IsNot Nothing Then
                        objRecordContainer = New RecordContainer(SPFRequestContext.Instance.SessionID)
                        ' Machine-only counterpart of StartUserLogin. The container is cached
                        ' under the machine UID alone.
                        objRecordContainer.AddRecord(UtilizationRecordType.MachineLoginRecord, objLoginRecord)
                        UtilizationCache.Cache.AddCacheData(pobjMachine.UID, objRecordContainer, AddressOf UtilizationCache.OnRemoveCache)
                    End If

                Case "EndMachineLogin"
                    ' Evicts only the machine entry. A user entry cached by StartUserLogin stays
                    ' in place.
                    UtilizationCache.Cache.RemoveCacheData(pobjMachine.UID)

                Case "StartExecute"
                    ' Execute is the one record type attached to both the machine's and the user's
                    ' containers. When StartLogin created a single container shared by both keys,
                    ' AddRecord runs on that one object twice.
                    Dim objExecuteRecord As SPF.Server.Schema.Interface.Generated.IObject = MMSCommonUtilities.GetObjectByUID(pstrUID, "MMSExecuteRecord", "")
                    Dim objRecordContainerRaw As Object
                    Dim objRecordContainer As RecordContainer
                    If objExecuteRecord IsNot Nothing Then
                        ' GetCacheData returns Object. A missing entry yields Nothing and the
                        ' machine side is skipped silently.
                        objRecordContainerRaw = UtilizationCache.Cache.GetCacheData(pobjMachine.UID)
                        If objRecordContainerRaw IsNot Nothing Then
                            ' CType throws InvalidCastException if the cached value under this UID
                            ' is not a RecordContainer.
                            objRecordContainer = CType(objRecordContainerRaw, RecordContainer)
                            If objRecordContainer IsNot Nothing Then
                                objRecordContainer.AddRecord(UtilizationRecordType.ExecuteRecord, objExecuteRecord)
                            End If
                        End If
                        ' The user side is handled independently of the machine side, so a record
                        ' is still added for the user when the machine has no cached container.
                        objRecordContainerRaw = UtilizationCache.Cache.GetCacheData(pobjUser.UID)
                        If objRecordContainerRaw IsNot Nothing Then
                            objRecordContainer = CType(objRecordContainerRaw, RecordContainer)
                            If objRecordContainer IsNot Nothing Then
                                objRecordContainer.AddRecord(UtilizationRecordType.ExecuteRecord, objExecuteRecord)
                            End If
                        End If

                    End If
                Case "EndExecute"
                    Dim objRecordContainerRaw As Object
                    Dim objRecordContainer As RecordContainer
                    ' Ending execution strips every ExecuteRecord entry by type, not the specific
                    ' record object. The ending UID is therefore not needed to pick which record
                    ' to remove.
                    objRecordContainerRaw = UtilizationCache.Cache.GetCacheData(pobjMachine.UID)
                    If objRecordContainerRaw IsNot Nothing Then
                        objRecordContainer = CType(objRecordContainerRaw, RecordContainer)
                        If objRecordContainer IsNot Nothing Then
                            objRecordContainer.RemoveRecordType(UtilizationRecordType.ExecuteRecord)
                        End If
                    End If
                    ' The user container gets the same type-based removal, matching the two adds
                    ' made in StartExecute.
                    objRecordContainerRaw = UtilizationCache.Cache.GetCacheData(pobjUser.UID)
                    If objRecordContainerRaw IsNot Nothing Then
                        objRecordContainer = CType(objRecordContainerRaw, RecordContainer)
                        If objRecordContainer IsNot Nothing Then
                            objRecordContainer.RemoveRecordType(UtilizationRecordType.ExecuteRecord)
                        End If
                    End If

                Case "StartExecuteException"
                    ' Execute exceptions and general exceptions (StartGeneralException) both
                    ' resolve UIDs against the MMSException class. Only the UtilizationRecordType
                    ' under which the record is filed tells them apart.
                    Dim objExecuteExceptionRecord As SPF.Server.Schema.Interface.Generated.IObject = MMSCommonUtilities.GetObjectByUID(pstrUID, "MMSException", "")
                    Dim objRecordContainerRaw As Object
                    Dim objRecordContainer As RecordContainer
                    If objExecuteExceptionRecord IsNot Nothing Then
                        ' Exception, idle, using and service records are attached to the machine's
                        ' container only, never to the user's.
                        objRecordContainerRaw = UtilizationCache.Cache.GetCacheData(pobjMachine.UID)
                        If objRecordContainerRaw IsNot Nothing Then
                            objRecordContainer = CType(objRecordContainerRaw, RecordContainer)
                            If objRecordContainer IsNot Nothing Then
                                objRecordContainer.AddRecord(UtilizationRecordType.ExecuteException, objExecuteExceptionRecord)
                            End If
                        End If
                    End If
                Case "EndExecuteException"
                    Dim objRecordContainerRaw As Object
                    Dim objRecordContainer As RecordContainer
                    ' Removal is by record type on the machine container. An end event with no
                    ' cached container is ignored rather than raising an error.
                    objRecordContainerRaw = UtilizationCache.Cache.GetCacheData(pobjMachine.UID)
                    If objRecordContainerRaw IsNot Nothing Then
                        objRecordContainer = CType(objRecordContainerRaw, RecordContainer)
                        If objRecordContainer IsNot Nothing Then
                            objRecordContainer.RemoveRecordType(UtilizationRecordType.ExecuteException)
                        End If
                    End If

                Case "StartExecuteIdle"
                    ' Idle periods are looked up as MMSExecuteIdleRecord objects and filed as
                    ' ExecuteIdle on the machine container.
                    Dim objExecuteExecuteIdleRecord As SPF.Server.Schema.Interface.Generated.IObject = MMSCommonUtilities.GetObjectByUID(pstrUID, "MMSExecuteIdleRecord", "")
                    Dim objRecordContainerRaw As Object
                    Dim objRecordContainer As RecordContainer
                    If objExecuteExecuteIdleRecord IsNot Nothing Then
                        objRecordContainerRaw = UtilizationCache.Cache.GetCacheData(pobjMachine.UID)
                        If objRecordContainerRaw IsNot Nothing Then
                            objRecordContainer = CType(objRecordContainerRaw, RecordContainer)
                            If objRecordContainer IsNot Nothing Then
                                objRecordContainer.AddRecord(UtilizationRecordType.ExecuteIdle, objExecuteExecuteIdleRecord)
                            End If
                        End If
                    End If
                Case "EndExecuteIdle"
                    Dim objRecordContainerRaw As Object
                    Dim objRecordContainer As RecordContainer
                    ' Strips only ExecuteIdle entries. Any ExecuteRecord added by StartExecute
                    ' remains until its own EndExecute arrives.
                    objRecordContainerRaw = UtilizationCache.Cache.GetCacheData(pobjMachine.UID)
                    If objRecordContainerRaw IsNot Nothing Then
                        objRecordContainer = CType(objRecordContainerRaw, RecordContainer)
                        If objRecordContainer IsNot Nothing Then
                            objRecordContainer.RemoveRecordType(UtilizationRecordType.ExecuteIdle)
                        End If
                    End If

                Case "StartUsing"
                    ' Using records follow the same machine-only add pattern as idle and exception
                    ' records.
                    Dim objUsingRecord As SPF.Server.Schema.Interface.Generated.IObject = MMSCommonUtilities.GetObjectByUID(pstrUID, "MMSUsingRecord", "")
                    Dim objRecordContainerRaw As Object
                    Dim objRecordContainer As RecordContainer
                    If objUsingRecord IsNot Nothing Then
                        objRecordContainerRaw = UtilizationCache.Cache.GetCacheData(pobjMachine.UID)
                        If objRecordContainerRaw IsNot Nothing Then
                            objRecordContainer = CType(objRecordContainerRaw, RecordContainer)
                            If objRecordContainer IsNot Nothing Then
                                objRecordContainer.AddRecord(UtilizationRecordType.UsingRecord, objUsingRecord)
                            End If
                        End If
                    End If
                Case "EndUsing"
                    Dim objRecordContainerRaw As Object
                    Dim objRecordContainer As RecordContainer
                    ' Only UsingRecord entries are stripped. The container and its login record
                    ' stay cached.
                    objRecordContainerRaw = UtilizationCache.Cache.GetCacheData(pobjMachine.UID)
                    If objRecordContainerRaw IsNot Nothing Then
                        objRecordContainer = CType(objRecordContainerRaw, RecordContainer)
                        If objRecordContainer IsNot Nothing Then
                            objRecordContainer.RemoveRecordType(UtilizationRecordType.UsingRecord)
                        End If
                    End If

                Case "StartService"
                    ' Service periods are looked up as MMSInService objects and filed as
                    ' ServiceRecord.
                    Dim objInServiceRecord As SPF.Server.Schema.Interface.Generated.IObject = MMSCommonUtilities.GetObjectByUID(pstrUID, "MMSInService", "")
                    Dim objRecordContainerRaw As Object
                    Dim objRecordContainer As RecordContainer
                    If objInServiceRecord IsNot Nothing Then
                        objRecordContainerRaw = UtilizationCache.Cache.GetCacheData(pobjMachine.UID)
                        If objRecordContainerRaw IsNot Nothing Then
                            objRecordContainer = CType(objRecordContainerRaw, RecordContainer)
                            If objRecordContainer IsNot Nothing Then
                                objRecordContainer.AddRecord(UtilizationRecordType.ServiceRecord, objInServiceRecord)
                            End If
                        End If
                    End If
                Case "EndService"
                    Dim objRecordContainerRaw As Object
                    Dim objRecordContainer As RecordContainer
                    ' Ending service removes ServiceRecord entries by type from the machine
                    ' container.
                    objRecordContainerRaw = UtilizationCache.Cache.GetCacheData(pobjMachine.UID)
                    If objRecordContainerRaw IsNot Nothing Then
                        objRecordContainer = CType(objRecordContainerRaw, RecordContainer)
                        If objRecordContainer IsNot Nothing Then
                            objRecordContainer.RemoveRecordType(UtilizationRecordType.ServiceRecord)
                        End If
                    End If

                Case "StartGeneralException"
                    ' The UID resolves against the same MMSException class as the
                    ' execute-exception branch, but the record is filed as GeneralException. An
                    ' EndExecuteException therefore leaves it in place.
                    Dim objGeneralExceptionRecord As SPF.Server.Schema.Interface.Generated.IObject = MMSCommonUtilities.GetObjectByUID(pstrUID, "MMSException", "")
                    Dim objRecordContainerRaw As Object
                    Dim objRecordContainer As RecordContainer
                    If objGeneralExceptionRecord IsNot Nothing Then
                        objRecordContainerRaw = UtilizationCache.Cache.GetCacheData(pobjMachine.UID)
                        If objRecordContainerRaw IsNot Nothing Then
                            objRecordContainer = CType(objRecordContainerRaw, RecordContainer)
                            If objRecordContainer IsNot Nothing Then
                                objRecordContainer.AddRecord(UtilizationRecordType.GeneralException, objGeneralExceptionRecord)
                            End If
                        End If
                    End If
                Case "EndGeneralException"
                    Dim objRecordContainerRaw As Object
                    Dim objRecordContainer As RecordContainer
                    ' Removes only GeneralException entries. ExecuteException entries are cleared
                    ' solely by EndExecuteException.
                    objRecordContainerRaw = UtilizationCache.Cache.GetCacheData(pobjMachine.UID)
                    If objRecordContainerRaw IsNot Nothing Then
                        objRecordContainer = CType(objRecordContainerRaw, RecordContainer)
                        If objRecordContainer IsNot Nothing Then
                            objRecordContainer.RemoveRecordType(UtilizationRecordType.GeneralException)
                        End If
                    End If

                Case Else
                    ' Any status string not matched above, including Nothing, lands here. Instead
                    ' of adding or removing records, it refreshes whichever of the machine and
                    ' user entries can be keyed. Either object may be Nothing in this branch.
                    If pobjMachine IsNot Nothing Then
                        UtilizationCache.Cache.RefreshCacheData(pobjMachine.UID)
                    End If
                    If pobjUser IsNot Nothing Then
                        UtilizationCache.Cache.RefreshCacheData(pobjUser.UID)
                    End If

            End Select

        End Sub

        ''' <summary>
        ''' Public entry point that forwards the factory name, the machine name and the XML status
        ''' node unchanged to LoadMachineStatusData.
        ''' </summary>
        Public Sub ProcessMachineStatusRecord(ByVal pstrFactoryName As String, ByVal pstrMachineName As String, ByVal pobjMachineStatusRecord As System.Xml.XmlNode)
            LoadMachineStatusData(pstrFactoryName, pstrMachineName, pobjMachineStatusRecord)
        End Sub

    End Class


End Namespace
