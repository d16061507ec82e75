Imports SPF.Server.Components.Core
Imports SPF.Server.Utilities
Imports SPF.Server.Context
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema
Imports SPF.Server.Components
Imports SPF.Diagnostics
Namespace APIs
    ''' <summary>
    ''' Server API that moves a machine to another factory or sub-factory. If the target is a
    ''' sub-factory of the machine's current factory, only the machine's config relationship is
    ''' replaced. Any other target also moves every related record whose Config is the old factory
    ''' over to the new one, and it can rename the machine. Each path runs in one transaction.
    ''' </summary>
    Public Class MMSMoveMachine
        Inherits SPF.Server.Components.Core.APIs.ServerAPI

        Private mstrMachineUID As String = String.Empty
        Private mstrNewFactoryUID As String = String.Empty
        ''' <summary>
        ''' Optional; when it is empty the machine keeps its current name.
        ''' </summary>
        Private mstrNewMachineName As String = String.Empty


        Protected Overrides Sub OnDeSerialize()
            Dim objXMLHelper As New XMLRequestHelper
            mstrNewFactoryUID = objXMLHelper.XMLSelectSingleNodeValue("NewFactoryUID")
            mstrMachineUID = objXMLHelper.XMLSelectSingleNodeValue("MachineUID")
            mstrNewMachineName = objXMLHelper.XMLSelectSingleNodeValue("NewMachineName")
        End Sub

        Protected Overrides Sub OnHandlerBody()

            Try
                ' The lookups run with IgnoreConfiguration set, and the Finally clause resets it
                ' even when the move fails.
                SPFRequestContext.Instance.IgnoreConfiguration = True
                Dim oMachine As IObject = MMSCommonUtilities.GetObjectByUID(mstrMachineUID, "MMSMachine", "")
                If oMachine Is Nothing Then
                    Throw New Exception("Can't find machine with UID = '" + mstrMachineUID + "'")
                End If
                ' The target may be a plant or a sub-factory, and its ClassDefinitionUID tells
                ' which one was found.
                Dim objNewConfig As IObject = MMSCommonUtilities.GetObjectByUID(mstrNewFactoryUID, _
                                        "SPFPlant", "MMSSubFactory")
                If objNewConfig Is Nothing Then
                    Throw New Exception("Can't find factory or sub-factory with UID = '" + mstrNewFactoryUID + "'")
                End If
                ' For a sub-factory, its parent factory decides the path. Example: the machine's
                ' Config is F1. A target sub-factory S1 under F1 only swaps the relationship. A
                ' target S2 under F2 does a full move to F2, with S2 as the new parent.
                If objNewConfig.ClassDefinitionUID = "MMSSubFactory" Then
                    Dim objQueryUtils As New MMSDBQueryUtilities
                    Dim strFactoryUID As String = objQueryUtils.GetFactoryUIDForSubFactory(objNewConfig.UID)
                    If String.IsNullOrEmpty(strFactoryUID) Then
                        Throw New Exception("Can't find Factory from Sub-Factory with UID = '" + objNewConfig.UID + "'")
                    End If
                    Dim objFactory As IObject = MMSCommonUtilities.GetObjectByUID(strFactoryUID, "SPFPlant", "")
                    If objFactory Is Nothing Then
                        Throw New Exception("Can't find Factory Object from UID = '" + strFactoryUID + "'")
                    End If

                    If strFactoryUID = oMachine.Config Then
                        MoveMachineToSubFactory(oMachine, objNewConfig, objFactory)
                    Else
                        'Machine has been moved to different factory. Use the factory update.
                        MoveMachineToFactory(oMachine, objFactory, objNewConfig, mstrNewMachineName)
                    End If
                Else
                    'Machine has been moved to different factory. Use the factory update.
                    MoveMachineToFactory(oMachine, objNewConfig, Nothing, mstrNewMachineName)
                End If
            Catch ex As Exception
                ' A failure inside either move leaves an open transaction, which is rolled back
                ' before the error is traced and rethrown.
                If SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Rollback()
                End If
                Tracing.Error(TracingTypes.SPFFramework, ex)
                Throw ex
            Finally

                SPFRequestContext.Instance.IgnoreConfiguration = False

            End Try

        End Sub
        ''' <summary>
        ''' The machine stays in its factory, so its related data keeps its Config. The old
        ''' relationship is terminated before the new one is created, both inside the same
        ''' transaction.
        ''' </summary>
        Private Sub MoveMachineToSubFactory(ByVal pobjMachine As SPF.Server.Schema.Interface.Generated.IObject, ByVal pobjNewSubFactory As SPF.Server.Schema.Interface.Generated.IObject, ByVal pobjCurrentFactory As SPF.Server.Schema.Interface.Generated.IObject)

            SPFRequestContext.Instance.Transaction.Begin()
            OnRemoveMachineConfig(pobjMachine)
            OnConnectMachineToConfig(pobjMachine, pobjCurrentFactory, pobjNewSubFactory)
            SPFRequestContext.Instance.Transaction.Commit()
        End Sub

        ''' <summary>
        ''' Move Machine from old factory to new factory. It moves the machine data to the new factory
        ''' and removes the calibration tasks of the old factory.
        ''' </summary>
        ''' <param name="pobjMachine"></param>
        ''' <param name="pobjNewFactory"></param>
        ''' <param name="pobjNewSubFactory"></param>
        ''' <param name="pstrNewMachineName"></param>
        ''' <remarks></remarks>
        Private Sub MoveMachineToFactory(ByVal pobjMachine As SPF.Server.Schema.Interface.Generated.IObject, ByVal pobjNewFactory As SPF.Server.Schema.Interface.Generated.IObject, ByVal pobjNewSubFactory As SPF.Server.Schema.Interface.Generated.IObject, ByVal pstrNewMachineName As String)
            ' The current factory comes from the machine itself, not from the request, and it is
            ' resolved before the transaction begins.
            Dim objConfig As IObject = MMSCommonUtilities.GetFactoryForObject(pobjMachine)
            MMSCommonUtilities.GetCreateContainerForConfig(objConfig, True)

            ' Order matters here. Related data is reassigned while the machine still carries the
            ' old Config. The old relationship is terminated before the new one is created. The
            ' machine's own Config changes last.
            SPFRequestContext.Instance.Transaction.Begin()
            ' Remove calibration task information.
            OnUpdateMachineCalibrationTask(pobjMachine, objConfig, pobjNewFactory)
            ' Update all data relation for machine. 
            OnUpdateMachineData(pobjMachine, objConfig, pobjNewFactory)
            'Remove machine config and connect it to the new sub-factory / factory 
            OnRemoveMachineConfig(pobjMachine)
            ' IgnoreConfiguration is switched off just before the new relationship is created and
            ' stays off for the rest of the move; the caller's Finally leaves it off as well.
            SPFRequestContext.Instance.IgnoreConfiguration = False
            OnConnectMachineToConfig(pobjMachine, pobjNewFactory, pobjNewSubFactory)
            'Update machine to new factory and name
            OnUpdateMachine(pobjMachine, pobjMachine.Config, pobjNewFactory.UID, mstrNewMachineName)
            SPFRequestContext.Instance.Transaction.Commit()
        End Sub
        Private Sub OnUpdateMachineCalibrationTask(ByVal pobjMachine As SPF.Server.Schema.Interface.Generated.IObject, ByVal pobjCurrentFactory As SPF.Server.Schema.Interface.Generated.IObject, ByVal pobjNewFactory As SPF.Server.Schema.Interface.Generated.IObject)
            ' Calibration tasks are touched only when the factory UID actually changes.
            If pobjCurrentFactory.UID <> pobjNewFactory.UID Then
                Dim calibrationUtilities As New CalibrationUtilities()
                calibrationUtilities.RemoveMachineCalibrationTask(pobjMachine, pobjCurrentFactory, pobjNewFactory)
            End If
        End Sub
        ''' <summary>
        ''' Delete machine-config rel
        ''' </summary>
        ''' <param name="pobjMachine"></param>
        ''' <remarks></remarks>
        Private Sub OnRemoveMachineConfig(ByVal pobjMachine As SPF.Server.Schema.Interface.Generated.IObject)
            ' Looks for a sub-factory link first and falls back to the factory link, so the
            ' relationship that currently holds the machine is terminated. If any sub-factory
            ' links exist, factory links are left untouched.
            Dim objConfigRel As SPF.Server.Schema.Collections.IRelDictionary = pobjMachine.GetEnd2Relationships.GetRels("MMSSubFactoryMachines")
            If objConfigRel.Count = 0 Then
                'This is the case, machine is moving directly from factory to sub-factory.
                objConfigRel = pobjMachine.GetEnd2Relationships.GetRels("MMSFactoryMachines")
            End If
            Dim objEnum As SPF.Server.Schema.Collections.IObjectEnumerator = objConfigRel.GetEnumerator
            ' Each relationship is terminated inside its own BeginUpdate/FinishUpdate pair.
            While objEnum.MoveNext
                objEnum.Value.BeginUpdate()
                objEnum.Value.Terminate()
                objEnum.Value.FinishUpdate()
            End While
            objEnum = Nothing
        End Sub
        ''' <summary>
        ''' Connect machine to config. If the config is factory then pobjNewSubFactory would be nothing.
        ''' </summary>
        ''' <param name="pobjMachine"></param>
        ''' <param name="pobjCreateInConfig"></param>
        ''' <param name="pobjNewSubFactory"></param>
        ''' <remarks></remarks>
        Private Sub OnConnectMachineToConfig(ByVal pobjMachine As SPF.Server.Schema.Interface.Generated.IObject, ByVal pobjCreateInConfig As SPF.Server.Schema.Interface.Generated.IObject, ByVal pobjNewSubFactory As SPF.Server.Schema.Interface.Generated.IObject)
            ' The relationship is always created in the container of pobjCreateInConfig. It links
            ' the machine under the sub-factory when one is given, otherwise directly under that
            ' config. FinishCreate completes the new object.
            Dim objCreateContainer As Schema.Collections.ContainerDictionary = MMSCommonUtilities.GetCreateContainerForConfig(pobjCreateInConfig, True)
            Dim objMachineConfig As IObject = Nothing
            If pobjNewSubFactory IsNot Nothing Then
                objMachineConfig = objCreateContainer.CreateRelation("MMSSubFactoryMachines", pobjNewSubFactory, pobjMachine)
            Else
                objMachineConfig = objCreateContainer.CreateRelation("MMSFactoryMachines", pobjCreateInConfig, pobjMachine)
            End If
            objMachineConfig.GetClassDefinition.FinishCreate(objMachineConfig)
        End Sub


        ''' <summary>
        ''' Move the data related to the machine from the current factory to the new factory.
        ''' </summary>
        ''' <param name="pobjMachine"></param>
        ''' <param name="pobjCurrentFactory"></param>
        ''' <param name="pobjNewFactory"></param>
        ''' <remarks></remarks>
        Private Sub OnUpdateMachineData(ByVal pobjMachine As IObject, ByVal pobjCurrentFactory As IObject, ByVal pobjNewFactory As IObject)
            ' Reassigns Config from the old factory to the new one across the machine's related
            ' data, through these groups: linked-in records with their program, user and
            ' login-record links; machine programs; login-record exception and execute-record
            ' links, plus the exception objects; utilization; execute records with their program,
            ' exception and report links and objects; and probes. Anything in a different config
            ' is left alone.
            Dim objRels As SPF.Server.Schema.Collections.IRelDictionary = pobjMachine.GetEnd2Relationships.GetRels("MMSLinkedInMachine")
            ' Despite its name, objMachines holds the End1 objects of each relationship, here the
            ' linked-in records; it is reused below for other object sets.
            Dim objMachines As Schema.Collections.IObjectDictionary = objRels.GetEnd1s

            OnUpdateRels(objRels, pobjCurrentFactory.UID, pobjNewFactory.UID)
            Dim objProbeClassDef As IObject
            Dim objLinkedInEnum As SPF.Server.Schema.Collections.IObjectEnumerator = objMachines.GetEnumerator
            Dim objLinkedInRels As SPF.Server.Schema.Collections.IRelDictionary
            While objLinkedInEnum.MoveNext
                OnUpdateObject(objLinkedInEnum.Value, pobjCurrentFactory.UID, pobjNewFactory.UID)

                objLinkedInRels = objLinkedInEnum.Value.GetEnd1Relationships.GetRels("MMSLinkedInProgram")
                OnUpdateRels(objLinkedInRels, pobjCurrentFactory.UID, pobjNewFactory.UID)

                objLinkedInRels = objLinkedInEnum.Value.GetEnd1Relationships.GetRels("MMSLinkedInUser")
                OnUpdateRels(objLinkedInRels, pobjCurrentFactory.UID, pobjNewFactory.UID)

                objLinkedInRels = objLinkedInEnum.Value.GetEnd1Relationships.GetRels("MMSLinkedInLoginRecord")
                OnUpdateRels(objLinkedInRels, pobjCurrentFactory.UID, pobjNewFactory.UID)
            End While
            objLinkedInEnum = Nothing
            objRels = pobjMachine.GetEnd1Relationships.GetRels("MMSMachinePrograms")
            OnUpdateRels(objRels, pobjCurrentFactory.UID, pobjNewFactory.UID)

            ' Only the login records' relationships and exception objects are reassigned here; the
            ' login record objects themselves are not passed to OnUpdateObject.
            objRels = pobjMachine.GetEnd2Relationships.GetRels("MMSLoginRecordMachine")
            objMachines = objRels.GetEnd1s
            OnUpdateRels(objRels, pobjCurrentFactory.UID, pobjNewFactory.UID)
            Dim objLoginRecordEnum As SPF.Server.Schema.Collections.IObjectEnumerator = objMachines.GetEnumerator
            Dim objLoginRecordRels As SPF.Server.Schema.Collections.IRelDictionary
            Dim objExceptions As SPF.Server.Schema.Collections.IObjectDictionary
            While objLoginRecordEnum.MoveNext
                objLoginRecordRels = objLoginRecordEnum.Value.GetEnd1Relationships.GetRels("MMSLoginRecordException")
                OnUpdateRels(objLoginRecordRels, pobjCurrentFactory.UID, pobjNewFactory.UID)
                objExceptions = objLoginRecordRels.GetEnd2s
                OnUpdateObjs(objExceptions, pobjCurrentFactory.UID, pobjNewFactory.UID)

                objLoginRecordRels = objLoginRecordEnum.Value.GetEnd1Relationships.GetRels("MMSLoginRecordExecuteRecord")
                OnUpdateRels(objLoginRecordRels, pobjCurrentFactory.UID, pobjNewFactory.UID)
            End While
            objLoginRecordEnum = Nothing
            objRels = pobjMachine.GetEnd1Relationships.GetRels("MMSMachineUtilization")
            OnUpdateRels(objRels, pobjCurrentFactory.UID, pobjNewFactory.UID)

            objRels = pobjMachine.GetEnd2Relationships.GetRels("MMSExecuteMachine")
            objMachines = objRels.GetEnd1s
            OnUpdateRels(objRels, pobjCurrentFactory.UID, pobjNewFactory.UID)

            Dim objExecuteEnum As SPF.Server.Schema.Collections.IObjectEnumerator = objMachines.GetEnumerator
            Dim objRels1 As SPF.Server.Schema.Collections.IRelDictionary
            Dim objObjs As SPF.Server.Schema.Collections.IObjectDictionary
            While objExecuteEnum.MoveNext
                ' Unlike the login records, each execute record itself is moved, along with its
                ' links and its exception and report objects.
                OnUpdateObject(objExecuteEnum.Value, pobjCurrentFactory.UID, pobjNewFactory.UID)

                objRels1 = objExecuteEnum.Value.GetEnd1Relationships.GetRels("MMSExecuteProgram")
                OnUpdateRels(objRels1, pobjCurrentFactory.UID, pobjNewFactory.UID)
                objRels1 = objExecuteEnum.Value.GetEnd1Relationships.GetRels("MMSExecuteException")
                objObjs = objRels1.GetEnd2s
                OnUpdateRels(objRels1, pobjCurrentFactory.UID, pobjNewFactory.UID)
                OnUpdateObjs(objObjs, pobjCurrentFactory.UID, pobjNewFactory.UID)
                objRels1 = objExecuteEnum.Value.GetEnd1Relationships.GetRels("MMSExecuteReport")
                objObjs = objRels1.GetEnd2s
                OnUpdateRels(objRels1, pobjCurrentFactory.UID, pobjNewFactory.UID)
                OnUpdateObjs(objObjs, pobjCurrentFactory.UID, pobjNewFactory.UID)
            End While
            objExecuteEnum = Nothing
            ' Probes are moved only when MMSMachineProbes resolves in the process cache, so
            ' without that definition this step is skipped.
            objProbeClassDef = SPFRequestContext.Instance.ProcessCache(Schema.Collections.QueryTypes.APQName, "MMSMachineProbes")
            If objProbeClassDef IsNot Nothing Then
                objRels = pobjMachine.GetEnd1Relationships.GetRels("MMSMachineProbes")
                objMachines = objRels.GetEnd2s
                OnUpdateRels(objRels, pobjCurrentFactory.UID, pobjNewFactory.UID)
                OnUpdateObjs(objMachines, pobjCurrentFactory.UID, pobjNewFactory.UID)
            End If

        End Sub


        ''' <summary>
        ''' A Nothing or empty collection is ignored; otherwise each relationship object goes
        ''' through the Config check in OnUpdateObject.
        ''' </summary>
        Private Sub OnUpdateRels(ByVal pobjRels As Schema.Collections.IRelDictionary, ByVal pstrCurrentConfigUID As String, ByVal pstrNewConfigUID As String)
            If pobjRels Is Nothing OrElse pobjRels.Count = 0 Then
                Exit Sub
            End If
            Dim objEnum As Schema.Collections.IObjectEnumerator = pobjRels.GetEnumerator
            While objEnum.MoveNext
                OnUpdateObject(objEnum.Value, pstrCurrentConfigUID, pstrNewConfigUID)
            End While
            objEnum = Nothing
        End Sub

        Private Sub OnUpdateObjs(ByVal pobjObjs As Schema.Collections.IObjectDictionary, ByVal pstrCurrentConfigUID As String, ByVal pstrNewConfigUID As String)
            If pobjObjs Is Nothing OrElse pobjObjs.Count = 0 Then
                Exit Sub
            End If
            Dim objEnum As Schema.Collections.IObjectEnumerator = pobjObjs.GetEnumerator
            While objEnum.MoveNext
                OnUpdateObject(objEnum.Value, pstrCurrentConfigUID, pstrNewConfigUID)
            End While
            objEnum = Nothing
        End Sub
        ''' <summary>
        ''' Changes Config only when it equals the old UID. Example: moving from F1 to F2, an object
        ''' in F1 moves to F2 and an object in F3 is unchanged. Repeating the call does nothing,
        ''' because the object no longer matches F1.
        ''' </summary>
        Private Sub OnUpdateObject(ByVal pobjObject As IObject, ByVal pstrCurrentConfigUID As String, ByVal pstrNewConfigUID As String)

            If pobjObject.Config = pstrCurrentConfigUID Then
                pobjObject.BeginUpdate()
                pobjObject.Config = pstrNewConfigUID
                pobjObject.FinishUpdate()
            End If

        End Sub
        ''' <summary>
        ''' Applies the same Config rule as OnUpdateObject and also renames the machine when a new
        ''' name is given; an empty name keeps the old one.
        ''' </summary>
        Private Sub OnUpdateMachine(pobjMachine As IObject, pstrCurrentConfigUID As String, pstrNewConfigUID As String, pstrNewMachineName As String)
            If pobjMachine.Config = pstrCurrentConfigUID Then
                pobjMachine.BeginUpdate()
                pobjMachine.Config = pstrNewConfigUID
                If Not String.IsNullOrEmpty(pstrNewMachineName) Then
                    pobjMachine.Name = pstrNewMachineName
                End If
                pobjMachine.FinishUpdate()
            End If

        End Sub
        ''' <summary>
        ''' The reply carries no body, and the serialization of modified items is turned off.
        ''' </summary>
        Protected Overrides Sub OnSerialize()
            'Disable DeSerialization of Modified Items().
            Me.DisableSerializationOfModifiedItems = True
        End Sub

    End Class
End Namespace
