' Extends the scheduler task contract with a single string property holding a factory UID.
Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections
Namespace Schema.Interface.Generated
    Partial Public Interface IMMSVirtualFactoryRunningTask
        Inherits ISPFSchedulerTask
        Property MMSTaskFactoryUID() As String

    End Interface 'IMMSVirtualFactoryRunningTask
End Namespace
