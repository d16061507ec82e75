' Runs a loader instruction against the object it refers to. Execute looks up the referenced
' object by RefUID, first through a query (narrowed to RefClass when one is given) and then by
' direct lookup. For most instruction types it appends the temp CAD file named by RefName to that
' object, and only then runs the base Execute. When the object cannot be found, it logs a warning
' and skips the base Execute.
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Context
Imports IO = System.IO
Imports SPF.Diagnostics
Imports SPF.Server.Utilities
Imports SPF.Server.QueryEngine
Imports SPF.Server.DataAccess
Imports SPF.Server.Schema.Collections


Namespace Schema.Interface.Default
    Public Class IMMSLoaderInstructionDefault
        Inherits IMMSLoaderInstructionBase

#Region "Constructor"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region


        Public Overrides Sub Execute()

            Dim loResultCollection As IObjectDictionary = Nothing
            Dim loQueryRequest = SPFRequestContext.Instance.QueryRequest
            ' Without a RefClass the query runs by UID alone; with one, the class definition is
            ' added to the request's query first.
            If RefClass Is Nothing Then
                loResultCollection = SPFRequestContext.Instance.QueryRequest.RunByUID(RefUID)
            Else
                loQueryRequest.AddQueryClassDefinition(RefClass)
                loResultCollection = SPFRequestContext.Instance.QueryRequest.RunByUID(RefUID)
            End If
            Dim lobjInstance As IObject = Nothing
            If loResultCollection IsNot Nothing AndAlso loResultCollection.Count > 0 Then
                lobjInstance = loResultCollection(0)
            Else
                ' Fallback when the query returns nothing: fetch the instance directly by UID.
                lobjInstance = SPFRequestContext.Instance.QueryRequest.GetObject(GetObjType.Instance, RefUID)
            End If
            If lobjInstance IsNot Nothing Then

                Dim lstrLoaderInstructionType = Me.Interfaces(MMSCommonUtilities.CIMMSLoaderInstruction).Properties(MMSCommonUtilities.CMMSLoaderInstructionType).ToDisplayValue
                Select Case lstrLoaderInstructionType
                    Case MMSCADUtilities.CCADFileInsert
                        'For CADFileinsert, the spffileservice is called the loaderinstrution object is not created at all, thus should not come to here
                    Case Else
                        'for the rest loaderinstruction types, the spffileservice process has already created the temp cadfile from the spffileservice dir
                        'and loaderinstruction is created for this temp file
                        Dim lstrTmpCADFileName = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "SPFFileService", SPF.Server.Context.SPFRequestContext.Instance.SessionID, RefName)
                        ' The path is the system temp path, then SPFFileService, the session ID
                        ' and RefName. For example, temp "T", session "S1" and RefName "a.cad"
                        ' give T\SPFFileService\S1\a.cad.
                        MMSCADUtilities.AppendCADFile(lobjInstance, lstrTmpCADFileName)
                End Select
                MyBase.Execute()
            Else
                Tracing.Warning(TracingTypes.ServerLogic, "IMMSLoaderInstruction: Object UID " + RefUID + " of class " + RefClass + " not found")
            End If
        End Sub


    End Class


End Namespace
