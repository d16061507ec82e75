Imports SPF.Server.Schema.Collections
Namespace Schema.Interface.Generated
    Partial Public Interface IMMSSubFactory
        Inherits IObject
        ''' <summary>
        ''' Nesting runs through ParentSubFactory (1:N), giving many children and one parent each.
        ''' The owning factory comes back as a plain IObject, not IMMSFactory.
        ''' </summary>
        Function GetSubFactories() As IObjectDictionary
        '\\Gets a dictionary for object IMMSFactory
        Function GetSubFactories(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        ''' <summary>
        ''' Machines are listed per sub-factory as well as per factory.
        ''' </summary>
        Function GetMachines() As IObjectDictionary
        '\\Gets a dictionary for object IMMSMachine
        Function GetMachines(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        '\\Gets an object from relationship MMSFactorySubFactory (1:N)
        Function GetFactory() As IObject
        '\\Gets an object from relationship MMSFactorySubFactory (1:N)
        Function GetFactory(ByVal pblnCacheOnly As Boolean) As IObject
        '\\Gets an object from relationship ParentSubFactory (1:N)
        Function GetParentSubFactory() As IMMSSubFactory
        '\\Gets an object from relationship ParentSubFactory (1:N)
        Function GetParentSubFactory(ByVal pblnCacheOnly As Boolean) As IMMSSubFactory

    End Interface 'IMMSSubFactory
End Namespace
