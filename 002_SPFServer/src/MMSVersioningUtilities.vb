' Declares MMSVersioningUtilities, an empty public class with no members, alongside imports of SPF
' server and cryptography namespaces.
Imports SPF.Server.Utilities
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Collections
Imports System.Security.Cryptography
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.API
Imports SPF.Common
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema
Imports SPF.Server.Context
Imports SPF.Server.Storage

Public Class MMSVersioningUtilities

End Class
