' Declares a factory object contract with string address, phone, contact and picture-file fields,
' plus getter pairs returning dictionaries of related machines and programs, where the second
' overload of each pair adds a Boolean cache-only flag.
Imports SPF.Server.Schema.Collections
Namespace Schema.Interface.Generated
    Partial Public Interface IMMSFactory
        Inherits IObject

        Property MMSFactoryAddress() As String

        Property MMSFactoryPhoneNumber() As String

        Property MMSFactoryContactName() As String

        Property MMSFactoryPictureFile() As String

        Function GetMachine() As IObjectDictionary
        '\\Gets a dictionary for object IMMSMachine
        Function GetMachine(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        Function GetPrograms() As IObjectDictionary
        '\\Gets a dictionary for object IMMSProgram
        Function GetPrograms(ByVal pblnCacheOnly As Boolean) As IObjectDictionary

    End Interface 'IMMSFactory
End Namespace
