' Defines the messages exchanged with a SOAP service through WCF. Each class is a wrapped message
' contract whose public fields become child elements of one wrapper element, named by WrapperName,
' in a shared wrapper namespace. Requests and responses pair by wrapper name: GetDistribution with
' GetDistributionResponse, and GetStatResult with GetStatResultResponse. WebConnect and
' GetStatResultEx appear here only as requests. A caller fills a request field by field or through
' its full constructor, passes it to the client, and reads the matching response's public fields.
' Option Strict Off allows implicit narrowing conversions and late binding in this file.
Option Strict Off
Option Explicit On

Imports SPF.Server
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.ServiceModel

Namespace Global.QDasWebService
    
    ''' <summary>
    ''' IsWrapped:=True puts all fifteen body fields inside a single GetDistribution element instead
    ''' of sending them as separate top-level parts. Renaming the wrapper or changing its namespace
    ''' changes the XML the service receives.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetDistribution", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetDistributionRequest
        
        ''' <summary>
        ''' Namespace:="" leaves each body element unqualified. Order fixes the element's position,
        ''' and elements go out in ascending Order, here 0 through 14. Changing the numbers changes
        ''' the order on the wire even if the field declarations stay where they are.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public DistgroupNr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public DistNr As Integer
        
        ''' <summary>
        ''' The seven Input strings take positions 3 to 9. Any string left unset stays Nothing,
        ''' while an unset Integer field holds 0.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public Input1 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public Input2 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=5)>  _
        Public Input3 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=6)>  _
        Public Input4 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=7)>  _
        Public Input5 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=8)>  _
        Public Input6 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=9)>  _
        Public Input7 As String
        
        ''' <summary>
        ''' Two width/height pairs follow at positions 10 to 13, then OutputFormat at 14. All are
        ''' plain Integers, and this class enforces no range on them.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=10)>  _
        Public Width As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=11)>  _
        Public Height As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=12)>  _
        Public Width2 As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=13)>  _
        Public Height2 As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=14)>  _
        Public OutputFormat As Integer
        
        ''' <summary>
        ''' With the empty constructor a caller can build the message first and assign fields
        ''' afterwards. Any field not assigned keeps its type's default.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Each parameter has the same name as a field, so every assignment needs the Me prefix.
        ''' Without it the parameter would be assigned to itself and the field would keep its
        ''' default. The parameter list follows the same sequence as the Order values.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal DistgroupNr As Integer, ByVal DistNr As Integer, ByVal Input1 As String, ByVal Input2 As String, ByVal Input3 As String, ByVal Input4 As String, ByVal Input5 As String, ByVal Input6 As String, ByVal Input7 As String, ByVal Width As Integer, ByVal Height As Integer, ByVal Width2 As Integer, ByVal Height2 As Integer, ByVal OutputFormat As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.DistgroupNr = DistgroupNr
            Me.DistNr = DistNr
            Me.Input1 = Input1
            Me.Input2 = Input2
            Me.Input3 = Input3
            Me.Input4 = Input4
            Me.Input5 = Input5
            Me.Input6 = Input6
            Me.Input7 = Input7
            Me.Width = Width
            Me.Height = Height
            Me.Width2 = Width2
            Me.Height2 = Height2
            Me.OutputFormat = OutputFormat
        End Sub
    End Class
    
    ''' <summary>
    ''' Response wrapper for GetDistribution. Its three elements are read back into the fields below
    ''' by name and position.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetDistributionResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetDistributionResponse
        
        ''' <summary>
        ''' Result is carried as a plain Integer, and nothing in this class checks or interprets it.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        ''' <summary>
        ''' Both graphic strings arrive as ordinary string elements, and no decoding happens here.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public GraphicStr As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public GraphicStr2 As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Uses the same shadowing pattern as the request constructors, so Me is needed on each
        ''' assignment.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal GraphicStr As String, ByVal GraphicStr2 As String)
            MyBase.New
            Me.Result = Result
            Me.GraphicStr = GraphicStr
            Me.GraphicStr2 = GraphicStr2
        End Sub
    End Class
    
    ''' <summary>
    ''' Wrapped WebConnect request with five elements. Unlike the other requests here, it has no
    ''' Handle field.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="WebConnect", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class WebConnectRequest
        
        ''' <summary>
        ''' ModuleID and LanguageID are sent as bare integers at positions 0 and 1, with no
        ''' validation before sending.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public ModuleID As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public LanguageID As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public UserID As String
        
        ''' <summary>
        ''' UserPwd travels as an ordinary string element in the body, so any protection it gets
        ''' comes from the binding, not from this class.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public UserPwd As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public ClientAddress As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal ModuleID As Integer, ByVal LanguageID As Integer, ByVal UserID As String, ByVal UserPwd As String, ByVal ClientAddress As String)
            MyBase.New
            Me.ModuleID = ModuleID
            Me.LanguageID = LanguageID
            Me.UserID = UserID
            Me.UserPwd = UserPwd
            Me.ClientAddress = ClientAddress
        End Sub
    End Class
    
    ''' <summary>
    ''' GetStatResult request with five elements, starting with Handle at position 0.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetStatResult", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetStatResultRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public ResultKey As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Part_Nr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public Char_Nr As Integer
        
        ''' <summary>
        ''' Byte maps to an unsigned byte in the XML, so only 0 to 255 fit. With Option Strict Off
        ''' an Integer can be assigned here without a cast. A value outside that range then fails
        ''' the conversion at run time instead of at compile time.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public bTransformation As Byte
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The parameters follow the Order sequence 0 to 4, and each assignment needs Me for the
        ''' same shadowing reason as above.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal ResultKey As Integer, ByVal Part_Nr As Integer, ByVal Char_Nr As Integer, ByVal bTransformation As Byte)
            MyBase.New
            Me.Handle = Handle
            Me.ResultKey = ResultKey
            Me.Part_Nr = Part_Nr
            Me.Char_Nr = Char_Nr
            Me.bTransformation = bTransformation
        End Sub
    End Class
    
    ''' <summary>
    ''' Response for GetStatResult, carrying a string result and a Double result alongside Result.
    ''' Nothing here shows which of the two a given ResultKey fills.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetStatResultResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetStatResultResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public StatResult_str As String
        
        ''' <summary>
        ''' Double cannot be Nothing, so a default-constructed instance holds 0. That 0 cannot be
        ''' told apart from a real zero result.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public StatResult_dbl As Double
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Result As Integer, ByVal StatResult_str As String, ByVal StatResult_dbl As Double)
            MyBase.New
            Me.Result = Result
            Me.StatResult_str = StatResult_str
            Me.StatResult_dbl = StatResult_dbl
        End Sub
    End Class
    
    ''' <summary>
    ''' Extended statistic request with ten elements. Compared with GetStatResult, it adds
    ''' ResultSubKey, Group_Nr and OutputType, and uses an Integer TransformationType in place of
    ''' the Byte flag. Because of these additions, Part_Nr and Char_Nr sit at positions 3 and 4
    ''' instead of 2 and 3.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetStatResultEx", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetStatResultExRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public ResultKey As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public ResultSubKey As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public Part_Nr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public Char_Nr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=5)>  _
        Public Group_Nr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=6)>  _
        Public OutputType As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=7)>  _
        Public TransformationType As Integer
        
        ''' <summary>
        ''' The two reserve fields still occupy positions 8 and 9 and are sent with every request.
        ''' If left unset, they go out as 0.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=8)>  _
        Public reserve1 As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=9)>  _
        Public reserve2 As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Ten parameters in Order sequence. The Me prefix is required here too, because each
        ''' parameter shadows the field of the same name.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal ResultKey As Integer, ByVal ResultSubKey As Integer, ByVal Part_Nr As Integer, ByVal Char_Nr As Integer, ByVal Group_Nr As Integer, ByVal OutputType As Integer, ByVal TransformationType As Integer, ByVal reserve1 As Integer, ByVal reserve2 As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.ResultKey = ResultKey
            Me.ResultSubKey = ResultSubKey
            Me.Part_Nr = Part_Nr
            Me.Char_Nr = Char_Nr
            Me.Group_Nr = Group_Nr
            Me.OutputType = OutputType
            Me.TransformationType = TransformationType
            Me.reserve1 = reserve1
            Me.reserve2 = reserve2
        End Sub
    End Class
End Namespace
