' Declares an exception record contract on top of IObject, holding DateTimeType start and end
' times, integer type and error-type codes, text content and an integer error count.
Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections
Namespace Schema.Interface.Generated
    Partial Public Interface IMMSException
        Inherits IObject
        Property MMSExceptionStartTime() As DateTimeType
        Property MMSExceptionType() As Integer
        Property MMSExceptionContent() As String
        Property MMSExceptionErrorType() As Integer
        Property MMSExceptionEndTime() As DateTimeType
        Property MMSExceptionErrorCount() As Integer
        ''' <summary>
        ''' Each relation getter is a pair, one without arguments and one taking a Boolean
        ''' cache-only flag; execute records come back as a dictionary, machine and login record as
        ''' single typed objects.
        ''' </summary>
        Function GetExecuteRecord() As IObjectDictionary
        '\\Gets a dictionary for object IMMSExecuteRecord
        Function GetExecuteRecord(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        Function GetMachine() As IMMSMachine
        '\\Gets object IMMSMachine
        Function GetMachine(ByVal pblnCacheOnly As Boolean) As IMMSMachine
        Function GetLoginRecord() As IMMSLoginKindRecord
        '\\Gets object IMMSLoginKindRecord
        Function GetLoginRecord(ByVal pblnCacheOnly As Boolean) As IMMSLoginKindRecord

    End Interface 'IMMSException
End Namespace
