' Lists the files of one routine, optionally filtered by date range and local file name, together
' with the file relationships that have been terminated. OnDeSerialize stores the routine UID and
' the filters. OnHandlerBody finds the routine and has MMSProgramFilesUtilities fill two
' dictionaries. OnSerialize writes both dictionaries into the Reply element.
Imports System.Xml
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Utilities

Namespace APIs
    Public Class MMSRoutineGetAllFiles
        Inherits ServerAPI

#Region "Private variables"

        Private mstrRoutineUID As String = String.Empty
        Private mstrFileName As String = String.Empty
        Private mstrStartDate As String = String.Empty
        Private mstrEndDate As String = String.Empty
        ''' <summary>
        ''' Both dictionaries are created empty in the handler body and passed to the utility to
        ''' fill; the logged counts are read from them afterwards.
        ''' </summary>
        Private mobjFiles As IObjectDictionary = Nothing
        Private mobjTerminatedFiles As IObjectDictionary = Nothing

#End Region

#Region ".Net components generated code"

#End Region

#Region "Constructor"
#End Region

#Region "Finalizer"
#End Region

#Region "Constants"
#End Region

#Region "Enumerations"
#End Region

#Region "Properties"
#End Region

#Region "Private Methods"
#End Region

#Region "API Methods"

#End Region

#Region "Friend Methods"
#End Region

#Region "Overrides"
        ''' <summary>
        ''' Process Custom DeSerialize
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDeSerialize()

            ' Get the request node for processing
            Dim lobjXMLRequest As XMLRequestHelper = New XMLRequestHelper

            ' Get routine UID
            mstrRoutineUID = lobjXMLRequest.XMLSelectSingleNodeValue("RoutineUID")
            ' Only the routine UID is required; the three filters may be empty and are passed
            ' through unchanged.
            If mstrRoutineUID = "" Then
                Throw New Exception("Routine UID is not provided in the request")
            End If

            ' Get filters
            mstrStartDate = lobjXMLRequest.XMLSelectSingleNodeValue("StartDate")
            mstrEndDate = lobjXMLRequest.XMLSelectSingleNodeValue("EndDate")
            mstrFileName = lobjXMLRequest.XMLSelectSingleNodeValue("LocalFileName")

        End Sub

        Protected Overrides Sub OnHandlerBody()

            Dim lcolRoutines As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(mstrRoutineUID)
            ' An unknown UID fails the request; when there are several matches, only the first
            ' routine is used.
            If lcolRoutines.Count = 0 Then
                Throw New Exception("No Routine was found with UID = " & mstrRoutineUID)
            End If

            mobjFiles = New ObjectDictionary()
            mobjTerminatedFiles = New ObjectDictionary()

            ' Get files
            Dim lobjEdit As New MMSProgramFilesUtilities
            lobjEdit.GetTerminatedFileComposition(lcolRoutines(0), mstrStartDate, mstrEndDate, mstrFileName, mobjFiles, mobjTerminatedFiles)
            ' Records the routine name and both result counts at info level.
            Diagnostics.Tracing.Info(Diagnostics.TracingTypes.ServerComponents,
                                       "Routine: " & lcolRoutines(0).Name & ", number of files: " & mobjFiles.Count & ", number of terminated relationships of files: " & mobjTerminatedFiles.Count)

        End Sub

        ''' <summary>
        ''' Process Custom Serialize
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub OnSerialize()

            ' Get the response node for processing
            Dim lobjResponseHeader As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

            ' Files are appended first and terminated relationships second, each as a separate
            ' serialized element imported into the response document.
            lobjResponseHeader.AppendChild(SPFRequestContext.Instance.Response.ImportNode(SPFRequestContext.Instance.Serializer.Serialize(mobjFiles, New EFXmlSerializationWriter), True))
            lobjResponseHeader.AppendChild(SPFRequestContext.Instance.Response.ImportNode(SPFRequestContext.Instance.Serializer.Serialize(mobjTerminatedFiles, New EFXmlSerializationWriter), True))

        End Sub
#End Region

    End Class
End Namespace
