Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections
Namespace Schema.Interface.Generated
    Partial Public Interface IMMSExecuteRecord
        Inherits IObject
        ''' <summary>
        ''' Apply user, accept user and login record resolve to single objects. Every other relation
        ''' on a run record returns a dictionary.
        ''' </summary>
        Property MMSExecuteRecordStartTime() As DateTimeType
        Property MMSExecuteRecordEndTime() As DateTimeType
        Property MMSExecuteRecordIsOnline() As Boolean
        Property MMSExecuteRecordIsExternalProgram() As Boolean
        Property MMSExecuteRecordOutDevation() As Boolean
        ''' <summary>
        ''' Work type is free text, and no enumeration restricts its values.
        ''' </summary>
        Property MMSExecuteRecordWorkType() As String
        Property MMSExecuteRecordIsDeleted As Boolean
        Function GetException() As IObjectDictionary
        '\\Gets a dictionary for object IMMSException
        Function GetException(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        Function GetUser() As IObjectDictionary
        '\\Gets a dictionary for object IMMSUser
        Function GetUser(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        Function GetProgram() As IObjectDictionary
        '\\Gets a dictionary for object IMMSProgram
        Function GetProgram(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        Function GetMachine() As IObjectDictionary
        '\\Gets a dictionary for object IMMSMachine
        Function GetMachine(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        ''' <summary>
        ''' This returns a dictionary, although IMMSReport declares its side of
        ''' MMSExecuteRecordReport as 1:1 and returns a single execute record.
        ''' </summary>
        Function GetReport() As IObjectDictionary
        '\\Gets a dictionary for object IMMSReport
        Function GetReport(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        '\\Gets an object from relationship MMSExecuteRecordApplyUser (1:N)
        Function GetApplyUser() As IMMSUser
        '\\Gets an object from relationship MMSExecuteRecordApplyUser (1:N)
        Function GetApplyUser(ByVal pblnCacheOnly As Boolean) As IMMSUser
        '\\Gets an object from relationship MMSExecuteRecordAcceptUser (1:N)
        Function GetAcceptUser() As IMMSUser
        '\\Gets an object from relationship MMSExecuteRecordAcceptUser (1:N)
        Function GetAcceptUser(ByVal pblnCacheOnly As Boolean) As IMMSUser
        '\\Gets an object from relationship MMSLoginRecordExecuteRecord (1:N)
        Function GetLoginRecord() As IMMSLoginKindRecord
        '\\Gets an object from relationship MMSLoginRecordExecuteRecord (1:N)
        Function GetLoginRecord(ByVal pblnCacheOnly As Boolean) As IMMSLoginKindRecord

    End Interface 'IMMSExecuteRecord
End Namespace
