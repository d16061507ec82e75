' Deletes the factory objects found under one UID, together with their data, using a named
' transition supplied in the request. OnDeSerialize stores the UID and transition in fields that
' OnHandlerBody then reads, and OnSerialize answers with an empty Reply element.
Imports System
Imports System.Xml
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Utilities

Namespace APIs
    Public Class MMSDeleteFactoryWithData
        Inherits ServerAPI


#Region "Private Variables"
        Dim mstrFactoryUID As String

        ''' <summary>
        ''' Passed unchanged to the delete utility; nothing here checks that it is present.
        ''' </summary>
        Dim mstrTransition As String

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
        Protected Overrides Sub OnDeSerialize()
            ' Get the request node for processing
            Dim lobjXMLRequest As XMLRequestHelper = New XMLRequestHelper()

            'get factory UID
            mstrFactoryUID = lobjXMLRequest.XMLSelectSingleNodeValue("FactoryUID")

            'get transition
            mstrTransition = lobjXMLRequest.XMLSelectSingleNodeValue("DeleteTransition")

        End Sub

        Protected Overrides Sub OnHandlerBody()
            Try
                Dim lcolFactories As IObjectDictionary


                lcolFactories = SPFRequestContext.Instance.QueryRequest.RunByUID(mstrFactoryUID)

                ' A UID that matches nothing deletes nothing and raises no error, so the caller
                ' still gets the empty Reply.
                If lcolFactories.Count > 0 Then
                    MMSCommonUtilities.DeleteFactoriesWithData(lcolFactories, mstrTransition)
                End If

            Catch ex As Exception
                ' The failure is traced here before it is rethrown, so it is logged even though
                ' the caller also receives it.
                Diagnostics.Tracing.Error(Diagnostics.TracingTypes.ServerComponents, ex)
                Throw ex
            End Try
        End Sub


        Protected Overrides Sub OnSerialize()
            ' Nothing changed by the delete is echoed back; the reply carries no data.
            DisableSerializationOfModifiedItems = True

            ' Get the response node for processing
            Dim lobjResponseHeader As XmlNode = SPFRequestContext.Instance.Response. _
                                                AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
        End Sub
#End Region
    End Class
End Namespace
