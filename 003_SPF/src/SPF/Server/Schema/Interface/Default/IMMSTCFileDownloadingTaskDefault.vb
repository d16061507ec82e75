Imports SPF.Diagnostics
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities

Namespace SPF.Server.Schema.Interface.Default
    ''' <summary>
    '''     The IMMSTCFileDownloadingTask Interface is a user selectable object type which can be created as SPFObject.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Class IMMSTCFileDownloadingTaskDefault
        Inherits IMMSTCFileDownloadingTaskBase

#Region "Constructor"

        ''' <summary>
        ''' Creates a new instance of IMMSTCFileDownloadingTask.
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
        ''' <para>
        '''     Support Category: Optional
        '''     Default Support: Final
        ''' </para>
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        Public Overrides Sub OnProcess()
            Tracing.Info(TracingTypes.Infrastructure, "Processing task " & Name)
            Try
                'Run the TC File downloading task:
                'Find out the revision to process with.
                Dim objRevision As IObject = Nothing
                'Find the related Rev
                Dim objRels As IRelDictionary = GetEnd2Relationships().GetRels("MMSProductRevisionFileTask")
                ' Only the first related product revision is processed, and any others are
                ' ignored.
                If objRels.Count > 0 Then
                    Dim objRevs As IObjectDictionary = objRels.GetEnd1s()
                    If objRevs.Count > 0 Then
                        objRevision = objRevs.Item(0)
                    End If
                End If

                ' When no revision is related, the exception is logged and rethrown, so
                ' MyBase.OnProcess does not run.
                If objRevision Is Nothing Then
                    Throw New Exception("No revision object found for scheduler task " & Name)
                End If

                'Run the task
                Dim objFileUtil As New TCIntFileUtilities()
                ' Files are not saved by default. A missing property, or a value other than "True"
                ' or "False" in any case, leaves this False.
                Dim blnSaveFile As Boolean = False
                If Interfaces("IMMSTCFileDownloadingTask").Properties("MMSTCFileDownloadingTaskSaveFiles") IsNot Nothing Then
                    Boolean.TryParse(Interfaces("IMMSTCFileDownloadingTask").Properties("MMSTCFileDownloadingTaskSaveFiles").ToDisplayValue(), blnSaveFile)
                End If
                objFileUtil.RunTCFileDownloadTask(objRevision, blnSaveFile, True)
                Tracing.Info(TracingTypes.Infrastructure, "Processed task " & Name)
            Catch ex As Exception
                Tracing.[Error](TracingTypes.Infrastructure, ex)
                ' Rethrowing here skips MyBase.OnProcess whenever the download fails.
                Throw ex
            End Try

            MyBase.OnProcess()
        End Sub

        ''' <summary>
        ''' This message is fired whenever the IMMSTCFileDownloadingTask object is being re-inserted into the BOM. 
        ''' </summary>
        Public Overrides Sub OnReInserting()

            MyBase.OnReInserting()

        End Sub

#End Region


    End Class
End Namespace
