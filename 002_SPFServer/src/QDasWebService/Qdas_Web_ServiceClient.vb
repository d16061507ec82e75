Option Strict On
Option Explicit On

Imports SPF.Server
Imports System.ServiceModel

Namespace Global.QDasWebService
    
    ''' <summary>
    ''' Proxy for the IQdas_Web_Service contract. Each operation appears twice: a form that sends a
    ''' request object and returns the whole response, and an overload that copies plain arguments
    ''' into a request, calls through the interface and copies response fields back into ByRef
    ''' arguments. Most calls take a session Handle as their first argument. Dispose on ClientBase
    ''' calls Close, which throws on a faulted channel, so a faulted instance has to be Aborted and
    ''' replaced.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class Qdas_Web_ServiceClient
        Inherits System.ServiceModel.ClientBase(Of QDasWebService.IQdas_Web_Service)
        Implements QDasWebService.IQdas_Web_Service
        
        ''' <summary>
        ''' Reads the endpoint for this contract from the application configuration. ClientBase
        ''' throws InvalidOperationException when the configuration holds none, or more than one,
        ''' endpoint for the contract.
        ''' </summary>
        Public Sub New()
            ' The class declares no fields of its own. Endpoint, binding and channel are all held
            ' by ClientBase, so every operation below reaches the service only through
            ' MyBase.Channel. The request-object forms call it directly, and the plain-argument
            ' overloads reach it through the interface cast.
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' endpointConfigurationName must match the name of a client endpoint in the configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            ' If no client endpoint entry carries this name, the base constructor throws
            ' InvalidOperationException. Nothing here falls back to another entry or to a default
            ' address.
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' The address string replaces the one in the named configuration entry, while the binding
        ''' still comes from that entry. A malformed address throws UriFormatException.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' The binding comes from the named configuration entry and the address from the argument.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' Unlike the string overload, an EndpointAddress object can carry an endpoint identity
            ' and address headers along with its Uri, and these are used as given when the channel
            ' is built.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration: both binding and address come from code.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' No configuration entry is read on this path, so settings such as timeouts and
            ' message size limits must already be set on the Binding object before it is passed
            ' in.
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Message form: sends the request object as given and returns the whole response.
        ''' EditorBrowsable Advanced only hides it from IntelliSense; it stays callable.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetDistribution(ByVal request As QDasWebService.GetDistributionRequest) As QDasWebService.GetDistributionResponse Implements QDasWebService.IQdas_Web_Service.GetDistribution
            ' The channel is created and opened on first use. After a communication failure the
            ' client is Faulted, and every later call throws until a new instance is made.
            Return MyBase.Channel.GetDistribution(request)
        End Function
        
        ''' <summary>
        ''' Input1 to Input7 are all sent as strings. The two graphics have separate sizes,
        ''' Width/Height and Width2/Height2, and both are returned.
        ''' </summary>
        Public Function GetDistribution(ByVal Handle As Integer, ByVal DistgroupNr As Integer, ByVal DistNr As Integer, ByVal Input1 As String, ByVal Input2 As String, ByVal Input3 As String, ByVal Input4 As String, ByVal Input5 As String, ByVal Input6 As String, ByVal Input7 As String, ByVal Width As Integer, ByVal Height As Integer, ByVal Width2 As Integer, ByVal Height2 As Integer, ByVal OutputFormat As Integer, ByRef GraphicStr As String, ByRef GraphicStr2 As String) As Integer
            ' A new request is built on every call, and each parameter of this overload is copied
            ' into its own field below. No value from an earlier call is reused, and the instance
            ' keeps nothing between calls.
            Dim inValue As QDasWebService.GetDistributionRequest = New QDasWebService.GetDistributionRequest()
            inValue.Handle = Handle
            inValue.DistgroupNr = DistgroupNr
            inValue.DistNr = DistNr
            ' The seven Input strings are copied in order, each to the field of the same number. A
            ' Nothing string is copied as Nothing, because this overload neither checks nor
            ' replaces any argument.
            inValue.Input1 = Input1
            inValue.Input2 = Input2
            inValue.Input3 = Input3
            inValue.Input4 = Input4
            inValue.Input5 = Input5
            inValue.Input6 = Input6
            inValue.Input7 = Input7
            ' The four size values are Integer and sit next to each other. A positional call that
            ' swaps Width with Width2, or Height with Height2, compiles and sends each size in the
            ' other field.
            inValue.Width = Width
            inValue.Height = Height
            inValue.Width2 = Width2
            inValue.Height2 = Height2
            ' OutputFormat is passed as a bare Integer. This proxy holds no list of allowed
            ' formats, so an unknown number reaches the service unchanged, and any rejection can
            ' only come back in Result or as a fault.
            inValue.OutputFormat = OutputFormat
            ' The cast to the interface reaches whichever method carries the Implements clause,
            ' even where that method has a longer public name. If the call throws (WCF raises
            ' FaultException, CommunicationException or TimeoutException), none of the ByRef
            ' outputs below are assigned and they keep the caller's values.
            Dim retVal As QDasWebService.GetDistributionResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetDistribution(inValue)
            ' If the caller passes a property for a ByRef output, VB writes the value back through
            ' the setter after the call returns. If it passes an expression or a literal, VB uses
            ' a temporary and the returned text is lost. This holds for every ByRef output in the
            ' class.
            GraphicStr = retVal.GraphicStr
            GraphicStr2 = retVal.GraphicStr2
            ' Result is passed back unchanged, and the outputs above are copied whatever its
            ' value, so check Result before using them. Every overload below follows this pattern.
            Return retVal.Result
        End Function
        
        ''' <summary>
        ''' Request form of SessionCount. The parameterless overload below reaches it through the
        ''' interface and keeps only Result, so any other member of SessionCountResponse is seen
        ''' only through this form.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SessionCount(ByVal request As QDasWebService.SessionCountRequest) As QDasWebService.SessionCountResponse Implements QDasWebService.IQdas_Web_Service.SessionCount
            Return MyBase.Channel.SessionCount(request)
        End Function
        
        ''' <summary>
        ''' Sends an empty request and needs no handle.
        ''' </summary>
        Public Function SessionCount() As Integer
            ' The request leaves this method with no field set by it. Nothing about the caller or
            ' any session goes out, and every call sends the same empty request.
            Dim inValue As QDasWebService.SessionCountRequest = New QDasWebService.SessionCountRequest()
            Dim retVal As QDasWebService.SessionCountResponse = CType(Me,QDasWebService.IQdas_Web_Service).SessionCount(inValue)
            Return retVal.Result
        End Function
        
        ''' <summary>
        ''' Returns the whole WebConnectResponse, so a caller using this form reads Handle and
        ''' Result from the response object instead of receiving Handle through a ByRef argument.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WebConnect(ByVal request As QDasWebService.WebConnectRequest) As QDasWebService.WebConnectResponse Implements QDasWebService.IQdas_Web_Service.WebConnect
            Return MyBase.Channel.WebConnect(request)
        End Function
        
        ''' <summary>
        ''' The Handle output is the value the other members take as their first argument. It is
        ''' assigned only once the reply arrives.
        ''' </summary>
        Public Function WebConnect(ByVal ModuleID As Integer, ByVal LanguageID As Integer, ByVal UserID As String, ByVal UserPwd As String, ByVal ClientAddress As String, ByRef Handle As Integer) As Integer
            Dim inValue As QDasWebService.WebConnectRequest = New QDasWebService.WebConnectRequest()
            ' ModuleID and LanguageID are sent as plain Integers. SetModule and SetLanguage take
            ' Integers of the same kind together with a Handle, once WebConnect has returned one.
            inValue.ModuleID = ModuleID
            inValue.LanguageID = LanguageID
            inValue.UserID = UserID
            ' UserPwd goes into the request as an ordinary String field. Whether it is protected
            ' in transit is decided only by the binding chosen through the constructor or
            ' configuration; this class adds no encoding of its own.
            inValue.UserPwd = UserPwd
            ' ClientAddress is text supplied by the caller and is not read from the network or the
            ' local machine here, so the service receives whatever string the caller chose.
            inValue.ClientAddress = ClientAddress
            Dim retVal As QDasWebService.WebConnectResponse = CType(Me,QDasWebService.IQdas_Web_Service).WebConnect(inValue)
            ' Worked case: a caller declares Dim h As Integer = 0 and passes h. After a completed
            ' reply, h holds retVal.Handle, and that same h is what WebDisconnect, OpenFile and
            ' the other handle-taking members expect as their first argument.
            Handle = retVal.Handle
            Return retVal.Result
        End Function
        
        ''' <summary>
        ''' Request form of QuickWebConnect. Both Handle and Result of the response stay available
        ''' through the returned object, unlike in the overload below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function QuickWebConnect(ByVal request As QDasWebService.QuickWebConnectRequest) As QDasWebService.QuickWebConnectResponse Implements QDasWebService.IQdas_Web_Service.QuickWebConnect
            Return MyBase.Channel.QuickWebConnect(request)
        End Function
        
        ''' <summary>
        ''' Returns the response's Handle field, not a Result status code as every other overload
        ''' here does. A caller that needs the status must use the request-object form.
        ''' </summary>
        Public Function QuickWebConnect() As Integer
            ' Unlike WebConnect, no user, module, language or client address is set, so this
            ' request carries nothing from the caller.
            Dim inValue As QDasWebService.QuickWebConnectRequest = New QDasWebService.QuickWebConnectRequest()
            Dim retVal As QDasWebService.QuickWebConnectResponse = CType(Me,QDasWebService.IQdas_Web_Service).QuickWebConnect(inValue)
            ' Worked case: with Dim h = client.QuickWebConnect(), h is the handle. Testing h
            ' against a status code, the way the function value of the other overloads is tested,
            ' compares the wrong field.
            Return retVal.Handle
        End Function
        
        ''' <summary>
        ''' Request form of InterActiveWebConnect. The overload below copies Handle out of this
        ''' response the same way WebConnect does.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function InterActiveWebConnect(ByVal request As QDasWebService.InterActiveWebConnectRequest) As QDasWebService.InterActiveWebConnectResponse Implements QDasWebService.IQdas_Web_Service.InterActiveWebConnect
            Return MyBase.Channel.InterActiveWebConnect(request)
        End Function
        
        ''' <summary>
        ''' Returns a Handle like WebConnect, but sends only ClientAddress, with no module, language
        ''' or user values.
        ''' </summary>
        Public Function InterActiveWebConnect(ByVal ClientAddress As String, ByRef Handle As Integer) As Integer
            Dim inValue As QDasWebService.InterActiveWebConnectRequest = New QDasWebService.InterActiveWebConnectRequest()
            ' ClientAddress is the only input. With no user name or password in the request,
            ' nothing sent here can name a user the way WebConnect's request does.
            inValue.ClientAddress = ClientAddress
            Dim retVal As QDasWebService.InterActiveWebConnectResponse = CType(Me,QDasWebService.IQdas_Web_Service).InterActiveWebConnect(inValue)
            ' The Handle returned here is an Integer of the same kind as WebConnect's and can be
            ' passed to any handle-taking member. The class does not record which connect call
            ' produced it.
            Handle = retVal.Handle
            Return retVal.Result
        End Function
        
        ''' <summary>
        ''' The message form has this long public name because WebDisconnect is the name of the
        ''' overload below. Code that wants the message form calls it by this name or casts to
        ''' IQdas_Web_Service.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function QDasWebService_IQdas_Web_Service_WebDisconnect(ByVal request As QDasWebService.WebDisconnectRequest) As QDasWebService.WebDisconnectResponse Implements QDasWebService.IQdas_Web_Service.WebDisconnect
            ' MyBase.Channel is the channel object typed as IQdas_Web_Service, not this class.
            ' This call therefore goes out to the service rather than back into the Implements
            ' method that carries the same interface name.
            Return MyBase.Channel.WebDisconnect(request)
        End Function
        
        ''' <summary>
        ''' Sends only the handle. ClientDisconnect has the same argument shape, so swapping the two
        ''' compiles and calls a different operation.
        ''' </summary>
        Public Function WebDisconnect(ByVal Handle As Integer) As Integer
            Dim inValue As QDasWebService.WebDisconnectRequest = New QDasWebService.WebDisconnectRequest()
            ' Handle is ByVal, so the caller's variable still holds the same number after the
            ' call. Nothing here clears it, and a later call with it is sent unchanged.
            inValue.Handle = Handle
            Dim retVal As QDasWebService.WebDisconnectResponse = CType(Me,QDasWebService.IQdas_Web_Service).WebDisconnect(inValue)
            Return retVal.Result
        End Function
        
        ''' <summary>
        ''' Long public name for the same reason as WebDisconnect: the short name belongs to the
        ''' overload.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function QDasWebService_IQdas_Web_Service_ClientDisconnect(ByVal request As QDasWebService.ClientDisconnectRequest) As QDasWebService.ClientDisconnectResponse Implements QDasWebService.IQdas_Web_Service.ClientDisconnect
            Return MyBase.Channel.ClientDisconnect(request)
        End Function
        
        ''' <summary>
        ''' Same single-handle shape as WebDisconnect.
        ''' </summary>
        Public Function ClientDisconnect(ByVal Handle As Integer) As Integer
            Dim inValue As QDasWebService.ClientDisconnectRequest = New QDasWebService.ClientDisconnectRequest()
            ' Passing a Handle already given to WebDisconnect compiles and is sent as is, because
            ' the class keeps no record of closed or open handles that could refuse it.
            inValue.Handle = Handle
            Dim retVal As QDasWebService.ClientDisconnectResponse = CType(Me,QDasWebService.IQdas_Web_Service).ClientDisconnect(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function OpenFile(ByVal request As QDasWebService.OpenFileRequest) As QDasWebService.OpenFileResponse Implements QDasWebService.IQdas_Web_Service.OpenFile
            ' Request form of OpenFile. The overload below returns only Result from this response.
            Return MyBase.Channel.OpenFile(request)
        End Function
        
        ''' <summary>
        ''' The file name is sent only as text, and this proxy does not touch the local file system.
        ''' The path is interpreted by the service, not on this machine.
        ''' </summary>
        Public Function OpenFile(ByVal Handle As Integer, ByVal filename As String) As Integer
            Dim inValue As QDasWebService.OpenFileRequest = New QDasWebService.OpenFileRequest()
            inValue.Handle = Handle
            ' The file name is copied as text, with its separators and case as given. A path built
            ' with Path.Combine on this machine carries this machine's separator character.
            inValue.filename = filename
            Dim retVal As QDasWebService.OpenFileResponse = CType(Me,QDasWebService.IQdas_Web_Service).OpenFile(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SaveToFile(ByVal request As QDasWebService.SaveToFileRequest) As QDasWebService.SaveToFileResponse Implements QDasWebService.IQdas_Web_Service.SaveToFile
            Return MyBase.Channel.SaveToFile(request)
        End Function
        
        ''' <summary>
        ''' As with OpenFile, the name is only sent; nothing is written locally.
        ''' </summary>
        Public Function SaveToFile(ByVal Handle As Integer, ByVal Filename As String) As Integer
            Dim inValue As QDasWebService.SaveToFileRequest = New QDasWebService.SaveToFileRequest()
            inValue.Handle = Handle
            ' The argument is named Filename here and filename in OpenFile. VB names are not
            ' case-sensitive, so a named argument written either way binds in both overloads.
            inValue.Filename = Filename
            Dim retVal As QDasWebService.SaveToFileResponse = CType(Me,QDasWebService.IQdas_Web_Service).SaveToFile(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetStatResult(ByVal request As QDasWebService.GetStatResultRequest) As QDasWebService.GetStatResultResponse Implements QDasWebService.IQdas_Web_Service.GetStatResult
            Return MyBase.Channel.GetStatResult(request)
        End Function
        
        ''' <summary>
        ''' bTransformation is a Byte here, while GetStatResultEx takes TransformationType as
        ''' Integer and GetSingleValueEx takes Transformation as Boolean. The three are not
        ''' interchangeable.
        ''' </summary>
        Public Function GetStatResult(ByVal Handle As Integer, ByVal ResultKey As Integer, ByVal Part_Nr As Integer, ByVal Char_Nr As Integer, ByVal bTransformation As Byte, ByRef StatResult_str As String, ByRef StatResult_dbl As Double) As Integer
            Dim inValue As QDasWebService.GetStatResultRequest = New QDasWebService.GetStatResultRequest()
            inValue.Handle = Handle
            inValue.ResultKey = ResultKey
            inValue.Part_Nr = Part_Nr
            inValue.Char_Nr = Char_Nr
            ' bTransformation is a Byte. A literal such as 1 converts on its own, but an Integer
            ' variable needs CByte under Option Strict. CByte throws OverflowException for any
            ' value outside 0 to 255, and it does so before any request is sent.
            inValue.bTransformation = bTransformation
            Dim retVal As QDasWebService.GetStatResultResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetStatResult(inValue)
            ' StatResult_str and StatResult_dbl are copied from two separate response fields. This
            ' proxy never derives one from the other or checks that they agree.
            StatResult_str = retVal.StatResult_str
            StatResult_dbl = retVal.StatResult_dbl
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetStatResultEx(ByVal request As QDasWebService.GetStatResultExRequest) As QDasWebService.GetStatResultExResponse Implements QDasWebService.IQdas_Web_Service.GetStatResultEx
            Return MyBase.Channel.GetStatResultEx(request)
        End Function
        
        ''' <summary>
        ''' reserve1 and reserve2 are passed through unchanged. OutputCount comes back alongside
        ''' five string and five double slots.
        ''' </summary>
        Public Function GetStatResultEx(ByVal Handle As Integer, ByVal ResultKey As Integer, ByVal ResultSubKey As Integer, ByVal Part_Nr As Integer, ByVal Char_Nr As Integer, ByVal Group_Nr As Integer, ByVal OutputType As Integer, ByVal TransformationType As Integer, ByVal reserve1 As Integer, ByVal reserve2 As Integer, ByRef StatResult_str1 As String, ByRef StatResult_str2 As String, ByRef StatResult_str3 As String, ByRef StatResult_str4 As String, ByRef StatResult_str5 As String, ByRef OutputCount As Integer, ByRef StatResult_dbl1 As Double, ByRef StatResult_dbl2 As Double, ByRef StatResult_dbl3 As Double, ByRef StatResult_dbl4 As Double, ByRef StatResult_dbl5 As Double) As Integer
            Dim inValue As QDasWebService.GetStatResultExRequest = New QDasWebService.GetStatResultExRequest()
            inValue.Handle = Handle
            inValue.ResultKey = ResultKey
            ' ResultSubKey, Group_Nr and OutputType have no counterpart in GetStatResult's
            ' request, so among the stat-result members a group can be named only through this
            ' overload.
            inValue.ResultSubKey = ResultSubKey
            inValue.Part_Nr = Part_Nr
            inValue.Char_Nr = Char_Nr
            inValue.Group_Nr = Group_Nr
            inValue.OutputType = OutputType
            ' TransformationType is a full Integer, while GetStatResult's bTransformation is a
            ' Byte. A value above 255 that fits here would overflow in CByte there.
            inValue.TransformationType = TransformationType
            inValue.reserve1 = reserve1
            inValue.reserve2 = reserve2
            Dim retVal As QDasWebService.GetStatResultExResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetStatResultEx(inValue)
            ' All five string and all five double slots are copied regardless of OutputCount, so
            ' slots past the count hold whatever the response carried.
            StatResult_str1 = retVal.StatResult_str1
            StatResult_str2 = retVal.StatResult_str2
            StatResult_str3 = retVal.StatResult_str3
            StatResult_str4 = retVal.StatResult_str4
            StatResult_str5 = retVal.StatResult_str5
            ' OutputCount is copied between the string and the double slots. The order of these
            ' assignments does not matter, since each reads a different field of the same finished
            ' response. Worked case: with OutputCount 3, str4, str5, dbl4 and dbl5 are still
            ' overwritten, so the caller's earlier values in them do not survive.
            OutputCount = retVal.OutputCount
            StatResult_dbl1 = retVal.StatResult_dbl1
            StatResult_dbl2 = retVal.StatResult_dbl2
            StatResult_dbl3 = retVal.StatResult_dbl3
            StatResult_dbl4 = retVal.StatResult_dbl4
            StatResult_dbl5 = retVal.StatResult_dbl5
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetSingleValueEx(ByVal request As QDasWebService.GetSingleValueExRequest) As QDasWebService.GetSingleValueExResponse Implements QDasWebService.IQdas_Web_Service.GetSingleValueEx
            Return MyBase.Channel.GetSingleValueEx(request)
        End Function
        
        ''' <summary>
        ''' The gc_ values, Value_sp_nr and the reserved fields are passed through unchanged.
        ''' Transformation is a Boolean here.
        ''' </summary>
        Public Function GetSingleValueEx(ByVal Handle As Integer, ByVal Part_Nr As Integer, ByVal Char_Nr As Integer, ByVal ResultKey As Integer, ByVal ResultSubKey As Integer, ByVal reserved1 As Integer, ByVal reserved2 As Integer, ByVal OutputType As Integer, ByVal Transformation As Boolean, ByVal Sorted As Boolean, ByVal Value_sp_nr As Integer, ByVal gc_n As Integer, ByVal gc_r As Integer, ByVal gc_k As Integer, ByVal gc_l As Integer, ByRef Result_str As String, ByRef Result_dbl As Double) As Integer
            Dim inValue As QDasWebService.GetSingleValueExRequest = New QDasWebService.GetSingleValueExRequest()
            inValue.Handle = Handle
            inValue.Part_Nr = Part_Nr
            inValue.Char_Nr = Char_Nr
            inValue.ResultKey = ResultKey
            inValue.ResultSubKey = ResultSubKey
            ' reserved1 and reserved2 sit between ResultSubKey and OutputType. A positional call
            ' that puts OutputType one slot early sends it as reserved2 and compiles.
            inValue.reserved1 = reserved1
            inValue.reserved2 = reserved2
            inValue.OutputType = OutputType
            ' Transformation and Sorted are adjacent Booleans, so swapping them in a positional
            ' call compiles and sends each flag in the other field.
            inValue.Transformation = Transformation
            inValue.Sorted = Sorted
            inValue.Value_sp_nr = Value_sp_nr
            ' gc_n, gc_r, gc_k and gc_l are four adjacent Integers after Value_sp_nr, so the
            ' compiler does not check their order in a positional call. Named arguments keep each
            ' one in its field.
            inValue.gc_n = gc_n
            inValue.gc_r = gc_r
            inValue.gc_k = gc_k
            inValue.gc_l = gc_l
            Dim retVal As QDasWebService.GetSingleValueExResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetSingleValueEx(inValue)
            Result_str = retVal.Result_str
            Result_dbl = retVal.Result_dbl
            Return retVal.Result
        End Function
        
        ''' <summary>
        ''' Long public name because EvaluateAllChars is the name of the overload below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function QDasWebService_IQdas_Web_Service_EvaluateAllChars(ByVal request As QDasWebService.EvaluateAllCharsRequest) As QDasWebService.EvaluateAllCharsResponse Implements QDasWebService.IQdas_Web_Service.EvaluateAllChars
            ' A request built elsewhere and handed to this form is sent as that object. The
            ' overload below always builds a fresh one holding only Handle.
            Return MyBase.Channel.EvaluateAllChars(request)
        End Function
        
        ''' <summary>
        ''' Sends only the handle; EvaluateChar takes part, char and SPC options.
        ''' </summary>
        Public Function EvaluateAllChars(ByVal Handle As Integer) As Integer
            Dim inValue As QDasWebService.EvaluateAllCharsRequest = New QDasWebService.EvaluateAllCharsRequest()
            ' Only Handle is set, so this request names no part or characteristic to evaluate.
            inValue.Handle = Handle
            Dim retVal As QDasWebService.EvaluateAllCharsResponse = CType(Me,QDasWebService.IQdas_Web_Service).EvaluateAllChars(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EvaluateChar(ByVal request As QDasWebService.EvaluateCharRequest) As QDasWebService.EvaluateCharResponse Implements QDasWebService.IQdas_Web_Service.EvaluateChar
            Return MyBase.Channel.EvaluateChar(request)
        End Function
        
        ''' <summary>
        ''' Reserve1 and Reserve2 are passed through unchanged.
        ''' </summary>
        Public Function EvaluateChar(ByVal Handle As Integer, ByVal Part_Nr As Integer, ByVal Char_Nr As Integer, ByVal SPCEvaluation As Boolean, ByVal Reserve1 As Integer, ByVal Reserve2 As Integer) As Integer
            Dim inValue As QDasWebService.EvaluateCharRequest = New QDasWebService.EvaluateCharRequest()
            ' This request carries Part_Nr, Char_Nr and the SPCEvaluation flag, while
            ' EvaluateAllChars carries only Handle, so the two cannot stand in for each other by
            ' argument count.
            inValue.Handle = Handle
            inValue.Part_Nr = Part_Nr
            inValue.Char_Nr = Char_Nr
            inValue.SPCEvaluation = SPCEvaluation
            inValue.Reserve1 = Reserve1
            inValue.Reserve2 = Reserve2
            Dim retVal As QDasWebService.EvaluateCharResponse = CType(Me,QDasWebService.IQdas_Web_Service).EvaluateChar(inValue)
            Return retVal.Result
        End Function
        
        ''' <summary>
        ''' Long public name because SaveToDB is the name of the overload below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function QDasWebService_IQdas_Web_Service_SaveToDB(ByVal request As QDasWebService.SaveToDBRequest) As QDasWebService.SaveToDBResponse Implements QDasWebService.IQdas_Web_Service.SaveToDB
            Return MyBase.Channel.SaveToDB(request)
        End Function
        
        ''' <summary>
        ''' Sends only the handle. SaveChangesToDB has the same shape and differs only in the
        ''' operation called.
        ''' </summary>
        Public Function SaveToDB(ByVal Handle As Integer) As Integer
            Dim inValue As QDasWebService.SaveToDBRequest = New QDasWebService.SaveToDBRequest()
            ' Only Handle is sent. This request names no part, characteristic or file, so what
            ' gets written is not selected by anything the caller passes here.
            inValue.Handle = Handle
            Dim retVal As QDasWebService.SaveToDBResponse = CType(Me,QDasWebService.IQdas_Web_Service).SaveToDB(inValue)
            Return retVal.Result
        End Function
        
        ''' <summary>
        ''' Long public name because SaveChangesToDB is the name of the overload below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function QDasWebService_IQdas_Web_Service_SaveChangesToDB(ByVal request As QDasWebService.SaveChangesToDBRequest) As QDasWebService.SaveChangesToDBResponse Implements QDasWebService.IQdas_Web_Service.SaveChangesToDB
            Return MyBase.Channel.SaveChangesToDB(request)
        End Function
        
        ''' <summary>
        ''' Same single-handle shape as SaveToDB.
        ''' </summary>
        Public Function SaveChangesToDB(ByVal Handle As Integer) As Integer
            Dim inValue As QDasWebService.SaveChangesToDBRequest = New QDasWebService.SaveChangesToDBRequest()
            ' As with SaveToDB, the request holds Handle alone. The class keeps no flag telling
            ' whether anything changed since the last save, so the call is sent whenever it is
            ' made.
            inValue.Handle = Handle
            Dim retVal As QDasWebService.SaveChangesToDBResponse = CType(Me,QDasWebService.IQdas_Web_Service).SaveChangesToDB(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SetModule(ByVal request As QDasWebService.SetModuleRequest) As QDasWebService.SetModuleResponse Implements QDasWebService.IQdas_Web_Service.SetModule
            Return MyBase.Channel.SetModule(request)
        End Function
        
        ''' <summary>
        ''' Module is bracketed because it is a Visual Basic keyword; after the dot in
        ''' inValue.Module no brackets are needed.
        ''' </summary>
        Public Function SetModule(ByVal Handle As Integer, ByVal [Module] As Integer) As Integer
            Dim inValue As QDasWebService.SetModuleRequest = New QDasWebService.SetModuleRequest()
            inValue.Handle = Handle
            inValue.Module = [Module]
            Dim retVal As QDasWebService.SetModuleResponse = CType(Me,QDasWebService.IQdas_Web_Service).SetModule(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SetLanguage(ByVal request As QDasWebService.SetLanguageRequest) As QDasWebService.SetLanguageResponse Implements QDasWebService.IQdas_Web_Service.SetLanguage
            Return MyBase.Channel.SetLanguage(request)
        End Function
        
        ''' <summary>
        ''' Language is sent as an Integer. The language walk returns such numbers as its language
        ''' output.
        ''' </summary>
        Public Function SetLanguage(ByVal Handle As Integer, ByVal Language As Integer) As Integer
            Dim inValue As QDasWebService.SetLanguageRequest = New QDasWebService.SetLanguageRequest()
            inValue.Handle = Handle
            ' No check ties Language to a value from the language walk. Any Integer, such as 0 or
            ' -1, is sent as given.
            inValue.Language = Language
            Dim retVal As QDasWebService.SetLanguageResponse = CType(Me,QDasWebService.IQdas_Web_Service).SetLanguage(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SetEvaluationStrategy(ByVal request As QDasWebService.SetEvaluationStrategyRequest) As QDasWebService.SetEvaluationStrategyResponse Implements QDasWebService.IQdas_Web_Service.SetEvaluationStrategy
            Return MyBase.Channel.SetEvaluationStrategy(request)
        End Function
        
        ''' <summary>
        ''' Study and StratNr are sent as given. GetFirstEvaluationStrategy lists StratNr values for
        ''' a Modul and Study.
        ''' </summary>
        Public Function SetEvaluationStrategy(ByVal Handle As Integer, ByVal Study As Integer, ByVal StratNr As Integer) As Integer
            Dim inValue As QDasWebService.SetEvaluationStrategyRequest = New QDasWebService.SetEvaluationStrategyRequest()
            inValue.Handle = Handle
            ' Study comes before StratNr. Both are Integer, so a positional call that swaps them
            ' compiles and sends the strategy number as the study.
            inValue.Study = Study
            inValue.StratNr = StratNr
            Dim retVal As QDasWebService.SetEvaluationStrategyResponse = CType(Me,QDasWebService.IQdas_Web_Service).SetEvaluationStrategy(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function QsstatVersion(ByVal request As QDasWebService.QsstatVersionRequest) As QDasWebService.QsstatVersionResponse Implements QDasWebService.IQdas_Web_Service.QsstatVersion
            Return MyBase.Channel.QsstatVersion(request)
        End Function
        
        ''' <summary>
        ''' The version comes back as a String in VersionNr, separate from Result.
        ''' </summary>
        Public Function QsstatVersion(ByVal Handle As Integer, ByRef VersionNr As String) As Integer
            Dim inValue As QDasWebService.QsstatVersionRequest = New QDasWebService.QsstatVersionRequest()
            inValue.Handle = Handle
            Dim retVal As QDasWebService.QsstatVersionResponse = CType(Me,QDasWebService.IQdas_Web_Service).QsstatVersion(inValue)
            ' VersionNr is a String, so a caller comparing versions must parse it. Comparing the
            ' text directly puts "10" before "9".
            VersionNr = retVal.VersionNr
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetGlobalInfo(ByVal request As QDasWebService.GetGlobalInfoRequest) As QDasWebService.GetGlobalInfoResponse Implements QDasWebService.IQdas_Web_Service.GetGlobalInfo
            Return MyBase.Channel.GetGlobalInfo(request)
        End Function
        
        ''' <summary>
        ''' Two integers come back, ret through ByRef and Result as the return value. They are
        ''' separate fields of the response.
        ''' </summary>
        Public Function GetGlobalInfo(ByVal Handle As Integer, ByVal Part_Nr As Integer, ByVal Char_Nr As Integer, ByVal Op_Code As Integer, ByRef ret As Integer) As Integer
            Dim inValue As QDasWebService.GetGlobalInfoRequest = New QDasWebService.GetGlobalInfoRequest()
            inValue.Handle = Handle
            inValue.Part_Nr = Part_Nr
            inValue.Char_Nr = Char_Nr
            ' Op_Code is sent as a bare Integer next to Part_Nr and Char_Nr. All three are
            ' Integer, so a positional swap among them compiles.
            inValue.Op_Code = Op_Code
            Dim retVal As QDasWebService.GetGlobalInfoResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetGlobalInfo(inValue)
            ret = retVal.ret
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetGraphicPages(ByVal request As QDasWebService.GetGraphicPagesRequest) As QDasWebService.GetGraphicPagesResponse Implements QDasWebService.IQdas_Web_Service.GetGraphicPages
            Return MyBase.Channel.GetGraphicPages(request)
        End Function
        
        ''' <summary>
        ''' Per-axis order is part, group, char, value, count, and NrOfColumns/NrOfRows precede
        ''' Width/Height, unlike GetGraphicExt. The three page outputs are assigned only once the
        ''' reply arrives.
        ''' </summary>
        Public Function GetGraphicPages(ByVal Handle As Integer, ByVal GraphicNr As Integer, ByVal GraphicSubNr As Integer, ByVal PartNr_x As Integer, ByVal GroupNr_x As Integer, ByVal CharNr_x As Integer, ByVal ValueNr_x As Integer, ByVal NrOfValues_x As Integer, ByVal PartNr_y As Integer, ByVal GroupNr_y As Integer, ByVal CharNr_y As Integer, ByVal ValueNr_y As Integer, ByVal NrOfValues_y As Integer, ByVal NrOfColumns As Integer, ByVal NrOfRows As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal ConfigID As Integer, ByRef NrOfPages As Integer, ByRef BlocksPerPage_X As Integer, ByRef BlocksPerPage_Y As Integer) As Integer
            Dim inValue As QDasWebService.GetGraphicPagesRequest = New QDasWebService.GetGraphicPagesRequest()
            inValue.Handle = Handle
            inValue.GraphicNr = GraphicNr
            inValue.GraphicSubNr = GraphicSubNr
            ' Worked case: PartNr_x = 1, GroupNr_x = 0, CharNr_x = 2 are sent as exactly those
            ' numbers. Nothing here substitutes a default for 0 or checks the y selectors against
            ' the x ones.
            inValue.PartNr_x = PartNr_x
            inValue.GroupNr_x = GroupNr_x
            inValue.CharNr_x = CharNr_x
            inValue.ValueNr_x = ValueNr_x
            inValue.NrOfValues_x = NrOfValues_x
            inValue.PartNr_y = PartNr_y
            inValue.GroupNr_y = GroupNr_y
            inValue.CharNr_y = CharNr_y
            inValue.ValueNr_y = ValueNr_y
            inValue.NrOfValues_y = NrOfValues_y
            ' Worked case: the values (3, 2, 800, 600) meant as columns, rows, width and height go
            ' in correctly here. Typed in that order into GetGraphicExt, they arrive as Width 3,
            ' Height 2, NrOfColumns 800 and NrOfRows 600.
            inValue.NrOfColumns = NrOfColumns
            inValue.NrOfRows = NrOfRows
            inValue.Width = Width
            inValue.Height = Height
            ' ConfigID is the last input before the three outputs, so the first ByRef argument of
            ' a positional call is NrOfPages.
            inValue.ConfigID = ConfigID
            Dim retVal As QDasWebService.GetGraphicPagesResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetGraphicPages(inValue)
            ' NrOfPages, BlocksPerPage_X and BlocksPerPage_Y are written in that order from one
            ' finished response. GetGraphicExt2, GetGraphicExt3, GetGraphicAndInfo and
            ' GetGraphArray take PageBlockStart inputs and report block counts of their own.
            NrOfPages = retVal.NrOfPages
            BlocksPerPage_X = retVal.BlocksPerPage_X
            BlocksPerPage_Y = retVal.BlocksPerPage_Y
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetGraphic(ByVal request As QDasWebService.GetGraphicRequest) As QDasWebService.GetGraphicResponse Implements QDasWebService.IQdas_Web_Service.GetGraphic
            Return MyBase.Channel.GetGraphic(request)
        End Function
        
        ''' <summary>
        ''' Takes one part and char with a fixed size, and no sub number or output format.
        ''' </summary>
        Public Function GetGraphic(ByVal Handle As Integer, ByVal Graphic_Nr As Integer, ByVal Part_Nr As Integer, ByVal Char_Nr As Integer, ByVal Width As Integer, ByVal Height As Integer, ByRef GraphicStr As String) As Integer
            Dim inValue As QDasWebService.GetGraphicRequest = New QDasWebService.GetGraphicRequest()
            inValue.Handle = Handle
            inValue.Graphic_Nr = Graphic_Nr
            inValue.Part_Nr = Part_Nr
            inValue.Char_Nr = Char_Nr
            ' Width and Height are the last inputs, and GraphicStr is the only output besides
            ' Result, so this overload reports no page or block counts.
            inValue.Width = Width
            inValue.Height = Height
            Dim retVal As QDasWebService.GetGraphicResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetGraphic(inValue)
            GraphicStr = retVal.GraphicStr
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetGraphic2(ByVal request As QDasWebService.GetGraphic2Request) As QDasWebService.GetGraphic2Response Implements QDasWebService.IQdas_Web_Service.GetGraphic2
            Return MyBase.Channel.GetGraphic2(request)
        End Function
        
        ''' <summary>
        ''' Adds GraphicSubNr and returns GrafiktransferInfo next to the graphic.
        ''' </summary>
        Public Function GetGraphic2(ByVal Handle As Integer, ByVal Graphic_Nr As Integer, ByVal GraphicSubNr As Integer, ByVal Part_Nr As Integer, ByVal Char_Nr As Integer, ByVal Width As Integer, ByVal Height As Integer, ByRef GraphicStr As String, ByRef GrafiktransferInfo As String) As Integer
            Dim inValue As QDasWebService.GetGraphic2Request = New QDasWebService.GetGraphic2Request()
            inValue.Handle = Handle
            inValue.Graphic_Nr = Graphic_Nr
            ' GraphicSubNr is inserted after Graphic_Nr, so a call moved over from GetGraphic
            ' needs it added in that position. Adding it anywhere else still compiles, since every
            ' neighbour is Integer.
            inValue.GraphicSubNr = GraphicSubNr
            inValue.Part_Nr = Part_Nr
            inValue.Char_Nr = Char_Nr
            inValue.Width = Width
            inValue.Height = Height
            Dim retVal As QDasWebService.GetGraphic2Response = CType(Me,QDasWebService.IQdas_Web_Service).GetGraphic2(inValue)
            GraphicStr = retVal.GraphicStr
            ' GrafiktransferInfo is a separate String output. GetGraphicAndInfo and
            ' GetNodeBenchmark return a field of the same name.
            GrafiktransferInfo = retVal.GrafiktransferInfo
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetGraphicExt(ByVal request As QDasWebService.GetGraphicExtRequest) As QDasWebService.GetGraphicExtResponse Implements QDasWebService.IQdas_Web_Service.GetGraphicExt
            Return MyBase.Channel.GetGraphicExt(request)
        End Function
        
        ''' <summary>
        ''' Per-axis order here is part, char, value, count, group, and Width and Height come before
        ''' NrOfColumns and NrOfRows. GetGraphicExt2 and GetGraphicPages put group second and
        ''' columns/rows before Width/Height. All of these are Integer, so positional calls copied
        ''' between the overloads compile and silently swap values; named arguments avoid this.
        ''' </summary>
        Public Function GetGraphicExt(ByVal Handle As Integer, ByVal GraphicNr As Integer, ByVal GraphicSubNr As Integer, ByVal PartNr_x As Integer, ByVal CharNr_x As Integer, ByVal ValueNr_x As Integer, ByVal NrOfValues_x As Integer, ByVal GroupNr_x As Integer, ByVal PartNr_y As Integer, ByVal CharNr_y As Integer, ByVal ValueNr_y As Integer, ByVal NrOfValues_y As Integer, ByVal GroupNr_y As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal NrOfColumns As Integer, ByVal NrOfRows As Integer, ByVal ConfigID As Integer, ByVal OutputFormat As Integer, ByRef GraphicStr As String) As Integer
            Dim inValue As QDasWebService.GetGraphicExtRequest = New QDasWebService.GetGraphicExtRequest()
            inValue.Handle = Handle
            inValue.GraphicNr = GraphicNr
            inValue.GraphicSubNr = GraphicSubNr
            ' Worked case of the order difference: a call written for GetGraphicExt2 as (h, g, s,
            ' part, group, char, value, count, ...) and pasted here sends group as CharNr_x, char
            ' as ValueNr_x, value as NrOfValues_x and count as GroupNr_x, all without a compile
            ' error.
            inValue.PartNr_x = PartNr_x
            inValue.CharNr_x = CharNr_x
            inValue.ValueNr_x = ValueNr_x
            inValue.NrOfValues_x = NrOfValues_x
            inValue.GroupNr_x = GroupNr_x
            inValue.PartNr_y = PartNr_y
            inValue.CharNr_y = CharNr_y
            inValue.ValueNr_y = ValueNr_y
            inValue.NrOfValues_y = NrOfValues_y
            inValue.GroupNr_y = GroupNr_y
            inValue.Width = Width
            inValue.Height = Height
            inValue.NrOfColumns = NrOfColumns
            inValue.NrOfRows = NrOfRows
            inValue.ConfigID = ConfigID
            ' OutputFormat is the last input and GraphicStr the only ByRef output, so this
            ' overload returns no block counts, unlike GetGraphicExt2.
            inValue.OutputFormat = OutputFormat
            Dim retVal As QDasWebService.GetGraphicExtResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetGraphicExt(inValue)
            GraphicStr = retVal.GraphicStr
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetGraphicExt2(ByVal request As QDasWebService.GetGraphicExt2Request) As QDasWebService.GetGraphicExt2Response Implements QDasWebService.IQdas_Web_Service.GetGraphicExt2
            Return MyBase.Channel.GetGraphicExt2(request)
        End Function
        
        ''' <summary>
        ''' Per-axis order is part, group, char, value, count, and NrOfColumns/NrOfRows come before
        ''' Width/Height. This differs from GetGraphicExt and GetGraphicExt4, and a positional
        ''' mix-up still compiles because every value is Integer.
        ''' </summary>
        Public Function GetGraphicExt2(ByVal Handle As Integer, ByVal GraphicNr As Integer, ByVal GraphicSubNr As Integer, ByVal PartNr_x As Integer, ByVal GroupNr_x As Integer, ByVal CharNr_x As Integer, ByVal ValueNr_x As Integer, ByVal NrOfValues_x As Integer, ByVal PartNr_y As Integer, ByVal GroupNr_y As Integer, ByVal CharNr_y As Integer, ByVal ValueNr_y As Integer, ByVal NrOfValues_y As Integer, ByVal PartNr_MarkStart As Integer, ByVal GroupNr_MarkStart As Integer, ByVal CharNr_MarkStart As Integer, ByVal ValueNr_MarkStart As Integer, ByVal PartNr_MarkEnd As Integer, ByVal GroupNr_MarkEnd As Integer, ByVal CharNr_MarkEnd As Integer, ByVal ValueNr_MarkEnd As Integer, ByVal NrOfColumns As Integer, ByVal NrOfRows As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal ConfigID As Integer, ByVal PageBlockStart_X As Integer, ByVal PageBlockStart_Y As Integer, ByVal OutputFormat As Integer, ByRef NrOfBlocksInPage_X As Integer, ByRef NrOfBlocksInPage_Y As Integer, ByRef GraphicStr As String) As Integer
            Dim inValue As QDasWebService.GetGraphicExt2Request = New QDasWebService.GetGraphicExt2Request()
            inValue.Handle = Handle
            inValue.GraphicNr = GraphicNr
            inValue.GraphicSubNr = GraphicSubNr
            inValue.PartNr_x = PartNr_x
            inValue.GroupNr_x = GroupNr_x
            inValue.CharNr_x = CharNr_x
            inValue.ValueNr_x = ValueNr_x
            inValue.NrOfValues_x = NrOfValues_x
            inValue.PartNr_y = PartNr_y
            inValue.GroupNr_y = GroupNr_y
            inValue.CharNr_y = CharNr_y
            inValue.ValueNr_y = ValueNr_y
            inValue.NrOfValues_y = NrOfValues_y
            ' The mark range is four Integers for its start and four for its end, each in part,
            ' group, char, value order. Nothing here checks that the start lies before the end or
            ' inside the x and y selection.
            inValue.PartNr_MarkStart = PartNr_MarkStart
            inValue.GroupNr_MarkStart = GroupNr_MarkStart
            inValue.CharNr_MarkStart = CharNr_MarkStart
            inValue.ValueNr_MarkStart = ValueNr_MarkStart
            inValue.PartNr_MarkEnd = PartNr_MarkEnd
            inValue.GroupNr_MarkEnd = GroupNr_MarkEnd
            inValue.CharNr_MarkEnd = CharNr_MarkEnd
            inValue.ValueNr_MarkEnd = ValueNr_MarkEnd
            inValue.NrOfColumns = NrOfColumns
            inValue.NrOfRows = NrOfRows
            inValue.Width = Width
            inValue.Height = Height
            inValue.ConfigID = ConfigID
            ' PageBlockStart_X and PageBlockStart_Y follow ConfigID and come before OutputFormat.
            ' They are sent as given, with no check against block counts an earlier call returned.
            inValue.PageBlockStart_X = PageBlockStart_X
            inValue.PageBlockStart_Y = PageBlockStart_Y
            inValue.OutputFormat = OutputFormat
            Dim retVal As QDasWebService.GetGraphicExt2Response = CType(Me,QDasWebService.IQdas_Web_Service).GetGraphicExt2(inValue)
            ' NrOfBlocksInPage_X and NrOfBlocksInPage_Y are written before GraphicStr. All three
            ' come from the one finished response, so they always describe the same reply.
            NrOfBlocksInPage_X = retVal.NrOfBlocksInPage_X
            NrOfBlocksInPage_Y = retVal.NrOfBlocksInPage_Y
            GraphicStr = retVal.GraphicStr
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetGraphicExt3(ByVal request As QDasWebService.GetGraphicExt3Request) As QDasWebService.GetGraphicExt3Response Implements QDasWebService.IQdas_Web_Service.GetGraphicExt3
            Return MyBase.Channel.GetGraphicExt3(request)
        End Function
        
        ''' <summary>
        ''' Unlike GetGraphicExt2, the x and y selectors (part, group, char, value, count) are
        ''' String here, while the mark range and layout values stay Integer, so numeric selectors
        ''' must be turned into text first. Handle_Mark is sent separately from Handle.
        ''' </summary>
        Public Function GetGraphicExt3(ByVal Handle As Integer, ByVal GraphicNr As Integer, ByVal GraphicSubNr As Integer, ByVal PartNr_x As String, ByVal GroupNr_x As String, ByVal CharNr_x As String, ByVal ValueNr_x As String, ByVal NrOfValues_x As String, ByVal PartNr_y As String, ByVal GroupNr_y As String, ByVal CharNr_y As String, ByVal ValueNr_y As String, ByVal NrOfValues_y As String, ByVal Handle_Mark As Integer, ByVal PartNr_MarkStart As Integer, ByVal GroupNr_MarkStart As Integer, ByVal CharNr_MarkStart As Integer, ByVal ValueNr_MarkStart As Integer, ByVal PartNr_MarkEnd As Integer, ByVal GroupNr_MarkEnd As Integer, ByVal CharNr_MarkEnd As Integer, ByVal ValueNr_MarkEnd As Integer, ByVal NrOfColumns As Integer, ByVal NrOfRows As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal ConfigID As Integer, ByVal PageBlockStart_X As Integer, ByVal PageBlockStart_Y As Integer, ByVal OutputFormat As Integer, ByRef NrOfBlocksInPage_X As Integer, ByRef NrOfBlocksInPage_Y As Integer, ByRef GraphicStr As String) As Integer
            Dim inValue As QDasWebService.GetGraphicExt3Request = New QDasWebService.GetGraphicExt3Request()
            inValue.Handle = Handle
            inValue.GraphicNr = GraphicNr
            inValue.GraphicSubNr = GraphicSubNr
            ' Worked case: to select part 3, pass "3" or CStr(3). Under Option Strict an Integer
            ' variable is not converted to String implicitly, so the call does not compile until
            ' the conversion is written.
            inValue.PartNr_x = PartNr_x
            inValue.GroupNr_x = GroupNr_x
            inValue.CharNr_x = CharNr_x
            inValue.ValueNr_x = ValueNr_x
            inValue.NrOfValues_x = NrOfValues_x
            inValue.PartNr_y = PartNr_y
            inValue.GroupNr_y = GroupNr_y
            inValue.CharNr_y = CharNr_y
            inValue.ValueNr_y = ValueNr_y
            inValue.NrOfValues_y = NrOfValues_y
            ' Handle_Mark is an Integer like Handle, so passing the session Handle in both places,
            ' or swapping the two, compiles. Each is sent as given.
            inValue.Handle_Mark = Handle_Mark
            inValue.PartNr_MarkStart = PartNr_MarkStart
            inValue.GroupNr_MarkStart = GroupNr_MarkStart
            inValue.CharNr_MarkStart = CharNr_MarkStart
            inValue.ValueNr_MarkStart = ValueNr_MarkStart
            inValue.PartNr_MarkEnd = PartNr_MarkEnd
            inValue.GroupNr_MarkEnd = GroupNr_MarkEnd
            inValue.CharNr_MarkEnd = CharNr_MarkEnd
            inValue.ValueNr_MarkEnd = ValueNr_MarkEnd
            inValue.NrOfColumns = NrOfColumns
            inValue.NrOfRows = NrOfRows
            inValue.Width = Width
            inValue.Height = Height
            inValue.ConfigID = ConfigID
            inValue.PageBlockStart_X = PageBlockStart_X
            inValue.PageBlockStart_Y = PageBlockStart_Y
            inValue.OutputFormat = OutputFormat
            Dim retVal As QDasWebService.GetGraphicExt3Response = CType(Me,QDasWebService.IQdas_Web_Service).GetGraphicExt3(inValue)
            NrOfBlocksInPage_X = retVal.NrOfBlocksInPage_X
            NrOfBlocksInPage_Y = retVal.NrOfBlocksInPage_Y
            GraphicStr = retVal.GraphicStr
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetGraphicExt4(ByVal request As QDasWebService.GetGraphicExt4Request) As QDasWebService.GetGraphicExt4Response Implements QDasWebService.IQdas_Web_Service.GetGraphicExt4
            Return MyBase.Channel.GetGraphicExt4(request)
        End Function
        
        ''' <summary>
        ''' Takes the same parameter order as GetGraphicExt, not GetGraphicExt2.
        ''' </summary>
        Public Function GetGraphicExt4(ByVal Handle As Integer, ByVal GraphicNr As Integer, ByVal GraphicSubNr As Integer, ByVal PartNr_x As Integer, ByVal CharNr_x As Integer, ByVal ValueNr_x As Integer, ByVal NrOfValues_x As Integer, ByVal GroupNr_x As Integer, ByVal PartNr_y As Integer, ByVal CharNr_y As Integer, ByVal ValueNr_y As Integer, ByVal NrOfValues_y As Integer, ByVal GroupNr_y As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal NrOfColumns As Integer, ByVal NrOfRows As Integer, ByVal ConfigID As Integer, ByVal OutputFormat As Integer, ByRef GraphicStr As String) As Integer
            Dim inValue As QDasWebService.GetGraphicExt4Request = New QDasWebService.GetGraphicExt4Request()
            inValue.Handle = Handle
            inValue.GraphicNr = GraphicNr
            inValue.GraphicSubNr = GraphicSubNr
            ' Positional argument lists written for GetGraphicExt fit this overload unchanged,
            ' since the parameter types and order match; only the request type and operation
            ' differ.
            inValue.PartNr_x = PartNr_x
            inValue.CharNr_x = CharNr_x
            inValue.ValueNr_x = ValueNr_x
            inValue.NrOfValues_x = NrOfValues_x
            inValue.GroupNr_x = GroupNr_x
            inValue.PartNr_y = PartNr_y
            inValue.CharNr_y = CharNr_y
            inValue.ValueNr_y = ValueNr_y
            inValue.NrOfValues_y = NrOfValues_y
            inValue.GroupNr_y = GroupNr_y
            inValue.Width = Width
            inValue.Height = Height
            inValue.NrOfColumns = NrOfColumns
            inValue.NrOfRows = NrOfRows
            inValue.ConfigID = ConfigID
            inValue.OutputFormat = OutputFormat
            Dim retVal As QDasWebService.GetGraphicExt4Response = CType(Me,QDasWebService.IQdas_Web_Service).GetGraphicExt4(inValue)
            GraphicStr = retVal.GraphicStr
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetGraphicAndInfo(ByVal request As QDasWebService.GetGraphicAndInfoRequest) As QDasWebService.GetGraphicAndInfoResponse Implements QDasWebService.IQdas_Web_Service.GetGraphicAndInfo
            Return MyBase.Channel.GetGraphicAndInfo(request)
        End Function
        
        ''' <summary>
        ''' Selectors are String, as in GetGraphicExt3. The extra input is ControlCode, and
        ''' GrafiktransferInfo is returned next to GraphicStr.
        ''' </summary>
        Public Function GetGraphicAndInfo(ByVal Handle As Integer, ByVal GraphicNr As Integer, ByVal GraphicSubNr As Integer, ByVal PartNr_x As String, ByVal GroupNr_x As String, ByVal CharNr_x As String, ByVal ValueNr_x As String, ByVal NrOfValues_x As String, ByVal PartNr_y As String, ByVal GroupNr_y As String, ByVal CharNr_y As String, ByVal ValueNr_y As String, ByVal NrOfValues_y As String, ByVal Handle_Mark As Integer, ByVal PartNr_MarkStart As Integer, ByVal GroupNr_MarkStart As Integer, ByVal CharNr_MarkStart As Integer, ByVal ValueNr_MarkStart As Integer, ByVal PartNr_MarkEnd As Integer, ByVal GroupNr_MarkEnd As Integer, ByVal CharNr_MarkEnd As Integer, ByVal ValueNr_MarkEnd As Integer, ByVal NrOfColumns As Integer, ByVal NrOfRows As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal ConfigID As Integer, ByVal PageBlockStart_X As Integer, ByVal PageBlockStart_Y As Integer, ByVal OutputFormat As Integer, ByVal ControlCode As Integer, ByRef NrOfBlocksInPage_X As Integer, ByRef NrOfBlocksInPage_Y As Integer, ByRef GraphicStr As String, ByRef GrafiktransferInfo As String) As Integer
            Dim inValue As QDasWebService.GetGraphicAndInfoRequest = New QDasWebService.GetGraphicAndInfoRequest()
            inValue.Handle = Handle
            inValue.GraphicNr = GraphicNr
            inValue.GraphicSubNr = GraphicSubNr
            ' The String selectors take the same text as GetGraphicExt3's. An argument list built
            ' for that overload needs only ControlCode inserted after OutputFormat and
            ' GrafiktransferInfo appended at the end.
            inValue.PartNr_x = PartNr_x
            inValue.GroupNr_x = GroupNr_x
            inValue.CharNr_x = CharNr_x
            inValue.ValueNr_x = ValueNr_x
            inValue.NrOfValues_x = NrOfValues_x
            inValue.PartNr_y = PartNr_y
            inValue.GroupNr_y = GroupNr_y
            inValue.CharNr_y = CharNr_y
            inValue.ValueNr_y = ValueNr_y
            inValue.NrOfValues_y = NrOfValues_y
            inValue.Handle_Mark = Handle_Mark
            inValue.PartNr_MarkStart = PartNr_MarkStart
            inValue.GroupNr_MarkStart = GroupNr_MarkStart
            inValue.CharNr_MarkStart = CharNr_MarkStart
            inValue.ValueNr_MarkStart = ValueNr_MarkStart
            inValue.PartNr_MarkEnd = PartNr_MarkEnd
            inValue.GroupNr_MarkEnd = GroupNr_MarkEnd
            inValue.CharNr_MarkEnd = CharNr_MarkEnd
            inValue.ValueNr_MarkEnd = ValueNr_MarkEnd
            inValue.NrOfColumns = NrOfColumns
            inValue.NrOfRows = NrOfRows
            inValue.Width = Width
            inValue.Height = Height
            inValue.ConfigID = ConfigID
            inValue.PageBlockStart_X = PageBlockStart_X
            inValue.PageBlockStart_Y = PageBlockStart_Y
            inValue.OutputFormat = OutputFormat
            ' ControlCode is sent as a bare Integer. The proxy reads nothing from it, and it
            ' changes nothing about which outputs are copied back.
            inValue.ControlCode = ControlCode
            Dim retVal As QDasWebService.GetGraphicAndInfoResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetGraphicAndInfo(inValue)
            NrOfBlocksInPage_X = retVal.NrOfBlocksInPage_X
            NrOfBlocksInPage_Y = retVal.NrOfBlocksInPage_Y
            GraphicStr = retVal.GraphicStr
            ' GrafiktransferInfo is the last assignment, and every output is copied from the same
            ' response before Result is returned.
            GrafiktransferInfo = retVal.GrafiktransferInfo
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetDataPositionByCoordExt(ByVal request As QDasWebService.GetDataPositionByCoordExtRequest) As QDasWebService.GetDataPositionByCoordExtResponse Implements QDasWebService.IQdas_Web_Service.GetDataPositionByCoordExt
            Return MyBase.Channel.GetDataPositionByCoordExt(request)
        End Function
        
        ''' <summary>
        ''' Per-axis order matches GetGraphicExt, with group after count. NrOfColumns/NrOfRows come
        ''' before GetPositionOnly, Width and Height. GetPositionOnly is a Byte, not a Boolean.
        ''' </summary>
        Public Function GetDataPositionByCoordExt(ByVal Handle As Integer, ByVal GraficNr As Integer, ByVal GraficSubNr As Integer, ByVal PartNr_x As Integer, ByVal CharNr_x As Integer, ByVal ValueNr_x As Integer, ByVal NrOfValues_x As Integer, ByVal GroupNr_x As Integer, ByVal PartNr_y As Integer, ByVal CharNr_y As Integer, ByVal ValueNr_y As Integer, ByVal NrOfValues_y As Integer, ByVal GroupNr_y As Integer, ByVal NrOfColumns As Integer, ByVal NrOfRows As Integer, ByVal GetPositionOnly As Byte, ByVal Width As Integer, ByVal Height As Integer, ByVal ConfigID As Integer, ByVal OutputFormat As Integer, ByRef X As Integer, ByRef Y As Integer, ByRef ChildHandle As Integer, ByRef PartNrOut_x As Integer, ByRef GroupNrOut_x As Integer, ByRef CharNrOut_x As Integer, ByRef ValueNrOut_x As Integer, ByRef PartNrOut_y As Integer, ByRef GroupNrOut_y As Integer, ByRef CharNrOut_y As Integer, ByRef ValueNrOut_y As Integer, ByRef GraphicStr As String) As Integer
            Dim inValue As QDasWebService.GetDataPositionByCoordExtRequest = New QDasWebService.GetDataPositionByCoordExtRequest()
            inValue.Handle = Handle
            ' The request fields here are spelled GraficNr and GraficSubNr, not GraphicNr as in
            ' the GetGraphic overloads, and named arguments must use this spelling.
            inValue.GraficNr = GraficNr
            inValue.GraficSubNr = GraficSubNr
            inValue.PartNr_x = PartNr_x
            inValue.CharNr_x = CharNr_x
            inValue.ValueNr_x = ValueNr_x
            inValue.NrOfValues_x = NrOfValues_x
            inValue.GroupNr_x = GroupNr_x
            inValue.PartNr_y = PartNr_y
            inValue.CharNr_y = CharNr_y
            inValue.ValueNr_y = ValueNr_y
            inValue.NrOfValues_y = NrOfValues_y
            inValue.GroupNr_y = GroupNr_y
            inValue.NrOfColumns = NrOfColumns
            inValue.NrOfRows = NrOfRows
            inValue.GetPositionOnly = GetPositionOnly
            inValue.Width = Width
            inValue.Height = Height
            inValue.ConfigID = ConfigID
            inValue.OutputFormat = OutputFormat
            ' X and Y are sent as inputs and then overwritten with the X and Y the service
            ' returns, so the caller's original coordinates do not survive the call; copy them
            ' first if they are still needed.
            inValue.X = X
            inValue.Y = Y
            Dim retVal As QDasWebService.GetDataPositionByCoordExtResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetDataPositionByCoordExt(inValue)
            X = retVal.X
            Y = retVal.Y
            ' ChildHandle is copied from its own response field. Nothing here relates it to the
            ' Handle that was sent, and no member of this class takes a parameter of that name.
            ChildHandle = retVal.ChildHandle
            ' The Out selectors come back for x and then y, each in part, group, char, value
            ' order. The input order puts group after count instead, so outputs cannot be fed back
            ' as inputs by position alone.
            PartNrOut_x = retVal.PartNrOut_x
            GroupNrOut_x = retVal.GroupNrOut_x
            CharNrOut_x = retVal.CharNrOut_x
            ValueNrOut_x = retVal.ValueNrOut_x
            PartNrOut_y = retVal.PartNrOut_y
            GroupNrOut_y = retVal.GroupNrOut_y
            CharNrOut_y = retVal.CharNrOut_y
            ValueNrOut_y = retVal.ValueNrOut_y
            GraphicStr = retVal.GraphicStr
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetDataPositionByCoordExt3(ByVal request As QDasWebService.GetDataPositionByCoordExt3Request) As QDasWebService.GetDataPositionByCoordExt3Response Implements QDasWebService.IQdas_Web_Service.GetDataPositionByCoordExt3
            Return MyBase.Channel.GetDataPositionByCoordExt3(request)
        End Function
        
        ''' <summary>
        ''' Inputs are those of GetDataPositionByCoordExt, with PageBlockStartX/Y added before the
        ''' in/out X and Y.
        ''' </summary>
        Public Function GetDataPositionByCoordExt3(ByVal Handle As Integer, ByVal GraficNr As Integer, ByVal GraficSubNr As Integer, ByVal PartNr_x As Integer, ByVal CharNr_x As Integer, ByVal ValueNr_x As Integer, ByVal NrOfValues_x As Integer, ByVal GroupNr_x As Integer, ByVal PartNr_y As Integer, ByVal CharNr_y As Integer, ByVal ValueNr_y As Integer, ByVal NrOfValues_y As Integer, ByVal GroupNr_y As Integer, ByVal NrOfColumns As Integer, ByVal NrOfRows As Integer, ByVal GetPositionOnly As Byte, ByVal Width As Integer, ByVal Height As Integer, ByVal ConfigID As Integer, ByVal OutputFormat As Integer, ByVal PageBlockStartX As Integer, ByVal PageBlockStartY As Integer, ByRef X As Integer, ByRef Y As Integer, ByRef ChildHandle As Integer, ByRef PartNrOut_x As Integer, ByRef GroupNrOut_x As Integer, ByRef CharNrOut_x As Integer, ByRef ValueNrOut_x As Integer, ByRef ValueNrArt_out_x As Integer, ByRef AusgabepunktFeldArtOut As Integer, ByRef AusgabepunktFeldOut As Long, ByRef AusgabepunktOut As Integer, ByRef AusgabepunktSukeyOut As Integer, ByRef PartNrOut_y As Integer, ByRef GroupNrOut_y As Integer, ByRef CharNrOut_y As Integer, ByRef ValueNrOut_y As Integer, ByRef NrOfPageBlocksX As Integer, ByRef NrOfPageBlocksY As Integer, ByRef XmlInfoStr As String, ByRef GraphicStr As String) As Integer
            Dim inValue As QDasWebService.GetDataPositionByCoordExt3Request = New QDasWebService.GetDataPositionByCoordExt3Request()
            inValue.Handle = Handle
            inValue.GraficNr = GraficNr
            inValue.GraficSubNr = GraficSubNr
            inValue.PartNr_x = PartNr_x
            inValue.CharNr_x = CharNr_x
            inValue.ValueNr_x = ValueNr_x
            inValue.NrOfValues_x = NrOfValues_x
            inValue.GroupNr_x = GroupNr_x
            inValue.PartNr_y = PartNr_y
            inValue.CharNr_y = CharNr_y
            inValue.ValueNr_y = ValueNr_y
            inValue.NrOfValues_y = NrOfValues_y
            inValue.GroupNr_y = GroupNr_y
            inValue.NrOfColumns = NrOfColumns
            inValue.NrOfRows = NrOfRows
            inValue.GetPositionOnly = GetPositionOnly
            inValue.Width = Width
            inValue.Height = Height
            inValue.ConfigID = ConfigID
            inValue.OutputFormat = OutputFormat
            ' Here the names are PageBlockStartX and PageBlockStartY, without the underscore used
            ' in GetGraphicExt2 and GetGraphArray. This matters when named arguments are used.
            inValue.PageBlockStartX = PageBlockStartX
            inValue.PageBlockStartY = PageBlockStartY
            ' Same in/out rule as GetDataPositionByCoordExt: X and Y go out with the request and
            ' are replaced by the returned values.
            inValue.X = X
            inValue.Y = Y
            Dim retVal As QDasWebService.GetDataPositionByCoordExt3Response = CType(Me,QDasWebService.IQdas_Web_Service).GetDataPositionByCoordExt3(inValue)
            X = retVal.X
            Y = retVal.Y
            ChildHandle = retVal.ChildHandle
            PartNrOut_x = retVal.PartNrOut_x
            GroupNrOut_x = retVal.GroupNrOut_x
            CharNrOut_x = retVal.CharNrOut_x
            ValueNrOut_x = retVal.ValueNrOut_x
            ' ValueNrArt_out_x and the four Ausgabepunkt outputs sit between the x and y output
            ' groups, so a positional call must list them before PartNrOut_y.
            ValueNrArt_out_x = retVal.ValueNrArt_out_x
            AusgabepunktFeldArtOut = retVal.AusgabepunktFeldArtOut
            ' AusgabepunktFeldOut is the only Long output; the rest are Integer. Under Option
            ' Strict, narrowing it to Integer needs an explicit conversion, and that conversion
            ' overflows for values beyond the Integer range.
            AusgabepunktFeldOut = retVal.AusgabepunktFeldOut
            AusgabepunktOut = retVal.AusgabepunktOut
            AusgabepunktSukeyOut = retVal.AusgabepunktSukeyOut
            PartNrOut_y = retVal.PartNrOut_y
            GroupNrOut_y = retVal.GroupNrOut_y
            CharNrOut_y = retVal.CharNrOut_y
            ValueNrOut_y = retVal.ValueNrOut_y
            ' NrOfPageBlocksX and NrOfPageBlocksY have their own names, not the NrOfBlocksInPage
            ' names of the GetGraphicExt overloads, and they come back after all selector outputs.
            NrOfPageBlocksX = retVal.NrOfPageBlocksX
            NrOfPageBlocksY = retVal.NrOfPageBlocksY
            ' XmlInfoStr is a text output that GetDataPositionByCoordExt lacks. It and GraphicStr
            ' are copied from the same response.
            XmlInfoStr = retVal.XmlInfoStr
            GraphicStr = retVal.GraphicStr
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetGraphArray(ByVal request As QDasWebService.GetGraphArrayRequest) As QDasWebService.GetGraphArrayResponse Implements QDasWebService.IQdas_Web_Service.GetGraphArray
            Return MyBase.Channel.GetGraphArray(request)
        End Function
        
        ''' <summary>
        ''' Selectors are String, as in GetGraphicExt3. The result comes back as one XML string
        ''' rather than a single GraphicStr.
        ''' </summary>
        Public Function GetGraphArray(ByVal Handle As Integer, ByVal GraphicNr As Integer, ByVal GraphicSubNr As Integer, ByVal PartNr_x As String, ByVal GroupNr_x As String, ByVal CharNr_x As String, ByVal ValueNr_x As String, ByVal NrOfValues_x As String, ByVal PartNr_y As String, ByVal GroupNr_y As String, ByVal CharNr_y As String, ByVal ValueNr_y As String, ByVal NrOfValues_y As String, ByVal NrOfColumns As Integer, ByVal NrOfRows As Integer, ByVal SingleImageWidth As Integer, ByVal SingleImageHeight As Integer, ByVal ConfigID As Integer, ByVal PageBlockStart_X As Integer, ByVal PageBlockStart_Y As Integer, ByVal OutputFormat As Integer, ByRef NrOfBlocksInPage_X As Integer, ByRef NrOfBlocksInPage_Y As Integer, ByRef GraphicArrayXml As String) As Integer
            Dim inValue As QDasWebService.GetGraphArrayRequest = New QDasWebService.GetGraphArrayRequest()
            inValue.Handle = Handle
            inValue.GraphicNr = GraphicNr
            inValue.GraphicSubNr = GraphicSubNr
            ' The selectors are String, as in GetGraphicExt3, but this overload has no Handle_Mark
            ' and no mark range; NrOfColumns follows NrOfValues_y directly.
            inValue.PartNr_x = PartNr_x
            inValue.GroupNr_x = GroupNr_x
            inValue.CharNr_x = CharNr_x
            inValue.ValueNr_x = ValueNr_x
            inValue.NrOfValues_x = NrOfValues_x
            inValue.PartNr_y = PartNr_y
            inValue.GroupNr_y = GroupNr_y
            inValue.CharNr_y = CharNr_y
            inValue.ValueNr_y = ValueNr_y
            inValue.NrOfValues_y = NrOfValues_y
            inValue.NrOfColumns = NrOfColumns
            inValue.NrOfRows = NrOfRows
            ' SingleImageWidth and SingleImageHeight take the place of Width and Height. A named
            ' argument such as Width := copied from another graphic overload fails to compile
            ' here.
            inValue.SingleImageWidth = SingleImageWidth
            inValue.SingleImageHeight = SingleImageHeight
            inValue.ConfigID = ConfigID
            inValue.PageBlockStart_X = PageBlockStart_X
            inValue.PageBlockStart_Y = PageBlockStart_Y
            inValue.OutputFormat = OutputFormat
            Dim retVal As QDasWebService.GetGraphArrayResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetGraphArray(inValue)
            NrOfBlocksInPage_X = retVal.NrOfBlocksInPage_X
            NrOfBlocksInPage_Y = retVal.NrOfBlocksInPage_Y
            ' GraphicArrayXml takes the place of GraphicStr as the graphic output. The XML is
            ' copied as text and not parsed in this class.
            GraphicArrayXml = retVal.GraphicArrayXml
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetAllInteractiveGraphics(ByVal request As QDasWebService.GetAllInteractiveGraphicsRequest) As QDasWebService.GetAllInteractiveGraphicsResponse Implements QDasWebService.IQdas_Web_Service.GetAllInteractiveGraphics
            Return MyBase.Channel.GetAllInteractiveGraphics(request)
        End Function
        
        ''' <summary>
        ''' Only OutputFormat is sent with the handle, and the result arrives as one XML string.
        ''' </summary>
        Public Function GetAllInteractiveGraphics(ByVal Handle As Integer, ByVal OutputFormat As Integer, ByRef GraphicArrayXml As String) As Integer
            Dim inValue As QDasWebService.GetAllInteractiveGraphicsRequest = New QDasWebService.GetAllInteractiveGraphicsRequest()
            inValue.Handle = Handle
            ' Only OutputFormat goes with Handle, so the request names no part, characteristic or
            ' graphic number.
            inValue.OutputFormat = OutputFormat
            Dim retVal As QDasWebService.GetAllInteractiveGraphicsResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetAllInteractiveGraphics(inValue)
            GraphicArrayXml = retVal.GraphicArrayXml
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetReportExt(ByVal request As QDasWebService.GetReportExtRequest) As QDasWebService.GetReportExtResponse Implements QDasWebService.IQdas_Web_Service.GetReportExt
            Return MyBase.Channel.GetReportExt(request)
        End Function
        
        ''' <summary>
        ''' The report is named by the PrintReport string. Per-axis selectors come next, then
        ''' page_nr, size, Config_id and OutputFormat.
        ''' </summary>
        Public Function GetReportExt(ByVal Handle As Integer, ByVal PrintReport As String, ByVal Part_Nr_x As Integer, ByVal Char_Nr_x As Integer, ByVal Value_Nr_x As Integer, ByVal NrOfValues_x As Integer, ByVal Part_Nr_y As Integer, ByVal Char_Nr_y As Integer, ByVal Value_Nr_y As Integer, ByVal NrOfValues_y As Integer, ByVal page_nr As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal Config_id As Integer, ByVal OutputFormat As Integer, ByRef ReportStr As String) As Integer
            Dim inValue As QDasWebService.GetReportExtRequest = New QDasWebService.GetReportExtRequest()
            inValue.Handle = Handle
            ' PrintReport is the first input after Handle and travels as unchanged text.
            ' GetReportPages takes the same string.
            inValue.PrintReport = PrintReport
            ' The selector names here are Part_Nr_x, Char_Nr_x and Value_Nr_x, with an underscore
            ' before Nr, and there is no group selector. Named arguments from the graphic
            ' overloads do not match them.
            inValue.Part_Nr_x = Part_Nr_x
            inValue.Char_Nr_x = Char_Nr_x
            inValue.Value_Nr_x = Value_Nr_x
            inValue.NrOfValues_x = NrOfValues_x
            inValue.Part_Nr_y = Part_Nr_y
            inValue.Char_Nr_y = Char_Nr_y
            inValue.Value_Nr_y = Value_Nr_y
            inValue.NrOfValues_y = NrOfValues_y
            ' page_nr comes between the selectors and the size and is sent as given. This proxy
            ' does not compare it with the count GetReportPages returns.
            inValue.page_nr = page_nr
            inValue.Width = Width
            inValue.Height = Height
            inValue.Config_id = Config_id
            inValue.OutputFormat = OutputFormat
            Dim retVal As QDasWebService.GetReportExtResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetReportExt(inValue)
            ReportStr = retVal.ReportStr
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetReportPages(ByVal request As QDasWebService.GetReportPagesRequest) As QDasWebService.GetReportPagesResponse Implements QDasWebService.IQdas_Web_Service.GetReportPages
            Return MyBase.Channel.GetReportPages(request)
        End Function
        
        ''' <summary>
        ''' Returns the page count for a PrintReport; GetReportExt takes one page at a time through
        ''' page_nr.
        ''' </summary>
        Public Function GetReportPages(ByVal Handle As Integer, ByVal PrintReport As String, ByRef NrOfPages As Integer) As Integer
            Dim inValue As QDasWebService.GetReportPagesRequest = New QDasWebService.GetReportPagesRequest()
            inValue.Handle = Handle
            ' PrintReport is sent unchanged, so passing the same string here and to GetReportExt
            ' keeps the two requests naming the same text.
            inValue.PrintReport = PrintReport
            Dim retVal As QDasWebService.GetReportPagesResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetReportPages(inValue)
            NrOfPages = retVal.NrOfPages
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetPartInfo(ByVal request As QDasWebService.GetPartInfoRequest) As QDasWebService.GetPartInfoResponse Implements QDasWebService.IQdas_Web_Service.GetPartInfo
            Return MyBase.Channel.GetPartInfo(request)
        End Function
        
        ''' <summary>
        ''' Same parameters as GetCharInfo; the two differ only in the operation called.
        ''' </summary>
        Public Function GetPartInfo(ByVal Handle As Integer, ByVal FieldNr As Integer, ByVal Part_Nr As Integer, ByVal Char_Nr As Integer, ByRef KFieldValue As String) As Integer
            Dim inValue As QDasWebService.GetPartInfoRequest = New QDasWebService.GetPartInfoRequest()
            inValue.Handle = Handle
            ' FieldNr is the first selector after Handle, followed by Part_Nr and Char_Nr. A call
            ' moves between GetPartInfo and GetCharInfo with its argument list unchanged.
            inValue.FieldNr = FieldNr
            inValue.Part_Nr = Part_Nr
            inValue.Char_Nr = Char_Nr
            Dim retVal As QDasWebService.GetPartInfoResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetPartInfo(inValue)
            KFieldValue = retVal.KFieldValue
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetCharInfo(ByVal request As QDasWebService.GetCharInfoRequest) As QDasWebService.GetCharInfoResponse Implements QDasWebService.IQdas_Web_Service.GetCharInfo
            Return MyBase.Channel.GetCharInfo(request)
        End Function
        
        ''' <summary>
        ''' Same parameters as GetPartInfo; the two differ only in the operation called.
        ''' </summary>
        Public Function GetCharInfo(ByVal Handle As Integer, ByVal FieldNr As Integer, ByVal Part_Nr As Integer, ByVal Char_Nr As Integer, ByRef KFieldValue As String) As Integer
            Dim inValue As QDasWebService.GetCharInfoRequest = New QDasWebService.GetCharInfoRequest()
            inValue.Handle = Handle
            inValue.FieldNr = FieldNr
            inValue.Part_Nr = Part_Nr
            inValue.Char_Nr = Char_Nr
            Dim retVal As QDasWebService.GetCharInfoResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetCharInfo(inValue)
            KFieldValue = retVal.KFieldValue
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetValueInfo(ByVal request As QDasWebService.GetValueInfoRequest) As QDasWebService.GetValueInfoResponse Implements QDasWebService.IQdas_Web_Service.GetValueInfo
            Return MyBase.Channel.GetValueInfo(request)
        End Function
        
        ''' <summary>
        ''' KField selects the field and bTransformation is a Byte. The value comes back as a
        ''' String.
        ''' </summary>
        Public Function GetValueInfo(ByVal Handle As Integer, ByVal KField As Integer, ByVal Part_Nr As Integer, ByVal Char_Nr As Integer, ByVal Value_Nr As Integer, ByVal bTransformation As Byte, ByRef Value As String) As Integer
            Dim inValue As QDasWebService.GetValueInfoRequest = New QDasWebService.GetValueInfoRequest()
            inValue.Handle = Handle
            ' KField takes the place that FieldNr has in GetPartInfo and GetCharInfo, so a named
            ' argument written as FieldNr := fails to compile here.
            inValue.KField = KField
            inValue.Part_Nr = Part_Nr
            inValue.Char_Nr = Char_Nr
            ' Value_Nr is the selector that GetPartInfo and GetCharInfo lack. It sits after
            ' Char_Nr and before the Byte bTransformation.
            inValue.Value_Nr = Value_Nr
            inValue.bTransformation = bTransformation
            Dim retVal As QDasWebService.GetValueInfoResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetValueInfo(inValue)
            ' Value comes back as a String. Double.Parse reads "1,5" and "1.5" differently
            ' depending on the culture, so the culture used to parse it matters.
            Value = retVal.Value
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SetKey(ByVal request As QDasWebService.SetKeyRequest) As QDasWebService.SetKeyResponse Implements QDasWebService.IQdas_Web_Service.SetKey
            Return MyBase.Channel.SetKey(request)
        End Function
        
        ''' <summary>
        ''' Data is always a String, whatever the key refers to. CharRange is passed through
        ''' unchanged.
        ''' </summary>
        Public Function SetKey(ByVal Handle As Integer, ByVal PartNr As Integer, ByVal CharNr As Integer, ByVal GroupNr As Integer, ByVal ValueNr As Integer, ByVal Key As Integer, ByVal SubKey As Integer, ByVal Data As String, ByVal CharRange As Integer) As Integer
            Dim inValue As QDasWebService.SetKeyRequest = New QDasWebService.SetKeyRequest()
            inValue.Handle = Handle
            ' Selectors come in PartNr, CharNr, GroupNr, ValueNr order, with group after char.
            ' GetFirstChildNode and ReloadRawValues use a part, group, char triple instead.
            inValue.PartNr = PartNr
            inValue.CharNr = CharNr
            inValue.GroupNr = GroupNr
            inValue.ValueNr = ValueNr
            inValue.Key = Key
            inValue.SubKey = SubKey
            ' Data is text, so a number must be formatted by the caller first. Under a culture
            ' whose decimal separator is a comma, CStr(1.5) gives "1,5", and that exact text is
            ' sent.
            inValue.Data = Data
            ' Data is the only String among nine inputs. A positional call shifted by one across
            ' it fails under Option Strict, while a shift among the Integers before it compiles.
            inValue.CharRange = CharRange
            Dim retVal As QDasWebService.SetKeyResponse = CType(Me,QDasWebService.IQdas_Web_Service).SetKey(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstChildNode(ByVal request As QDasWebService.GetFirstChildNodeRequest) As QDasWebService.GetFirstChildNodeResponse Implements QDasWebService.IQdas_Web_Service.GetFirstChildNode
            Return MyBase.Channel.GetFirstChildNode(request)
        End Function
        
        ''' <summary>
        ''' The parent is given as a part, group and char triple, and the first child comes back as
        ''' a triple.
        ''' </summary>
        Public Function GetFirstChildNode(ByVal Handle As Integer, ByVal PartNo_Parent As Integer, ByVal GroupNo_Parent As Integer, ByVal CharNo_Parent As Integer, ByRef PartNo As Integer, ByRef GroupNo As Integer, ByRef CharNo As Integer) As Integer
            Dim inValue As QDasWebService.GetFirstChildNodeRequest = New QDasWebService.GetFirstChildNodeRequest()
            inValue.Handle = Handle
            ' The parent triple goes in part, group, char order and the child comes back in the
            ' same order, so the outputs fit GetNextSiblingNode's _Current inputs directly.
            inValue.PartNo_Parent = PartNo_Parent
            inValue.GroupNo_Parent = GroupNo_Parent
            inValue.CharNo_Parent = CharNo_Parent
            Dim retVal As QDasWebService.GetFirstChildNodeResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstChildNode(inValue)
            PartNo = retVal.PartNo
            GroupNo = retVal.GroupNo
            CharNo = retVal.CharNo
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextSiblingNode(ByVal request As QDasWebService.GetNextSiblingNodeRequest) As QDasWebService.GetNextSiblingNodeResponse Implements QDasWebService.IQdas_Web_Service.GetNextSiblingNode
            Return MyBase.Channel.GetNextSiblingNode(request)
        End Function
        
        ''' <summary>
        ''' The current node goes in as a triple and the next sibling comes back as one.
        ''' </summary>
        Public Function GetNextSiblingNode(ByVal Handle As Integer, ByVal PartNo_Current As Integer, ByVal GroupNo_Current As Integer, ByVal CharNo_Current As Integer, ByRef PartNo As Integer, ByRef GroupNo As Integer, ByRef CharNo As Integer) As Integer
            Dim inValue As QDasWebService.GetNextSiblingNodeRequest = New QDasWebService.GetNextSiblingNodeRequest()
            inValue.Handle = Handle
            ' Unlike the handle-only GetNext members, this request carries the current node, so
            ' the step is taken from the triple sent.
            inValue.PartNo_Current = PartNo_Current
            inValue.GroupNo_Current = GroupNo_Current
            inValue.CharNo_Current = CharNo_Current
            Dim retVal As QDasWebService.GetNextSiblingNodeResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextSiblingNode(inValue)
            ' Worked walk: call GetFirstChildNode(h, p, g, c, pn, gn, cn), then
            ' GetNextSiblingNode(h, pn, gn, cn, pn, gn, cn) repeatedly. The ByVal inputs are
            ' copied into the request before the ByRef outputs are written, so the same three
            ' variables can serve as both.
            PartNo = retVal.PartNo
            GroupNo = retVal.GroupNo
            CharNo = retVal.CharNo
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetQSStatText(ByVal request As QDasWebService.GetQSStatTextRequest) As QDasWebService.GetQSStatTextResponse Implements QDasWebService.IQdas_Web_Service.GetQSStatText
            Return MyBase.Channel.GetQSStatText(request)
        End Function
        
        ''' <summary>
        ''' TextGroup, TextKey, TextSubKey and SingularPlural are passed through unchanged; the text
        ''' comes back as a String.
        ''' </summary>
        Public Function GetQSStatText(ByVal Handle As Integer, ByVal TextGroup As Integer, ByVal TextKey As Integer, ByVal TextSubKey As Integer, ByVal SingularPlural As Integer, ByRef Text As String) As Integer
            Dim inValue As QDasWebService.GetQSStatTextRequest = New QDasWebService.GetQSStatTextRequest()
            inValue.Handle = Handle
            ' TextGroup, TextKey, TextSubKey and SingularPlural are four adjacent Integers, so a
            ' positional swap among them compiles.
            inValue.TextGroup = TextGroup
            inValue.TextKey = TextKey
            inValue.TextSubKey = TextSubKey
            inValue.SingularPlural = SingularPlural
            Dim retVal As QDasWebService.GetQSStatTextResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetQSStatText(inValue)
            ' Text is the only output and is copied as the response carries it, with no trimming
            ' or lookup in this class.
            Text = retVal.Text
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SetProperty(ByVal request As QDasWebService.SetPropertyRequest) As QDasWebService.SetPropertyResponse Implements QDasWebService.IQdas_Web_Service.SetProperty
            Return MyBase.Channel.SetProperty(request)
        End Function
        
        ''' <summary>
        ''' Prop_Value is always sent as a String, whatever the key.
        ''' </summary>
        Public Function SetProperty(ByVal Handle As Integer, ByVal Prop_Key As Integer, ByVal Prop_Value As String) As Integer
            Dim inValue As QDasWebService.SetPropertyRequest = New QDasWebService.SetPropertyRequest()
            inValue.Handle = Handle
            ' Prop_Key is an Integer and Prop_Value a String, so a flag or number must be written
            ' as text by the caller; CStr(True), for example, gives "True".
            inValue.Prop_Key = Prop_Key
            inValue.Prop_Value = Prop_Value
            Dim retVal As QDasWebService.SetPropertyResponse = CType(Me,QDasWebService.IQdas_Web_Service).SetProperty(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstLanguage(ByVal request As QDasWebService.GetFirstLanguageRequest) As QDasWebService.GetFirstLanguageResponse Implements QDasWebService.IQdas_Web_Service.GetFirstLanguage
            Return MyBase.Channel.GetFirstLanguage(request)
        End Function
        
        ''' <summary>
        ''' Start of the language walk on a handle; GetNextLanguage continues it.
        ''' </summary>
        Public Function GetFirstLanguage(ByVal Handle As Integer, ByRef language_str As String, ByRef language_shortStr As String, ByRef language As Integer) As Integer
            Dim inValue As QDasWebService.GetFirstLanguageRequest = New QDasWebService.GetFirstLanguageRequest()
            ' Only Handle goes out, so calling GetFirstLanguage again on the same handle sends a
            ' request identical to the first call's.
            inValue.Handle = Handle
            Dim retVal As QDasWebService.GetFirstLanguageResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstLanguage(inValue)
            language_str = retVal.language_str
            language_shortStr = retVal.language_shortStr
            language = retVal.language
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstLanguageExt(ByVal request As QDasWebService.GetFirstLanguageExtRequest) As QDasWebService.GetFirstLanguageExtResponse Implements QDasWebService.IQdas_Web_Service.GetFirstLanguageExt
            Return MyBase.Channel.GetFirstLanguageExt(request)
        End Function
        
        ''' <summary>
        ''' Identifies the caller by QDasTool, QDasID and Modul instead of a session handle.
        ''' GetNextLanguage takes a Handle, so the two do not share a key.
        ''' </summary>
        Public Function GetFirstLanguageExt(ByVal QDasTool As Integer, ByVal QDasID As Integer, ByVal Modul As Integer, ByRef language_str As String, ByRef language_shortStr As String, ByRef language As Integer) As Integer
            Dim inValue As QDasWebService.GetFirstLanguageExtRequest = New QDasWebService.GetFirstLanguageExtRequest()
            ' QDasTool, QDasID and Modul replace Handle. This request can be sent before any
            ' connect call, because nothing in it needs a Handle to exist.
            inValue.QDasTool = QDasTool
            inValue.QDasID = QDasID
            inValue.Modul = Modul
            Dim retVal As QDasWebService.GetFirstLanguageExtResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstLanguageExt(inValue)
            language_str = retVal.language_str
            language_shortStr = retVal.language_shortStr
            language = retVal.language
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextLanguage(ByVal request As QDasWebService.GetNextLanguageRequest) As QDasWebService.GetNextLanguageResponse Implements QDasWebService.IQdas_Web_Service.GetNextLanguage
            Return MyBase.Channel.GetNextLanguage(request)
        End Function
        
        ''' <summary>
        ''' Only the handle is sent, and no current language goes with it.
        ''' </summary>
        Public Function GetNextLanguage(ByVal Handle As Integer, ByRef language_str As String, ByRef language_shortStr As String, ByRef language As Integer) As Integer
            Dim inValue As QDasWebService.GetNextLanguageRequest = New QDasWebService.GetNextLanguageRequest()
            ' The request is the same for every step of the walk. Nothing in it tells the service
            ' which entry was last returned, and two language walks interleaved on one handle send
            ' identical requests.
            inValue.Handle = Handle
            Dim retVal As QDasWebService.GetNextLanguageResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextLanguage(inValue)
            language_str = retVal.language_str
            language_shortStr = retVal.language_shortStr
            language = retVal.language
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstModule(ByVal request As QDasWebService.GetFirstModuleRequest) As QDasWebService.GetFirstModuleResponse Implements QDasWebService.IQdas_Web_Service.GetFirstModule
            Return MyBase.Channel.GetFirstModule(request)
        End Function
        
        ''' <summary>
        ''' Start of the module walk on a handle; GetNextModule continues it.
        ''' </summary>
        Public Function GetFirstModule(ByVal Handle As Integer, ByRef [Module] As Integer, ByRef ModuleName As String) As Integer
            ' GetFirstModule sends Handle only, whereas GetFirstModuleExt reaches a module list
            ' through QDasTool and QDasID with no handle.
            Dim inValue As QDasWebService.GetFirstModuleRequest = New QDasWebService.GetFirstModuleRequest()
            inValue.Handle = Handle
            Dim retVal As QDasWebService.GetFirstModuleResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstModule(inValue)
            [Module] = retVal.Module
            ModuleName = retVal.ModuleName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextModule(ByVal request As QDasWebService.GetNextModuleRequest) As QDasWebService.GetNextModuleResponse Implements QDasWebService.IQdas_Web_Service.GetNextModule
            Return MyBase.Channel.GetNextModule(request)
        End Function
        
        ''' <summary>
        ''' Only the handle is sent; the ByRef Module is output only.
        ''' </summary>
        Public Function GetNextModule(ByVal Handle As Integer, ByRef [Module] As Integer, ByRef ModuleName As String) As Integer
            Dim inValue As QDasWebService.GetNextModuleRequest = New QDasWebService.GetNextModuleRequest()
            inValue.Handle = Handle
            Dim retVal As QDasWebService.GetNextModuleResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextModule(inValue)
            [Module] = retVal.Module
            ModuleName = retVal.ModuleName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstModuleExt(ByVal request As QDasWebService.GetFirstModuleExtRequest) As QDasWebService.GetFirstModuleExtResponse Implements QDasWebService.IQdas_Web_Service.GetFirstModuleExt
            Return MyBase.Channel.GetFirstModuleExt(request)
        End Function
        
        ''' <summary>
        ''' Keyed by QDasTool and QDasID instead of a handle; GetNextModuleExt sends the same pair.
        ''' </summary>
        Public Function GetFirstModuleExt(ByVal QDasTool As Integer, ByVal QDasID As Integer, ByRef [Module] As Integer, ByRef ModuleName As String) As Integer
            Dim inValue As QDasWebService.GetFirstModuleExtRequest = New QDasWebService.GetFirstModuleExtRequest()
            ' QDasTool and QDasID are the whole key. No Handle goes out, so this walk is not tied
            ' to any handle that WebConnect returned.
            inValue.QDasTool = QDasTool
            inValue.QDasID = QDasID
            Dim retVal As QDasWebService.GetFirstModuleExtResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstModuleExt(inValue)
            [Module] = retVal.Module
            ModuleName = retVal.ModuleName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextModuleExt(ByVal request As QDasWebService.GetNextModuleExtRequest) As QDasWebService.GetNextModuleExtResponse Implements QDasWebService.IQdas_Web_Service.GetNextModuleExt
            Return MyBase.Channel.GetNextModuleExt(request)
        End Function
        
        ''' <summary>
        ''' Sends the tool and id pair given to GetFirstModuleExt, not a handle.
        ''' </summary>
        Public Function GetNextModuleExt(ByVal QDASTool As Integer, ByVal QDASId As Integer, ByRef [Module] As Integer, ByRef ModuleName As String) As Integer
            Dim inValue As QDasWebService.GetNextModuleExtRequest = New QDasWebService.GetNextModuleExtRequest()
            ' The parameters are spelled QDASTool and QDASId here and QDasTool and QDasID in
            ' GetFirstModuleExt. VB ignores case, so named arguments written either way bind in
            ' both overloads.
            inValue.QDASTool = QDASTool
            inValue.QDASId = QDASId
            Dim retVal As QDasWebService.GetNextModuleExtResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextModuleExt(inValue)
            [Module] = retVal.Module
            ModuleName = retVal.ModuleName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstGraphic(ByVal request As QDasWebService.GetFirstGraphicRequest) As QDasWebService.GetFirstGraphicResponse Implements QDasWebService.IQdas_Web_Service.GetFirstGraphic
            Return MyBase.Channel.GetFirstGraphic(request)
        End Function
        
        ''' <summary>
        ''' Module is sent with both the first and the next graphic calls.
        ''' </summary>
        Public Function GetFirstGraphic(ByVal Handle As Integer, ByVal [Module] As Integer, ByRef GraphicNr As Integer, ByRef GraphicName As String) As Integer
            Dim inValue As QDasWebService.GetFirstGraphicRequest = New QDasWebService.GetFirstGraphicRequest()
            inValue.Handle = Handle
            ' Module goes with Handle. Both are Integer, so a positional swap compiles.
            inValue.Module = [Module]
            Dim retVal As QDasWebService.GetFirstGraphicResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstGraphic(inValue)
            GraphicNr = retVal.GraphicNr
            GraphicName = retVal.GraphicName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextGraphic(ByVal request As QDasWebService.GetNextGraphicRequest) As QDasWebService.GetNextGraphicResponse Implements QDasWebService.IQdas_Web_Service.GetNextGraphic
            Return MyBase.Channel.GetNextGraphic(request)
        End Function
        
        ''' <summary>
        ''' Module is sent again; the current GraphicNr is not.
        ''' </summary>
        Public Function GetNextGraphic(ByVal Handle As Integer, ByVal [Module] As Integer, ByRef GraphicNr As Integer, ByRef GraphicName As String) As Integer
            Dim inValue As QDasWebService.GetNextGraphicRequest = New QDasWebService.GetNextGraphicRequest()
            inValue.Handle = Handle
            ' Module is sent again on every step. A caller that changes it between GetFirstGraphic
            ' and GetNextGraphic sends a different Module mid-walk, and nothing here stops that.
            inValue.Module = [Module]
            Dim retVal As QDasWebService.GetNextGraphicResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextGraphic(inValue)
            GraphicNr = retVal.GraphicNr
            GraphicName = retVal.GraphicName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SkipGraphic(ByVal request As QDasWebService.SkipGraphicRequest) As QDasWebService.SkipGraphicResponse Implements QDasWebService.IQdas_Web_Service.SkipGraphic
            Return MyBase.Channel.SkipGraphic(request)
        End Function
        
        ''' <summary>
        ''' Num is sent as given, and this proxy places no limit on its sign or size.
        ''' </summary>
        Public Function SkipGraphic(ByVal Handle As Integer, ByVal [Module] As Integer, ByVal Num As Integer, ByRef GraphicNr As Integer, ByRef GraphicName As String) As Integer
            Dim inValue As QDasWebService.SkipGraphicRequest = New QDasWebService.SkipGraphicRequest()
            inValue.Handle = Handle
            inValue.Module = [Module]
            ' Worked case: SkipGraphic(h, m, 5, g, n) sends 5 unchanged and copies back whatever
            ' graphic the reply names. A value of 0 or -3 is sent just the same.
            inValue.Num = Num
            Dim retVal As QDasWebService.SkipGraphicResponse = CType(Me,QDasWebService.IQdas_Web_Service).SkipGraphic(inValue)
            GraphicNr = retVal.GraphicNr
            GraphicName = retVal.GraphicName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetGraphicName(ByVal request As QDasWebService.GetGraphicNameRequest) As QDasWebService.GetGraphicNameResponse Implements QDasWebService.IQdas_Web_Service.GetGraphicName
            Return MyBase.Channel.GetGraphicName(request)
        End Function
        
        ''' <summary>
        ''' Looks up one name by Module and GraphicNr.
        ''' </summary>
        Public Function GetGraphicName(ByVal Handle As Integer, ByVal [Module] As Integer, ByVal GraphicNr As Integer, ByRef GraphicName As String) As Integer
            Dim inValue As QDasWebService.GetGraphicNameRequest = New QDasWebService.GetGraphicNameRequest()
            inValue.Handle = Handle
            inValue.Module = [Module]
            ' GraphicNr is an input here but an output in the walk members, so a number returned
            ' by GetFirstGraphic can be passed straight in.
            inValue.GraphicNr = GraphicNr
            Dim retVal As QDasWebService.GetGraphicNameResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetGraphicName(inValue)
            GraphicName = retVal.GraphicName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetGraphicNameExt(ByVal request As QDasWebService.GetGraphicNameExtRequest) As QDasWebService.GetGraphicNameExtResponse Implements QDasWebService.IQdas_Web_Service.GetGraphicNameExt
            Return MyBase.Channel.GetGraphicNameExt(request)
        End Function
        
        ''' <summary>
        ''' GraphicKey, GraphicSubKey and GraphicAddKey are passed through unchanged. Both a long
        ''' and a short name come back.
        ''' </summary>
        Public Function GetGraphicNameExt(ByVal Handle As Integer, ByVal GraphicKey As Integer, ByVal GraphicSubKey As Integer, ByVal GraphicAddKey As Integer, ByRef GraphicLongName As String, ByRef GraphicShortName As String) As Integer
            Dim inValue As QDasWebService.GetGraphicNameExtRequest = New QDasWebService.GetGraphicNameExtRequest()
            inValue.Handle = Handle
            ' GraphicKey, GraphicSubKey and GraphicAddKey are three adjacent Integers, so the
            ' compiler does not check their order in a positional call.
            inValue.GraphicKey = GraphicKey
            inValue.GraphicSubKey = GraphicSubKey
            inValue.GraphicAddKey = GraphicAddKey
            Dim retVal As QDasWebService.GetGraphicNameExtResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetGraphicNameExt(inValue)
            GraphicLongName = retVal.GraphicLongName
            GraphicShortName = retVal.GraphicShortName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstReport(ByVal request As QDasWebService.GetFirstReportRequest) As QDasWebService.GetFirstReportResponse Implements QDasWebService.IQdas_Web_Service.GetFirstReport
            Return MyBase.Channel.GetFirstReport(request)
        End Function
        
        ''' <summary>
        ''' Start of the report walk; each step returns number, name and file name.
        ''' </summary>
        Public Function GetFirstReport(ByVal Handle As Integer, ByRef Report_Nr As Integer, ByRef Report_Name As String, ByRef Report_Filename As String) As Integer
            Dim inValue As QDasWebService.GetFirstReportRequest = New QDasWebService.GetFirstReportRequest()
            inValue.Handle = Handle
            Dim retVal As QDasWebService.GetFirstReportResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstReport(inValue)
            ' Report_Nr, Report_Name and Report_Filename are copied in that order. Report_Nr fits
            ' GetReportName's input, and Report_Filename fits ReportFileName2Name's.
            Report_Nr = retVal.Report_Nr
            Report_Name = retVal.Report_Name
            Report_Filename = retVal.Report_Filename
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextReport(ByVal request As QDasWebService.GetNextReportRequest) As QDasWebService.GetNextReportResponse Implements QDasWebService.IQdas_Web_Service.GetNextReport
            Return MyBase.Channel.GetNextReport(request)
        End Function
        
        ''' <summary>
        ''' Only the handle is sent.
        ''' </summary>
        Public Function GetNextReport(ByVal Handle As Integer, ByRef Report_Nr As Integer, ByRef Report_Name As String, ByRef Report_Filename As String) As Integer
            Dim inValue As QDasWebService.GetNextReportRequest = New QDasWebService.GetNextReportRequest()
            inValue.Handle = Handle
            Dim retVal As QDasWebService.GetNextReportResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextReport(inValue)
            ' Each GetNextReport request is identical, so the walk's position is not held in this
            ' class, which keeps no counter to reset.
            Report_Nr = retVal.Report_Nr
            Report_Name = retVal.Report_Name
            Report_Filename = retVal.Report_Filename
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetReportName(ByVal request As QDasWebService.GetReportNameRequest) As QDasWebService.GetReportNameResponse Implements QDasWebService.IQdas_Web_Service.GetReportName
            Return MyBase.Channel.GetReportName(request)
        End Function
        
        ''' <summary>
        ''' Reverse of the walk: one number in, name and file name out.
        ''' </summary>
        Public Function GetReportName(ByVal Handle As Integer, ByVal Report_Nr As Integer, ByRef Report_Name As String, ByRef Report_Filename As String) As Integer
            Dim inValue As QDasWebService.GetReportNameRequest = New QDasWebService.GetReportNameRequest()
            inValue.Handle = Handle
            inValue.Report_Nr = Report_Nr
            Dim retVal As QDasWebService.GetReportNameResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetReportName(inValue)
            Report_Name = retVal.Report_Name
            Report_Filename = retVal.Report_Filename
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ReportFileName2Name(ByVal request As QDasWebService.ReportFileName2NameRequest) As QDasWebService.ReportFileName2NameResponse Implements QDasWebService.IQdas_Web_Service.ReportFileName2Name
            Return MyBase.Channel.ReportFileName2Name(request)
        End Function
        
        ''' <summary>
        ''' Maps a report file name to its name. Only the name comes back.
        ''' </summary>
        Public Function ReportFileName2Name(ByVal Handle As Integer, ByVal Report_FileName As String, ByRef Report_Name As String) As Integer
            Dim inValue As QDasWebService.ReportFileName2NameRequest = New QDasWebService.ReportFileName2NameRequest()
            inValue.Handle = Handle
            ' Report_FileName is sent as text. GetFirstReport and GetNextReport return a
            ' Report_Filename string of the same kind.
            inValue.Report_FileName = Report_FileName
            Dim retVal As QDasWebService.ReportFileName2NameResponse = CType(Me,QDasWebService.IQdas_Web_Service).ReportFileName2Name(inValue)
            Report_Name = retVal.Report_Name
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstEvaluationStrategy(ByVal request As QDasWebService.GetFirstEvaluationStrategyRequest) As QDasWebService.GetFirstEvaluationStrategyResponse Implements QDasWebService.IQdas_Web_Service.GetFirstEvaluationStrategy
            Return MyBase.Channel.GetFirstEvaluationStrategy(request)
        End Function
        
        ''' <summary>
        ''' Modul and Study are sent with both the first and the next strategy calls.
        ''' </summary>
        Public Function GetFirstEvaluationStrategy(ByVal Handle As Integer, ByVal Modul As Integer, ByVal Study As Integer, ByRef StratNr As Integer, ByRef StratName As String) As Integer
            Dim inValue As QDasWebService.GetFirstEvaluationStrategyRequest = New QDasWebService.GetFirstEvaluationStrategyRequest()
            inValue.Handle = Handle
            ' Modul and Study are adjacent Integers, so a positional swap compiles.
            ' SetEvaluationStrategy takes Study but no Modul.
            inValue.Modul = Modul
            inValue.Study = Study
            Dim retVal As QDasWebService.GetFirstEvaluationStrategyResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstEvaluationStrategy(inValue)
            StratNr = retVal.StratNr
            StratName = retVal.StratName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextEvaluationStrategy(ByVal request As QDasWebService.GetNextEvaluationStrategyRequest) As QDasWebService.GetNextEvaluationStrategyResponse Implements QDasWebService.IQdas_Web_Service.GetNextEvaluationStrategy
            Return MyBase.Channel.GetNextEvaluationStrategy(request)
        End Function
        
        ''' <summary>
        ''' The current StratNr is not sent; only Modul and Study are.
        ''' </summary>
        Public Function GetNextEvaluationStrategy(ByVal Handle As Integer, ByVal Modul As Integer, ByVal Study As Integer, ByRef StratNr As Integer, ByRef StratName As String) As Integer
            Dim inValue As QDasWebService.GetNextEvaluationStrategyRequest = New QDasWebService.GetNextEvaluationStrategyRequest()
            inValue.Handle = Handle
            ' Worked case: looping GetNextEvaluationStrategy(h, m, s, n, name) with fixed m and s
            ' sends the same request every time. The only values that can differ between steps are
            ' the StratNr and StratName written back.
            inValue.Modul = Modul
            inValue.Study = Study
            Dim retVal As QDasWebService.GetNextEvaluationStrategyResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextEvaluationStrategy(inValue)
            StratNr = retVal.StratNr
            StratName = retVal.StratName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetDefaultEvaluationStrategy(ByVal request As QDasWebService.GetDefaultEvaluationStrategyRequest) As QDasWebService.GetDefaultEvaluationStrategyResponse Implements QDasWebService.IQdas_Web_Service.GetDefaultEvaluationStrategy
            Return MyBase.Channel.GetDefaultEvaluationStrategy(request)
        End Function
        
        ''' <summary>
        ''' Sends only Modul, with no Study.
        ''' </summary>
        Public Function GetDefaultEvaluationStrategy(ByVal Handle As Integer, ByVal Modul As Integer, ByRef StratNr As Integer, ByRef StratName As String) As Integer
            Dim inValue As QDasWebService.GetDefaultEvaluationStrategyRequest = New QDasWebService.GetDefaultEvaluationStrategyRequest()
            inValue.Handle = Handle
            ' Only Modul is sent, so no Study value from this request can affect the reply. The
            ' StratNr that comes back fits SetEvaluationStrategy's StratNr input.
            inValue.Modul = Modul
            Dim retVal As QDasWebService.GetDefaultEvaluationStrategyResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetDefaultEvaluationStrategy(inValue)
            StratNr = retVal.StratNr
            StratName = retVal.StratName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstQueryName(ByVal request As QDasWebService.GetFirstQueryNameRequest) As QDasWebService.GetFirstQueryNameResponse Implements QDasWebService.IQdas_Web_Service.GetFirstQueryName
            Return MyBase.Channel.GetFirstQueryName(request)
        End Function
        
        ''' <summary>
        ''' Start of the query-name walk; GetNextQueryName needs the name returned here.
        ''' </summary>
        Public Function GetFirstQueryName(ByVal Handle As Integer, ByRef QueryName As String) As Integer
            Dim inValue As QDasWebService.GetFirstQueryNameRequest = New QDasWebService.GetFirstQueryNameRequest()
            inValue.Handle = Handle
            Dim retVal As QDasWebService.GetFirstQueryNameResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstQueryName(inValue)
            QueryName = retVal.QueryName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextQueryName(ByVal request As QDasWebService.GetNextQueryNameRequest) As QDasWebService.GetNextQueryNameResponse Implements QDasWebService.IQdas_Web_Service.GetNextQueryName
            Return MyBase.Channel.GetNextQueryName(request)
        End Function
        
        ''' <summary>
        ''' Worked walk: Dim q As String, then GetFirstQueryName(h, q). Each GetNextQueryName(h, q)
        ''' sends q and overwrites it, so one variable carries the walk; editing q between steps
        ''' sends the edited text.
        ''' </summary>
        Public Function GetNextQueryName(ByVal Handle As Integer, ByRef QueryName As String) As Integer
            Dim inValue As QDasWebService.GetNextQueryNameRequest = New QDasWebService.GetNextQueryNameRequest()
            inValue.Handle = Handle
            ' Unlike the other GetNext members, this one sends the caller's current QueryName.
            ' Pass back the name from the previous GetFirstQueryName or GetNextQueryName call
            ' unchanged; the variable is then overwritten with the next name.
            inValue.QueryName = QueryName
            Dim retVal As QDasWebService.GetNextQueryNameResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextQueryName(inValue)
            QueryName = retVal.QueryName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function LoadQuery(ByVal request As QDasWebService.LoadQueryRequest) As QDasWebService.LoadQueryResponse Implements QDasWebService.IQdas_Web_Service.LoadQuery
            Return MyBase.Channel.LoadQuery(request)
        End Function
        
        ''' <summary>
        ''' QueryHandle is assigned once the reply arrives; FreeQuery takes such a handle.
        ''' </summary>
        Public Function LoadQuery(ByVal Handle As Integer, ByVal QueryName As String, ByRef QueryHandle As Integer) As Integer
            Dim inValue As QDasWebService.LoadQueryRequest = New QDasWebService.LoadQueryRequest()
            inValue.Handle = Handle
            ' QueryName is sent as text, with its case and spaces as given. LoadQuery,
            ' LoadQueryExt and LoadQueryExt2 all take it the same way.
            inValue.QueryName = QueryName
            Dim retVal As QDasWebService.LoadQueryResponse = CType(Me,QDasWebService.IQdas_Web_Service).LoadQuery(inValue)
            ' QueryHandle is a separate Integer from Handle. Members that take both expect the
            ' order Handle, QueryHandle, and since both are Integer a swap compiles.
            QueryHandle = retVal.QueryHandle
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function LoadQueryExt(ByVal request As QDasWebService.LoadQueryExtRequest) As QDasWebService.LoadQueryExtResponse Implements QDasWebService.IQdas_Web_Service.LoadQueryExt
            Return MyBase.Channel.LoadQueryExt(request)
        End Function
        
        ''' <summary>
        ''' Also returns Part_Char_List, the string that ExecuteQuery and
        ''' AddPartCharacteristicListToQuery take as input.
        ''' </summary>
        Public Function LoadQueryExt(ByVal Handle As Integer, ByVal QueryName As String, ByRef QueryHandle As Integer, ByRef Part_Char_List As String) As Integer
            Dim inValue As QDasWebService.LoadQueryExtRequest = New QDasWebService.LoadQueryExtRequest()
            inValue.Handle = Handle
            inValue.QueryName = QueryName
            Dim retVal As QDasWebService.LoadQueryExtResponse = CType(Me,QDasWebService.IQdas_Web_Service).LoadQueryExt(inValue)
            QueryHandle = retVal.QueryHandle
            Part_Char_List = retVal.Part_Char_List
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function LoadQueryExt2(ByVal request As QDasWebService.LoadQueryExt2Request) As QDasWebService.LoadQueryExt2Response Implements QDasWebService.IQdas_Web_Service.LoadQueryExt2
            Return MyBase.Channel.LoadQueryExt2(request)
        End Function
        
        ''' <summary>
        ''' Like LoadQueryExt, plus DefaultOptions and DefaultSort.
        ''' </summary>
        Public Function LoadQueryExt2(ByVal Handle As Integer, ByVal QueryName As String, ByVal DefaultOptions As Boolean, ByVal DefaultSort As Boolean, ByRef QueryHandle As Integer, ByRef Part_Char_List As String) As Integer
            Dim inValue As QDasWebService.LoadQueryExt2Request = New QDasWebService.LoadQueryExt2Request()
            inValue.Handle = Handle
            inValue.QueryName = QueryName
            ' DefaultOptions and DefaultSort are adjacent Booleans after QueryName, so swapping
            ' them compiles. CreateQueryExt takes the same pair in the same order.
            inValue.DefaultOptions = DefaultOptions
            inValue.DefaultSort = DefaultSort
            Dim retVal As QDasWebService.LoadQueryExt2Response = CType(Me,QDasWebService.IQdas_Web_Service).LoadQueryExt2(inValue)
            QueryHandle = retVal.QueryHandle
            Part_Char_List = retVal.Part_Char_List
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function CreateQuery(ByVal request As QDasWebService.CreateQueryRequest) As QDasWebService.CreateQueryResponse Implements QDasWebService.IQdas_Web_Service.CreateQuery
            Return MyBase.Channel.CreateQuery(request)
        End Function
        
        ''' <summary>
        ''' Only the handle is sent; QueryHandle comes back.
        ''' </summary>
        Public Function CreateQuery(ByVal Handle As Integer, ByRef QueryHandle As Integer) As Integer
            Dim inValue As QDasWebService.CreateQueryRequest = New QDasWebService.CreateQueryRequest()
            inValue.Handle = Handle
            Dim retVal As QDasWebService.CreateQueryResponse = CType(Me,QDasWebService.IQdas_Web_Service).CreateQuery(inValue)
            ' QueryHandle is the only output, and no query name is sent. SaveQuery is the member
            ' that takes a QueryName together with a QueryHandle such as this one.
            QueryHandle = retVal.QueryHandle
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function CreateQueryExt(ByVal request As QDasWebService.CreateQueryExtRequest) As QDasWebService.CreateQueryExtResponse Implements QDasWebService.IQdas_Web_Service.CreateQueryExt
            Return MyBase.Channel.CreateQueryExt(request)
        End Function
        
        ''' <summary>
        ''' Adds DefaultOptions and DefaultSort to CreateQuery.
        ''' </summary>
        Public Function CreateQueryExt(ByVal Handle As Integer, ByVal DefaultOptions As Boolean, ByVal DefaultSort As Boolean, ByRef QueryHandle As Integer) As Integer
            Dim inValue As QDasWebService.CreateQueryExtRequest = New QDasWebService.CreateQueryExtRequest()
            inValue.Handle = Handle
            ' DefaultOptions comes before DefaultSort, as in LoadQueryExt2. Both are Boolean, so
            ' the compiler does not check their positional order.
            inValue.DefaultOptions = DefaultOptions
            inValue.DefaultSort = DefaultSort
            Dim retVal As QDasWebService.CreateQueryExtResponse = CType(Me,QDasWebService.IQdas_Web_Service).CreateQueryExt(inValue)
            QueryHandle = retVal.QueryHandle
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function CreateQueryFromXML(ByVal request As QDasWebService.CreateQueryFromXMLRequest) As QDasWebService.CreateQueryFromXMLResponse Implements QDasWebService.IQdas_Web_Service.CreateQueryFromXML
            Return MyBase.Channel.CreateQueryFromXML(request)
        End Function
        
        ''' <summary>
        ''' The XML string is sent unchanged and is not parsed here.
        ''' </summary>
        Public Function CreateQueryFromXML(ByVal Handle As Integer, ByVal QueryXMLString As String, ByRef QueryHandle As Integer) As Integer
            Dim inValue As QDasWebService.CreateQueryFromXMLRequest = New QDasWebService.CreateQueryFromXMLRequest()
            inValue.Handle = Handle
            ' QueryXMLString is copied as one String. Any problem with its content can be reported
            ' only by the service, through Result or a fault.
            inValue.QueryXMLString = QueryXMLString
            Dim retVal As QDasWebService.CreateQueryFromXMLResponse = CType(Me,QDasWebService.IQdas_Web_Service).CreateQueryFromXML(inValue)
            QueryHandle = retVal.QueryHandle
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function AddFilterToQuery(ByVal request As QDasWebService.AddFilterToQueryRequest) As QDasWebService.AddFilterToQueryResponse Implements QDasWebService.IQdas_Web_Service.AddFilterToQuery
            Return MyBase.Channel.AddFilterToQuery(request)
        End Function
        
        ''' <summary>
        ''' QueryLevel is a Byte; Part_Key and Char_Key are passed through unchanged.
        ''' </summary>
        Public Function AddFilterToQuery(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal FilterHandle As Integer, ByVal QueryLevel As Byte, ByVal Part_Key As Integer, ByVal Char_Key As Integer) As Integer
            Dim inValue As QDasWebService.AddFilterToQueryRequest = New QDasWebService.AddFilterToQueryRequest()
            inValue.Handle = Handle
            ' Handle, QueryHandle and FilterHandle are three adjacent Integers. Swapping
            ' QueryHandle and FilterHandle in a positional call compiles and sends each handle in
            ' the other's field.
            inValue.QueryHandle = QueryHandle
            inValue.FilterHandle = FilterHandle
            ' QueryLevel is a Byte between Integers. An Integer variable for it needs CByte, which
            ' throws OverflowException outside 0 to 255, while Part_Key and Char_Key after it take
            ' any Integer.
            inValue.QueryLevel = QueryLevel
            inValue.Part_Key = Part_Key
            inValue.Char_Key = Char_Key
            Dim retVal As QDasWebService.AddFilterToQueryResponse = CType(Me,QDasWebService.IQdas_Web_Service).AddFilterToQuery(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function AddFilterToQueryExt(ByVal request As QDasWebService.AddFilterToQueryExtRequest) As QDasWebService.AddFilterToQueryExtResponse Implements QDasWebService.IQdas_Web_Service.AddFilterToQueryExt
            Return MyBase.Channel.AddFilterToQueryExt(request)
        End Function
        
        ''' <summary>
        ''' Same as AddFilterToQuery plus ReplaceMode, a Byte.
        ''' </summary>
        Public Function AddFilterToQueryExt(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal FilterHandle As Integer, ByVal QueryLevel As Byte, ByVal Part_Key As Integer, ByVal Char_Key As Integer, ByVal ReplaceMode As Byte) As Integer
            Dim inValue As QDasWebService.AddFilterToQueryExtRequest = New QDasWebService.AddFilterToQueryExtRequest()
            inValue.Handle = Handle
            inValue.QueryHandle = QueryHandle
            inValue.FilterHandle = FilterHandle
            inValue.QueryLevel = QueryLevel
            inValue.Part_Key = Part_Key
            inValue.Char_Key = Char_Key
            ' ReplaceMode is the one input AddFilterToQuery lacks. The rest are copied in the same
            ' order, so a call moves between the two by adding or removing the last argument.
            inValue.ReplaceMode = ReplaceMode
            Dim retVal As QDasWebService.AddFilterToQueryExtResponse = CType(Me,QDasWebService.IQdas_Web_Service).AddFilterToQueryExt(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function AddUserGroupFilterToQuery(ByVal request As QDasWebService.AddUserGroupFilterToQueryRequest) As QDasWebService.AddUserGroupFilterToQueryResponse Implements QDasWebService.IQdas_Web_Service.AddUserGroupFilterToQuery
            Return MyBase.Channel.AddUserGroupFilterToQuery(request)
        End Function
        
        ''' <summary>
        ''' Only the two handles are sent.
        ''' </summary>
        Public Function AddUserGroupFilterToQuery(ByVal Handle As Integer, ByVal QueryHandle As Integer) As Integer
            Dim inValue As QDasWebService.AddUserGroupFilterToQueryRequest = New QDasWebService.AddUserGroupFilterToQueryRequest()
            inValue.Handle = Handle
            inValue.QueryHandle = QueryHandle
            Dim retVal As QDasWebService.AddUserGroupFilterToQueryResponse = CType(Me,QDasWebService.IQdas_Web_Service).AddUserGroupFilterToQuery(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function AddSortToQuery(ByVal request As QDasWebService.AddSortToQueryRequest) As QDasWebService.AddSortToQueryResponse Implements QDasWebService.IQdas_Web_Service.AddSortToQuery
            Return MyBase.Channel.AddSortToQuery(request)
        End Function
        
        ''' <summary>
        ''' Direction is a Byte.
        ''' </summary>
        Public Function AddSortToQuery(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal SortKey As Integer, ByVal Direction As Byte) As Integer
            Dim inValue As QDasWebService.AddSortToQueryRequest = New QDasWebService.AddSortToQueryRequest()
            inValue.Handle = Handle
            inValue.QueryHandle = QueryHandle
            inValue.SortKey = SortKey
            ' Each call sends one SortKey and one Direction, so sorting on several keys takes one
            ' call per key, made in whatever order the caller chooses.
            inValue.Direction = Direction
            Dim retVal As QDasWebService.AddSortToQueryResponse = CType(Me,QDasWebService.IQdas_Web_Service).AddSortToQuery(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function AddPartCharacteristicListToQuery(ByVal request As QDasWebService.AddPartCharacteristicListToQueryRequest) As QDasWebService.AddPartCharacteristicListToQueryResponse Implements QDasWebService.IQdas_Web_Service.AddPartCharacteristicListToQuery
            Return MyBase.Channel.AddPartCharacteristicListToQuery(request)
        End Function
        
        ''' <summary>
        ''' Part_Char_List is sent as text, unchanged.
        ''' </summary>
        Public Function AddPartCharacteristicListToQuery(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal Part_Char_List As String) As Integer
            Dim inValue As QDasWebService.AddPartCharacteristicListToQueryRequest = New QDasWebService.AddPartCharacteristicListToQueryRequest()
            inValue.Handle = Handle
            inValue.QueryHandle = QueryHandle
            inValue.Part_Char_List = Part_Char_List
            Dim retVal As QDasWebService.AddPartCharacteristicListToQueryResponse = CType(Me,QDasWebService.IQdas_Web_Service).AddPartCharacteristicListToQuery(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SetQueryProperty(ByVal request As QDasWebService.SetQueryPropertyRequest) As QDasWebService.SetQueryPropertyResponse Implements QDasWebService.IQdas_Web_Service.SetQueryProperty
            Return MyBase.Channel.SetQueryProperty(request)
        End Function
        
        ''' <summary>
        ''' PropertyValue is always a String.
        ''' </summary>
        Public Function SetQueryProperty(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal PropertyKey As Integer, ByVal PropertyValue As String) As Integer
            Dim inValue As QDasWebService.SetQueryPropertyRequest = New QDasWebService.SetQueryPropertyRequest()
            inValue.Handle = Handle
            inValue.QueryHandle = QueryHandle
            ' PropertyKey picks the property and PropertyValue carries its value as text, so
            ' numbers and flags must be formatted by the caller, as with SetProperty.
            inValue.PropertyKey = PropertyKey
            inValue.PropertyValue = PropertyValue
            Dim retVal As QDasWebService.SetQueryPropertyResponse = CType(Me,QDasWebService.IQdas_Web_Service).SetQueryProperty(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SaveQuery(ByVal request As QDasWebService.SaveQueryRequest) As QDasWebService.SaveQueryResponse Implements QDasWebService.IQdas_Web_Service.SaveQuery
            Return MyBase.Channel.SaveQuery(request)
        End Function
        
        ''' <summary>
        ''' The name comes before the handle, as in SaveFilter and SaveReportingJob.
        ''' </summary>
        Public Function SaveQuery(ByVal Handle As Integer, ByVal QueryName As String, ByVal QueryHandle As Integer) As Integer
            Dim inValue As QDasWebService.SaveQueryRequest = New QDasWebService.SaveQueryRequest()
            inValue.Handle = Handle
            ' QueryName comes before QueryHandle. A call written as (h, qh, name) fails to compile
            ' under Option Strict, because neither a String nor an Integer converts implicitly
            ' into the other, so this order cannot be swapped silently.
            inValue.QueryName = QueryName
            inValue.QueryHandle = QueryHandle
            Dim retVal As QDasWebService.SaveQueryResponse = CType(Me,QDasWebService.IQdas_Web_Service).SaveQuery(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ExecuteQuery(ByVal request As QDasWebService.ExecuteQueryRequest) As QDasWebService.ExecuteQueryResponse Implements QDasWebService.IQdas_Web_Service.ExecuteQuery
            Return MyBase.Channel.ExecuteQuery(request)
        End Function
        
        ''' <summary>
        ''' Part_Char_List is sent with the query handle.
        ''' </summary>
        Public Function ExecuteQuery(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal Part_Char_List As String) As Integer
            Dim inValue As QDasWebService.ExecuteQueryRequest = New QDasWebService.ExecuteQueryRequest()
            inValue.Handle = Handle
            inValue.QueryHandle = QueryHandle
            ' The list travels with the query handle on each call. This class keeps no copy of it
            ' between calls, so every ExecuteQuery must pass it again.
            inValue.Part_Char_List = Part_Char_List
            Dim retVal As QDasWebService.ExecuteQueryResponse = CType(Me,QDasWebService.IQdas_Web_Service).ExecuteQuery(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ExecuteQuery_Ext(ByVal request As QDasWebService.ExecuteQuery_ExtRequest) As QDasWebService.ExecuteQuery_ExtResponse Implements QDasWebService.IQdas_Web_Service.ExecuteQuery_Ext
            Return MyBase.Channel.ExecuteQuery_Ext(request)
        End Function
        
        ''' <summary>
        ''' Like ExecuteQuery, plus the ReadWrite and LoadValues flags.
        ''' </summary>
        Public Function ExecuteQuery_Ext(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal Part_Char_List As String, ByVal ReadWrite As Boolean, ByVal LoadValues As Boolean) As Integer
            Dim inValue As QDasWebService.ExecuteQuery_ExtRequest = New QDasWebService.ExecuteQuery_ExtRequest()
            inValue.Handle = Handle
            inValue.QueryHandle = QueryHandle
            inValue.Part_Char_List = Part_Char_List
            ' ReadWrite and LoadValues are adjacent Booleans at the end, so swapping them
            ' compiles. The first three inputs match ExecuteQuery's.
            inValue.ReadWrite = ReadWrite
            inValue.LoadValues = LoadValues
            Dim retVal As QDasWebService.ExecuteQuery_ExtResponse = CType(Me,QDasWebService.IQdas_Web_Service).ExecuteQuery_Ext(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstPartQuery(ByVal request As QDasWebService.GetFirstPartQueryRequest) As QDasWebService.GetFirstPartQueryResponse Implements QDasWebService.IQdas_Web_Service.GetFirstPartQuery
            Return MyBase.Channel.GetFirstPartQuery(request)
        End Function
        
        ''' <summary>
        ''' Start of the part walk on a query handle.
        ''' </summary>
        Public Function GetFirstPartQuery(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal KFieldList As String, ByRef KResultList As String) As Integer
            Dim inValue As QDasWebService.GetFirstPartQueryRequest = New QDasWebService.GetFirstPartQueryRequest()
            inValue.Handle = Handle
            inValue.QueryHandle = QueryHandle
            inValue.KFieldList = KFieldList
            Dim retVal As QDasWebService.GetFirstPartQueryResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstPartQuery(inValue)
            ' KResultList comes back as one String per step and is not split here; taking the
            ' fields apart is left to the caller.
            KResultList = retVal.KResultList
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextPartQuery(ByVal request As QDasWebService.GetNextPartQueryRequest) As QDasWebService.GetNextPartQueryResponse Implements QDasWebService.IQdas_Web_Service.GetNextPartQuery
            Return MyBase.Channel.GetNextPartQuery(request)
        End Function
        
        ''' <summary>
        ''' KFieldList is sent only by GetFirstPartQuery. This call sends just the two handles, so
        ''' the field list cannot change between steps.
        ''' </summary>
        Public Function GetNextPartQuery(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByRef KResultList As String) As Integer
            Dim inValue As QDasWebService.GetNextPartQueryRequest = New QDasWebService.GetNextPartQueryRequest()
            inValue.Handle = Handle
            ' Worked walk: call GetFirstPartQuery(h, qh, fields, r), then GetNextPartQuery(h, qh,
            ' r) per step. Each step overwrites r, so a caller keeping earlier rows must copy r
            ' before the next call.
            inValue.QueryHandle = QueryHandle
            Dim retVal As QDasWebService.GetNextPartQueryResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextPartQuery(inValue)
            KResultList = retVal.KResultList
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SkipPartQuery(ByVal request As QDasWebService.SkipPartQueryRequest) As QDasWebService.SkipPartQueryResponse Implements QDasWebService.IQdas_Web_Service.SkipPartQuery
            Return MyBase.Channel.SkipPartQuery(request)
        End Function
        
        ''' <summary>
        ''' Num is sent as given, with no range check in this proxy.
        ''' </summary>
        Public Function SkipPartQuery(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal Num As Integer, ByRef KResultList As String) As Integer
            Dim inValue As QDasWebService.SkipPartQueryRequest = New QDasWebService.SkipPartQueryRequest()
            inValue.Handle = Handle
            inValue.QueryHandle = QueryHandle
            ' Num is an Integer like the two handles before it, so a positional swap of
            ' QueryHandle and Num compiles.
            inValue.Num = Num
            Dim retVal As QDasWebService.SkipPartQueryResponse = CType(Me,QDasWebService.IQdas_Web_Service).SkipPartQuery(inValue)
            KResultList = retVal.KResultList
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstCharQuery(ByVal request As QDasWebService.GetFirstCharQueryRequest) As QDasWebService.GetFirstCharQueryResponse Implements QDasWebService.IQdas_Web_Service.GetFirstCharQuery
            Return MyBase.Channel.GetFirstCharQuery(request)
        End Function
        
        ''' <summary>
        ''' Part_Key and KFieldList are sent only here; GetNextCharQuery and SkipCharQuery do not
        ''' repeat them.
        ''' </summary>
        Public Function GetFirstCharQuery(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal Part_Key As Integer, ByVal KFieldList As String, ByRef KResultList As String) As Integer
            Dim inValue As QDasWebService.GetFirstCharQueryRequest = New QDasWebService.GetFirstCharQueryRequest()
            inValue.Handle = Handle
            inValue.QueryHandle = QueryHandle
            ' Part_Key sits between QueryHandle and KFieldList. A swap among the first three
            ' Integers compiles, but KFieldList, the only String, cannot be moved without a
            ' compile error.
            inValue.Part_Key = Part_Key
            inValue.KFieldList = KFieldList
            Dim retVal As QDasWebService.GetFirstCharQueryResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstCharQuery(inValue)
            KResultList = retVal.KResultList
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextCharQuery(ByVal request As QDasWebService.GetNextCharQueryRequest) As QDasWebService.GetNextCharQueryResponse Implements QDasWebService.IQdas_Web_Service.GetNextCharQuery
            Return MyBase.Channel.GetNextCharQuery(request)
        End Function
        
        ''' <summary>
        ''' Only the two handles are sent; Part_Key and KFieldList go only with GetFirstCharQuery.
        ''' </summary>
        Public Function GetNextCharQuery(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByRef KResultList As String) As Integer
            Dim inValue As QDasWebService.GetNextCharQueryRequest = New QDasWebService.GetNextCharQueryRequest()
            inValue.Handle = Handle
            ' The request is identical on every step for a given QueryHandle, so two
            ' characteristic walks on the same query handle cannot be told apart by what is sent.
            inValue.QueryHandle = QueryHandle
            Dim retVal As QDasWebService.GetNextCharQueryResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextCharQuery(inValue)
            KResultList = retVal.KResultList
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SkipCharQuery(ByVal request As QDasWebService.SkipCharQueryRequest) As QDasWebService.SkipCharQueryResponse Implements QDasWebService.IQdas_Web_Service.SkipCharQuery
            Return MyBase.Channel.SkipCharQuery(request)
        End Function
        
        ''' <summary>
        ''' Num is sent as given, with no range check in this proxy.
        ''' </summary>
        Public Function SkipCharQuery(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal Num As Integer, ByRef KResultList As String) As Integer
            Dim inValue As QDasWebService.SkipCharQueryRequest = New QDasWebService.SkipCharQueryRequest()
            inValue.Handle = Handle
            inValue.QueryHandle = QueryHandle
            ' As in SkipPartQuery, Num follows the two handles as a third Integer, and KResultList
            ' is overwritten with the reply after the skip.
            inValue.Num = Num
            Dim retVal As QDasWebService.SkipCharQueryResponse = CType(Me,QDasWebService.IQdas_Web_Service).SkipCharQuery(inValue)
            KResultList = retVal.KResultList
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstValueQuery(ByVal request As QDasWebService.GetFirstValueQueryRequest) As QDasWebService.GetFirstValueQueryResponse Implements QDasWebService.IQdas_Web_Service.GetFirstValueQuery
            Return MyBase.Channel.GetFirstValueQuery(request)
        End Function
        
        ''' <summary>
        ''' Part_Key, Char_Key and KFieldList are sent only here; the next and skip calls send just
        ''' the handles and Num.
        ''' </summary>
        Public Function GetFirstValueQuery(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal Part_Key As Integer, ByVal Char_Key As Integer, ByVal KFieldList As String, ByRef KResultList As String) As Integer
            Dim inValue As QDasWebService.GetFirstValueQueryRequest = New QDasWebService.GetFirstValueQueryRequest()
            inValue.Handle = Handle
            inValue.QueryHandle = QueryHandle
            ' Part_Key and Char_Key are adjacent Integers, so swapping them in a positional call
            ' compiles.
            inValue.Part_Key = Part_Key
            inValue.Char_Key = Char_Key
            inValue.KFieldList = KFieldList
            Dim retVal As QDasWebService.GetFirstValueQueryResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstValueQuery(inValue)
            KResultList = retVal.KResultList
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextValueQuery(ByVal request As QDasWebService.GetNextValueQueryRequest) As QDasWebService.GetNextValueQueryResponse Implements QDasWebService.IQdas_Web_Service.GetNextValueQuery
            Return MyBase.Channel.GetNextValueQuery(request)
        End Function
        
        ''' <summary>
        ''' Only the two handles are sent; Part_Key, Char_Key and KFieldList go only with
        ''' GetFirstValueQuery.
        ''' </summary>
        Public Function GetNextValueQuery(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByRef KResultList As String) As Integer
            Dim inValue As QDasWebService.GetNextValueQueryRequest = New QDasWebService.GetNextValueQueryRequest()
            inValue.Handle = Handle
            ' As in the part and characteristic walks, each step sends only the two handles and
            ' overwrites KResultList, so earlier rows survive only if the caller copied them.
            inValue.QueryHandle = QueryHandle
            Dim retVal As QDasWebService.GetNextValueQueryResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextValueQuery(inValue)
            KResultList = retVal.KResultList
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SkipValueQuery(ByVal request As QDasWebService.SkipValueQueryRequest) As QDasWebService.SkipValueQueryResponse Implements QDasWebService.IQdas_Web_Service.SkipValueQuery
            Return MyBase.Channel.SkipValueQuery(request)
        End Function
        
        ''' <summary>
        ''' Num is sent as given, with no range check in this proxy.
        ''' </summary>
        Public Function SkipValueQuery(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal Num As Integer, ByRef KResultList As String) As Integer
            Dim inValue As QDasWebService.SkipValueQueryRequest = New QDasWebService.SkipValueQueryRequest()
            inValue.Handle = Handle
            inValue.QueryHandle = QueryHandle
            inValue.Num = Num
            Dim retVal As QDasWebService.SkipValueQueryResponse = CType(Me,QDasWebService.IQdas_Web_Service).SkipValueQuery(inValue)
            KResultList = retVal.KResultList
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function FreeQuery(ByVal request As QDasWebService.FreeQueryRequest) As QDasWebService.FreeQueryResponse Implements QDasWebService.IQdas_Web_Service.FreeQuery
            Return MyBase.Channel.FreeQuery(request)
        End Function
        
        ''' <summary>
        ''' Takes a QueryHandle from LoadQuery, LoadQueryExt, LoadQueryExt2, CreateQuery,
        ''' CreateQueryExt or CreateQueryFromXML.
        ''' </summary>
        Public Function FreeQuery(ByVal Handle As Integer, ByVal QueryHandle As Integer) As Integer
            Dim inValue As QDasWebService.FreeQueryRequest = New QDasWebService.FreeQueryRequest()
            inValue.Handle = Handle
            ' QueryHandle is sent as given. The instance keeps no list of live query handles, so
            ' freeing one twice, or passing a FilterHandle here, compiles and is sent unchanged.
            inValue.QueryHandle = QueryHandle
            Dim retVal As QDasWebService.FreeQueryResponse = CType(Me,QDasWebService.IQdas_Web_Service).FreeQuery(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstFilterName(ByVal request As QDasWebService.GetFirstFilterNameRequest) As QDasWebService.GetFirstFilterNameResponse Implements QDasWebService.IQdas_Web_Service.GetFirstFilterName
            Return MyBase.Channel.GetFirstFilterName(request)
        End Function
        
        ''' <summary>
        ''' Start of the filter-name walk; GetNextFilterName sends only the handle.
        ''' </summary>
        Public Function GetFirstFilterName(ByVal Handle As Integer, ByRef FilterName As String) As Integer
            Dim inValue As QDasWebService.GetFirstFilterNameRequest = New QDasWebService.GetFirstFilterNameRequest()
            inValue.Handle = Handle
            Dim retVal As QDasWebService.GetFirstFilterNameResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstFilterName(inValue)
            FilterName = retVal.FilterName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextFilterName(ByVal request As QDasWebService.GetNextFilterNameRequest) As QDasWebService.GetNextFilterNameResponse Implements QDasWebService.IQdas_Web_Service.GetNextFilterName
            Return MyBase.Channel.GetNextFilterName(request)
        End Function
        
        ''' <summary>
        ''' Unlike GetNextQueryName, which sends the current name, this request holds Handle alone.
        ''' FilterName is only written and never read, so its value before the call has no effect.
        ''' </summary>
        Public Function GetNextFilterName(ByVal Handle As Integer, ByRef FilterName As String) As Integer
            Dim inValue As QDasWebService.GetNextFilterNameRequest = New QDasWebService.GetNextFilterNameRequest()
            inValue.Handle = Handle
            Dim retVal As QDasWebService.GetNextFilterNameResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextFilterName(inValue)
            FilterName = retVal.FilterName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstFilterNameExt(ByVal request As QDasWebService.GetFirstFilterNameExtRequest) As QDasWebService.GetFirstFilterNameExtResponse Implements QDasWebService.IQdas_Web_Service.GetFirstFilterNameExt
            Return MyBase.Channel.GetFirstFilterNameExt(request)
        End Function
        
        ''' <summary>
        ''' Also returns FilterLevel and FilterIdent; LoadFilterByID takes a FilterIdent.
        ''' </summary>
        Public Function GetFirstFilterNameExt(ByVal Handle As Integer, ByRef FilterLevel As Integer, ByRef FilterIdent As Integer, ByRef FilterName As String) As Integer
            Dim inValue As QDasWebService.GetFirstFilterNameExtRequest = New QDasWebService.GetFirstFilterNameExtRequest()
            inValue.Handle = Handle
            Dim retVal As QDasWebService.GetFirstFilterNameExtResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstFilterNameExt(inValue)
            ' LoadFilter takes the FilterName returned here, and LoadFilterByID takes the
            ' FilterIdent. Both of those calls return a FilterHandle.
            FilterLevel = retVal.FilterLevel
            FilterIdent = retVal.FilterIdent
            FilterName = retVal.FilterName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextFilterNameExt(ByVal request As QDasWebService.GetNextFilterNameExtRequest) As QDasWebService.GetNextFilterNameExtResponse Implements QDasWebService.IQdas_Web_Service.GetNextFilterNameExt
            Return MyBase.Channel.GetNextFilterNameExt(request)
        End Function
        
        ''' <summary>
        ''' Only the handle is sent.
        ''' </summary>
        Public Function GetNextFilterNameExt(ByVal Handle As Integer, ByRef FilterLevel As Integer, ByRef FilterIdent As Integer, ByRef FilterName As String) As Integer
            Dim inValue As QDasWebService.GetNextFilterNameExtRequest = New QDasWebService.GetNextFilterNameExtRequest()
            inValue.Handle = Handle
            Dim retVal As QDasWebService.GetNextFilterNameExtResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextFilterNameExt(inValue)
            FilterLevel = retVal.FilterLevel
            FilterIdent = retVal.FilterIdent
            FilterName = retVal.FilterName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function LoadFilter(ByVal request As QDasWebService.LoadFilterRequest) As QDasWebService.LoadFilterResponse Implements QDasWebService.IQdas_Web_Service.LoadFilter
            Return MyBase.Channel.LoadFilter(request)
        End Function
        
        ''' <summary>
        ''' FilterHandle is assigned once the reply arrives.
        ''' </summary>
        Public Function LoadFilter(ByVal Handle As Integer, ByVal FilterName As String, ByRef FilterHandle As Integer) As Integer
            Dim inValue As QDasWebService.LoadFilterRequest = New QDasWebService.LoadFilterRequest()
            inValue.Handle = Handle
            ' FilterName is sent as text. The FilterHandle returned is the Integer that
            ' AddFilterToQuery, SaveFilter and FreeFilter take.
            inValue.FilterName = FilterName
            Dim retVal As QDasWebService.LoadFilterResponse = CType(Me,QDasWebService.IQdas_Web_Service).LoadFilter(inValue)
            FilterHandle = retVal.FilterHandle
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function LoadFilterByID(ByVal request As QDasWebService.LoadFilterByIDRequest) As QDasWebService.LoadFilterByIDResponse Implements QDasWebService.IQdas_Web_Service.LoadFilterByID
            Return MyBase.Channel.LoadFilterByID(request)
        End Function
        
        ''' <summary>
        ''' Returns the filter's name together with its handle.
        ''' </summary>
        Public Function LoadFilterByID(ByVal Handle As Integer, ByVal FilterIdent As Integer, ByRef FilterName As String, ByRef FilterHandle As Integer) As Integer
            Dim inValue As QDasWebService.LoadFilterByIDRequest = New QDasWebService.LoadFilterByIDRequest()
            inValue.Handle = Handle
            ' FilterIdent is the only selector. FilterName and FilterHandle both come back, so a
            ' caller starting from an ident also learns the name.
            inValue.FilterIdent = FilterIdent
            Dim retVal As QDasWebService.LoadFilterByIDResponse = CType(Me,QDasWebService.IQdas_Web_Service).LoadFilterByID(inValue)
            FilterName = retVal.FilterName
            FilterHandle = retVal.FilterHandle
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function CreateFilterFromFilters(ByVal request As QDasWebService.CreateFilterFromFiltersRequest) As QDasWebService.CreateFilterFromFiltersResponse Implements QDasWebService.IQdas_Web_Service.CreateFilterFromFilters
            Return MyBase.Channel.CreateFilterFromFilters(request)
        End Function
        
        ''' <summary>
        ''' Operator is bracketed because it is a keyword. SourceFilters is sent as a single string.
        ''' </summary>
        Public Function CreateFilterFromFilters(ByVal Handle As Integer, ByVal [Operator] As Byte, ByVal SourceFilters As String, ByRef FilterHandle As Integer) As Integer
            Dim inValue As QDasWebService.CreateFilterFromFiltersRequest = New QDasWebService.CreateFilterFromFiltersRequest()
            inValue.Handle = Handle
            inValue.Operator = [Operator]
            ' SourceFilters carries the sources in one String. The proxy neither builds nor splits
            ' it, so the caller writes it in the text form the service reads.
            inValue.SourceFilters = SourceFilters
            Dim retVal As QDasWebService.CreateFilterFromFiltersResponse = CType(Me,QDasWebService.IQdas_Web_Service).CreateFilterFromFilters(inValue)
            FilterHandle = retVal.FilterHandle
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function CreateFilter(ByVal request As QDasWebService.CreateFilterRequest) As QDasWebService.CreateFilterResponse Implements QDasWebService.IQdas_Web_Service.CreateFilter
            Return MyBase.Channel.CreateFilter(request)
        End Function
        
        ''' <summary>
        ''' k_r_key and CompOp are Byte, while ausgabepunkt is an Integer and Condition is text.
        ''' </summary>
        Public Function CreateFilter(ByVal Handle As Integer, ByVal k_r_key As Byte, ByVal ausgabepunkt As Integer, ByVal Condition As String, ByVal CompOp As Byte, ByRef FilterHandle As Integer) As Integer
            Dim inValue As QDasWebService.CreateFilterRequest = New QDasWebService.CreateFilterRequest()
            inValue.Handle = Handle
            ' k_r_key and CompOp are Bytes, so an Integer variable for either needs CByte.
            ' Condition, the only String, cannot be moved by position without a compile error.
            inValue.k_r_key = k_r_key
            inValue.ausgabepunkt = ausgabepunkt
            inValue.Condition = Condition
            inValue.CompOp = CompOp
            Dim retVal As QDasWebService.CreateFilterResponse = CType(Me,QDasWebService.IQdas_Web_Service).CreateFilter(inValue)
            FilterHandle = retVal.FilterHandle
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function CreateFilterFromSQL(ByVal request As QDasWebService.CreateFilterFromSQLRequest) As QDasWebService.CreateFilterFromSQLResponse Implements QDasWebService.IQdas_Web_Service.CreateFilterFromSQL
            Return MyBase.Channel.CreateFilterFromSQL(request)
        End Function
        
        ''' <summary>
        ''' FilterString is sent unchanged.
        ''' </summary>
        Public Function CreateFilterFromSQL(ByVal Handle As Integer, ByVal FilterString As String, ByRef FilterHandle As Integer) As Integer
            Dim inValue As QDasWebService.CreateFilterFromSQLRequest = New QDasWebService.CreateFilterFromSQLRequest()
            inValue.Handle = Handle
            ' The FilterHandle returned is the same kind of Integer as from LoadFilter or
            ' CreateFilter, so AddFilterToQuery accepts any of them.
            inValue.FilterString = FilterString
            Dim retVal As QDasWebService.CreateFilterFromSQLResponse = CType(Me,QDasWebService.IQdas_Web_Service).CreateFilterFromSQL(inValue)
            FilterHandle = retVal.FilterHandle
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SaveFilter(ByVal request As QDasWebService.SaveFilterRequest) As QDasWebService.SaveFilterResponse Implements QDasWebService.IQdas_Web_Service.SaveFilter
            Return MyBase.Channel.SaveFilter(request)
        End Function
        
        ''' <summary>
        ''' The name comes before the handle, as in SaveQuery.
        ''' </summary>
        Public Function SaveFilter(ByVal Handle As Integer, ByVal FilterName As String, ByVal FilterHandle As Integer) As Integer
            Dim inValue As QDasWebService.SaveFilterRequest = New QDasWebService.SaveFilterRequest()
            inValue.Handle = Handle
            inValue.FilterName = FilterName
            inValue.FilterHandle = FilterHandle
            Dim retVal As QDasWebService.SaveFilterResponse = CType(Me,QDasWebService.IQdas_Web_Service).SaveFilter(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function FreeFilter(ByVal request As QDasWebService.FreeFilterRequest) As QDasWebService.FreeFilterResponse Implements QDasWebService.IQdas_Web_Service.FreeFilter
            Return MyBase.Channel.FreeFilter(request)
        End Function
        
        ''' <summary>
        ''' Takes a FilterHandle from any of the load or create filter calls.
        ''' </summary>
        Public Function FreeFilter(ByVal Handle As Integer, ByVal FilterHandle As Integer) As Integer
            Dim inValue As QDasWebService.FreeFilterRequest = New QDasWebService.FreeFilterRequest()
            inValue.Handle = Handle
            ' FreeFilter and FreeQuery both take two Integers, so passing a FilterHandle to
            ' FreeQuery, or the reverse, compiles. The request type alone decides which operation
            ' receives it.
            inValue.FilterHandle = FilterHandle
            Dim retVal As QDasWebService.FreeFilterResponse = CType(Me,QDasWebService.IQdas_Web_Service).FreeFilter(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function CreateDirectSQL(ByVal request As QDasWebService.CreateDirectSQLRequest) As QDasWebService.CreateDirectSQLResponse Implements QDasWebService.IQdas_Web_Service.CreateDirectSQL
            Return MyBase.Channel.CreateDirectSQL(request)
        End Function
        
        ''' <summary>
        ''' Returns the SQLHandle that the other direct-SQL calls take.
        ''' </summary>
        Public Function CreateDirectSQL(ByVal Handle As Integer, ByRef SQLHandle As Integer) As Integer
            Dim inValue As QDasWebService.CreateDirectSQLRequest = New QDasWebService.CreateDirectSQLRequest()
            ' SQLHandle is the only output and is separate from Handle and QueryHandle.
            ' ExecuteDirectSQL, the row calls and FreeDirectSQL take it second, after Handle.
            inValue.Handle = Handle
            Dim retVal As QDasWebService.CreateDirectSQLResponse = CType(Me,QDasWebService.IQdas_Web_Service).CreateDirectSQL(inValue)
            SQLHandle = retVal.SQLHandle
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ExecuteDirectSQL(ByVal request As QDasWebService.ExecuteDirectSQLRequest) As QDasWebService.ExecuteDirectSQLResponse Implements QDasWebService.IQdas_Web_Service.ExecuteDirectSQL
            Return MyBase.Channel.ExecuteDirectSQL(request)
        End Function
        
        ''' <summary>
        ''' SQLString is sent unchanged. FieldList comes back for the rows read afterwards.
        ''' </summary>
        Public Function ExecuteDirectSQL(ByVal Handle As Integer, ByVal SQLHandle As Integer, ByVal SQLString As String, ByRef FieldList As String) As Integer
            Dim inValue As QDasWebService.ExecuteDirectSQLRequest = New QDasWebService.ExecuteDirectSQLRequest()
            inValue.Handle = Handle
            inValue.SQLHandle = SQLHandle
            ' SQLString goes out exactly as given. This class neither builds nor alters the
            ' statement, so any values it needs must already be in the text.
            inValue.SQLString = SQLString
            Dim retVal As QDasWebService.ExecuteDirectSQLResponse = CType(Me,QDasWebService.IQdas_Web_Service).ExecuteDirectSQL(inValue)
            ' FieldList is copied as one String before Result is returned. It is not split, nor
            ' checked against the rows read later.
            FieldList = retVal.FieldList
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstDirectSQLRow(ByVal request As QDasWebService.GetFirstDirectSQLRowRequest) As QDasWebService.GetFirstDirectSQLRowResponse Implements QDasWebService.IQdas_Web_Service.GetFirstDirectSQLRow
            Return MyBase.Channel.GetFirstDirectSQLRow(request)
        End Function
        
        ''' <summary>
        ''' pdf is sent on both the first-row and next-row calls.
        ''' </summary>
        Public Function GetFirstDirectSQLRow(ByVal Handle As Integer, ByVal SQLHandle As Integer, ByVal pdf As Boolean, ByRef ResultList As String) As Integer
            Dim inValue As QDasWebService.GetFirstDirectSQLRowRequest = New QDasWebService.GetFirstDirectSQLRowRequest()
            inValue.Handle = Handle
            inValue.SQLHandle = SQLHandle
            ' pdf is sent as given on this first row call. GetNextDirectSQLRow takes it again, so
            ' each row request can carry a different value.
            inValue.pdf = pdf
            Dim retVal As QDasWebService.GetFirstDirectSQLRowResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstDirectSQLRow(inValue)
            ResultList = retVal.ResultList
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextDirectSQLRow(ByVal request As QDasWebService.GetNextDirectSQLRowRequest) As QDasWebService.GetNextDirectSQLRowResponse Implements QDasWebService.IQdas_Web_Service.GetNextDirectSQLRow
            Return MyBase.Channel.GetNextDirectSQLRow(request)
        End Function
        
        ''' <summary>
        ''' Only the handles and pdf are sent.
        ''' </summary>
        Public Function GetNextDirectSQLRow(ByVal Handle As Integer, ByVal SQLHandle As Integer, ByVal pdf As Boolean, ByRef ResultList As String) As Integer
            Dim inValue As QDasWebService.GetNextDirectSQLRowRequest = New QDasWebService.GetNextDirectSQLRowRequest()
            inValue.Handle = Handle
            inValue.SQLHandle = SQLHandle
            ' Each step sends Handle, SQLHandle and pdf only and overwrites ResultList, so a row
            ' the caller wants to keep must be copied before the next call.
            inValue.pdf = pdf
            Dim retVal As QDasWebService.GetNextDirectSQLRowResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextDirectSQLRow(inValue)
            ResultList = retVal.ResultList
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function FreeDirectSQL(ByVal request As QDasWebService.FreeDirectSQLRequest) As QDasWebService.FreeDirectSQLResponse Implements QDasWebService.IQdas_Web_Service.FreeDirectSQL
            Return MyBase.Channel.FreeDirectSQL(request)
        End Function
        
        ''' <summary>
        ''' Takes the SQLHandle from CreateDirectSQL.
        ''' </summary>
        Public Function FreeDirectSQL(ByVal Handle As Integer, ByVal SQLHandle As Integer) As Integer
            Dim inValue As QDasWebService.FreeDirectSQLRequest = New QDasWebService.FreeDirectSQLRequest()
            inValue.Handle = Handle
            inValue.SQLHandle = SQLHandle
            Dim retVal As QDasWebService.FreeDirectSQLResponse = CType(Me,QDasWebService.IQdas_Web_Service).FreeDirectSQL(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstCatalog(ByVal request As QDasWebService.GetFirstCatalogRequest) As QDasWebService.GetFirstCatalogResponse Implements QDasWebService.IQdas_Web_Service.GetFirstCatalog
            Return MyBase.Channel.GetFirstCatalog(request)
        End Function
        
        ''' <summary>
        ''' Start of the catalog walk. SubCatalogs and ColumnKeyList come back with each entry.
        ''' </summary>
        Public Function GetFirstCatalog(ByVal Handle As Integer, ByRef CatalogKey As Integer, ByRef ColumnKeyList As String, ByRef SubCatalogs As Integer, ByRef CatalogName As String) As Integer
            Dim inValue As QDasWebService.GetFirstCatalogRequest = New QDasWebService.GetFirstCatalogRequest()
            inValue.Handle = Handle
            Dim retVal As QDasWebService.GetFirstCatalogResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstCatalog(inValue)
            ' CatalogKey is the value GetFirstSubCatalog, GetFirstCatalogEntry and
            ' GetFirstCatalogEntryComplete take. ColumnKeyList is returned as one String and not
            ' split here.
            CatalogKey = retVal.CatalogKey
            ColumnKeyList = retVal.ColumnKeyList
            SubCatalogs = retVal.SubCatalogs
            CatalogName = retVal.CatalogName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextCatalog(ByVal request As QDasWebService.GetNextCatalogRequest) As QDasWebService.GetNextCatalogResponse Implements QDasWebService.IQdas_Web_Service.GetNextCatalog
            Return MyBase.Channel.GetNextCatalog(request)
        End Function
        
        ''' <summary>
        ''' Only the handle is sent.
        ''' </summary>
        Public Function GetNextCatalog(ByVal Handle As Integer, ByRef CatalogKey As Integer, ByRef ColumnKeyList As String, ByRef SubCatalogs As Integer, ByRef CatalogName As String) As Integer
            Dim inValue As QDasWebService.GetNextCatalogRequest = New QDasWebService.GetNextCatalogRequest()
            inValue.Handle = Handle
            ' The four outputs overwrite the previous catalog's values on each step, ColumnKeyList
            ' included, so per-catalog column lists must be copied by the caller.
            Dim retVal As QDasWebService.GetNextCatalogResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextCatalog(inValue)
            CatalogKey = retVal.CatalogKey
            ColumnKeyList = retVal.ColumnKeyList
            SubCatalogs = retVal.SubCatalogs
            CatalogName = retVal.CatalogName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstSubCatalog(ByVal request As QDasWebService.GetFirstSubCatalogRequest) As QDasWebService.GetFirstSubCatalogResponse Implements QDasWebService.IQdas_Web_Service.GetFirstSubCatalog
            Return MyBase.Channel.GetFirstSubCatalog(request)
        End Function
        
        ''' <summary>
        ''' CatalogKey is sent with both the first and the next subcatalog calls.
        ''' </summary>
        Public Function GetFirstSubCatalog(ByVal Handle As Integer, ByVal CatalogKey As Integer, ByRef SubCatalog As Integer, ByRef SubCatalogName As String) As Integer
            Dim inValue As QDasWebService.GetFirstSubCatalogRequest = New QDasWebService.GetFirstSubCatalogRequest()
            inValue.Handle = Handle
            ' CatalogKey is an input here, taken from GetFirstCatalog or GetNextCatalog, and
            ' SubCatalog comes back as the output. The same key is sent again on each
            ' GetNextSubCatalog.
            inValue.CatalogKey = CatalogKey
            Dim retVal As QDasWebService.GetFirstSubCatalogResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstSubCatalog(inValue)
            SubCatalog = retVal.SubCatalog
            SubCatalogName = retVal.SubCatalogName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextSubCatalog(ByVal request As QDasWebService.GetNextSubCatalogRequest) As QDasWebService.GetNextSubCatalogResponse Implements QDasWebService.IQdas_Web_Service.GetNextSubCatalog
            Return MyBase.Channel.GetNextSubCatalog(request)
        End Function
        
        ''' <summary>
        ''' The current SubCatalog is not sent; only CatalogKey is.
        ''' </summary>
        Public Function GetNextSubCatalog(ByVal Handle As Integer, ByVal CatalogKey As Integer, ByRef SubCatalog As Integer, ByRef SubCatalogName As String) As Integer
            Dim inValue As QDasWebService.GetNextSubCatalogRequest = New QDasWebService.GetNextSubCatalogRequest()
            inValue.Handle = Handle
            ' Worked case: GetFirstSubCatalog(h, 7, s, n) followed by GetNextSubCatalog(h, 7, s,
            ' n) sends 7 both times. Passing a different key to the next call sends that key
            ' mid-walk, and nothing here prevents it.
            inValue.CatalogKey = CatalogKey
            Dim retVal As QDasWebService.GetNextSubCatalogResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextSubCatalog(inValue)
            SubCatalog = retVal.SubCatalog
            SubCatalogName = retVal.SubCatalogName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstCatalogEntry(ByVal request As QDasWebService.GetFirstCatalogEntryRequest) As QDasWebService.GetFirstCatalogEntryResponse Implements QDasWebService.IQdas_Web_Service.GetFirstCatalogEntry
            Return MyBase.Channel.GetFirstCatalogEntry(request)
        End Function
        
        ''' <summary>
        ''' CatalogKey, SubCatalog and ColKey are given here; GetNextCatalogEntry sends only ColKey.
        ''' </summary>
        Public Function GetFirstCatalogEntry(ByVal Handle As Integer, ByVal CatalogKey As Integer, ByVal SubCatalog As Integer, ByVal ColKey As Integer, ByRef EntryKey As Integer, ByRef OutStr As String) As Integer
            Dim inValue As QDasWebService.GetFirstCatalogEntryRequest = New QDasWebService.GetFirstCatalogEntryRequest()
            inValue.Handle = Handle
            ' CatalogKey, SubCatalog and ColKey are three adjacent Integers, so a positional swap
            ' among them compiles. Only ColKey is sent again by the next-entry call.
            inValue.CatalogKey = CatalogKey
            inValue.SubCatalog = SubCatalog
            inValue.ColKey = ColKey
            Dim retVal As QDasWebService.GetFirstCatalogEntryResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstCatalogEntry(inValue)
            EntryKey = retVal.EntryKey
            OutStr = retVal.OutStr
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextCatalogEntry(ByVal request As QDasWebService.GetNextCatalogEntryRequest) As QDasWebService.GetNextCatalogEntryResponse Implements QDasWebService.IQdas_Web_Service.GetNextCatalogEntry
            Return MyBase.Channel.GetNextCatalogEntry(request)
        End Function
        
        ''' <summary>
        ''' Only Handle and ColKey are sent, with no catalog or subcatalog key, so this call does
        ''' not choose which catalog is read.
        ''' </summary>
        Public Function GetNextCatalogEntry(ByVal Handle As Integer, ByVal ColKey As Integer, ByRef EntryKey As Integer, ByRef OutStr As String) As Integer
            Dim inValue As QDasWebService.GetNextCatalogEntryRequest = New QDasWebService.GetNextCatalogEntryRequest()
            inValue.Handle = Handle
            ' ColKey is the only selector besides Handle. A different ColKey on a later step is
            ' sent with no check against the one GetFirstCatalogEntry was given.
            inValue.ColKey = ColKey
            Dim retVal As QDasWebService.GetNextCatalogEntryResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextCatalogEntry(inValue)
            EntryKey = retVal.EntryKey
            OutStr = retVal.OutStr
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetAnotherColumn(ByVal request As QDasWebService.GetAnotherColumnRequest) As QDasWebService.GetAnotherColumnResponse Implements QDasWebService.IQdas_Web_Service.GetAnotherColumn
            Return MyBase.Channel.GetAnotherColumn(request)
        End Function
        
        ''' <summary>
        ''' Sends Handle and ColKey only, the same shape as GetNextCatalogEntry.
        ''' </summary>
        Public Function GetAnotherColumn(ByVal Handle As Integer, ByVal ColKey As Integer, ByRef EntryKey As Integer, ByRef OutStr As String) As Integer
            Dim inValue As QDasWebService.GetAnotherColumnRequest = New QDasWebService.GetAnotherColumnRequest()
            inValue.Handle = Handle
            inValue.ColKey = ColKey
            Dim retVal As QDasWebService.GetAnotherColumnResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetAnotherColumn(inValue)
            EntryKey = retVal.EntryKey
            OutStr = retVal.OutStr
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstCatalogEntryComplete(ByVal request As QDasWebService.GetFirstCatalogEntryCompleteRequest) As QDasWebService.GetFirstCatalogEntryCompleteResponse Implements QDasWebService.IQdas_Web_Service.GetFirstCatalogEntryComplete
            Return MyBase.Channel.GetFirstCatalogEntryComplete(request)
        End Function
        
        ''' <summary>
        ''' Eight text fields come back per entry.
        ''' </summary>
        Public Function GetFirstCatalogEntryComplete(ByVal Handle As Integer, ByVal CatalogKey As Integer, ByVal SubCatalog As Integer, ByRef EntryKey As Integer, ByRef NumberStr As String, ByRef NameStr As String, ByRef String3 As String, ByRef String4 As String, ByRef String5 As String, ByRef String6 As String, ByRef String7 As String, ByRef String8 As String) As Integer
            Dim inValue As QDasWebService.GetFirstCatalogEntryCompleteRequest = New QDasWebService.GetFirstCatalogEntryCompleteRequest()
            inValue.Handle = Handle
            inValue.CatalogKey = CatalogKey
            inValue.SubCatalog = SubCatalog
            Dim retVal As QDasWebService.GetFirstCatalogEntryCompleteResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstCatalogEntryComplete(inValue)
            ' EntryKey and the eight strings are copied in parameter order. NumberStr and NameStr
            ' come first, and String3 to String8 carry no other names in this class.
            EntryKey = retVal.EntryKey
            NumberStr = retVal.NumberStr
            NameStr = retVal.NameStr
            String3 = retVal.String3
            String4 = retVal.String4
            String5 = retVal.String5
            String6 = retVal.String6
            String7 = retVal.String7
            String8 = retVal.String8
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextCatalogEntryComplete(ByVal request As QDasWebService.GetNextCatalogEntryCompleteRequest) As QDasWebService.GetNextCatalogEntryCompleteResponse Implements QDasWebService.IQdas_Web_Service.GetNextCatalogEntryComplete
            Return MyBase.Channel.GetNextCatalogEntryComplete(request)
        End Function
        
        ''' <summary>
        ''' Only Handle is sent; no catalog or subcatalog key goes with this request.
        ''' </summary>
        Public Function GetNextCatalogEntryComplete(ByVal Handle As Integer, ByRef EntryKey As Integer, ByRef NumberStr As String, ByRef NameStr As String, ByRef String3 As String, ByRef String4 As String, ByRef String5 As String, ByRef String6 As String, ByRef String7 As String, ByRef String8 As String) As Integer
            Dim inValue As QDasWebService.GetNextCatalogEntryCompleteRequest = New QDasWebService.GetNextCatalogEntryCompleteRequest()
            inValue.Handle = Handle
            Dim retVal As QDasWebService.GetNextCatalogEntryCompleteResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextCatalogEntryComplete(inValue)
            ' All nine outputs are overwritten on every completed step, so no value from the
            ' previous entry carries over.
            EntryKey = retVal.EntryKey
            NumberStr = retVal.NumberStr
            NameStr = retVal.NameStr
            String3 = retVal.String3
            String4 = retVal.String4
            String5 = retVal.String5
            String6 = retVal.String6
            String7 = retVal.String7
            String8 = retVal.String8
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstCatalogEntryComplete_Ext(ByVal request As QDasWebService.GetFirstCatalogEntryComplete_ExtRequest) As QDasWebService.GetFirstCatalogEntryComplete_ExtResponse Implements QDasWebService.IQdas_Web_Service.GetFirstCatalogEntryComplete_Ext
            Return MyBase.Channel.GetFirstCatalogEntryComplete_Ext(request)
        End Function
        
        ''' <summary>
        ''' Ten text fields, Comment and State come back per entry.
        ''' </summary>
        Public Function GetFirstCatalogEntryComplete_Ext(ByVal Handle As Integer, ByVal CatalogKey As Integer, ByVal SubCatalog As Integer, ByRef EntryKey As Integer, ByRef NumberStr As String, ByRef NameStr As String, ByRef String3 As String, ByRef String4 As String, ByRef String5 As String, ByRef String6 As String, ByRef String7 As String, ByRef String8 As String, ByRef String9 As String, ByRef String10 As String, ByRef Comment As String, ByRef State As UInteger) As Integer
            Dim inValue As QDasWebService.GetFirstCatalogEntryComplete_ExtRequest = New QDasWebService.GetFirstCatalogEntryComplete_ExtRequest()
            inValue.Handle = Handle
            inValue.CatalogKey = CatalogKey
            inValue.SubCatalog = SubCatalog
            Dim retVal As QDasWebService.GetFirstCatalogEntryComplete_ExtResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstCatalogEntryComplete_Ext(inValue)
            ' Compared with GetFirstCatalogEntryComplete, this form adds String9, String10,
            ' Comment and State. All are copied from the same response in parameter order.
            EntryKey = retVal.EntryKey
            NumberStr = retVal.NumberStr
            NameStr = retVal.NameStr
            String3 = retVal.String3
            String4 = retVal.String4
            String5 = retVal.String5
            String6 = retVal.String6
            String7 = retVal.String7
            String8 = retVal.String8
            String9 = retVal.String9
            String10 = retVal.String10
            Comment = retVal.Comment
            ' State is the only unsigned output. Converting it to Integer needs an explicit
            ' conversion, which overflows above 2147483647.
            State = retVal.State
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextCatalogEntryComplete_Ext(ByVal request As QDasWebService.GetNextCatalogEntryComplete_ExtRequest) As QDasWebService.GetNextCatalogEntryComplete_ExtResponse Implements QDasWebService.IQdas_Web_Service.GetNextCatalogEntryComplete_Ext
            Return MyBase.Channel.GetNextCatalogEntryComplete_Ext(request)
        End Function
        
        ''' <summary>
        ''' Only Handle is sent; no catalog or subcatalog key goes with this request.
        ''' </summary>
        Public Function GetNextCatalogEntryComplete_Ext(ByVal Handle As Integer, ByRef EntryKey As Integer, ByRef NumberStr As String, ByRef NameStr As String, ByRef String3 As String, ByRef String4 As String, ByRef String5 As String, ByRef String6 As String, ByRef String7 As String, ByRef String8 As String, ByRef String9 As String, ByRef String10 As String, ByRef Comment As String, ByRef State As UInteger) As Integer
            Dim inValue As QDasWebService.GetNextCatalogEntryComplete_ExtRequest = New QDasWebService.GetNextCatalogEntryComplete_ExtRequest()
            inValue.Handle = Handle
            Dim retVal As QDasWebService.GetNextCatalogEntryComplete_ExtResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextCatalogEntryComplete_Ext(inValue)
            ' These assignments mirror GetFirstCatalogEntryComplete_Ext, including the UInteger
            ' State, so the same receiving variables serve both the first and the next calls.
            EntryKey = retVal.EntryKey
            NumberStr = retVal.NumberStr
            NameStr = retVal.NameStr
            String3 = retVal.String3
            String4 = retVal.String4
            String5 = retVal.String5
            String6 = retVal.String6
            String7 = retVal.String7
            String8 = retVal.String8
            String9 = retVal.String9
            String10 = retVal.String10
            Comment = retVal.Comment
            State = retVal.State
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function RecentSerNo_First(ByVal request As QDasWebService.RecentSerNo_FirstRequest) As QDasWebService.RecentSerNo_FirstResponse Implements QDasWebService.IQdas_Web_Service.RecentSerNo_First
            Return MyBase.Channel.RecentSerNo_First(request)
        End Function
        
        ''' <summary>
        ''' PartKey is given only here.
        ''' </summary>
        Public Function RecentSerNo_First(ByVal Handle As Integer, ByVal PartKey As Integer, ByRef SerialNo As String) As Integer
            Dim inValue As QDasWebService.RecentSerNo_FirstRequest = New QDasWebService.RecentSerNo_FirstRequest()
            inValue.Handle = Handle
            ' PartKey is an Integer sent with Handle. SerialNo comes back as text, so leading
            ' zeros or letters in it survive the copy.
            inValue.PartKey = PartKey
            Dim retVal As QDasWebService.RecentSerNo_FirstResponse = CType(Me,QDasWebService.IQdas_Web_Service).RecentSerNo_First(inValue)
            SerialNo = retVal.SerialNo
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function RecentSerNo_Next(ByVal request As QDasWebService.RecentSerNo_NextRequest) As QDasWebService.RecentSerNo_NextResponse Implements QDasWebService.IQdas_Web_Service.RecentSerNo_Next
            Return MyBase.Channel.RecentSerNo_Next(request)
        End Function
        
        ''' <summary>
        ''' PartKey is sent only by RecentSerNo_First; this call sends the session handle alone.
        ''' </summary>
        Public Function RecentSerNo_Next(ByVal Handle As Integer, ByRef SerialNo As String) As Integer
            Dim inValue As QDasWebService.RecentSerNo_NextRequest = New QDasWebService.RecentSerNo_NextRequest()
            ' No RecentSerNo_Next request holds a PartKey, so moving to another part means
            ' starting again with RecentSerNo_First.
            inValue.Handle = Handle
            Dim retVal As QDasWebService.RecentSerNo_NextResponse = CType(Me,QDasWebService.IQdas_Web_Service).RecentSerNo_Next(inValue)
            SerialNo = retVal.SerialNo
            Return retVal.Result
        End Function
        
        ''' <summary>
        ''' Long public name because GetFirstUser is the name of the overload below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function QDasWebService_IQdas_Web_Service_GetFirstUser(ByVal request As QDasWebService.GetFirstUserRequest) As QDasWebService.GetFirstUserResponse Implements QDasWebService.IQdas_Web_Service.GetFirstUser
            ' A request object handed to this form is passed on as is. The short-named overload
            ' below always sends a new, empty GetFirstUserRequest.
            Return MyBase.Channel.GetFirstUser(request)
        End Function
        
        ''' <summary>
        ''' The request carries no session handle and no input at all, so this proxy needs no
        ''' connect before calling it.
        ''' </summary>
        Public Function GetFirstUser(ByRef UserName As String) As Integer
            Dim inValue As QDasWebService.GetFirstUserRequest = New QDasWebService.GetFirstUserRequest()
            ' The request is created and sent with no fields set, so the reply cannot depend on
            ' anything this caller supplies.
            Dim retVal As QDasWebService.GetFirstUserResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstUser(inValue)
            UserName = retVal.UserName
            Return retVal.Result
        End Function
        
        ''' <summary>
        ''' Long public name because GetNextUser is the name of the overload below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function QDasWebService_IQdas_Web_Service_GetNextUser(ByVal request As QDasWebService.GetNextUserRequest) As QDasWebService.GetNextUserResponse Implements QDasWebService.IQdas_Web_Service.GetNextUser
            Return MyBase.Channel.GetNextUser(request)
        End Function
        
        ''' <summary>
        ''' No handle or input is sent, as with GetFirstUser.
        ''' </summary>
        Public Function GetNextUser(ByRef UserName As String) As Integer
            Dim inValue As QDasWebService.GetNextUserRequest = New QDasWebService.GetNextUserRequest()
            ' Both user calls send empty requests, so two callers walking users through the same
            ' endpoint send requests that cannot be told apart.
            Dim retVal As QDasWebService.GetNextUserResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextUser(inValue)
            UserName = retVal.UserName
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetLTTree(ByVal request As QDasWebService.GetLTTreeRequest) As QDasWebService.GetLTTreeResponse Implements QDasWebService.IQdas_Web_Service.GetLTTree
            Return MyBase.Channel.GetLTTree(request)
        End Function
        
        ''' <summary>
        ''' The tree comes back as one XML string.
        ''' </summary>
        Public Function GetLTTree(ByVal Handle As Integer, ByRef LTTree_XMLStr As String) As Integer
            Dim inValue As QDasWebService.GetLTTreeRequest = New QDasWebService.GetLTTreeRequest()
            inValue.Handle = Handle
            Dim retVal As QDasWebService.GetLTTreeResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetLTTree(inValue)
            ' LTTree_XMLStr is copied as one String and not parsed here. Its size is bounded only
            ' by what the binding allows for a reply.
            LTTree_XMLStr = retVal.LTTree_XMLStr
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SetLTEnvironment(ByVal request As QDasWebService.SetLTEnvironmentRequest) As QDasWebService.SetLTEnvironmentResponse Implements QDasWebService.IQdas_Web_Service.SetLTEnvironment
            Return MyBase.Channel.SetLTEnvironment(request)
        End Function
        
        ''' <summary>
        ''' LTAufteilung is sent as text, and LTModule and LTStrategy as integers.
        ''' </summary>
        Public Function SetLTEnvironment(ByVal Handle As Integer, ByVal LTModule As Integer, ByVal LTStrategy As Integer, ByVal LTAufteilung As String) As Integer
            Dim inValue As QDasWebService.SetLTEnvironmentRequest = New QDasWebService.SetLTEnvironmentRequest()
            inValue.Handle = Handle
            ' LTModule and LTStrategy are adjacent Integers, so swapping them compiles.
            ' LTAufteilung, the only String, comes last.
            inValue.LTModule = LTModule
            inValue.LTStrategy = LTStrategy
            inValue.LTAufteilung = LTAufteilung
            Dim retVal As QDasWebService.SetLTEnvironmentResponse = CType(Me,QDasWebService.IQdas_Web_Service).SetLTEnvironment(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function DoAction(ByVal request As QDasWebService.DoActionRequest) As QDasWebService.DoActionResponse Implements QDasWebService.IQdas_Web_Service.DoAction
            Return MyBase.Channel.DoAction(request)
        End Function
        
        ''' <summary>
        ''' The four Fkt numbers are passed through unchanged.
        ''' </summary>
        Public Function DoAction(ByVal Handle As Integer, ByVal Fkt_group As Integer, ByVal Fkt_nummer As Integer, ByVal Fkt_sub_nummer As Integer, ByVal Fkt_zus_nummer As Integer, ByRef Key_info_out As String) As Integer
            Dim inValue As QDasWebService.DoActionRequest = New QDasWebService.DoActionRequest()
            inValue.Handle = Handle
            ' Fkt_group, Fkt_nummer, Fkt_sub_nummer and Fkt_zus_nummer are four Integers in a row,
            ' so a positional swap among them compiles and sends a different combination.
            inValue.Fkt_group = Fkt_group
            inValue.Fkt_nummer = Fkt_nummer
            inValue.Fkt_sub_nummer = Fkt_sub_nummer
            inValue.Fkt_zus_nummer = Fkt_zus_nummer
            Dim retVal As QDasWebService.DoActionResponse = CType(Me,QDasWebService.IQdas_Web_Service).DoAction(inValue)
            Key_info_out = retVal.Key_info_out
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function DoAction_Ext(ByVal request As QDasWebService.DoAction_ExtRequest) As QDasWebService.DoAction_ExtResponse Implements QDasWebService.IQdas_Web_Service.DoAction_Ext
            Return MyBase.Channel.DoAction_Ext(request)
        End Function
        
        ''' <summary>
        ''' Like DoAction, plus the Parameters string.
        ''' </summary>
        Public Function DoAction_Ext(ByVal Handle As Integer, ByVal Fkt_group As Integer, ByVal Fkt_nummer As Integer, ByVal Fkt_sub_nummer As Integer, ByVal Fkt_zus_nummer As Integer, ByVal Parameters As String, ByRef Key_info_out As String) As Integer
            Dim inValue As QDasWebService.DoAction_ExtRequest = New QDasWebService.DoAction_ExtRequest()
            inValue.Handle = Handle
            inValue.Fkt_group = Fkt_group
            inValue.Fkt_nummer = Fkt_nummer
            inValue.Fkt_sub_nummer = Fkt_sub_nummer
            inValue.Fkt_zus_nummer = Fkt_zus_nummer
            ' Parameters is sent as one String after the four numbers. Everything else matches
            ' DoAction, so a DoAction call becomes a DoAction_Ext call by inserting this argument
            ' before Key_info_out.
            inValue.Parameters = Parameters
            Dim retVal As QDasWebService.DoAction_ExtResponse = CType(Me,QDasWebService.IQdas_Web_Service).DoAction_Ext(inValue)
            Key_info_out = retVal.Key_info_out
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetQMLasString(ByVal request As QDasWebService.GetQMLasStringRequest) As QDasWebService.GetQMLasStringResponse Implements QDasWebService.IQdas_Web_Service.GetQMLasString
            Return MyBase.Channel.GetQMLasString(request)
        End Function
        
        ''' <summary>
        ''' ParameterXML is sent unchanged and QMLResult comes back as a string.
        ''' </summary>
        Public Function GetQMLasString(ByVal Handle As Integer, ByVal ParameterXML As String, ByRef QMLResult As String) As Integer
            Dim inValue As QDasWebService.GetQMLasStringRequest = New QDasWebService.GetQMLasStringRequest()
            inValue.Handle = Handle
            inValue.ParameterXML = ParameterXML
            Dim retVal As QDasWebService.GetQMLasStringResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetQMLasString(inValue)
            QMLResult = retVal.QMLResult
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetGridInfo(ByVal request As QDasWebService.GetGridInfoRequest) As QDasWebService.GetGridInfoResponse Implements QDasWebService.IQdas_Web_Service.GetGridInfo
            Return MyBase.Channel.GetGridInfo(request)
        End Function
        
        ''' <summary>
        ''' ParamXml goes in and GridInfoXml comes out. SetGridInfo sends both.
        ''' </summary>
        Public Function GetGridInfo(ByVal Handle As Integer, ByVal GridKey As Integer, ByVal GridSubKey As Integer, ByVal ParamXml As String, ByRef GridInfoXml As String) As Integer
            Dim inValue As QDasWebService.GetGridInfoRequest = New QDasWebService.GetGridInfoRequest()
            inValue.Handle = Handle
            inValue.GridKey = GridKey
            inValue.GridSubKey = GridSubKey
            ' GridKey and GridSubKey are adjacent Integers, so a positional swap compiles.
            ' ParamXml follows them as text.
            inValue.ParamXml = ParamXml
            Dim retVal As QDasWebService.GetGridInfoResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetGridInfo(inValue)
            GridInfoXml = retVal.GridInfoXml
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SetGridInfo(ByVal request As QDasWebService.SetGridInfoRequest) As QDasWebService.SetGridInfoResponse Implements QDasWebService.IQdas_Web_Service.SetGridInfo
            Return MyBase.Channel.SetGridInfo(request)
        End Function
        
        ''' <summary>
        ''' Takes the same keys and ParamXml as GetGridInfo.
        ''' </summary>
        Public Function SetGridInfo(ByVal Handle As Integer, ByVal GridKey As Integer, ByVal GridSubKey As Integer, ByVal ParamXml As String, ByVal GridInfoXml As String) As Integer
            Dim inValue As QDasWebService.SetGridInfoRequest = New QDasWebService.SetGridInfoRequest()
            inValue.Handle = Handle
            inValue.GridKey = GridKey
            inValue.GridSubKey = GridSubKey
            inValue.ParamXml = ParamXml
            ' GridInfoXml is an input here and an output of GetGridInfo, so XML read there can be
            ' edited by the caller and sent back through this call with the same keys.
            inValue.GridInfoXml = GridInfoXml
            Dim retVal As QDasWebService.SetGridInfoResponse = CType(Me,QDasWebService.IQdas_Web_Service).SetGridInfo(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetAlarmStatusforKField(ByVal request As QDasWebService.GetAlarmStatusforKFieldRequest) As QDasWebService.GetAlarmStatusforKFieldResponse Implements QDasWebService.IQdas_Web_Service.GetAlarmStatusforKField
            Return MyBase.Channel.GetAlarmStatusforKField(request)
        End Function
        
        ''' <summary>
        ''' KFieldContent is text; AlarmState comes back apart from Result.
        ''' </summary>
        Public Function GetAlarmStatusforKField(ByVal Handle As Integer, ByVal KField As Integer, ByVal KFieldContent As String, ByRef AlarmState As Integer) As Integer
            Dim inValue As QDasWebService.GetAlarmStatusforKFieldRequest = New QDasWebService.GetAlarmStatusforKFieldRequest()
            inValue.Handle = Handle
            inValue.KField = KField
            ' KField is an Integer and KFieldContent a String, so numeric content must be
            ' formatted as text by the caller before it is sent.
            inValue.KFieldContent = KFieldContent
            Dim retVal As QDasWebService.GetAlarmStatusforKFieldResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetAlarmStatusforKField(inValue)
            AlarmState = retVal.AlarmState
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function CreateReportingJob(ByVal request As QDasWebService.CreateReportingJobRequest) As QDasWebService.CreateReportingJobResponse Implements QDasWebService.IQdas_Web_Service.CreateReportingJob
            Return MyBase.Channel.CreateReportingJob(request)
        End Function
        
        ''' <summary>
        ''' Returns the ReportingHandle that FreeReportingJob takes.
        ''' </summary>
        Public Function CreateReportingJob(ByVal Handle As Integer, ByRef ReportingHandle As Integer) As Integer
            Dim inValue As QDasWebService.CreateReportingJobRequest = New QDasWebService.CreateReportingJobRequest()
            inValue.Handle = Handle
            Dim retVal As QDasWebService.CreateReportingJobResponse = CType(Me,QDasWebService.IQdas_Web_Service).CreateReportingJob(inValue)
            ' ReportingHandle comes from a different response field than LoadReportingJob's
            ' JobHandle. Both are Integers, though, so either compiles wherever the other is
            ' taken.
            ReportingHandle = retVal.ReportingHandle
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function FreeReportingJob(ByVal request As QDasWebService.FreeReportingJobRequest) As QDasWebService.FreeReportingJobResponse Implements QDasWebService.IQdas_Web_Service.FreeReportingJob
            Return MyBase.Channel.FreeReportingJob(request)
        End Function
        
        ''' <summary>
        ''' Takes the ReportingHandle from CreateReportingJob.
        ''' </summary>
        Public Function FreeReportingJob(ByVal Handle As Integer, ByVal ReportingHandle As Integer) As Integer
            Dim inValue As QDasWebService.FreeReportingJobRequest = New QDasWebService.FreeReportingJobRequest()
            inValue.Handle = Handle
            inValue.ReportingHandle = ReportingHandle
            Dim retVal As QDasWebService.FreeReportingJobResponse = CType(Me,QDasWebService.IQdas_Web_Service).FreeReportingJob(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetFirstReportingJobName(ByVal request As QDasWebService.GetFirstReportingJobNameRequest) As QDasWebService.GetFirstReportingJobNameResponse Implements QDasWebService.IQdas_Web_Service.GetFirstReportingJobName
            Return MyBase.Channel.GetFirstReportingJobName(request)
        End Function
        
        ''' <summary>
        ''' Each step returns JobId, JobName and JobState.
        ''' </summary>
        Public Function GetFirstReportingJobName(ByVal Handle As Integer, ByRef JobId As Integer, ByRef JobName As String, ByRef JobState As Integer) As Integer
            Dim inValue As QDasWebService.GetFirstReportingJobNameRequest = New QDasWebService.GetFirstReportingJobNameRequest()
            inValue.Handle = Handle
            Dim retVal As QDasWebService.GetFirstReportingJobNameResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetFirstReportingJobName(inValue)
            ' JobId, JobName and JobState are copied in that order. JobId is the key that
            ' LoadReportingJobByID and DeleteReportingJobByID take.
            JobId = retVal.JobId
            JobName = retVal.JobName
            JobState = retVal.JobState
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNextReportingJobName(ByVal request As QDasWebService.GetNextReportingJobNameRequest) As QDasWebService.GetNextReportingJobNameResponse Implements QDasWebService.IQdas_Web_Service.GetNextReportingJobName
            Return MyBase.Channel.GetNextReportingJobName(request)
        End Function
        
        ''' <summary>
        ''' Only the handle is sent.
        ''' </summary>
        Public Function GetNextReportingJobName(ByVal Handle As Integer, ByRef JobId As Integer, ByRef JobName As String, ByRef JobState As Integer) As Integer
            Dim inValue As QDasWebService.GetNextReportingJobNameRequest = New QDasWebService.GetNextReportingJobNameRequest()
            inValue.Handle = Handle
            Dim retVal As QDasWebService.GetNextReportingJobNameResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNextReportingJobName(inValue)
            ' Worked walk: call GetFirstReportingJobName(h, id, name, st), then
            ' GetNextReportingJobName(h, id, name, st) repeatedly. Each step overwrites all three
            ' outputs, so a job's values must be copied before the next call.
            JobId = retVal.JobId
            JobName = retVal.JobName
            JobState = retVal.JobState
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function LoadReportingJob(ByVal request As QDasWebService.LoadReportingJobRequest) As QDasWebService.LoadReportingJobResponse Implements QDasWebService.IQdas_Web_Service.LoadReportingJob
            Return MyBase.Channel.LoadReportingJob(request)
        End Function
        
        ''' <summary>
        ''' JobHandle is assigned once the reply arrives; the property and state calls take it.
        ''' </summary>
        Public Function LoadReportingJob(ByVal Handle As Integer, ByVal JobName As String, ByRef JobHandle As Integer) As Integer
            Dim inValue As QDasWebService.LoadReportingJobRequest = New QDasWebService.LoadReportingJobRequest()
            inValue.Handle = Handle
            inValue.JobName = JobName
            Dim retVal As QDasWebService.LoadReportingJobResponse = CType(Me,QDasWebService.IQdas_Web_Service).LoadReportingJob(inValue)
            ' JobName is sent as text. The JobHandle that comes back is what
            ' GetReportingJobProperties, SetReportingJobProperties, SaveReportingJob and
            ' SetReportingJobState take.
            JobHandle = retVal.JobHandle
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function LoadReportingJobByID(ByVal request As QDasWebService.LoadReportingJobByIDRequest) As QDasWebService.LoadReportingJobByIDResponse Implements QDasWebService.IQdas_Web_Service.LoadReportingJobByID
            Return MyBase.Channel.LoadReportingJobByID(request)
        End Function
        
        ''' <summary>
        ''' Returns the job's name together with its handle.
        ''' </summary>
        Public Function LoadReportingJobByID(ByVal Handle As Integer, ByVal JobId As Integer, ByRef JobName As String, ByRef JobHandle As Integer) As Integer
            Dim inValue As QDasWebService.LoadReportingJobByIDRequest = New QDasWebService.LoadReportingJobByIDRequest()
            inValue.Handle = Handle
            inValue.JobId = JobId
            Dim retVal As QDasWebService.LoadReportingJobByIDResponse = CType(Me,QDasWebService.IQdas_Web_Service).LoadReportingJobByID(inValue)
            ' JobId goes in, and both JobName and JobHandle come back, so a caller holding an id
            ' from the job walk gets a handle without sending the name.
            JobName = retVal.JobName
            JobHandle = retVal.JobHandle
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetReportingJobProperties(ByVal request As QDasWebService.GetReportingJobPropertiesRequest) As QDasWebService.GetReportingJobPropertiesResponse Implements QDasWebService.IQdas_Web_Service.GetReportingJobProperties
            Return MyBase.Channel.GetReportingJobProperties(request)
        End Function
        
        ''' <summary>
        ''' The job properties come back as one XML string.
        ''' </summary>
        Public Function GetReportingJobProperties(ByVal Handle As Integer, ByVal JobHandle As Integer, ByRef ReportingJobInfoXml As String) As Integer
            Dim inValue As QDasWebService.GetReportingJobPropertiesRequest = New QDasWebService.GetReportingJobPropertiesRequest()
            inValue.Handle = Handle
            inValue.JobHandle = JobHandle
            Dim retVal As QDasWebService.GetReportingJobPropertiesResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetReportingJobProperties(inValue)
            ' ReportingJobInfoXml is copied as one String and not parsed.
            ' SetReportingJobProperties takes a string of the same name.
            ReportingJobInfoXml = retVal.ReportingJobInfoXml
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SetReportingJobProperties(ByVal request As QDasWebService.SetReportingJobPropertiesRequest) As QDasWebService.SetReportingJobPropertiesResponse Implements QDasWebService.IQdas_Web_Service.SetReportingJobProperties
            Return MyBase.Channel.SetReportingJobProperties(request)
        End Function
        
        ''' <summary>
        ''' PropertyKey and the XML are sent unchanged.
        ''' </summary>
        Public Function SetReportingJobProperties(ByVal Handle As Integer, ByVal JobHandle As Integer, ByVal PropertyKey As Integer, ByVal ReportingJobInfoXml As String) As Integer
            Dim inValue As QDasWebService.SetReportingJobPropertiesRequest = New QDasWebService.SetReportingJobPropertiesRequest()
            inValue.Handle = Handle
            inValue.JobHandle = JobHandle
            ' JobHandle and PropertyKey are adjacent Integers after Handle, so a positional swap
            ' among the three compiles.
            inValue.PropertyKey = PropertyKey
            inValue.ReportingJobInfoXml = ReportingJobInfoXml
            Dim retVal As QDasWebService.SetReportingJobPropertiesResponse = CType(Me,QDasWebService.IQdas_Web_Service).SetReportingJobProperties(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SaveReportingJob(ByVal request As QDasWebService.SaveReportingJobRequest) As QDasWebService.SaveReportingJobResponse Implements QDasWebService.IQdas_Web_Service.SaveReportingJob
            Return MyBase.Channel.SaveReportingJob(request)
        End Function
        
        ''' <summary>
        ''' The name comes before the handle, as in SaveQuery.
        ''' </summary>
        Public Function SaveReportingJob(ByVal Handle As Integer, ByVal JobName As String, ByVal JobHandle As Integer) As Integer
            Dim inValue As QDasWebService.SaveReportingJobRequest = New QDasWebService.SaveReportingJobRequest()
            inValue.Handle = Handle
            inValue.JobName = JobName
            inValue.JobHandle = JobHandle
            Dim retVal As QDasWebService.SaveReportingJobResponse = CType(Me,QDasWebService.IQdas_Web_Service).SaveReportingJob(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SetReportingJobState(ByVal request As QDasWebService.SetReportingJobStateRequest) As QDasWebService.SetReportingJobStateResponse Implements QDasWebService.IQdas_Web_Service.SetReportingJobState
            Return MyBase.Channel.SetReportingJobState(request)
        End Function
        
        ''' <summary>
        ''' JobState is sent as given.
        ''' </summary>
        Public Function SetReportingJobState(ByVal Handle As Integer, ByVal JobHandle As Integer, ByVal JobState As Integer) As Integer
            Dim inValue As QDasWebService.SetReportingJobStateRequest = New QDasWebService.SetReportingJobStateRequest()
            inValue.Handle = Handle
            inValue.JobHandle = JobHandle
            ' JobState is an Integer like the JobState the job walk returns, so a value read there
            ' can be sent back here unchanged.
            inValue.JobState = JobState
            Dim retVal As QDasWebService.SetReportingJobStateResponse = CType(Me,QDasWebService.IQdas_Web_Service).SetReportingJobState(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function DeleteReportingJobByID(ByVal request As QDasWebService.DeleteReportingJobByIDRequest) As QDasWebService.DeleteReportingJobByIDResponse Implements QDasWebService.IQdas_Web_Service.DeleteReportingJobByID
            Return MyBase.Channel.DeleteReportingJobByID(request)
        End Function
        
        ''' <summary>
        ''' Takes a JobId, not a JobHandle.
        ''' </summary>
        Public Function DeleteReportingJobByID(ByVal Handle As Integer, ByVal JobId As Integer) As Integer
            Dim inValue As QDasWebService.DeleteReportingJobByIDRequest = New QDasWebService.DeleteReportingJobByIDRequest()
            inValue.Handle = Handle
            ' On the client side no LoadReportingJob is needed first, because only the id is sent.
            ' Both ids and JobHandles are Integers, so passing a JobHandle here compiles and is
            ' sent as an id.
            inValue.JobId = JobId
            Dim retVal As QDasWebService.DeleteReportingJobByIDResponse = CType(Me,QDasWebService.IQdas_Web_Service).DeleteReportingJobByID(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetProcessManagerTree(ByVal request As QDasWebService.GetProcessManagerTreeRequest) As QDasWebService.GetProcessManagerTreeResponse Implements QDasWebService.IQdas_Web_Service.GetProcessManagerTree
            Return MyBase.Channel.GetProcessManagerTree(request)
        End Function
        
        ''' <summary>
        ''' The tree comes back as JSON text. MaxNodeLevel and StartNodeGuid are sent unchanged.
        ''' </summary>
        Public Function GetProcessManagerTree(ByVal Handle As Integer, ByVal TreeType As Integer, ByVal StartNodeGuid As String, ByVal MaxNodeLevel As Integer, ByRef TreeAsJson As String) As Integer
            Dim inValue As QDasWebService.GetProcessManagerTreeRequest = New QDasWebService.GetProcessManagerTreeRequest()
            inValue.Handle = Handle
            inValue.TreeType = TreeType
            ' StartNodeGuid is plain text. This class does not parse it as a Guid, so a malformed
            ' value reaches the service unchanged.
            inValue.StartNodeGuid = StartNodeGuid
            inValue.MaxNodeLevel = MaxNodeLevel
            Dim retVal As QDasWebService.GetProcessManagerTreeResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetProcessManagerTree(inValue)
            TreeAsJson = retVal.TreeAsJson
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetNodeBenchmark(ByVal request As QDasWebService.GetNodeBenchmarkRequest) As QDasWebService.GetNodeBenchmarkResponse Implements QDasWebService.IQdas_Web_Service.GetNodeBenchmark
            Return MyBase.Channel.GetNodeBenchmark(request)
        End Function
        
        ''' <summary>
        ''' DateTimeStart and DateTimeEnd are copied as given, with no time-zone conversion in this
        ''' proxy.
        ''' </summary>
        Public Function GetNodeBenchmark(ByVal Handle As Integer, ByVal GraphicKey As Integer, ByVal GraphicSubKey As Integer, ByVal BenchmModule As Integer, ByVal BenchmEvalStrat As Integer, ByVal NodeId As String, ByVal DivBySubNodes As Boolean, ByVal TimeUnit As Integer, ByVal DateTimeStart As Date, ByVal DateTimeEnd As Date, ByVal PartSumField As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal OutputFormat As Integer, ByRef GraphicStr As String, ByRef GrafiktransferInfo As String) As Integer
            Dim inValue As QDasWebService.GetNodeBenchmarkRequest = New QDasWebService.GetNodeBenchmarkRequest()
            inValue.Handle = Handle
            inValue.GraphicKey = GraphicKey
            inValue.GraphicSubKey = GraphicSubKey
            inValue.BenchmModule = BenchmModule
            inValue.BenchmEvalStrat = BenchmEvalStrat
            inValue.NodeId = NodeId
            inValue.DivBySubNodes = DivBySubNodes
            inValue.TimeUnit = TimeUnit
            ' DateTimeStart comes before DateTimeEnd, and both are Date, so a swapped pair
            ' compiles. Nothing here checks that the start precedes the end.
            inValue.DateTimeStart = DateTimeStart
            inValue.DateTimeEnd = DateTimeEnd
            inValue.PartSumField = PartSumField
            inValue.Width = Width
            inValue.Height = Height
            inValue.OutputFormat = OutputFormat
            Dim retVal As QDasWebService.GetNodeBenchmarkResponse = CType(Me,QDasWebService.IQdas_Web_Service).GetNodeBenchmark(inValue)
            ' GraphicStr and GrafiktransferInfo come back together, the same pair that GetGraphic2
            ' and GetGraphicAndInfo return.
            GraphicStr = retVal.GraphicStr
            GrafiktransferInfo = retVal.GrafiktransferInfo
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function LoadDataOfNode(ByVal request As QDasWebService.LoadDataOfNodeRequest) As QDasWebService.LoadDataOfNodeResponse Implements QDasWebService.IQdas_Web_Service.LoadDataOfNode
            Return MyBase.Channel.LoadDataOfNode(request)
        End Function
        
        ''' <summary>
        ''' FilterConditions and QueryOptions are sent as text. The dates are copied as given.
        ''' </summary>
        Public Function LoadDataOfNode(ByVal Handle As Integer, ByVal NodeId As String, ByVal LoadProcessChars As Boolean, ByVal QueryOptions As String, ByVal DateTimeStart As Date, ByVal DateTimeEnd As Date, ByVal FilterConditions As String, ByRef LoadedDataInfoXml As String) As Integer
            Dim inValue As QDasWebService.LoadDataOfNodeRequest = New QDasWebService.LoadDataOfNodeRequest()
            inValue.Handle = Handle
            inValue.NodeId = NodeId
            ' LoadProcessChars is the only Boolean. QueryOptions and FilterConditions are Strings
            ' on either side of the two dates, so swapping them compiles and sends each text in
            ' the other field.
            inValue.LoadProcessChars = LoadProcessChars
            inValue.QueryOptions = QueryOptions
            inValue.DateTimeStart = DateTimeStart
            inValue.DateTimeEnd = DateTimeEnd
            inValue.FilterConditions = FilterConditions
            Dim retVal As QDasWebService.LoadDataOfNodeResponse = CType(Me,QDasWebService.IQdas_Web_Service).LoadDataOfNode(inValue)
            LoadedDataInfoXml = retVal.LoadedDataInfoXml
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function LoadOeeDataOfNode(ByVal request As QDasWebService.LoadOeeDataOfNodeRequest) As QDasWebService.LoadOeeDataOfNodeResponse Implements QDasWebService.IQdas_Web_Service.LoadOeeDataOfNode
            Return MyBase.Channel.LoadOeeDataOfNode(request)
        End Function
        
        ''' <summary>
        ''' Sends the node, TimeUnit and the two dates.
        ''' </summary>
        Public Function LoadOeeDataOfNode(ByVal Handle As Integer, ByVal NodeId As String, ByVal TimeUnit As Integer, ByVal DateTimeStart As Date, ByVal DateTimeEnd As Date, ByRef LoadedDataInfoXml As String) As Integer
            Dim inValue As QDasWebService.LoadOeeDataOfNodeRequest = New QDasWebService.LoadOeeDataOfNodeRequest()
            inValue.Handle = Handle
            inValue.NodeId = NodeId
            ' TimeUnit is sent as a bare Integer before the dates. As in GetNodeBenchmark, the
            ' start and end are not checked against each other.
            inValue.TimeUnit = TimeUnit
            inValue.DateTimeStart = DateTimeStart
            inValue.DateTimeEnd = DateTimeEnd
            Dim retVal As QDasWebService.LoadOeeDataOfNodeResponse = CType(Me,QDasWebService.IQdas_Web_Service).LoadOeeDataOfNode(inValue)
            LoadedDataInfoXml = retVal.LoadedDataInfoXml
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function LoadReportOfNode(ByVal request As QDasWebService.LoadReportOfNodeRequest) As QDasWebService.LoadReportOfNodeResponse Implements QDasWebService.IQdas_Web_Service.LoadReportOfNode
            Return MyBase.Channel.LoadReportOfNode(request)
        End Function
        
        ''' <summary>
        ''' Sends only DateTimeStart, with no end date.
        ''' </summary>
        Public Function LoadReportOfNode(ByVal Handle As Integer, ByVal NodeId As String, ByVal ReportModule As Integer, ByVal ReportEvalStrat As Integer, ByVal TimeUnit As Integer, ByVal DateTimeStart As Date, ByVal ReportName As String, ByRef ReportStr As String) As Integer
            Dim inValue As QDasWebService.LoadReportOfNodeRequest = New QDasWebService.LoadReportOfNodeRequest()
            inValue.Handle = Handle
            inValue.NodeId = NodeId
            inValue.ReportModule = ReportModule
            inValue.ReportEvalStrat = ReportEvalStrat
            inValue.TimeUnit = TimeUnit
            ' ReportName is the last input and a String. ReportModule, ReportEvalStrat and
            ' TimeUnit before it are three adjacent Integers, so the compiler does not check their
            ' order.
            inValue.DateTimeStart = DateTimeStart
            inValue.ReportName = ReportName
            Dim retVal As QDasWebService.LoadReportOfNodeResponse = CType(Me,QDasWebService.IQdas_Web_Service).LoadReportOfNode(inValue)
            ReportStr = retVal.ReportStr
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ReloadRawValues(ByVal request As QDasWebService.ReloadRawValuesRequest) As QDasWebService.ReloadRawValuesResponse Implements QDasWebService.IQdas_Web_Service.ReloadRawValues
            Return MyBase.Channel.ReloadRawValues(request)
        End Function
        
        ''' <summary>
        ''' The Evaluate flag is passed through unchanged.
        ''' </summary>
        Public Function ReloadRawValues(ByVal Handle As Integer, ByVal PartNo As Integer, ByVal GroupNo As Integer, ByVal CharNo As Integer, ByVal Evaluate As Boolean) As Integer
            Dim inValue As QDasWebService.ReloadRawValuesRequest = New QDasWebService.ReloadRawValuesRequest()
            inValue.Handle = Handle
            inValue.PartNo = PartNo
            inValue.GroupNo = GroupNo
            inValue.CharNo = CharNo
            ' Evaluate is the only Boolean. The part, group, char triple before it is in the same
            ' order as GetFirstChildNode's.
            inValue.Evaluate = Evaluate
            Dim retVal As QDasWebService.ReloadRawValuesResponse = CType(Me,QDasWebService.IQdas_Web_Service).ReloadRawValues(inValue)
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ProductLicenceFree(ByVal request As QDasWebService.ProductLicenceFreeRequest) As QDasWebService.ProductLicenceFreeResponse Implements QDasWebService.IQdas_Web_Service.ProductLicenceFree
            Return MyBase.Channel.ProductLicenceFree(request)
        End Function
        
        ''' <summary>
        ''' No session handle is sent; the service sees only ProductKey.
        ''' </summary>
        Public Function ProductLicenceFree(ByVal ProductKey As Integer, ByRef LicenceIsFree As Boolean) As Integer
            Dim inValue As QDasWebService.ProductLicenceFreeRequest = New QDasWebService.ProductLicenceFreeRequest()
            ' The request holds only ProductKey, so this check can be sent before any connect
            ' call.
            inValue.ProductKey = ProductKey
            Dim retVal As QDasWebService.ProductLicenceFreeResponse = CType(Me,QDasWebService.IQdas_Web_Service).ProductLicenceFree(inValue)
            LicenceIsFree = retVal.LicenceIsFree
            Return retVal.Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ProductLicenceFreeCount(ByVal request As QDasWebService.ProductLicenceFreeCountRequest) As QDasWebService.ProductLicenceFreeCountResponse Implements QDasWebService.IQdas_Web_Service.ProductLicenceFreeCount
            Return MyBase.Channel.ProductLicenceFreeCount(request)
        End Function
        
        ''' <summary>
        ''' Two counts come back with Result, and only ProductKey is sent.
        ''' </summary>
        Public Function ProductLicenceFreeCount(ByVal ProductKey As Integer, ByRef LicenceCount As Integer, ByRef FreeLicCount As Integer) As Integer
            Dim inValue As QDasWebService.ProductLicenceFreeCountRequest = New QDasWebService.ProductLicenceFreeCountRequest()
            ' LicenceCount is written before FreeLicCount, and both are Integers. A positional
            ' call that swaps the two ByRef variables compiles, and each receives the other count.
            inValue.ProductKey = ProductKey
            Dim retVal As QDasWebService.ProductLicenceFreeCountResponse = CType(Me,QDasWebService.IQdas_Web_Service).ProductLicenceFreeCount(inValue)
            LicenceCount = retVal.LicenceCount
            FreeLicCount = retVal.FreeLicCount
            Return retVal.Result
        End Function
        
        ''' <summary>
        ''' Long public name because OccupyProductLicence is the name of the overload below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function QDasWebService_IQdas_Web_Service_OccupyProductLicence(ByVal request As QDasWebService.OccupyProductLicenceRequest) As QDasWebService.OccupyProductLicenceResponse Implements QDasWebService.IQdas_Web_Service.OccupyProductLicence
            ' This form returns the whole OccupyProductLicenceResponse, and the overload below
            ' keeps only its Result.
            Return MyBase.Channel.OccupyProductLicence(request)
        End Function
        
        ''' <summary>
        ''' Occupy and Release take only ProductKey. Nothing in this class records which keys were
        ''' occupied, so pairing each occupy with a release is up to the caller.
        ''' </summary>
        Public Function OccupyProductLicence(ByVal ProductKey As Integer) As Integer
            Dim inValue As QDasWebService.OccupyProductLicenceRequest = New QDasWebService.OccupyProductLicenceRequest()
            ' Worked pairing: a caller that runs OccupyProductLicence(k) inside Try can call
            ' ReleaseProductLicence(k) in Finally, so an exception between the two still reaches
            ' the release call. That release itself throws if the channel is already Faulted.
            inValue.ProductKey = ProductKey
            Dim retVal As QDasWebService.OccupyProductLicenceResponse = CType(Me,QDasWebService.IQdas_Web_Service).OccupyProductLicence(inValue)
            Return retVal.Result
        End Function
        
        ''' <summary>
        ''' Long public name because ReleaseProductLicence is the name of the overload below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function QDasWebService_IQdas_Web_Service_ReleaseProductLicence(ByVal request As QDasWebService.ReleaseProductLicenceRequest) As QDasWebService.ReleaseProductLicenceResponse Implements QDasWebService.IQdas_Web_Service.ReleaseProductLicence
            Return MyBase.Channel.ReleaseProductLicence(request)
        End Function
        
        ''' <summary>
        ''' Sends the same single ProductKey as OccupyProductLicence.
        ''' </summary>
        Public Function ReleaseProductLicence(ByVal ProductKey As Integer) As Integer
            Dim inValue As QDasWebService.ReleaseProductLicenceRequest = New QDasWebService.ReleaseProductLicenceRequest()
            ' ProductKey is the only field set. With no Handle in the request, nothing here ties a
            ' release to the session or instance that made the matching occupy.
            inValue.ProductKey = ProductKey
            Dim retVal As QDasWebService.ReleaseProductLicenceResponse = CType(Me,QDasWebService.IQdas_Web_Service).ReleaseProductLicence(inValue)
            Return retVal.Result
        End Function
    End Class
End Namespace
