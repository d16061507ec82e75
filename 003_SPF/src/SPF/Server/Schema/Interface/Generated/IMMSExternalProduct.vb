' Extends IObject with a read-write product ID string and a Boolean end-of-life flag.
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Collections
Namespace SPF.Server.Schema.Interface.Generated
Public Interface IMMSExternalProduct
  Inherits IObject

  Property MMSProductProductID() As String
  Property MMSProductEndOfLife() As Boolean
End Interface
End Namespace
