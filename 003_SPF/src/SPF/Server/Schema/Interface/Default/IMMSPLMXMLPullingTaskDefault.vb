Imports System.Configuration
Imports System.IO
Imports SPF.Diagnostics
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities

Namespace SPF.Server.Schema.Interface.Default
    ''' <summary>
    ''' The PLMXMLPullingTask class, within the framework, contains all the logic to perform the periodical workflow.
    ''' </summary>
    ''' <remarks>
    '''     <para>
    '''         Instances of this task run the TC_MMS_Link.bat utility in the folder defined
    '''         by TC_MMS_Link_Path in the service configuration.
    '''     </para>
    ''' </remarks>
    Public Class IMMSPLMXMLPullingTaskDefault
        Inherits IMMSPLMXMLPullingTaskBase

#Region "Constructor"

        ''' <summary>
        ''' Creates a new instance of IMMSPLMXMLPullingTask.
        ''' </summary>
        '''
        ''' <param name="pblnInstantiateRequiredItems">
        '''     <para>
        '''         Indicates whether associated classes and interfaces that are marked as required
        '''         should automatically be instantiated.
        '''     </para>
        ''' </param>
        '''
        ''' <remarks>
        '''     <para>
        '''         Classes with cardinality <c>Single</c> and interfaces that are marked as required
        '''         are instantiated when an object of this type is created no matter what the value of
        '''         pblnInstantiateRequiredItems is. However, this flag controls whether items marked
        '''         <c>Multiple</c> or optional are automatically instantiated.
        '''     </para>
        ''' </remarks>

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)

            MyBase.New(pblnInstantiateRequiredItems)

        End Sub

#End Region

#Region "Overrides"

        ''' <summary>
        '''     <para>
        '''         Default Support: Final
        '''     </para>
        ''' </summary>
        ''' <remarks>
        ''' </remarks>

        Public Overrides Sub OnProcess()
            'Execute TC_MMS_Link.bat

            Try

                ' The folder comes from the TC_MMS_Link_Path appSetting. A missing key and an
                ' empty value fail the same way.
                Dim strERPFolderPath As String = String.Empty
                Dim objAppsetting As Specialized.NameValueCollection = ConfigurationManager.AppSettings
                If objAppsetting("TC_MMS_Link_Path") IsNot Nothing Then
                    strERPFolderPath = objAppsetting("TC_MMS_Link_Path")
                End If

                If String.IsNullOrEmpty(strERPFolderPath) Then
                    Throw New Exception("TC_MMS_Link_Path is not defined in the server configuration file.")
                End If

                If Not Directory.Exists(strERPFolderPath) Then
                    Throw New Exception("Directory specified by TC_MMS_Link_Path is not found.")
                End If

                ' The batch file runs in that folder with no arguments. Any non-zero exit code is
                ' treated as failure.
                Dim intRetValue As Integer = TCIntCommonUtilities.ExecCMDP("TC_MMS_Link.bat", strERPFolderPath, "")

                If intRetValue <> 0 Then
                    Throw New Exception("Error occured when executing TC_MMS_Link.bat utility.")
                End If
            Catch ex As Exception
                ' Errors are logged and not rethrown, so MyBase.OnProcess still runs when the pull
                ' fails, the setting is missing or the folder is not found.
                Tracing.[Error](TracingTypes.Infrastructure, ex)
            End Try

            MyBase.OnProcess()
        End Sub

        ''' <summary>
        ''' This message is fired whenever the IMMSPLMXMLPullingTask object is being re-inserted into the BOM. 
        ''' </summary>

        Public Overrides Sub OnReInserting()

            MyBase.OnReInserting()

        End Sub

#End Region
    End Class
End Namespace
