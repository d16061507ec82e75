Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections
Namespace Schema.Interface.Generated
    Partial Public Interface IMMSExecuteIdleRecord
        Inherits IObject
        ''' <summary>
        ''' An idle span between start and end time. It links to machines many-to-many and to
        ''' exactly one login record through MMSLoginRecordExecuteIdle.
        ''' </summary>
        Property MMSExecuteIdleStartTime() As DateTimeType
        Property MMSExecuteIdleEndTime() As DateTimeType
        '\\Gets an object from relationship MMSMachineExecuteIdle (M:N)
        Function GetMachine() As IObjectDictionary
        '\\Gets an object from relationship MMSMachineExecuteIdle (M:N)
        Function GetMachine(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        '\\Gets an object from relationship MMSLoginRecordExecuteIdle (1:1)
        Function GetLoginRecord() As IMMSLoginKindRecord
        '\\Gets an object from relationship MMSLoginRecordExecuteIdle (1:1)
        Function GetLoginRecord(ByVal pblnCacheOnly As Boolean) As IMMSLoginKindRecord

    End Interface 'IMMSExecuteIdleRecord
End Namespace
