' Stand-in for the engineering-data server: what the server holds for all requests (top
' configuration, domains, session state).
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

        ''' <summary>The domains of the store.</summary>
        Public ReadOnly Property Domains As New SPF.Server.Schema.Collections.ObjectDictionary()

        ''' <summary>The top configuration (CF_ConfigurationTop).</summary>
        Public Property ConfigurationTop As ISPFConfigurationItem

        ''' <summary>The rel defs that specialize others (specialized UID to general UID).</summary>
        Public Function GetSpecializationRelDefs() As IDictionary(Of String, String)
            Throw New NotImplementedException("SPFApplicationContext.GetSpecializationRelDefs: store (issue 5)")
        End Function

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
