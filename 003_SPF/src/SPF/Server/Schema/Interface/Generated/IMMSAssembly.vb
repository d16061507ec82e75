' Extends IObject with a lookup that returns an object's assembly children as an
' IObjectDictionary; one overload also takes a Boolean pblnCacheOnly flag.
Option Explicit On
Option Strict On
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model

Namespace SPF.Server.Schema.Interface.Generated
Public Interface IMMSAssembly
		Inherits IObject

    Function GetAssemblychildren() As IObjectDictionary
    Function GetAssemblychildren(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
		
End Interface
End Namespace
