' Restores the terminated file relationships of one routine for the file UIDs listed in the
' request. OnDeSerialize stores the routine UID and collects the FileUID values. OnHandlerBody
' does the lookup and the restore inside one transaction and rolls it back on any error. The reply
' is an empty Reply element.
Imports System.Xml
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Utilities

Namespace APIs
    Public Class MMSRoutineRestoreFiles
        Inherits ServerAPI

#Region "Private variables"

        Private mstrRoutineUID As String = String.Empty
        ''' <summary>
        ''' Stays Nothing when the request holds no FileUID node; the handler body treats that the
        ''' same as an empty list.
        ''' </summary>
        Private mcolFilesUIDs As List(Of String)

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
            If mstrRoutineUID = "" Then
                Throw New Exception("Routine UID is not provided in the request")
            End If

            ' Get files to restore
            If SPFRequestContext.Instance.Request.SelectNodes("/FileUID").Count > 0 Then
                mcolFilesUIDs = New List(Of String)
                ' Each matching node adds its inner text as one UID, in document order, duplicates
                ' included.
                For Each lobjFileNode As XmlNode In SPFRequestContext.Instance.Request.SelectNodes("/FileUID")
                    mcolFilesUIDs.Add(lobjFileNode.InnerText)
                Next
            End If


        End Sub

        Protected Overrides Sub OnHandlerBody()

            Try
                ' The transaction starts before the routine lookup, so a missing routine also ends
                ' in the rollback path below.
                SPFRequestContext.Instance.Transaction.Begin()

                Dim lcolRoutines As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(mstrRoutineUID)
                If lcolRoutines.Count = 0 Then
                    Throw New Exception("No Routine was found with UID = " & mstrRoutineUID)
                End If

                ' Without file UIDs the transaction is still committed, with nothing changed.
                If mcolFilesUIDs IsNot Nothing AndAlso mcolFilesUIDs.Count > 0 Then
                    Dim lobjEdit As New MMSProgramFilesUtilities
                    lobjEdit.RestoreTerminatedFileRel(lcolRoutines(0), mcolFilesUIDs)
                End If

                SPFRequestContext.Instance.Transaction.Commit()
            Catch ex As Exception
                ' Rollback runs only while a transaction is still open; the exception is then
                ' traced and rethrown to the caller.
                If SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Rollback()
                End If
                Diagnostics.Tracing.Error(Diagnostics.TracingTypes.ServerComponents, ex)
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Process Custom Serialize
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub OnSerialize()

            ' Get the response node for processing
            Dim lobjResponseHeader As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

        End Sub
#End Region

    End Class
End Namespace
