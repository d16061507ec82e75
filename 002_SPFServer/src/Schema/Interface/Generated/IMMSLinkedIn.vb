Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections
Namespace Schema.Interface.Generated
    Partial Public Interface IMMSLinkedIn
        Inherits IObject
        ''' <summary>
        ''' Client IP and name are stored as plain strings, and no address format is enforced here.
        ''' </summary>
        Property MMSLinkedInClientIP() As String
        Property MMSLinkedInClientName() As String
        Property MMSLinkedInMPState() As String
        Property MMSLinkedInIsOnline() As Boolean
        Property MMSLinkedInWorkType() As String
        ''' <summary>
        ''' Machine, program and user all come back as dictionaries, even though the program and
        ''' user relations are declared 1:N.
        ''' </summary>
        Property MMSLinkedInExecuteStartTime() As DateTimeType
        '\\Gets an object from relationship MMSMachineLiniedIn (M:N)
        Function GetMachine() As IObjectDictionary
        '\\Gets an object from relationship MMSMachineLiniedIn (M:N)
        Function GetMachine(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        '\\Gets an object from relationship MMSProgramLinkedIn (1:N)
        Function GetProgram() As IObjectDictionary
        '\\Gets an object from relationship MMSProgramLinkedIn (1:N)
        Function GetProgram(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        '\\Gets an object from relationship MMSUserLinkedIn (1:N)
        Function GetUser() As IObjectDictionary
        '\\Gets an object from relationship MMSUserLinkedIn (1:N)
        Function GetUser(ByVal pblnCacheOnly As Boolean) As IObjectDictionary

    End Interface 'IMMSLinkedIn
End Namespace
