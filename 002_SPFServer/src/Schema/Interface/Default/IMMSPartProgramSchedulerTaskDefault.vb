Imports SPF.Diagnostics
Imports SPF.Server.Context
Imports SPF.Server.QueryEngine
Imports SPF.Server.DataAccess
Imports SPF.Server.Utilities
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated

Namespace Schema.Interface.Default
    ''' <summary>
    ''' On each run this scheduled task pushes part programs for download through
    ''' MMSProgramDownloadUtilities and then runs the base processing.
    ''' </summary>
    Public Class IMMSPartProgramSchedulerTaskDefault
        Inherits IMMSPartProgramSchedulerTaskBase


#Region "Constructor"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region

        Private mstrSPFViewDir As String = ""
        Private mstrProgramsFolder As String = ""
        Private mstrMMSPrograms As String = "MMSPrograms"


        ''' <summary>
        ''' Programs are pushed compressed. There is no error handling here, so an exception from
        ''' the push skips MyBase.OnProcess.
        ''' </summary>
        Public Overrides Sub OnProcess()
            ' The log lines before and after the push bracket it, so a "Processing" entry with no
            ' matching "Processed" entry shows that the push threw.
            Tracing.Info(Diagnostics.TracingTypes.ServerLogic, "Processing task: " + Me.Name)
            Dim loMMSProgramDownloadUtilities As New MMSProgramDownloadUtilities
            ' FileCompressed is set before PushProgramsForDownload is called, so the push that
            ' follows sees it.
            loMMSProgramDownloadUtilities.FileCompressed = True
            ' The task instance itself is handed to the utilities object, which gives the push
            ' access to this task's own data.
            loMMSProgramDownloadUtilities.PushProgramsForDownload(Me)
            Tracing.Info(Diagnostics.TracingTypes.ServerLogic, "Processed task: " + Me.Name)
            ' The base processing is reached only if the push returned without an exception.
            MyBase.OnProcess()
        End Sub

        ''' <summary>
        ''' Re-inserting is left entirely to the base class.
        ''' </summary>
        Public Overrides Sub OnReInserting()

            MyBase.OnReInserting()
        End Sub

    End Class
End Namespace
