Imports SPF.Server.Schema.Collections
Namespace Schema.Interface.Generated
    Partial Public Interface IMMSUser
        Inherits IObject
        ''' <summary>
        ''' Role is an Integer code that no enumeration here maps. GetExecuteRecord follows
        ''' MMSExecuteRecordApplyUser only, so runs the user accepted are not included.
        ''' </summary>
        Property MMSUserRole() As Integer
        Property MMSUserPictureFile() As String
        '\\Gets an object from relationship MMSExecuteRecordApplyUser (1:N)
        Function GetExecuteRecord() As IObjectDictionary
        '\\Gets an object from relationship MMSExecuteRecordApplyUser (1:N)
        Function GetExecuteRecord(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        '\\Gets an object from relationship MMSUserLinkedIn (1:N)
        Function GetLinkedIn() As IObjectDictionary
        '\\Gets an object from relationship MMSUserLinkedIn (1:N)
        Function GetLinkedIn(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        '\\Gets an object from relationship MMSUserLoginRecord (1:N)
        Function GetLoginRecord() As IObjectDictionary
        '\\Gets an object from relationship MMSUserLoginRecord (1:N)
        Function GetLoginRecord(ByVal pblnCacheOnly As Boolean) As IObjectDictionary

    End Interface 'IMMSUser
End Namespace
