' Declares the program object contract: ID and version strings, a publish time, stop and deleted
' Boolean flags, a Double man-hour value, report path, note, document name, power state, picture
' file and three MO text fields. Batch programs, execute records, linked-in entries, factories,
' machines and scheduler tasks are each returned as an IObjectDictionary through a pair of
' getters, the second overload adding a Boolean cache-only flag.
Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections
Namespace Schema.Interface.Generated
    Partial Public Interface IMMSProgram
        Inherits IObject
        Property MMSProgramID() As String
        Property MMSProgramVersion() As String
        ''' <summary>
        ''' Uses the schema's DateTimeType rather than System.DateTime, like the other time
        ''' properties in these interfaces.
        ''' </summary>
        Property MMSProgramPublishTime() As DateTimeType
        Property MMSProgramStop() As Boolean
        Property MMSProgramManHour() As Double
        Property MMSProgramReportPath() As String
        Property MMSProgramNote() As String
        Property MMSProgramMONo() As String
        Property MMSProgramMOName() As String
        Property MMSProgramMORemark() As String
        Property MMSProgramShowIDInfo() As Boolean
        Property MMSProgramDocName() As String
        Property MMSProgramIsDeleted() As Boolean
        Property MMSProgramPowerState() As String
        Property MMSProgramPictureFile() As String
        Function GetBatchProgram() As IObjectDictionary
        '\\Gets a dictionary for object BatchProgram
        Function GetBatchProgram(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        Function GetExecuteRecord() As IObjectDictionary
        '\\Gets a dictionary for object IMMSExecuteRecord
        Function GetExecuteRecord(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        Function GetLinkedIn() As IObjectDictionary
        '\\Gets a dictionary for object IMMSLinkedIn
        Function GetLinkedIn(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        ''' <summary>
        ''' Factory comes back as a dictionary, not a single object, so callers must handle several
        ''' entries or none.
        ''' </summary>
        Function GetFactory() As IObjectDictionary
        '\\Gets a dictionary for object IMMSFactory
        Function GetFactory(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        Function GetMachine() As IObjectDictionary
        '\\Gets a dictionary for object IMMSMachine
        Function GetMachine(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        Function GetSchedulertask() As IObjectDictionary
        '\\Gets a dictionary for object IMMSSchedulertask
        Function GetSchedulertask(ByVal pblnCacheOnly As Boolean) As IObjectDictionary

    End Interface 'IMMSProgram
End Namespace
