' Stand-in for the file service's MMSWebService.asmx (the server side of 002's MMSWebService client,
' which the snap-in's upgrade copies from the install folder and the repository doesn't hold): a SOAP
' endpoint on this machine at the URL MMSCommonUtilities.GetMMSServiceURL builds (port 80, this
' machine's names, the FileServiceDirectory setting), loopback only. MachinesPulse keeps the pulse it
' is sent for each machine key (the MachinePulse time, else the time it came); MachinesStatus answers
' <Machine Key=".." LastPulse=".."/> for each key asked that it holds. The pulses live as long as the
' process. The start runs it when its setting MMSWebService is True.
Imports System.Collections.Concurrent
Imports System.Net
Imports System.Net.Sockets
Imports SPF.Server.Utilities

Public NotInheritable Class MMSWebServiceStandIn

#Region "Variables"
    Private Const SoapNamespace As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Const ServiceNamespace As String = "http://localhost/MMSService/"
    Private Shared mobjListener As HttpListener
    Private Shared ReadOnly mcolPulses As New ConcurrentDictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
#End Region

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Listens (once a process) at http://name:80/pstrDirectory/ for 127.0.0.1, localhost and this
    ''' machine's names, each only when it resolves to loopback addresses alone (a name that resolves
    ''' to another address of this machine is left out and said so); returns what it did or why it can't.
    ''' </summary>
    Public Shared Function Start(ByVal pstrDirectory As String) As String
        If mobjListener IsNot Nothing Then Return "The MMSWebService stand-in listens already."
        Dim lcolNames As New List(Of String) From {"127.0.0.1", "localhost", Environment.MachineName}
        Dim lcolLeftOut As New List(Of String)
        Try
            lcolNames.Add(Dns.GetHostEntry(Environment.MachineName).HostName)
        Catch ex As SocketException
            lcolLeftOut.Add(Environment.MachineName & " doesn't resolve (" & ex.Message & ")")
        End Try
        Dim lobjListener As New HttpListener()
        For Each lstrName As String In lcolNames.Distinct(StringComparer.OrdinalIgnoreCase)
            Dim larrAddresses As IPAddress() = {}
            Try
                larrAddresses = Dns.GetHostAddresses(lstrName)
            Catch ex As SocketException
            End Try
            If larrAddresses.Length > 0 AndAlso larrAddresses.All(Function(a) IPAddress.IsLoopback(a)) Then
                lobjListener.Prefixes.Add("http://" & lstrName & ":80/" & If(String.IsNullOrEmpty(pstrDirectory), "", pstrDirectory & "/"))
            ElseIf lcolLeftOut.All(Function(l) Not l.StartsWith(lstrName & " ")) Then
                lcolLeftOut.Add(lstrName & " resolves to " & String.Join(", ", larrAddresses.Select(Function(a) a.ToString())) & ", not to loopback")
            End If
        Next
        Dim lstrLeftOut As String = If(lcolLeftOut.Count = 0, "", " Left out: " & String.Join("; ", lcolLeftOut) & ".")
        Try
            lobjListener.Start()
        Catch ex As Exception
            Return "The MMSWebService stand-in can't listen on port 80 (" & ex.Message & ")." & lstrLeftOut
        End Try
        mobjListener = lobjListener
        lobjListener.BeginGetContext(AddressOf OnRequest, Nothing)
        Return "The MMSWebService stand-in listens at " & String.Join(", ", lobjListener.Prefixes.Select(Function(p) p & "MMSWebService.asmx")) & "." & lstrLeftOut
    End Function

#Region "SOAP"

    Private Shared Sub OnRequest(ByVal pobjResult As IAsyncResult)
        Dim lobjContext As HttpListenerContext = mobjListener.EndGetContext(pobjResult)
        mobjListener.BeginGetContext(AddressOf OnRequest, Nothing)
        Try
            Dim lobjEnvelope As New XmlDocument()
            lobjEnvelope.Load(lobjContext.Request.InputStream)
            Dim lobjNames As New XmlNamespaceManager(lobjEnvelope.NameTable)
            lobjNames.AddNamespace("soap", SoapNamespace)
            Dim lobjCall As XmlElement = DirectCast(lobjEnvelope.SelectSingleNode("/soap:Envelope/soap:Body/*", lobjNames), XmlElement)
            Dim lobjRequest As XmlElement = DirectCast(lobjCall.SelectSingleNode("*[local-name()='request']"), XmlElement)
            Dim lobjAnswer As XmlElement
            Select Case lobjCall.LocalName
                Case "MachinesPulse", "MachinePulse" : lobjAnswer = OnMachinesPulse(lobjRequest)
                Case "MachinesStatus" : lobjAnswer = OnMachinesStatus(lobjRequest)
                Case Else : Throw New InvalidOperationException("MMSWebService has no method " & lobjCall.LocalName & ".")
            End Select
            WriteReply(lobjContext, 200, lobjCall.LocalName & "Response", lobjCall.LocalName & "Result", lobjAnswer)
        Catch ex As Exception
            Dim lobjFault As XmlElement = New XmlDocument().CreateElement("faultstring")
            lobjFault.InnerText = ex.Message
            WriteReply(lobjContext, 500, Nothing, Nothing, lobjFault)
        End Try
    End Sub

    ''' <summary>The envelope of the reply: the result element (in the service's namespace) holding the answer, or a fault.</summary>
    Private Shared Sub WriteReply(ByVal pobjContext As HttpListenerContext, ByVal pintStatus As Integer, ByVal pstrResponse As String, ByVal pstrResult As String, ByVal pobjAnswer As XmlElement)
        Dim lobjReply As New XmlDocument()
        Dim lobjBody As XmlElement = DirectCast(lobjReply.AppendChild(lobjReply.CreateElement("soap", "Envelope", SoapNamespace)).AppendChild(lobjReply.CreateElement("soap", "Body", SoapNamespace)), XmlElement)
        If pstrResponse Is Nothing Then
            Dim lobjFault As XmlElement = DirectCast(lobjBody.AppendChild(lobjReply.CreateElement("soap", "Fault", SoapNamespace)), XmlElement)
            lobjFault.AppendChild(lobjReply.CreateElement("faultcode")).InnerText = "soap:Server"
            lobjFault.AppendChild(lobjReply.ImportNode(pobjAnswer, True))
        Else
            lobjBody.AppendChild(lobjReply.CreateElement(pstrResponse, ServiceNamespace)).AppendChild(lobjReply.CreateElement(pstrResult, ServiceNamespace)).AppendChild(lobjReply.ImportNode(pobjAnswer, True))
        End If
        Dim larrBytes As Byte() = New Text.UTF8Encoding(False).GetBytes(lobjReply.OuterXml)
        pobjContext.Response.StatusCode = pintStatus
        pobjContext.Response.ContentType = "text/xml; charset=utf-8"
        pobjContext.Response.ContentLength64 = larrBytes.Length
        pobjContext.Response.OutputStream.Write(larrBytes, 0, larrBytes.Length)
        pobjContext.Response.Close()
    End Sub

#End Region

#Region "Methods"

    ''' <summary>Keeps the pulse of each machine named in the factory: the MachinePulse time, else now; answers the machines' keys and pulses.</summary>
    Private Shared Function OnMachinesPulse(ByVal pobjRequest As XmlElement) As XmlElement
        Dim lstrFactory As String = pobjRequest.SelectSingleNode(".//*[local-name()='FactoryName']")?.InnerText
        Dim lstrPulse As String = TryCast(pobjRequest.SelectSingleNode(".//*[local-name()='MachinePulse']/@Time"), XmlAttribute)?.Value
        If String.IsNullOrEmpty(lstrPulse) Then lstrPulse = DateTime.Now.ToString("yyyy/MM/dd-HH:mm:ss:fff")
        Dim lcolKeys As New List(Of String)
        For Each lobjMachine As XmlNode In pobjRequest.SelectNodes(".//*[local-name()='MachineName']")
            Dim lstrKey As String = MMSCommonUtilities.GetMachineCacheKey(lobjMachine.InnerText, lstrFactory)
            mcolPulses(lstrKey) = lstrPulse
            lcolKeys.Add(lstrKey)
        Next
        Return MachinesOf(lcolKeys)
    End Function

    ''' <summary>The pulse of each machine key asked (Machine/@Key) that the service holds.</summary>
    Private Shared Function OnMachinesStatus(ByVal pobjRequest As XmlElement) As XmlElement
        Return MachinesOf(pobjRequest.SelectNodes(".//*[local-name()='Machine']/@Key").Cast(Of XmlNode)().Select(Function(k) k.Value).Where(Function(k) mcolPulses.ContainsKey(k)))
    End Function

    Private Shared Function MachinesOf(ByVal pcolKeys As IEnumerable(Of String)) As XmlElement
        Dim lobjMachines As XmlElement = New XmlDocument().CreateElement("Machines")
        For Each lstrKey As String In pcolKeys
            Dim lobjMachine As XmlElement = DirectCast(lobjMachines.AppendChild(lobjMachines.OwnerDocument.CreateElement("Machine")), XmlElement)
            lobjMachine.SetAttribute("Key", lstrKey)
            lobjMachine.SetAttribute("LastPulse", mcolPulses(lstrKey))
        Next
        Return lobjMachines
    End Function

#End Region

End Class
