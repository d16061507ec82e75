Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections
Namespace Schema.Interface.Generated
    Partial Public Interface IMMSInService
        Inherits IObject
        ''' <summary>
        ''' A service period for one machine, tied to a login record through
        ''' MMSLoginRecordInService. That relation is declared 1:1, yet
        ''' IMMSLoginKindRecord.GetServices returns a dictionary.
        ''' </summary>
        Property MMSInServiceStartTime() As DateTimeType
        Property MMSInServiceEndTime() As DateTimeType
        Property MMSInServiceContent() As String
        Function GetMachine() As IMMSMachine
        '\\Gets object IMMSMachine
        Function GetMachine(ByVal pblnCacheOnly As Boolean) As IMMSMachine
        '\\Gets an object from relationship MMSLoginRecordInService (1:1)
        Function GetLoginRecord() As IMMSLoginKindRecord
        '\\Gets an object from relationship MMSLoginRecordInService (1:1)
        Function GetLoginRecord(ByVal pblnCacheOnly As Boolean) As IMMSLoginKindRecord

    End Interface 'IMMSInService
End Namespace
