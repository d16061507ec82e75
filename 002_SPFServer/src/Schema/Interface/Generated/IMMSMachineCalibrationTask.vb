Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections
Namespace Schema.Interface.Generated
    Partial Public Interface IMMSMachineCalibrationTask
        Inherits ISPFSchedulerTask
        ''' <summary>
        ''' Interval count and unit are kept apart, and the count is read together with the unit
        ''' string. The machine is one per task through MMSTaskMachine (1:1), while assignees are
        ''' many.
        ''' </summary>
        Property MMSCalibrationDayInterval() As Integer
        Property MMSCalibrationIntervalUnit() As String
        '\\Gets an object from relationship MMSTaskWorkflowTemplate (1:N)
        Function GetWorkflowtemplate() As IObject
        '\\Gets an object from relationship MMSTaskWorkflowTemplate (1:N)
        Function GetWorkflowtemplate(ByVal pblnCacheOnly As Boolean) As IObject
        '\\Gets an object from relationship MMSTaskUser (M:N)
        Function GetAssignee() As IObjectDictionary
        '\\Gets an object from relationship MMSTaskUser (M:N)
        Function GetAssignee(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        '\\Gets an object from relationship MMSTaskMachine (1:1)
        Function GetMachine() As IObject
        '\\Gets an object from relationship MMSTaskMachine (1:1)
        Function GetMachine(ByVal pblnCacheOnly As Boolean) As IObject

    End Interface 'IMMSMachineCalibrationTask
End Namespace
