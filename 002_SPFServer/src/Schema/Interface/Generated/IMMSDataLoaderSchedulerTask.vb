Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections
Namespace Schema.Interface.Generated
    ''' <summary>
    ''' No members of its own; the task is an ISPFSchedulerTask with its own OnProcess.
    ''' </summary>
    Partial Public Interface IMMSDataLoaderSchedulerTask
        Inherits ISPFSchedulerTask

    End Interface 'IMMSDataLoaderSchedulerTask
End Namespace
