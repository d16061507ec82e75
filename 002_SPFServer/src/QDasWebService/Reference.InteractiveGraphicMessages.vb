' Defines the request and response message shapes for interactive graphic operations sent through
' WCF. Each class is a wrapped message contract: its public fields become child elements of one
' wrapper element named after the operation, ordered by their Order values. Request classes carry
' a Handle plus x and y data selectors, image layout settings and an output format. Response
' classes carry an Integer Result first, followed by returned values such as image strings, block
' counts or data indices. The classes share no state and call nothing, and each constructor copies
' its arguments into the same-named fields in Order sequence. Option Strict Off lets arguments of
' the wrong type convert implicitly, so type mismatches surface only when a call runs.
Option Strict Off
Option Explicit On

Imports SPF.Server
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.QDasWebService
    
    ''' <summary>
    ''' Request body for the GetGraphicAndInfo wrapper, with 31 fields at Order 0 through 30. Each
    ''' member Namespace is empty, so the fields are sent as unqualified child elements. The x and y
    ''' selectors (PartNr, GroupNr, CharNr, ValueNr, NrOfValues) are Strings here, while the Mark
    ''' start and end selectors are Integers. A caller filling both groups from the same numbers
    ''' must convert the first group, so part number 3 goes as "3". No Name is set on the member
    ''' attributes, so each field name is its element name on the wire, and renaming a field changes
    ''' the contract.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetGraphicAndInfo", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetGraphicAndInfoRequest
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>  _
        Public Handle As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>  _
        Public GraphicNr As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2)>  _
        Public GraphicSubNr As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3)>  _
        Public PartNr_x As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=4)>  _
        Public GroupNr_x As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=5)>  _
        Public CharNr_x As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=6)>  _
        Public ValueNr_x As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=7)>  _
        Public NrOfValues_x As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=8)>  _
        Public PartNr_y As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=9)>  _
        Public GroupNr_y As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=10)>  _
        Public CharNr_y As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=11)>  _
        Public ValueNr_y As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=12)>  _
        Public NrOfValues_y As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=13)>  _
        Public Handle_Mark As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=14)>  _
        Public PartNr_MarkStart As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=15)>  _
        Public GroupNr_MarkStart As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=16)>  _
        Public CharNr_MarkStart As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=17)>  _
        Public ValueNr_MarkStart As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=18)>  _
        Public PartNr_MarkEnd As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=19)>  _
        Public GroupNr_MarkEnd As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=20)>  _
        Public CharNr_MarkEnd As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=21)>  _
        Public ValueNr_MarkEnd As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=22)>  _
        Public NrOfColumns As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=23)>  _
        Public NrOfRows As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=24)>  _
        Public Width As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=25)>  _
        Public Height As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=26)>  _
        Public ConfigID As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=27)>  _
        Public PageBlockStart_X As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=28)>  _
        Public PageBlockStart_Y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=29)>  _
        Public OutputFormat As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=30)>  _
        Public ControlCode As Integer
        
        ''' <summary>
        ''' Leaves every field at its type default: 0 for the Integers and Nothing for the Strings.
        ''' Any field not assigned afterwards keeps that default in the request.
        ''' </summary>
        Public Sub New()
            ' Only the Object base constructor runs here; there is no other setup.
            MyBase.New()
        End Sub
        
        ''' <summary>
        ''' Takes all 31 values positionally, in the same sequence as the Order values, from Handle
        ''' first to ControlCode last. Under Option Strict Off, an Integer passed where a String
        ''' selector is expected converts implicitly, so 12 becomes "12". A String such as "abc"
        ''' passed to an Integer parameter compiles but throws InvalidCastException when the call
        ''' runs.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal GraphicNr As Integer, ByVal GraphicSubNr As Integer, ByVal PartNr_x As String, ByVal GroupNr_x As String, ByVal CharNr_x As String, ByVal ValueNr_x As String, ByVal NrOfValues_x As String, ByVal PartNr_y As String, ByVal GroupNr_y As String, ByVal CharNr_y As String, ByVal ValueNr_y As String, ByVal NrOfValues_y As String, ByVal Handle_Mark As Integer, ByVal PartNr_MarkStart As Integer, ByVal GroupNr_MarkStart As Integer, ByVal CharNr_MarkStart As Integer, ByVal ValueNr_MarkStart As Integer, ByVal PartNr_MarkEnd As Integer, ByVal GroupNr_MarkEnd As Integer, ByVal CharNr_MarkEnd As Integer, ByVal ValueNr_MarkEnd As Integer, ByVal NrOfColumns As Integer, ByVal NrOfRows As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal ConfigID As Integer, ByVal PageBlockStart_X As Integer, ByVal PageBlockStart_Y As Integer, ByVal OutputFormat As Integer, ByVal ControlCode As Integer)
            ' The fields have no initializers, so after this constructor each field holds exactly
            ' the argument passed for it.
            MyBase.New()
            ' Me is needed on each assignment because the parameters share the fields' names and
            ' shadow them. A bare Handle = Handle would assign the parameter to itself and leave
            ' the field at 0.
            Me.Handle = Handle
            Me.GraphicNr = GraphicNr
            Me.GraphicSubNr = GraphicSubNr
            ' The x selector strings are stored unchanged: there is no trimming, parsing or check
            ' for Nothing.
            Me.PartNr_x = PartNr_x
            Me.GroupNr_x = GroupNr_x
            Me.CharNr_x = CharNr_x
            Me.ValueNr_x = ValueNr_x
            Me.NrOfValues_x = NrOfValues_x
            ' The y selectors use the same five-field sequence as the x selectors, at Order 8 to
            ' 12.
            Me.PartNr_y = PartNr_y
            Me.GroupNr_y = GroupNr_y
            Me.CharNr_y = CharNr_y
            Me.ValueNr_y = ValueNr_y
            Me.NrOfValues_y = NrOfValues_y
            ' Handle_Mark and the MarkStart and MarkEnd fields are copied independently. Nothing
            ' here compares the start with the end or Handle_Mark with Handle.
            Me.Handle_Mark = Handle_Mark
            Me.PartNr_MarkStart = PartNr_MarkStart
            Me.GroupNr_MarkStart = GroupNr_MarkStart
            Me.CharNr_MarkStart = CharNr_MarkStart
            Me.ValueNr_MarkStart = ValueNr_MarkStart
            Me.PartNr_MarkEnd = PartNr_MarkEnd
            Me.GroupNr_MarkEnd = GroupNr_MarkEnd
            Me.CharNr_MarkEnd = CharNr_MarkEnd
            Me.ValueNr_MarkEnd = ValueNr_MarkEnd
            ' NrOfColumns, NrOfRows, Width and Height are stored without range checks, so zero or
            ' negative values go into the request as given.
            Me.NrOfColumns = NrOfColumns
            Me.NrOfRows = NrOfRows
            Me.Width = Width
            Me.Height = Height
            Me.ConfigID = ConfigID
            ' PageBlockStart_X and PageBlockStart_Y sit at Order 27 and 28, between ConfigID and
            ' OutputFormat. The response class below reports NrOfBlocksInPage_X and
            ' NrOfBlocksInPage_Y for the same two axes.
            Me.PageBlockStart_X = PageBlockStart_X
            Me.PageBlockStart_Y = PageBlockStart_Y
            Me.OutputFormat = OutputFormat
            ' ControlCode, at Order 30, is the last body element, and no other request class here
            ' has a ControlCode field.
            Me.ControlCode = ControlCode
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetGraphicAndInfoResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetGraphicAndInfoResponse
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>  _
        Public Result As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>  _
        Public NrOfBlocksInPage_X As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2)>  _
        Public NrOfBlocksInPage_Y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3)>  _
        Public GraphicStr As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=4)>  _
        Public GrafiktransferInfo As String
        
        ''' <summary>
        ''' Result and the two block counts start at 0, and both strings start at Nothing. When a
        ''' reply arrives, WCF fills these fields from the wrapped GetGraphicAndInfoResponse
        ''' element.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        
        ''' <summary>
        ''' The positional order is Result, the two block counts, GraphicStr, then
        ''' GrafiktransferInfo, matching Order 0 to 4. Swapping the two String arguments still
        ''' compiles because both have the same type.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal NrOfBlocksInPage_X As Integer, ByVal NrOfBlocksInPage_Y As Integer, ByVal GraphicStr As String, ByVal GrafiktransferInfo As String)
            MyBase.New()
            ' Result is only stored, and this class gives no meaning to any particular Result
            ' value.
            Me.Result = Result
            Me.NrOfBlocksInPage_X = NrOfBlocksInPage_X
            Me.NrOfBlocksInPage_Y = NrOfBlocksInPage_Y
            ' GraphicStr and GrafiktransferInfo are kept as plain strings; this class does no
            ' decoding of either.
            Me.GraphicStr = GraphicStr
            Me.GrafiktransferInfo = GrafiktransferInfo
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetDataPositionByCoordExt", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetDataPositionByCoordExtRequest
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>  _
        Public Handle As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>  _
        Public GraficNr As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2)>  _
        Public GraficSubNr As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3)>  _
        Public PartNr_x As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=4)>  _
        Public CharNr_x As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=5)>  _
        Public ValueNr_x As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=6)>  _
        Public NrOfValues_x As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=7)>  _
        Public GroupNr_x As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=8)>  _
        Public PartNr_y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=9)>  _
        Public CharNr_y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=10)>  _
        Public ValueNr_y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=11)>  _
        Public NrOfValues_y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=12)>  _
        Public GroupNr_y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=13)>  _
        Public NrOfColumns As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=14)>  _
        Public NrOfRows As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=15)>  _
        Public GetPositionOnly As Byte
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=16)>  _
        Public Width As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=17)>  _
        Public Height As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=18)>  _
        Public ConfigID As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=19)>  _
        Public OutputFormat As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=20)>  _
        Public X As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=21)>  _
        Public Y As Integer
        
        ''' <summary>
        ''' Request for the GetDataPositionByCoordExt wrapper, pairing a coordinate X, Y with
        ''' graphic, selector and layout settings. All 22 fields, Order 0 to 21, start at 0,
        ''' including the Byte GetPositionOnly.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        
        ''' <summary>
        ''' Unlike GetGraphicAndInfoRequest, the selectors here are Integers, and GroupNr comes
        ''' after NrOfValues on each axis. For x, Order 3 to 7 is PartNr_x, CharNr_x, ValueNr_x,
        ''' NrOfValues_x, GroupNr_x. Arguments carried over from the other request must be reordered
        ''' and converted. Under Option Strict Off, "7" becomes 7 implicitly, while "abc" throws
        ''' InvalidCastException at the call.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal GraficNr As Integer, ByVal GraficSubNr As Integer, ByVal PartNr_x As Integer, ByVal CharNr_x As Integer, ByVal ValueNr_x As Integer, ByVal NrOfValues_x As Integer, ByVal GroupNr_x As Integer, ByVal PartNr_y As Integer, ByVal CharNr_y As Integer, ByVal ValueNr_y As Integer, ByVal NrOfValues_y As Integer, ByVal GroupNr_y As Integer, ByVal NrOfColumns As Integer, ByVal NrOfRows As Integer, ByVal GetPositionOnly As Byte, ByVal Width As Integer, ByVal Height As Integer, ByVal ConfigID As Integer, ByVal OutputFormat As Integer, ByVal X As Integer, ByVal Y As Integer)
            MyBase.New()
            Me.Handle = Handle
            ' The spelling GraficNr is the element name sent, and it differs from GraphicNr in the
            ' other request classes. Renaming it on one side alone breaks the match.
            Me.GraficNr = GraficNr
            Me.GraficSubNr = GraficSubNr
            Me.PartNr_x = PartNr_x
            Me.CharNr_x = CharNr_x
            Me.ValueNr_x = ValueNr_x
            Me.NrOfValues_x = NrOfValues_x
            ' GroupNr_x is assigned after NrOfValues_x, in line with its Order 7. The order of
            ' these assignments has no effect on the message; only the Order attribute decides
            ' element order.
            Me.GroupNr_x = GroupNr_x
            Me.PartNr_y = PartNr_y
            Me.CharNr_y = CharNr_y
            Me.ValueNr_y = ValueNr_y
            Me.NrOfValues_y = NrOfValues_y
            Me.GroupNr_y = GroupNr_y
            Me.NrOfColumns = NrOfColumns
            Me.NrOfRows = NrOfRows
            ' GetPositionOnly is a Byte, so it holds 0 to 255. Under Option Strict Off, passing
            ' True converts to 255, and passing 256 throws OverflowException.
            Me.GetPositionOnly = GetPositionOnly
            Me.Width = Width
            Me.Height = Height
            Me.ConfigID = ConfigID
            Me.OutputFormat = OutputFormat
            ' X and Y are the coordinate inputs at Order 20 and 21. The response class has fields
            ' with the same names at Order 1 and 2.
            Me.X = X
            Me.Y = Y
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetDataPositionByCoordExtResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetDataPositionByCoordExtResponse
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>  _
        Public Result As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>  _
        Public X As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2)>  _
        Public Y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3)>  _
        Public ChildHandle As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=4)>  _
        Public PartNrOut_x As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=5)>  _
        Public GroupNrOut_x As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=6)>  _
        Public CharNrOut_x As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=7)>  _
        Public ValueNrOut_x As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=8)>  _
        Public PartNrOut_y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=9)>  _
        Public GroupNrOut_y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=10)>  _
        Public CharNrOut_y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=11)>  _
        Public ValueNrOut_y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=12)>  _
        Public GraphicStr As String
        
        ''' <summary>
        ''' All twelve Integer fields start at 0, and GraphicStr starts at Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        
        ''' <summary>
        ''' The order is Result, X, Y, ChildHandle, then four x outputs and four y outputs, each in
        ''' Part, Group, Char, Value sequence, with GraphicStr last. These outputs put GroupNrOut
        ''' before CharNrOut, while the matching request puts GroupNr after NrOfValues, so the two
        ''' must be paired by name, not by position.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal ChildHandle As Integer, ByVal PartNrOut_x As Integer, ByVal GroupNrOut_x As Integer, ByVal CharNrOut_x As Integer, ByVal ValueNrOut_x As Integer, ByVal PartNrOut_y As Integer, ByVal GroupNrOut_y As Integer, ByVal CharNrOut_y As Integer, ByVal ValueNrOut_y As Integer, ByVal GraphicStr As String)
            MyBase.New()
            Me.Result = Result
            Me.X = X
            Me.Y = Y
            ' ChildHandle is a separate Integer from the request's Handle, and this class does not
            ' relate the two.
            Me.ChildHandle = ChildHandle
            Me.PartNrOut_x = PartNrOut_x
            Me.GroupNrOut_x = GroupNrOut_x
            Me.CharNrOut_x = CharNrOut_x
            Me.ValueNrOut_x = ValueNrOut_x
            Me.PartNrOut_y = PartNrOut_y
            Me.GroupNrOut_y = GroupNrOut_y
            Me.CharNrOut_y = CharNrOut_y
            Me.ValueNrOut_y = ValueNrOut_y
            ' GraphicStr is the only String in this response and is stored as given, including
            ' Nothing.
            Me.GraphicStr = GraphicStr
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetDataPositionByCoordExt3", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetDataPositionByCoordExt3Request
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>  _
        Public Handle As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>  _
        Public GraficNr As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2)>  _
        Public GraficSubNr As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3)>  _
        Public PartNr_x As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=4)>  _
        Public CharNr_x As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=5)>  _
        Public ValueNr_x As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=6)>  _
        Public NrOfValues_x As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=7)>  _
        Public GroupNr_x As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=8)>  _
        Public PartNr_y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=9)>  _
        Public CharNr_y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=10)>  _
        Public ValueNr_y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=11)>  _
        Public NrOfValues_y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=12)>  _
        Public GroupNr_y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=13)>  _
        Public NrOfColumns As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=14)>  _
        Public NrOfRows As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=15)>  _
        Public GetPositionOnly As Byte
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=16)>  _
        Public Width As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=17)>  _
        Public Height As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=18)>  _
        Public ConfigID As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=19)>  _
        Public OutputFormat As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=20)>  _
        Public PageBlockStartX As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=21)>  _
        Public PageBlockStartY As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=22)>  _
        Public X As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=23)>  _
        Public Y As Integer
        
        ''' <summary>
        ''' All 24 fields, Order 0 to 23, start at 0. Up to OutputFormat at Order 19, the layout is
        ''' field for field the same as GetDataPositionByCoordExtRequest.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        
        ''' <summary>
        ''' PageBlockStartX and PageBlockStartY are inserted at Order 20 and 21, which pushes X and
        ''' Y to Order 22 and 23. X, the 21st argument of the Ext constructor, is therefore the 23rd
        ''' argument here. These two names have no underscore, unlike PageBlockStart_X elsewhere,
        ''' and each name is the element name sent.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal GraficNr As Integer, ByVal GraficSubNr As Integer, ByVal PartNr_x As Integer, ByVal CharNr_x As Integer, ByVal ValueNr_x As Integer, ByVal NrOfValues_x As Integer, ByVal GroupNr_x As Integer, ByVal PartNr_y As Integer, ByVal CharNr_y As Integer, ByVal ValueNr_y As Integer, ByVal NrOfValues_y As Integer, ByVal GroupNr_y As Integer, ByVal NrOfColumns As Integer, ByVal NrOfRows As Integer, ByVal GetPositionOnly As Byte, ByVal Width As Integer, ByVal Height As Integer, ByVal ConfigID As Integer, ByVal OutputFormat As Integer, ByVal PageBlockStartX As Integer, ByVal PageBlockStartY As Integer, ByVal X As Integer, ByVal Y As Integer)
            MyBase.New()
            Me.Handle = Handle
            Me.GraficNr = GraficNr
            Me.GraficSubNr = GraficSubNr
            Me.PartNr_x = PartNr_x
            Me.CharNr_x = CharNr_x
            Me.ValueNr_x = ValueNr_x
            Me.NrOfValues_x = NrOfValues_x
            Me.GroupNr_x = GroupNr_x
            Me.PartNr_y = PartNr_y
            Me.CharNr_y = CharNr_y
            Me.ValueNr_y = ValueNr_y
            Me.NrOfValues_y = NrOfValues_y
            Me.GroupNr_y = GroupNr_y
            Me.NrOfColumns = NrOfColumns
            Me.NrOfRows = NrOfRows
            ' GetPositionOnly has the same Byte range as in GetDataPositionByCoordExtRequest.
            Me.GetPositionOnly = GetPositionOnly
            Me.Width = Width
            Me.Height = Height
            Me.ConfigID = ConfigID
            Me.OutputFormat = OutputFormat
            ' The page block starts are stored without checks, so a negative value is sent as
            ' given.
            Me.PageBlockStartX = PageBlockStartX
            Me.PageBlockStartY = PageBlockStartY
            Me.X = X
            Me.Y = Y
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetDataPositionByCoordExt3Response", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetDataPositionByCoordExt3Response
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>  _
        Public Result As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>  _
        Public X As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2)>  _
        Public Y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3)>  _
        Public ChildHandle As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=4)>  _
        Public PartNrOut_x As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=5)>  _
        Public GroupNrOut_x As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=6)>  _
        Public CharNrOut_x As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=7)>  _
        Public ValueNrOut_x As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=8)>  _
        Public ValueNrArt_out_x As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=9)>  _
        Public AusgabepunktFeldArtOut As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=10)>  _
        Public AusgabepunktFeldOut As Long
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=11)>  _
        Public AusgabepunktOut As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=12)>  _
        Public AusgabepunktSukeyOut As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=13)>  _
        Public PartNrOut_y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=14)>  _
        Public GroupNrOut_y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=15)>  _
        Public CharNrOut_y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=16)>  _
        Public ValueNrOut_y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=17)>  _
        Public NrOfPageBlocksX As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=18)>  _
        Public NrOfPageBlocksY As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=19)>  _
        Public XmlInfoStr As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=20)>  _
        Public GraphicStr As String
        
        ''' <summary>
        ''' All 21 fields start at their defaults: the Integers and the Long at 0, and XmlInfoStr
        ''' and GraphicStr at Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        
        ''' <summary>
        ''' Compared with the Ext response, ValueNrArt_out_x and four Ausgabepunkt fields are
        ''' inserted at Order 8 to 12. This moves the y outputs from Order 8 to 11 up to Order 13 to
        ''' 16. After them come the two page block counts and the two strings, for 21 positional
        ''' arguments in all.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal ChildHandle As Integer, ByVal PartNrOut_x As Integer, ByVal GroupNrOut_x As Integer, ByVal CharNrOut_x As Integer, ByVal ValueNrOut_x As Integer, ByVal ValueNrArt_out_x As Integer, ByVal AusgabepunktFeldArtOut As Integer, ByVal AusgabepunktFeldOut As Long, ByVal AusgabepunktOut As Integer, ByVal AusgabepunktSukeyOut As Integer, ByVal PartNrOut_y As Integer, ByVal GroupNrOut_y As Integer, ByVal CharNrOut_y As Integer, ByVal ValueNrOut_y As Integer, ByVal NrOfPageBlocksX As Integer, ByVal NrOfPageBlocksY As Integer, ByVal XmlInfoStr As String, ByVal GraphicStr As String)
            MyBase.New()
            Me.Result = Result
            Me.X = X
            Me.Y = Y
            Me.ChildHandle = ChildHandle
            Me.PartNrOut_x = PartNrOut_x
            Me.GroupNrOut_x = GroupNrOut_x
            Me.CharNrOut_x = CharNrOut_x
            Me.ValueNrOut_x = ValueNrOut_x
            Me.ValueNrArt_out_x = ValueNrArt_out_x
            Me.AusgabepunktFeldArtOut = AusgabepunktFeldArtOut
            ' AusgabepunktFeldOut is the only Long in these classes. Under Option Strict Off,
            ' copying it into an Integer compiles, but throws OverflowException for any value
            ' above 2147483647.
            Me.AusgabepunktFeldOut = AusgabepunktFeldOut
            Me.AusgabepunktOut = AusgabepunktOut
            Me.AusgabepunktSukeyOut = AusgabepunktSukeyOut
            Me.PartNrOut_y = PartNrOut_y
            Me.GroupNrOut_y = GroupNrOut_y
            Me.CharNrOut_y = CharNrOut_y
            Me.ValueNrOut_y = ValueNrOut_y
            ' NrOfPageBlocksX and NrOfPageBlocksY are named differently from NrOfBlocksInPage_X
            ' and NrOfBlocksInPage_Y in the other responses. Code that reads both kinds of
            ' response must map the names itself.
            Me.NrOfPageBlocksX = NrOfPageBlocksX
            Me.NrOfPageBlocksY = NrOfPageBlocksY
            ' XmlInfoStr comes before GraphicStr here, while the Ext response has only GraphicStr.
            ' Both are stored unparsed.
            Me.XmlInfoStr = XmlInfoStr
            Me.GraphicStr = GraphicStr
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetGraphArray", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetGraphArrayRequest
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>  _
        Public Handle As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>  _
        Public GraphicNr As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2)>  _
        Public GraphicSubNr As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3)>  _
        Public PartNr_x As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=4)>  _
        Public GroupNr_x As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=5)>  _
        Public CharNr_x As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=6)>  _
        Public ValueNr_x As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=7)>  _
        Public NrOfValues_x As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=8)>  _
        Public PartNr_y As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=9)>  _
        Public GroupNr_y As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=10)>  _
        Public CharNr_y As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=11)>  _
        Public ValueNr_y As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=12)>  _
        Public NrOfValues_y As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=13)>  _
        Public NrOfColumns As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=14)>  _
        Public NrOfRows As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=15)>  _
        Public SingleImageWidth As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=16)>  _
        Public SingleImageHeight As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=17)>  _
        Public ConfigID As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=18)>  _
        Public PageBlockStart_X As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=19)>  _
        Public PageBlockStart_Y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=20)>  _
        Public OutputFormat As Integer
        
        ''' <summary>
        ''' Request for the GetGraphArray wrapper. All 21 fields, Order 0 to 20, start at 0 or
        ''' Nothing, so the String selectors stay Nothing until set.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        
        ''' <summary>
        ''' The x and y String selectors follow the same sequence as in GetGraphicAndInfoRequest.
        ''' The Mark fields and ControlCode are absent. SingleImageWidth and SingleImageHeight sit
        ''' at Order 15 and 16, where that request has Width and Height at 24 and 25.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal GraphicNr As Integer, ByVal GraphicSubNr As Integer, ByVal PartNr_x As String, ByVal GroupNr_x As String, ByVal CharNr_x As String, ByVal ValueNr_x As String, ByVal NrOfValues_x As String, ByVal PartNr_y As String, ByVal GroupNr_y As String, ByVal CharNr_y As String, ByVal ValueNr_y As String, ByVal NrOfValues_y As String, ByVal NrOfColumns As Integer, ByVal NrOfRows As Integer, ByVal SingleImageWidth As Integer, ByVal SingleImageHeight As Integer, ByVal ConfigID As Integer, ByVal PageBlockStart_X As Integer, ByVal PageBlockStart_Y As Integer, ByVal OutputFormat As Integer)
            MyBase.New()
            Me.Handle = Handle
            Me.GraphicNr = GraphicNr
            Me.GraphicSubNr = GraphicSubNr
            Me.PartNr_x = PartNr_x
            Me.GroupNr_x = GroupNr_x
            Me.CharNr_x = CharNr_x
            Me.ValueNr_x = ValueNr_x
            Me.NrOfValues_x = NrOfValues_x
            Me.PartNr_y = PartNr_y
            Me.GroupNr_y = GroupNr_y
            Me.CharNr_y = CharNr_y
            Me.ValueNr_y = ValueNr_y
            Me.NrOfValues_y = NrOfValues_y
            Me.NrOfColumns = NrOfColumns
            Me.NrOfRows = NrOfRows
            ' SingleImageWidth and SingleImageHeight are stored with no check against NrOfColumns
            ' and NrOfRows. A 4 by 2 grid of 200 by 150 images is passed as 4, 2, 200, 150, and
            ' this class computes no total size such as 800 by 300.
            Me.SingleImageWidth = SingleImageWidth
            Me.SingleImageHeight = SingleImageHeight
            Me.ConfigID = ConfigID
            Me.PageBlockStart_X = PageBlockStart_X
            Me.PageBlockStart_Y = PageBlockStart_Y
            Me.OutputFormat = OutputFormat
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetGraphArrayResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetGraphArrayResponse
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>  _
        Public Result As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>  _
        Public NrOfBlocksInPage_X As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2)>  _
        Public NrOfBlocksInPage_Y As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3)>  _
        Public GraphicArrayXml As String
        
        ''' <summary>
        ''' Result and the two block counts start at 0, and GraphicArrayXml starts at Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        
        ''' <summary>
        ''' Carries a single GraphicArrayXml string where the other responses carry GraphicStr. It
        ''' is held as a plain String, and this class does not parse it.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal NrOfBlocksInPage_X As Integer, ByVal NrOfBlocksInPage_Y As Integer, ByVal GraphicArrayXml As String)
            MyBase.New()
            Me.Result = Result
            Me.NrOfBlocksInPage_X = NrOfBlocksInPage_X
            Me.NrOfBlocksInPage_Y = NrOfBlocksInPage_Y
            Me.GraphicArrayXml = GraphicArrayXml
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetAllInteractiveGraphics", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetAllInteractiveGraphicsRequest
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>  _
        Public Handle As Integer
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>  _
        Public OutputFormat As Integer
        
        ''' <summary>
        ''' Handle and OutputFormat both start at 0.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        
        ''' <summary>
        ''' Smallest request in this set: only Handle and OutputFormat, at Order 0 and 1, wrapped in
        ''' GetAllInteractiveGraphics. No selectors, sizes or coordinates are sent.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal OutputFormat As Integer)
            MyBase.New()
            Me.Handle = Handle
            Me.OutputFormat = OutputFormat
        End Sub
    End Class
    
End Namespace
