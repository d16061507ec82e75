' Stand-in for the engineering-data server: tracing. Each entry is one line appended to the trace
' file named by the appSetting "SPFTraceFile" (by default SPFServer.trace.log in the temp folder).
Imports System.Configuration
Imports System.IO

Namespace SPF.Diagnostics

    Public Enum TracingTypes
        General
        API
        Application
        ApplicationLayer
        BusinessLogicLayer
        CoreServerModulesL
        CoreServerModulesL2
        DataAccess
        Database
        DebugCOM
        Exceptions
        Focus
        Framework
        Infrastructure
        Login
        MAIN
        MMS
        MMSDataLoading
        MMSPasswordResetExpired
        MMSServer
        MMSServerModule
        MMSSpecific
        MMS_API
        ObjectManipulation
        OtherMMSDataAccessAPI
        PLMService
        Profiling
        Reporting
        SPFFramework
        Scheduler
        Server
        ServerAPI
        ServerCommand
        ServerComponents
        ServerConsole
        ServerLogic
        ServerModuleMMS
        SQADebug
        TCIntegration
        TCInterface
        TCIntServer
        Util
        Utilities
        Web
    End Enum

    Public NotInheritable Class Tracing
        Private Shared ReadOnly mobjLock As New Object

        Private Sub New()
        End Sub

        ''' <summary>The trace file of this process.</summary>
        Public Shared ReadOnly Property TraceFile As String
            Get
                Dim lstrFile As String = ConfigurationManager.AppSettings("SPFTraceFile")
                If String.IsNullOrEmpty(lstrFile) Then lstrFile = Path.Combine(Path.GetTempPath(), "SPFServer.trace.log")
                Return lstrFile
            End Get
        End Property

        Public Shared Sub Info(ByVal penuType As TracingTypes, ByVal pstrMessage As String)
            Write("INFO", penuType, pstrMessage)
        End Sub

        Public Shared Sub Verbose(ByVal penuType As TracingTypes, ByVal pstrMessage As String)
            Write("VERBOSE", penuType, pstrMessage)
        End Sub

        Public Shared Sub Warning(ByVal penuType As TracingTypes, ByVal pstrMessage As String)
            Write("WARNING", penuType, pstrMessage)
        End Sub

        Public Shared Sub [Error](ByVal penuType As TracingTypes, ByVal pstrMessage As String)
            Write("ERROR", penuType, pstrMessage)
        End Sub

        Public Shared Sub [Error](ByVal penuType As TracingTypes, ByVal pobjException As Exception)
            Write("ERROR", penuType, If(pobjException Is Nothing, String.Empty, pobjException.ToString()))
        End Sub

        Public Shared Sub [Error](ByVal penuType As TracingTypes, ByVal pstrMessage As String, ByVal pobjException As Exception)
            Write("ERROR", penuType, pstrMessage & If(pobjException Is Nothing, String.Empty, Environment.NewLine & pobjException.ToString()))
        End Sub

        Private Shared Sub Write(ByVal pstrLevel As String, ByVal penuType As TracingTypes, ByVal pstrMessage As String)
            Dim lstrLine As String = String.Format("{0:yyyy/MM/dd HH:mm:ss.fff} {1} {2}: {3}{4}", Date.Now, pstrLevel, penuType, pstrMessage, Environment.NewLine)
            SyncLock mobjLock
                File.AppendAllText(TraceFile, lstrLine)
            End SyncLock
        End Sub
    End Class

End Namespace
