Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections
Namespace Schema.Interface.Generated
    Partial Public Interface IMMSMachine
        Inherits IObject
        Property MMSMachineMPID() As String
        Property MMSMachinePurchaseDate() As DateTimeType
        ''' <summary>
        ''' Stop flag and power state are independent: one is a Boolean, the other a free-text
        ''' state.
        ''' </summary>
        Property MMSMachineStopFlag() As Boolean
        Property MMSMachinePowerState() As String
        Property MMSMachineNote() As String
        ''' <summary>
        ''' Standard time is a Double, and this interface does not fix its unit.
        ''' </summary>
        Property MMSMachineStandardTime() As Double
        Property MMSMachineConfirmed() As Boolean
        Property MMSMachineIsDeleted() As Boolean
        ''' <summary>
        ''' The IP and folder paths are plain strings, and nothing here checks their format.
        ''' </summary>
        Property MMSMachineMachineIP() As String
        Property MMSMachineProgramFolder() As String
        Property MMSMachineDownloadFolder() As String
        Property MMSMachinePictureFile() As String
        Function GetMachinePart() As IObjectDictionary
        '\\Gets a dictionary for object MachinePart
        Function GetMachinePart(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        Function GetPrograms() As IObjectDictionary
        '\\Gets a dictionary for object IMMSProgram
        Function GetPrograms(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        Function GetExceptions() As IObjectDictionary
        '\\Gets a dictionary for object IMMSException
        Function GetExceptions(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        Function GetInService() As IObjectDictionary
        '\\Gets a dictionary for object IMMSInService
        Function GetInService(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        Function GetBatchprogram() As IObjectDictionary
        '\\Gets a dictionary for object IMMSBatchprogram
        Function GetBatchprogram(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        Function GetExecuteRecord() As IObjectDictionary
        '\\Gets a dictionary for object IMMSExecuteRecord
        Function GetExecuteRecord(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        Function GetLinkedIn() As IObjectDictionary
        '\\Gets a dictionary for object IMMSLinkedIn
        Function GetLinkedIn(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        ''' <summary>
        ''' Login records come from MMSMachineLoginRecord (1:N), seen from the machine side, as a
        ''' dictionary.
        ''' </summary>
        Function GetLoginRecord() As IObjectDictionary
        '\\Gets a dictionary for object IMMSLoginKindRecord
        Function GetLoginRecord(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        Function GetPartprogramschedulertask() As IObjectDictionary
        '\\Gets a dictionary for object IMMSPartprogramschedulertask
        Function GetPartprogramschedulertask(ByVal pblnCacheOnly As Boolean) As IObjectDictionary

    End Interface 'IMMSMachine
End Namespace
