Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections
Namespace Schema.Interface.Generated
    Partial Public Interface IMMSUsingRecord
        Inherits IObject
        ''' <summary>
        ''' A usage span with a free-text purpose. Login record and machine return a bare IObject,
        ''' so typed members need a cast.
        ''' </summary>
        Property MMSUsingStartTime() As DateTimeType
        Property MMSUsingEndTime() As DateTimeType
        Property MMSUsingPurpose() As String
        '\\Gets an object from relationship MMSLoginRecordUsingRecord (1:N)
        Function GetLoginrecord() As IObject
        '\\Gets an object from relationship MMSLoginRecordUsingRecord (1:N)
        Function GetLoginrecord(ByVal pblnCacheOnly As Boolean) As IObject
        '\\Gets an object from relationship MMSMachineUsingRecord (1:N)
        Function GetMachine() As IObject
        '\\Gets an object from relationship MMSMachineUsingRecord (1:N)
        Function GetMachine(ByVal pblnCacheOnly As Boolean) As IObject

    End Interface 'IMMSUsingRecord
End Namespace
