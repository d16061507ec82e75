' Cleans up files that belong to a machine in the view directory. Deleting or terminating a
' machine removes its picture file after the base handler runs. Routine folders live under the
' view directory at MMSPrograms, then the factory name, then the machine name, and
' GetRoutineFolder builds that path for the rename and delete helpers. RemoveSensor deletes a
' pulse sensor once no other machine is linked to it.
Imports SPF.Diagnostics
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.DataAccess
Imports SPF.Server.QueryEngine
Imports SPF.Server.Context
Imports SPF.Server.Utilities
Imports System.IO

Namespace Schema.Interface.Default
    Public Class IMMSMachineDefault
        Inherits IMMSMachineBase

#Region "Constructor"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region

        ''' <summary>
        ''' Name used by ReNameRoutineFolder to locate the routine folder to move from.
        ''' </summary>
        Private mstrOldName As String = String.Empty


        Public Overrides Sub OnDeleted(ByVal e As Model.SuppressibleEventArgs)
            MyBase.OnDeleted(e)

            RemovePictureFileFromMMSViewDir()
        End Sub

        Public Overrides Sub OnTerminated(ByVal e As Model.SuppressibleEventArgs)
            MyBase.OnTerminated(e)
            RemovePictureFileFromMMSViewDir()

        End Sub

        Private Sub ReNameRoutineFolder()
            Try
                ' pbForceExist is False, so the path is built even when the view directory does
                ' not exist; the Directory.Exists check covers that case.
                Dim lstrOldRoutineFolder = GetRoutineFolder(mstrOldName, False)
                If Not String.IsNullOrEmpty(lstrOldRoutineFolder) AndAlso Directory.Exists(lstrOldRoutineFolder) Then
                    Dim lstrNewRoutineFolder = GetRoutineFolder(Name, False)
                    ' Any folder already under the new name is removed recursively first, so the
                    ' copy replaces it instead of merging into it.
                    If Directory.Exists(lstrNewRoutineFolder) Then
                        Directory.Delete(lstrNewRoutineFolder, True)
                    End If

                    ' Copy then delete acts as a move. An error in either is only logged, so the
                    ' old folder can remain if the delete fails.
                    MMSCommonUtilities.DirectoryCopy(lstrOldRoutineFolder, lstrNewRoutineFolder, True)
                    MMSCommonUtilities.DeleteDirectory(lstrOldRoutineFolder)

                End If

            Catch ex As Exception
                Tracing.Error(TracingTypes.ServerLogic, ex)
            End Try
        End Sub


        Private Sub RemoveSensor(ByVal e As Model.RelEventArgs)

            Dim lbAnotherMachineUsesThisSensor As Boolean = False
            ' The sensor is at end 2 of the relationship being removed. The machines using it are
            ' the end-1 objects of its end-2 pulse-sensor relationships.
            Dim lobjPulseSensor = e.Rel.GetEnd2
            Dim liPulseSensorCount = lobjPulseSensor.GetEnd2Relationships.GetRels(MMSCommonUtilities.CMMSMachinePulseSensor).GetEnd1s()
            Dim loEnumerator = liPulseSensorCount.GetEnumerator()
            While loEnumerator.MoveNext()
                ' For example, if those end-1 objects are only this machine, or there are none,
                ' the sensor is deleted; one other machine's UID keeps it.
                If loEnumerator.Value.UID <> Me.UID Then
                    lbAnotherMachineUsesThisSensor = True
                    Exit While
                End If
            End While
            loEnumerator = Nothing

            If Not lbAnotherMachineUsesThisSensor Then
                'this one is using last machines - delete it
                Try
                    ' The sensor delete runs in its own transaction; failures are rolled back and
                    ' logged, not rethrown.
                    SPFRequestContext.Instance.Transaction.Begin()

                    lobjPulseSensor.BeginUpdate()
                    lobjPulseSensor.Delete()
                    lobjPulseSensor.FinishUpdate()

                    SPFRequestContext.Instance.Transaction.Commit()
                Catch ex As Exception
                    If SPFRequestContext.Instance.Transaction.InTransaction Then
                        SPFRequestContext.Instance.Transaction.Rollback()
                    End If
                    Tracing.Error(TracingTypes.ServerLogic, ex)
                End Try

            End If

        End Sub

        Private Sub RemovePictureFileFromMMSViewDir()

            Dim lstrPictureFile = ""
            ' As with factories, only a present property with a non-empty display value leads to a
            ' removal.
            If Me.Interfaces(MMSCommonUtilities.CIMMSMachine).Properties(MMSCommonUtilities.CMMSMachinePictureFile) IsNot Nothing Then
                lstrPictureFile = Me.Interfaces(MMSCommonUtilities.CIMMSMachine).Properties(MMSCommonUtilities.CMMSMachinePictureFile).ToDisplayValue()
                If lstrPictureFile <> "" Then
                    Dim loPictureFileUtil As New MMSPictureFileUtilities()
                    loPictureFileUtil.RemoveMMSPictureFileFromMMSViewDir(lstrPictureFile)
                End If
            End If

        End Sub

        'remove from MMSPrograms/<Factory_Name>/<Machine_name>
        Private Sub RemoveMachineRoutines()

            'since machine model id not included in machine object, cannot check the machine model control
            Dim lstrMachineRoutineFolder = GetRoutineFolder(Me.Name, True)

            ' The folder path must be non-empty and exist; a delete failure is logged and
            ' swallowed.
            If Not String.IsNullOrEmpty(lstrMachineRoutineFolder) AndAlso Directory.Exists(lstrMachineRoutineFolder) Then
                Try

                    MMSCommonUtilities.DeleteDirectory(lstrMachineRoutineFolder)
                Catch ex As Exception
                    Tracing.Error(TracingTypes.ServerLogic, ex)
                End Try
            End If
        End Sub

        Private Function GetRoutineFolder(ByVal pstrName As String, ByVal pbForceExist As Boolean) As String
            Dim lstrViewDir = MMSCommonUtilities.GetMMSViewDirFolder()
            ' With pbForceExist True, an absent view directory returns empty; with False, the path
            ' is built regardless.
            If Not pbForceExist OrElse Directory.Exists(lstrViewDir) Then
                Dim lobjFactory = MMSCommonUtilities.GetFactoryForObject(Me)
                If lobjFactory IsNot Nothing Then
                    ' For example, view directory "V", factory "F1" and name "M1" give
                    ' V\MMSPrograms\F1\M1.
                    Dim lstrFactoryFolder = Path.Combine(lstrViewDir, "MMSPrograms", lobjFactory.Name, pstrName)
                    Return lstrFactoryFolder
                End If
            End If

            ' Also returned when the machine has no factory.
            Return String.Empty
        End Function


    End Class


End Namespace
