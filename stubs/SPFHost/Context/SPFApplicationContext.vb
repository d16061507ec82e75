' Stand-in for the engineering-data server: what the server holds for all requests (top
' configuration, domains, session state), and the loader that readies it: it opens the store,
' loads the server's core schema, the plug-in assemblies and their schema files, and writes the
' schema into the store.
Imports System.IO
Imports SPF.Server.DataAccess
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Interface.Default
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Context

    Public Class SPFApplicationContext
        Private Shared ReadOnly mobjInstance As New SPFApplicationContext()

        Public Shared ReadOnly Property Instance As SPFApplicationContext
            Get
                Return mobjInstance
            End Get
        End Property

        Public ReadOnly Property SessionStateService As New SessionStateService()

        Private mcolDomains As New SPF.Server.Schema.Collections.ObjectDictionary()

        ''' <summary>The domains of the store (those the schema files name).</summary>
        Public ReadOnly Property Domains As SPF.Server.Schema.Collections.ObjectDictionary
            Get
                Return mcolDomains
            End Get
        End Property

        ''' <summary>The top configuration (CF_ConfigurationTop).</summary>
        Public Property ConfigurationTop As ISPFConfigurationItem

        ''' <summary>The rel defs that specialize others (specialized UID to general UID): the schema files name none.</summary>
        Public Function GetSpecializationRelDefs() As IDictionary(Of String, String)
            Return New Dictionary(Of String, String)
        End Function

        ''' <summary>
        ''' Opens the store file (made when new) in place of the one open, loads the server's core
        ''' schema (SPFCoreSchema.xml beside SPFHost.dll), the plug-in assemblies and the schema files
        ''' given, in order, and writes the schema into the store's SCHEMA tables.
        ''' </summary>
        Public Sub Open(ByVal pstrStoreFile As String, ByVal pcolPlugInFiles As IEnumerable(Of String), ByVal pcolSchemaFiles As IEnumerable(Of String))
            SPFStore.Close()
            SchemaDefinitions.Clear()
            ' Beside SPFHost.dll where it was loaded from (CodeBase: a shadow copy does not take the file along).
            SchemaDefinitions.LoadFile(Path.Combine(Path.GetDirectoryName(New Uri(GetType(SPFApplicationContext).Assembly.CodeBase).LocalPath), SchemaDefinitions.CoreSchemaFile))
            For Each lstrPlugIn As String In pcolPlugInFiles
                SchemaDefinitions.LoadPlugIn(lstrPlugIn)
            Next
            For Each lstrSchemaFile As String In pcolSchemaFiles
                SchemaDefinitions.LoadFile(lstrSchemaFile)
            Next
            SPFStore.Open(pstrStoreFile)
            SPFStore.Current.WriteSchema()
            mcolDomains = New SPF.Server.Schema.Collections.ObjectDictionary()
            For Each lstrDomainUID As String In SchemaDefinitions.Domains
                Dim lobjDomain As IObjectDefault = SchemaDefinitions.NewObject("SPFDomain")
                lobjDomain.UID = lstrDomainUID
                lobjDomain.Name = lstrDomainUID
                mcolDomains.Add(lobjDomain.Head)
            Next
        End Sub

    End Class

    ''' <summary>Text kept per session between requests.</summary>
    Public Class SessionStateService
        Private ReadOnly mcolStates As New Concurrent.ConcurrentDictionary(Of String, String)

        Public Sub AddSessionState(ByVal pstrSessionID As String, ByVal pstrState As String)
            mcolStates(pstrSessionID) = pstrState
        End Sub

        Public Function GetSessionState(ByVal pstrSessionID As String) As String
            Dim lstrState As String = Nothing
            mcolStates.TryGetValue(pstrSessionID, lstrState)
            Return lstrState
        End Function

        Public Sub RemoveSessionState(ByVal pstrSessionID As String)
            Dim lstrState As String = Nothing
            mcolStates.TryRemove(pstrSessionID, lstrState)
        End Sub
    End Class

End Namespace
