Imports System.ServiceModel

Namespace Global.QDasWebService
''' <summary>
''' The base service contract that IQdasInterfaceServices_WithPlusInterface extends. It holds no
''' operation of its own: the "Plus" operations are all that QdasInterfaceServices serves.
''' </summary>
<ServiceContract(Namespace:="urn:Qdas_Web_ServiceIntf")>
Public Interface IQdasInterfaceServices

End Interface

End Namespace
