' Defines the wrapped SOAP messages that a WCF client exchanges with a remote web service, one
' class per message, named by wrapper elements such as GetReportExt, GetPartInfo, SetKey,
' GetFirstChildNode and GetFirstLanguageExt. Each class is a plain container: its public fields
' form the body of one message, written inside a wrapper element in the shared urn namespace and
' in the sequence set by each field's Order. Request classes are filled by the caller, either
' field by field or through the full constructor, and handed to the channel; response classes come
' back filled from the reply. The classes share no state and enforce no call order themselves.
Option Strict On
Option Explicit On

Imports SPF.Server
Imports System
Imports System.ServiceModel

Namespace Global.QDasWebService
    
    ''' <summary>
    ''' IsWrapped:=True puts all body fields inside one element named by WrapperName in
    ''' WrapperNamespace, so that pair must match what the service expects; a different name or
    ''' namespace makes the service see an unknown message. DebuggerStepThrough makes the debugger
    ''' step over these trivial constructors.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetReportExt", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetReportExtRequest
        
        ''' <summary>
        ''' Namespace:="" writes each body element unqualified even though the wrapper is
        ''' namespaced; giving a field a namespace would change its element name as the service
        ''' reads it.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        ''' <summary>
        ''' The only string in this request; it is sent as given, so Nothing and an empty string are
        ''' different values on the wire.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public PrintReport As String
        
        ''' <summary>
        ''' The four *_x fields (Orders 2 to 5) and the four *_y fields (Orders 6 to 9) have the
        ''' same shape, so one group of part, characteristic, value and count numbers can be copied
        ''' into the other without conversion.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Part_Nr_x As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public Char_Nr_x As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public Value_Nr_x As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=5)>  _
        Public NrOfValues_x As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=6)>  _
        Public Part_Nr_y As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=7)>  _
        Public Char_Nr_y As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=8)>  _
        Public Value_Nr_y As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=9)>  _
        Public NrOfValues_y As Integer
        
        ''' <summary>
        ''' Order values must stay unique and in this sequence, because body members are written and
        ''' read in Order order; swapping two Orders, say Width and Height, would still compile but
        ''' send each number in the other's slot.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=10)>  _
        Public page_nr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=11)>  _
        Public Width As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=12)>  _
        Public Height As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=13)>  _
        Public Config_id As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=14)>  _
        Public OutputFormat As Integer
        
        ''' <summary>
        ''' Leaves every Integer at 0 and PrintReport at Nothing, so a request built this way and
        ''' only partly filled still sends zeros for the fields not set rather than omitting them.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameters follow the same order as the Order values, so a call reads left to right like
        ''' the message body; all fifteen are required, there are no optional ones.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal PrintReport As String, ByVal Part_Nr_x As Integer, ByVal Char_Nr_x As Integer, ByVal Value_Nr_x As Integer, ByVal NrOfValues_x As Integer, ByVal Part_Nr_y As Integer, ByVal Char_Nr_y As Integer, ByVal Value_Nr_y As Integer, ByVal NrOfValues_y As Integer, ByVal page_nr As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal Config_id As Integer, ByVal OutputFormat As Integer)
            MyBase.New
            ' Me. is needed because Visual Basic ignores case, so each parameter hides the field
            ' of the same name; without Me. the line would assign the parameter to itself and
            ' leave the field at its default.
            Me.Handle = Handle
            Me.PrintReport = PrintReport
            Me.Part_Nr_x = Part_Nr_x
            Me.Char_Nr_x = Char_Nr_x
            Me.Value_Nr_x = Value_Nr_x
            Me.NrOfValues_x = NrOfValues_x
            Me.Part_Nr_y = Part_Nr_y
            Me.Char_Nr_y = Char_Nr_y
            Me.Value_Nr_y = Value_Nr_y
            Me.NrOfValues_y = NrOfValues_y
            Me.page_nr = page_nr
            Me.Width = Width
            Me.Height = Height
            Me.Config_id = Config_id
            Me.OutputFormat = OutputFormat
        End Sub
    End Class
    
    ''' <summary>
    ''' Same wrapper rules as GetReportExtRequest; the body is the Handle plus three numbers, all
    ''' Integer.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetPartInfo", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetPartInfoRequest
        
        ''' <summary>
        ''' Handle always sits at Order 0, in this class and in every other request here that has
        ''' one.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        ''' <summary>
        ''' FieldNr at Order 1 is the only slot that differs from the part and characteristic
        ''' numbers, which keep Orders 2 and 3 as in GetCharInfoRequest.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public FieldNr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Part_Nr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public Char_Nr As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Any Integer is accepted; nothing here checks range or sign, so a negative or zero part
        ''' number is sent unchanged and its handling rests with the service.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal FieldNr As Integer, ByVal Part_Nr As Integer, ByVal Char_Nr As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.FieldNr = FieldNr
            Me.Part_Nr = Part_Nr
            Me.Char_Nr = Char_Nr
        End Sub
    End Class
    
    ''' <summary>
    ''' Same field names, types and Orders as GetPartInfoRequest; only WrapperName differs, and that
    ''' wrapper name alone tells the two messages apart on the wire.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetCharInfo", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetCharInfoRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public FieldNr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Part_Nr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public Char_Nr As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns each field through Me. for the same reason as in GetReportExtRequest.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal FieldNr As Integer, ByVal Part_Nr As Integer, ByVal Char_Nr As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.FieldNr = FieldNr
            Me.Part_Nr = Part_Nr
            Me.Char_Nr = Char_Nr
        End Sub
    End Class
    
    ''' <summary>
    ''' Six body fields; unlike the info requests above, the number after Handle is named KField and
    ''' a Value_Nr and a Byte follow the part and characteristic numbers.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetValueInfo", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetValueInfoRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public KField As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Part_Nr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public Char_Nr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public Value_Nr As Integer
        
        ''' <summary>
        ''' As a Byte this field only holds 0 to 255; under Option Strict a caller with an Integer
        ''' must convert it explicitly, and CByte(256), for example, throws an OverflowException
        ''' before any message is built.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=5)>  _
        Public bTransformation As Byte
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The Byte parameter means the overflow check above happens at the caller's conversion,
        ''' not inside this constructor.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal KField As Integer, ByVal Part_Nr As Integer, ByVal Char_Nr As Integer, ByVal Value_Nr As Integer, ByVal bTransformation As Byte)
            MyBase.New
            Me.Handle = Handle
            Me.KField = KField
            Me.Part_Nr = Part_Nr
            Me.Char_Nr = Char_Nr
            Me.Value_Nr = Value_Nr
            Me.bTransformation = bTransformation
        End Sub
    End Class
    
    ''' <summary>
    ''' Nine body fields; Data at Order 7 is the only string, between the Integer SubKey and
    ''' CharRange.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SetKey", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class SetKeyRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public PartNr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public CharNr As Integer
        
        ''' <summary>
        ''' GroupNr at Order 3 sits between the characteristic and value numbers; a caller mapping
        ''' positional arguments must keep it there, since ValueNr follows at Order 4.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public GroupNr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public ValueNr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=5)>  _
        Public Key As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=6)>  _
        Public SubKey As Integer
        
        ''' <summary>
        ''' Data is sent exactly as given; nothing here trims it, checks its length or turns Nothing
        ''' into an empty string.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=7)>  _
        Public Data As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=8)>  _
        Public CharRange As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameter order equals Order order, so Key and SubKey come after the four position
        ''' numbers and before Data; swapping the two Integer arguments still compiles and silently
        ''' writes the wrong key.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal PartNr As Integer, ByVal CharNr As Integer, ByVal GroupNr As Integer, ByVal ValueNr As Integer, ByVal Key As Integer, ByVal SubKey As Integer, ByVal Data As String, ByVal CharRange As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.PartNr = PartNr
            Me.CharNr = CharNr
            Me.GroupNr = GroupNr
            Me.ValueNr = ValueNr
            Me.Key = Key
            Me.SubKey = SubKey
            Me.Data = Data
            Me.CharRange = CharRange
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries a parent position as three numbers; the matching reply is GetFirstChildNodeResponse
    ''' below.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstChildNode", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetFirstChildNodeRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        ''' <summary>
        ''' The *_Parent suffix marks this triple as the starting point, while the reply's PartNo,
        ''' GroupNo and CharNo carry the found node.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public PartNo_Parent As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public GroupNo_Parent As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public CharNo_Parent As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Handle As Integer, ByVal PartNo_Parent As Integer, ByVal GroupNo_Parent As Integer, ByVal CharNo_Parent As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.PartNo_Parent = PartNo_Parent
            Me.GroupNo_Parent = GroupNo_Parent
            Me.CharNo_Parent = CharNo_Parent
        End Sub
    End Class
    
    ''' <summary>
    ''' Response wrapper names end in Response; the four fields are read from the reply in Order
    ''' sequence.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstChildNodeResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetFirstChildNodeResponse
        
        ''' <summary>
        ''' Result comes first at Order 0 and is a plain Integer; this class attaches no meaning to
        ''' its values and does not check them, so callers decide whether the position fields are
        ''' usable.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        ''' <summary>
        ''' These three Integers have the same types and order as the *_Current fields of
        ''' GetNextSiblingNodeRequest, so a caller can copy them straight into that request to move
        ''' on from the node just returned.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public PartNo As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public GroupNo As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public CharNo As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Result As Integer, ByVal PartNo As Integer, ByVal GroupNo As Integer, ByVal CharNo As Integer)
            MyBase.New
            Me.Result = Result
            Me.PartNo = PartNo
            Me.GroupNo = GroupNo
            Me.CharNo = CharNo
        End Sub
    End Class
    
    ''' <summary>
    ''' Same four-field shape as GetFirstChildNodeRequest, with the triple naming the current node
    ''' instead of a parent.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetNextSiblingNode", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetNextSiblingNodeRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public PartNo_Current As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public GroupNo_Current As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public CharNo_Current As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Argument order is Handle, part, group, characteristic; note the group number comes
        ''' before the characteristic here, unlike GetPartInfoRequest, which has no group.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal PartNo_Current As Integer, ByVal GroupNo_Current As Integer, ByVal CharNo_Current As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.PartNo_Current = PartNo_Current
            Me.GroupNo_Current = GroupNo_Current
            Me.CharNo_Current = CharNo_Current
        End Sub
    End Class
    
    ''' <summary>
    ''' Identical in layout to GetFirstChildNodeResponse, so code reading one can read the other,
    ''' and its position fields can again feed the next GetNextSiblingNodeRequest.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetNextSiblingNodeResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetNextSiblingNodeResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public PartNo As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public GroupNo As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public CharNo As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Result As Integer, ByVal PartNo As Integer, ByVal GroupNo As Integer, ByVal CharNo As Integer)
            MyBase.New
            Me.Result = Result
            Me.PartNo = PartNo
            Me.GroupNo = GroupNo
            Me.CharNo = CharNo
        End Sub
    End Class
    
    ''' <summary>
    ''' Five Integer fields after the wrapper; TextGroup, TextKey and TextSubKey form a three-part
    ''' lookup key passed in that order.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetQSStatText", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetQSStatTextRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public TextGroup As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public TextKey As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public TextSubKey As Integer
        
        ''' <summary>
        ''' SingularPlural is a plain Integer; nothing here limits it to two values, so any number
        ''' is sent unchanged.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public SingularPlural As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Handle As Integer, ByVal TextGroup As Integer, ByVal TextKey As Integer, ByVal TextSubKey As Integer, ByVal SingularPlural As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.TextGroup = TextGroup
            Me.TextKey = TextKey
            Me.TextSubKey = TextSubKey
            Me.SingularPlural = SingularPlural
        End Sub
    End Class
    
    ''' <summary>
    ''' Three body fields: the Handle, an Integer key and a string value, in that order.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SetProperty", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class SetPropertyRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public Prop_Key As Integer
        
        ''' <summary>
        ''' Prop_Value is always a string, so a numeric property value must be formatted by the
        ''' caller before it is set here.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Prop_Value As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Handle As Integer, ByVal Prop_Key As Integer, ByVal Prop_Value As String)
            MyBase.New
            Me.Handle = Handle
            Me.Prop_Key = Prop_Key
            Me.Prop_Value = Prop_Value
        End Sub
    End Class
    
    ''' <summary>
    ''' The first of three responses with the same four fields in the same order:
    ''' GetFirstLanguageResponse, GetFirstLanguageExtResponse and GetNextLanguageResponse.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstLanguageResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetFirstLanguageResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        ''' <summary>
        ''' language_str and language_shortStr at Orders 1 and 2 are both strings; because body
        ''' members are matched by position and name, swapping their Orders would swap the two texts
        ''' on the receiving side.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public language_str As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public language_shortStr As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public language As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns Result, the two strings and the numeric language in the same order as the
        ''' message body.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal language_str As String, ByVal language_shortStr As String, ByVal language As Integer)
            MyBase.New
            Me.Result = Result
            Me.language_str = language_str
            Me.language_shortStr = language_shortStr
            Me.language = language
        End Sub
    End Class
    
    ''' <summary>
    ''' Unlike the other requests this body has no Handle; its three Integers go at Orders 0 to 2.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstLanguageExt", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetFirstLanguageExtRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public QDasTool As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public QDasID As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Modul As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' All three arguments are Integers in Order sequence, so a mix-up between them compiles
        ''' without warning.
        ''' </summary>
        Public Sub New(ByVal QDasTool As Integer, ByVal QDasID As Integer, ByVal Modul As Integer)
            MyBase.New
            Me.QDasTool = QDasTool
            Me.QDasID = QDasID
            Me.Modul = Modul
        End Sub
    End Class
    
    ''' <summary>
    ''' Shares field names, types and Orders with GetFirstLanguageResponse; only the wrapper name
    ''' differs, so both replies can be read into the same variables.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstLanguageExtResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetFirstLanguageExtResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public language_str As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public language_shortStr As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public language As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Result As Integer, ByVal language_str As String, ByVal language_shortStr As String, ByVal language As Integer)
            MyBase.New
            Me.Result = Result
            Me.language_str = language_str
            Me.language_shortStr = language_shortStr
            Me.language = language
        End Sub
    End Class
    
    ''' <summary>
    ''' Same four fields as the two responses above, so a loop that starts with either
    ''' first-language reply can read this one through the same code path.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetNextLanguageResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetNextLanguageResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public language_str As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public language_shortStr As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public language As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns each field through Me., since the parameters have the same names as the fields
        ''' and would otherwise hide them.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal language_str As String, ByVal language_shortStr As String, ByVal language As Integer)
            MyBase.New
            Me.Result = Result
            Me.language_str = language_str
            Me.language_shortStr = language_shortStr
            Me.language = language
        End Sub
    End Class
End Namespace
