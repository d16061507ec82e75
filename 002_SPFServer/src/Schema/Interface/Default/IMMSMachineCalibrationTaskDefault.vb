' Handles a scheduled machine calibration task. OnProcess hands the task to CalibrationUtilities
' and always runs the base processing afterwards, and OnReInserting moves the task's start date
' forward by the calibration interval. Deleting or terminating the task is split in two phases.
' The -ing handler finds the machine linked through the MachineCalibrationSchedulerTask
' relationship and stores it in a field. The matching -ed handler uses that field to update the
' machine's next-calibration value and remove its uncompleted workflows and records.
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Diagnostics
Imports SPF.Server.Context
Imports SPF.Server.QueryEngine
Imports SPF.Server.DataAccess
Imports SPF.Server.Utilities
Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Model


Namespace Schema.Interface.Default
    Public Class IMMSMachineCalibrationTaskDefault
        Inherits IMMSMachineCalibrationTaskBase

#Region "Constructor"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region

        ''' <summary>
        ''' Set only in OnDeleting or OnTerminating. It stays Nothing when no machine is linked, and
        ''' the later -ed handler then skips the cleanup.
        ''' </summary>
        Private mobjMachine As IObject = Nothing

        Public Overrides Sub OnProcess()

            Try
                Tracing.Info(SPF.Diagnostics.TracingTypes.ServerLogic, "IMMSMachineCalibrationTaskDefault Processing " + Me.Name + "...")

                Dim loCalibrationUtilities As New CalibrationUtilities()
                loCalibrationUtilities.OnProcessCalibtationTask(Me)

                Tracing.Info(SPF.Diagnostics.TracingTypes.ServerLogic, "IMMSMachineCalibrationTaskDefault Processed for " + Me.Name)
            Catch Ex As Exception
                ' A failure is logged and any open transaction is rolled back instead of rethrown,
                ' so base OnProcess still runs.
                Tracing.Error(Diagnostics.TracingTypes.ServerLogic, Ex)
                If SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Rollback()
                End If
            End Try
            MyBase.OnProcess()
        End Sub

        Public Overrides Sub OnReInserting()

            ' Only tasks with a zero scheduler interval and a positive calibration interval are
            ' moved; otherwise the start date is left as it is.
            If (Me.SPFSchTskInterval = 0) AndAlso (Me.MMSCalibrationDayInterval > 0) Then
                Dim lstrIntervalUnit = Me.MMSCalibrationIntervalUnit
                ' An empty unit becomes "d", which falls through to the day branch below.
                If String.IsNullOrEmpty(lstrIntervalUnit) Then
                    lstrIntervalUnit = "d"
                End If
                Me.BeginUpdate()
                ' Units match case-insensitively. W or WEEK adds interval×7 days (interval 2 gives
                ' 14 days), M or MONTH adds months, Y or YEAR adds years, and any other value adds
                ' days.
                If lstrIntervalUnit.ToUpper = "W" OrElse lstrIntervalUnit.ToUpper = "WEEK" Then
                    Me.SPFSchTskStartDate = New DateTimeType(Me.SPFSchTskStartDate.Date.AddDays(Me.MMSCalibrationDayInterval * 7))
                ElseIf lstrIntervalUnit.ToUpper = "M" OrElse lstrIntervalUnit.ToUpper = "MONTH" Then
                    Me.SPFSchTskStartDate = New DateTimeType(Me.SPFSchTskStartDate.Date.AddMonths(Me.MMSCalibrationDayInterval))
                ElseIf lstrIntervalUnit.ToUpper = "Y" OrElse lstrIntervalUnit.ToUpper = "YEAR" Then
                    Me.SPFSchTskStartDate = New DateTimeType(Me.SPFSchTskStartDate.Date.AddYears(Me.MMSCalibrationDayInterval))
                Else
                    Me.SPFSchTskStartDate = New DateTimeType(Me.SPFSchTskStartDate.Date.AddDays(Me.MMSCalibrationDayInterval))
                End If
                Me.FinishUpdate()
            End If

            MyBase.OnReInserting()
        End Sub

        Public Overrides Sub OnDeleting(ByVal e As Model.CancelEventArgs)
            MyBase.OnDeleting(e)
            SPFRequestContext.Instance.IgnoreConfiguration = True
            ' The machine sits at end 1 of the scheduler-task relationship; when several are
            ' linked, only the first is kept.
            Dim loMachineDic = GetEnd2Relationships.GetRels("MachineCalibrationSchedulerTask").GetEnd1s()
            If loMachineDic.Count < 1 Then
                ' Returning early leaves the field Nothing, so OnDeleted does nothing extra.
                Tracing.Warning(TracingTypes.ServerLogic, "Machine object is not found from calibration scheduler task.")
                Return
            Else
                mobjMachine = loMachineDic(0)
            End If
        End Sub

        Public Overrides Sub OnDeleted(ByVal e As Model.SuppressibleEventArgs)
            If mobjMachine IsNot Nothing Then
                OnRemoveUncompletedWFAndRecs()
            End If
            MyBase.OnDeleted(e)
        End Sub

        Public Overrides Sub OnTerminating(ByVal e As Model.CancelEventArgs)
            MyBase.OnTerminating(e)
            SPFRequestContext.Instance.IgnoreConfiguration = True
            Dim loMachineDic = GetEnd2Relationships.GetRels("MachineCalibrationSchedulerTask").GetEnd1s()
            If loMachineDic.Count < 1 Then
                Tracing.Warning(TracingTypes.ServerLogic, "Machine object is not found from calibration scheduler task.")
                Return
            Else
                mobjMachine = loMachineDic(0)
            End If
        End Sub

        Public Overrides Sub OnTerminated(ByVal e As Model.SuppressibleEventArgs)
            If mobjMachine IsNot Nothing Then
                OnRemoveUncompletedWFAndRecs()
            End If
            MyBase.OnTerminated(e)
        End Sub

        Private Sub OnRemoveUncompletedWFAndRecs()
            Try
                SPFRequestContext.Instance.IgnoreConfiguration = True
                ' The machine update and the record removal run in one transaction. A failure in
                ' either rolls both back and is logged, not rethrown, so the delete or terminate
                ' itself carries on.
                SPFRequestContext.Instance.Transaction.Begin()

                mobjMachine.BeginUpdate()
                ' The next-calibration property receives a server date string built by
                ' SPFDate.CreateServer before the uncompleted work is removed.
                mobjMachine.Interfaces(MMSCommonUtilities.CIMMSMachine).Properties(MMSCommonUtilities.CMMSMachineNextCalibration).SetValue(SPF.SPFDate.CreateServer("").ToServerString())
                mobjMachine.FinishUpdate()

                Dim loCalibrationUtilities As New CalibrationUtilities()
                loCalibrationUtilities.RemoveUncompletedWFAndRecs(mobjMachine)

                SPFRequestContext.Instance.Transaction.Commit()
            Catch ex As Exception
                If SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Rollback()
                End If
                Tracing.Error(TracingTypes.ServerLogic, ex)
            End Try

        End Sub

    End Class
End Namespace
