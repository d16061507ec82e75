Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections
Namespace SPF.Server.Schema.Interface.Generated
    Partial Public Interface IMMSTCFileDownloadingTask
        Inherits ISPFSchedulerTask
        ''' <summary>
        ''' Whether the downloaded files are kept after the task has run.
        ''' </summary>
        Property MMSTCFileDownloadingTaskSaveFiles() As Boolean

    End Interface 'IMMSTCFileDownloadingTask
End Namespace
