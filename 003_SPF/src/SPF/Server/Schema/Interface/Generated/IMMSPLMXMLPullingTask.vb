Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections
Namespace SPF.Server.Schema.Interface.Generated
    ''' <summary>
    ''' No members of its own; the task is an ISPFSchedulerTask with its own OnProcess.
    ''' </summary>
    Partial Public Interface IMMSPLMXMLPullingTask
        Inherits ISPFSchedulerTask

    End Interface 'IMMSPLMXMLPullingTask
End Namespace
