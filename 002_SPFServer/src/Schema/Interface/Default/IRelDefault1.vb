' Hooks relationship creation to stamp data on the objects at either end, with the case chosen by
' the relationship definition UID. For an SPFItemWorkflow relationship created while the process
' cache holds an MMSWorkflowFactoryUID entry, the workflow at end 2 gets the current create
' configuration UID as its factory UID. For a MachineCalibrationSchedulerTask relationship, the
' next calibration date is derived from the task at end 2 and written to the machine at end 1. Any
' other definition goes straight to the base create.
Imports SPF.Diagnostics
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Model.PropertyTypes

Namespace Schema.Interface.Default
    Public Class IRelDefault1
        Inherits IRelDefault

#Region "IRel"

#Region "Constructors"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region

#Region "Overrides"

        '----------------------------------------------------------------------
        ' OnCreate
        '----------------------------------------------------------------------
        '<summary>
        'This method overrides the default create method
        '</summary>
        '----------------------------------------------------------------------
        Public Overrides Sub OnCreate(ByVal e As CreateEventArgs)
            Dim objRel1 As IRel = CType(Interfaces("IRel"), IRel)

            If objRel1.DefUID = "SPFItemWorkflow" Then
                ' Any new SPF object is created with a MMS Task factory UID
                Dim objStartedByTaskFactory As IObject = SPFRequestContext.Instance.ProcessCache(QueryTypes.Standard, "MMSWorkflowFactoryUID")

                If objStartedByTaskFactory IsNot Nothing Then
                    Dim objStartedObject As IObject = objRel1.GetEnd2
                    If objStartedObject IsNot Nothing Then
                        ' Only an end-2 object with ISPFWorkflow qualifies. Workflow templates are
                        ' skipped, and a workflow that already has MMSWorkflowFactoryUID keeps its
                        ' existing value.
                        If objStartedObject.Interfaces.Contains("ISPFWorkflow") _
                        AndAlso Not objStartedObject.Interfaces.Contains("ISPFWorkflowTemplate") Then
                            If Not objStartedObject.Interfaces("ISPFWorkflow").Properties.Contains("MMSWorkflowFactoryUID") Then
                                Dim objCreateConfig As SPFConfiguration = SPFRequestContext.Instance.CreateConfiguration
                                Dim strCurrentConfig As String = objCreateConfig.GetCurrentConfig(ReturnTypes.UID)
                                Tracing.Info(TracingTypes.Scheduler, "Creating SPFItemWorkflow with FactoryUID = '" + strCurrentConfig + "'")
                                objStartedObject.Interfaces("ISPFWorkflow").Properties("MMSWorkflowFactoryUID").SetValue(strCurrentConfig)
                            End If
                        End If
                    End If
                End If
            ElseIf objRel1.DefUID = "MachineCalibrationSchedulerTask" Then
                ' The end-2 object must carry IMMSMachineCalibrationTask; the date calculation
                ' below reads its intervals and its unit.
                Dim objStartedObject As IObject = objRel1.GetEnd2
                If objStartedObject IsNot Nothing Then
                    Dim objTask As IMMSMachineCalibrationTask = CType(objStartedObject.Interfaces("IMMSMachineCalibrationTask"), IMMSMachineCalibrationTask)
                    Dim objNextCalibration As DateTimeType = Nothing
                    ' A zero scheduler interval with a positive calibration interval selects the
                    ' unit-based calendar step. Otherwise the scheduler interval is taken as
                    ' milliseconds, so when both are zero the next calibration is now.
                    If objTask.SPFSchTskInterval = 0 AndAlso objTask.MMSCalibrationDayInterval > 0 Then
                        Dim strTimeUnit As String = objTask.MMSCalibrationIntervalUnit
                        If String.IsNullOrEmpty(strTimeUnit) Then
                            strTimeUnit = "d"
                        End If
                        ' Units are compared case-insensitively. Interval 2 with unit "week" gives
                        ' now plus 14 days, with "M" it gives now plus two calendar months, and
                        ' any unrecognised unit falls back to days.
                        If strTimeUnit.ToUpper() = "W" OrElse strTimeUnit.ToUpper() = "WEEK" Then
                            objNextCalibration = New DateTimeType(Date.UtcNow.AddDays(objTask.MMSCalibrationDayInterval * 7))
                        ElseIf strTimeUnit.ToUpper() = "M" OrElse strTimeUnit.ToUpper() = "MONTH" Then
                            objNextCalibration = New DateTimeType(Date.UtcNow.AddMonths(objTask.MMSCalibrationDayInterval))
                        ElseIf strTimeUnit.ToUpper() = "Y" OrElse strTimeUnit.ToUpper() = "YEAR" Then
                            objNextCalibration = New DateTimeType(Date.UtcNow.AddYears(objTask.MMSCalibrationDayInterval))
                        Else ' Otherwise, day unit
                            objNextCalibration = New DateTimeType(Date.UtcNow.AddDays(objTask.MMSCalibrationDayInterval))
                        End If
                    Else
                        objNextCalibration = New DateTimeType(Date.UtcNow.AddMilliseconds(CDbl(objTask.SPFSchTskInterval)))
                    End If

                    Dim objEnd1 As IObject = objRel1.GetEnd1
                    If objEnd1 IsNot Nothing Then
                        ' The date is converted to a server-format string and written to the end-1
                        ' machine through its IMMSMachine interface, inside a
                        ' BeginUpdate/FinishUpdate pair.
                        Dim strNextCalibration As String = SPFDate.CreateServer(objNextCalibration.Date).ToServerString()
                        objEnd1.BeginUpdate()
                        objEnd1.Interfaces("IMMSMachine").Properties("MMSMachineNextCalibration").SetValue(strNextCalibration)
                        objEnd1.FinishUpdate()
                    End If
                End If
            End If

            MyBase.OnCreate(e)
        End Sub

        Public Overrides Sub OnCreated(ByVal e As SuppressibleEventArgs)
            ' The created event goes to the object's IObjectDefault handler rather than to the
            ' IRelDefault base.
            CType(Interfaces("IObject"), IObjectDefault).OnCreated(e)
        End Sub
#End Region

#End Region

    End Class
End Namespace
