Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections
Namespace Schema.Interface.Generated
    Partial Public Interface IMMSLoginKindRecord
        Inherits IObject
        ''' <summary>
        ''' One login span for a user or machine, with execute records, exceptions and service
        ''' periods hanging off it. Every getter returns a dictionary, including GetServices on the
        ''' 1:1 MMSLoginRecordInService.
        ''' </summary>
        Property MMSLoginKindRecordStartTime() As DateTimeType
        Property MMSLoginKindRecordEndTime() As DateTimeType
        ''' <summary>
        ''' Work type is plain text, like the String work type on execute and linked-in records.
        ''' </summary>
        Property MMSLoginKindRecordWorkType() As String
        '\\Gets an object from relationship MMSUserLoginRecord (1:N)
        Function GetUser() As IObjectDictionary
        '\\Gets an object from relationship MMSUserLoginRecord (1:N)
        Function GetUser(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        '\\Gets an object from relationship MMSMachineLoginRecord (1:N)
        Function GetMachine() As IObjectDictionary
        '\\Gets an object from relationship MMSMachineLoginRecord (1:N)
        Function GetMachine(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        '\\Gets an object from relationship MMSLoginRecordExecuteRecord (1:N)
        Function GetExecuteRecord() As IObjectDictionary
        '\\Gets an object from relationship MMSLoginRecordExecuteRecord (1:N)
        Function GetExecuteRecord(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        '\\Gets an object from relationship MMSLoginRecordException (1:N)
        Function GetException() As IObjectDictionary
        '\\Gets an object from relationship MMSLoginRecordException (1:N)
        Function GetException(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        '\\Gets an object from relationship MMSLoginRecordInService (1:1)
        Function GetServices() As IObjectDictionary
        '\\Gets an object from relationship MMSLoginRecordInService (1:1)
        Function GetServices(ByVal pblnCacheOnly As Boolean) As IObjectDictionary

    End Interface 'IMMSLoginKindRecord
End Namespace
