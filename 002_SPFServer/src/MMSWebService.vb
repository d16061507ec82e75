' Client proxy for the MMS SOAP service, exposing three operations that each send one XML request
' node and return the XML node the service answers with. The constructor sets endpoint, timeout
' and credentials. Every call goes through the inherited Invoke, which builds the SOAP message
' from each method's SoapDocumentMethod attribute.
Option Strict On
Option Explicit On


Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Net
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml

'''<summary>
'''Represents a SOAP request using the literal parameter-formatting style. Literal is a better choice than
'''Encoded markup for use with incoming and outgoing SPF messages, because the XML contained in the
'''Body element, although undefined by SOAP processing rules, must represent a concrete schema.
'''</summary>
<System.Diagnostics.DebuggerStepThrough(), _
System.ComponentModel.DesignerCategory("code"), _
System.Web.Services.WebServiceBinding(Name:="SPFWebServiceSoap", [Namespace]:="http://localhost/MMSService/")> _
Public Class MMSWebService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    Public Sub New(ByVal pstrURL As String, ByVal pintTimeout As Integer, ByVal pobjCredentials As ICredentials)
        MyBase.New()
        ' Timeout is in milliseconds, as for SoapHttpClientProtocol.
        Me.Timeout = pintTimeout
        Me.Url = pstrURL
        ' A fresh cookie container keeps cookies the service sets, such as a session, across calls
        ' made on this instance.
        Me.CookieContainer = New System.Net.CookieContainer()
        Me.Credentials = pobjCredentials
    End Sub

    ''' <summary>
    ''' The attribute gives the SOAPAction and namespaces; Wrapped style puts the request node
    ''' inside an element named after the operation.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://localhost/MMSService/MachinePulse", RequestNamespace:="http://localhost/MMSService/", ResponseNamespace:="http://localhost/MMSService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function MachinePulse(ByVal request As System.Xml.XmlNode) As System.Xml.XmlNode
        ' Invoke returns the response values in order, and the first holds the returned node.
        Dim results() As Object = Me.Invoke("MachinePulse", New Object() {request})
        Return CType(results(0), System.Xml.XmlNode)
    End Function


    ''' <summary>
    ''' Same calling pattern as MachinePulse, with its own action name.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://localhost/MMSService/MachinesPulse", RequestNamespace:="http://localhost/MMSService/", ResponseNamespace:="http://localhost/MMSService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function MachinesPulse(ByVal request As System.Xml.XmlNode) As System.Xml.XmlNode
        Dim results() As Object = Me.Invoke("MachinesPulse", New Object() {request})
        Return CType(results(0), System.Xml.XmlNode)
    End Function


    ''' <summary>
    ''' Same pattern again, for the MachinesStatus action.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://localhost/MMSService/MachinesStatus", RequestNamespace:="http://localhost/MMSService/", ResponseNamespace:="http://localhost/MMSService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function MachinesStatus(ByVal request As System.Xml.XmlNode) As System.Xml.XmlNode
        Dim results() As Object = Me.Invoke("MachinesStatus", New Object() {request})
        Return CType(results(0), System.Xml.XmlNode)
    End Function


End Class
