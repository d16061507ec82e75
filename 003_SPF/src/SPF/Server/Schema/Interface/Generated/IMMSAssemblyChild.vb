' Counterpart of the assembly-children lookup: it extends IObject to return the assembly parent as
' an IObjectDictionary, with an overload that takes pblnCacheOnly.
Option Explicit On
Option Strict On
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model

Namespace SPF.Server.Schema.Interface.Generated
Public Interface IMMSAssemblyChild
		Inherits IObject

    Function GetAssemblyparent() As IObjectDictionary
    Function GetAssemblyparent(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
		
End Interface
End Namespace
