Imports System.ServiceModel
Imports SPF.Server.Components.Core
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities
Imports SPF.Diagnostics

Namespace APIs

    Public Class MMSInspectPulse

#Region "  Methods  "

        Inherits ServerAPI

        Protected Overrides Sub OnDeSerialize()

        End Sub

        Protected Overrides Sub OnHandlerBody()

            ' The session ID is logged before the pulse is passed on, so the trace has an entry
            ' even if ClientPulse throws.
            Tracing.Info(TracingTypes.ServerAPI, "Received client pulse for session: " + SPFRequestContext.Instance.SessionID)
            ' The session is identified only by the request context's SessionID, since the request
            ' body is not read.
            MMSSessionManager.ClientPulse(SPFRequestContext.Instance.SessionID)

        End Sub

        Protected Overrides Sub OnSerialize()

            ' Nothing is added to the reply beyond setting the base
            ' DisableSerializationOfModifiedItems flag.
            MyBase.DisableSerializationOfModifiedItems = True

        End Sub

#End Region ' Methods

    End Class

End Namespace
