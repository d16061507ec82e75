' Defines the wrapped SOAP message contracts that Windows Communication Foundation uses to carry
' graphic requests and replies for the interface named in each wrapper namespace. Each request
' class is a plain bag of Integer or String fields, filled through its full constructor, and the
' serializer writes them as unqualified child elements of one wrapper element in ascending Order.
' Each response class is filled from the reply the same way and read through its public fields.
' The requests come in three layouts: GetGraphicExt and GetGraphicExt4 share one 19-field layout,
' GetGraphicExt2 reorders and extends it with mark and page block fields, and GetGraphicExt3 turns
' the x and y selectors into strings and adds Handle_Mark. No type holds shared state, and no call
' order applies beyond filling a request before it is sent.
Imports SPF.Server
Namespace Global.QDasWebService
    
    ''' <summary>
    ''' Reply body for the GetGraphic2 operation. IsWrapped:=true makes the serializer put the three
    ''' fields inside one element named GetGraphic2Response in the
    ''' urn:Qdas_Web_ServiceIntf-IQdas_Web_Service namespace. Renaming the wrapper or changing its
    ''' namespace would stop incoming replies from matching this contract.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetGraphic2Response", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service",  _
     IsWrapped:=true)>  _
    Public Class GetGraphic2Response
        
        ''' <summary>
        ''' Namespace:="" writes this and every other body member as an unqualified child of the
        ''' wrapper, even though the wrapper itself is namespaced. Order:=0 places it first, so
        ''' Result comes before GraphicStr in the element sequence. No value is checked here, so any
        ''' Integer the reply carries is stored as is.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=0)>  _
        Public Result As Integer
        
        ''' <summary>
        ''' GraphicStr is the second element. Because it is a String, a reply that lacks it leaves
        ''' the field at Nothing instead of an empty string, so readers must test for Nothing before
        ''' use.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=1)>  _
        Public GraphicStr As String
        
        ''' <summary>
        ''' Only this reply carries a third String, GrafiktransferInfo, at Order 2. The
        ''' GetGraphicExt and GetGraphicExt4 replies stop after GraphicStr, so code that handles
        ''' several reply types cannot assume this field exists on them.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=2)>  _
        Public GrafiktransferInfo As String
        
        ''' <summary>
        ''' The parameterless constructor leaves Result at 0 and both strings at Nothing. The
        ''' formatter can build an empty instance this way and then assign fields from the XML.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Copies the three arguments into the fields with the same names. Me. is required because
        ''' each parameter shadows its field. Without it, every assignment would write the parameter
        ''' back to itself and leave the field unchanged.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal GraphicStr As String, ByVal GrafiktransferInfo As String)
            MyBase.New
            Me.Result = Result
            Me.GraphicStr = GraphicStr
            Me.GrafiktransferInfo = GrafiktransferInfo
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for GetGraphicExt, wrapped in an element named GetGraphicExt. It has 19 Integer
    ''' members with Order 0 through 18, so the XML sequence is exactly the declaration order.
    ''' GetGraphicExt4Request below has the same names, types and order and differs only in its
    ''' wrapper name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetGraphicExt", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service",  _
     IsWrapped:=true)>  _
    Public Class GetGraphicExtRequest
        
        ''' <summary>
        ''' Handle is the first element at Order 0. It is an Integer like every other member of this
        ''' class, so none of its values can be Nothing and an unset field is sent as 0.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=0)>  _
        Public Handle As Integer
        
        ''' <summary>
        ''' GraphicNr and GraphicSubNr at Order 1 and 2 precede the x selectors. The constructor
        ''' takes them in that same position, so swapping two same-typed arguments at a call site
        ''' compiles without error but sends the wrong numbers.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=1)>  _
        Public GraphicNr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=2)>  _
        Public GraphicSubNr As Integer
        
        ''' <summary>
        ''' The x block runs PartNr_x, CharNr_x, ValueNr_x, NrOfValues_x, GroupNr_x (Order 3 to 7).
        ''' GroupNr_x comes last here, while GetGraphicExt2Request and GetGraphicExt3Request put
        ''' GroupNr_x right after PartNr_x, so values cannot be copied between layouts by position.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=3)>  _
        Public PartNr_x As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=4)>  _
        Public CharNr_x As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=5)>  _
        Public ValueNr_x As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=6)>  _
        Public NrOfValues_x As Integer
        
        ''' <summary>
        ''' GroupNr_x has Order 7. As a worked case, changing it to Order 3 would move its element
        ''' ahead of PartNr_x, giving Handle, GraphicNr, GraphicSubNr, GroupNr_x, PartNr_x, and so
        ''' on. A service that reads the body in its declared sequence would then no longer match.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=7)>  _
        Public GroupNr_x As Integer
        
        ''' <summary>
        ''' The y block at Order 8 to 12 repeats the x block's names and order field for field, so
        ''' the two selector sets can be filled by the same logic.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=8)>  _
        Public PartNr_y As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=9)>  _
        Public CharNr_y As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=10)>  _
        Public ValueNr_y As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=11)>  _
        Public NrOfValues_y As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=12)>  _
        Public GroupNr_y As Integer
        
        ''' <summary>
        ''' Width and Height at Order 13 and 14 come before NrOfColumns and NrOfRows in this layout.
        ''' GetGraphicExt2Request and GetGraphicExt3Request put the column and row counts first,
        ''' which matters when porting call sites between layouts.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=13)>  _
        Public Width As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=14)>  _
        Public Height As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=15)>  _
        Public NrOfColumns As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=16)>  _
        Public NrOfRows As Integer
        
        ''' <summary>
        ''' ConfigID at Order 17 sits directly before OutputFormat here. In the Ext2 and Ext3
        ''' layouts, the two PageBlockStart fields come between them.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=17)>  _
        Public ConfigID As Integer
        
        ''' <summary>
        ''' OutputFormat is the last element (Order 18) in every request layout in this file,
        ''' although its Order number changes with the field count: 18, 28 or 29.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=18)>  _
        Public OutputFormat As Integer
        
        ''' <summary>
        ''' Leaves all 19 Integer fields at 0, so a request built this way and sent unchanged
        ''' carries zeros for every value.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Takes the parameters in the same order as the Order values, 0 through 18. All are
        ''' Integer, so the compiler cannot catch a transposed pair. Named arguments (Handle:=…,
        ''' GraphicNr:=…) keep call sites safe if this list changes.
        ''' </summary>
        Public Sub New( _
                    ByVal Handle As Integer,  _
                    ByVal GraphicNr As Integer,  _
                    ByVal GraphicSubNr As Integer,  _
                    ByVal PartNr_x As Integer,  _
                    ByVal CharNr_x As Integer,  _
                    ByVal ValueNr_x As Integer,  _
                    ByVal NrOfValues_x As Integer,  _
                    ByVal GroupNr_x As Integer,  _
                    ByVal PartNr_y As Integer,  _
                    ByVal CharNr_y As Integer,  _
                    ByVal ValueNr_y As Integer,  _
                    ByVal NrOfValues_y As Integer,  _
                    ByVal GroupNr_y As Integer,  _
                    ByVal Width As Integer,  _
                    ByVal Height As Integer,  _
                    ByVal NrOfColumns As Integer,  _
                    ByVal NrOfRows As Integer,  _
                    ByVal ConfigID As Integer,  _
                    ByVal OutputFormat As Integer)
            ' The assignments only store values, with no range or sign check. Negative or zero
            ' arguments reach the wire exactly as given.
            MyBase.New
            Me.Handle = Handle
            Me.GraphicNr = GraphicNr
            Me.GraphicSubNr = GraphicSubNr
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
            Me.Width = Width
            Me.Height = Height
            Me.NrOfColumns = NrOfColumns
            Me.NrOfRows = NrOfRows
            Me.ConfigID = ConfigID
            Me.OutputFormat = OutputFormat
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for GetGraphicExt, wrapped in GetGraphicExtResponse. It has only Result and
    ''' GraphicStr, the same shape as GetGraphicExt4Response, so code that reads just these two
    ''' fields can handle either reply.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetGraphicExtResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service",  _
     IsWrapped:=true)>  _
    Public Class GetGraphicExtResponse
        
        ''' <summary>
        ''' Result is the first element and defaults to 0 if the reply omits it. The contract does
        ''' not distinguish a missing Result from a returned 0.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=0)>  _
        Public Result As Integer
        
        ''' <summary>
        ''' GraphicStr is the second and final element of this reply.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=1)>  _
        Public GraphicStr As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores both values without checks. A GraphicStr of Nothing stays Nothing.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal GraphicStr As String)
            MyBase.New
            Me.Result = Result
            Me.GraphicStr = GraphicStr
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for GetGraphicExt2, wrapped in GetGraphicExt2. It has 29 Integer members, Order
    ''' 0 through 28. Compared with GetGraphicExt, GroupNr moves next to PartNr in both selector
    ''' blocks, and it adds mark start and end coordinates plus PageBlockStart_X and
    ''' PageBlockStart_Y.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetGraphicExt2", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service",  _
     IsWrapped:=true)>  _
    Public Class GetGraphicExt2Request
        
        ''' <summary>
        ''' Handle, GraphicNr and GraphicSubNr keep the same leading Order values, 0 to 2, as in the
        ''' GetGraphicExt layout.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=1)>  _
        Public GraphicNr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=2)>  _
        Public GraphicSubNr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=3)>  _
        Public PartNr_x As Integer
        
        ''' <summary>
        ''' GroupNr_x at Order 4 directly follows PartNr_x. Each selector block here is ordered
        ''' Part, Group, Char, Value, NrOfValues, and the mark blocks below use the same Part,
        ''' Group, Char, Value order.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=4)>  _
        Public GroupNr_x As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=5)>  _
        Public CharNr_x As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=6)>  _
        Public ValueNr_x As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=7)>  _
        Public NrOfValues_x As Integer
        
        ''' <summary>
        ''' The y block at Order 8 to 12 mirrors the x block at Order 3 to 7 field for field.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=8)>  _
        Public PartNr_y As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=9)>  _
        Public GroupNr_y As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=10)>  _
        Public CharNr_y As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=11)>  _
        Public ValueNr_y As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=12)>  _
        Public NrOfValues_y As Integer
        
        ''' <summary>
        ''' The mark start block (Order 13 to 16) and the mark end block (Order 17 to 20) each have
        ''' four fields, Part, Group, Char and Value, with no count field, unlike the x and y
        ''' blocks. Nothing here checks that the end block lies after the start block.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=13)>  _
        Public PartNr_MarkStart As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=14)>  _
        Public GroupNr_MarkStart As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=15)>  _
        Public CharNr_MarkStart As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=16)>  _
        Public ValueNr_MarkStart As Integer
        
        ''' <summary>
        ''' PartNr_MarkEnd begins the end block at Order 17, exactly four positions after
        ''' PartNr_MarkStart at Order 13, so matching fields in the two blocks are always four Order
        ''' steps apart.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=17)>  _
        Public PartNr_MarkEnd As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=18)>  _
        Public GroupNr_MarkEnd As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=19)>  _
        Public CharNr_MarkEnd As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=20)>  _
        Public ValueNr_MarkEnd As Integer
        
        ''' <summary>
        ''' NrOfColumns and NrOfRows (Order 21 and 22) precede Width and Height (Order 23 and 24) in
        ''' this layout, the reverse of the GetGraphicExt layout.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=21)>  _
        Public NrOfColumns As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=22)>  _
        Public NrOfRows As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=23)>  _
        Public Width As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=24)>  _
        Public Height As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=25)>  _
        Public ConfigID As Integer
        
        ''' <summary>
        ''' PageBlockStart_X and PageBlockStart_Y (Order 26 and 27) are sent between ConfigID and
        ''' OutputFormat. The Ext2 reply returns NrOfBlocksInPage_X and NrOfBlocksInPage_Y, so a
        ''' caller has both the start values it sent and the per-page counts it received.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=26)>  _
        Public PageBlockStart_X As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=27)>  _
        Public PageBlockStart_Y As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=28)>  _
        Public OutputFormat As Integer
        
        ''' <summary>
        ''' Leaves all 29 fields at 0, including both mark blocks and both page block starts.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The 29 parameters follow the Order sequence 0 to 28 exactly. Since they are all Integer,
        ''' only their position ties each argument to its field, and named arguments guard against a
        ''' silent shift when a field is inserted.
        ''' </summary>
        Public Sub New( _
                    ByVal Handle As Integer,  _
                    ByVal GraphicNr As Integer,  _
                    ByVal GraphicSubNr As Integer,  _
                    ByVal PartNr_x As Integer,  _
                    ByVal GroupNr_x As Integer,  _
                    ByVal CharNr_x As Integer,  _
                    ByVal ValueNr_x As Integer,  _
                    ByVal NrOfValues_x As Integer,  _
                    ByVal PartNr_y As Integer,  _
                    ByVal GroupNr_y As Integer,  _
                    ByVal CharNr_y As Integer,  _
                    ByVal ValueNr_y As Integer,  _
                    ByVal NrOfValues_y As Integer,  _
                    ByVal PartNr_MarkStart As Integer,  _
                    ByVal GroupNr_MarkStart As Integer,  _
                    ByVal CharNr_MarkStart As Integer,  _
                    ByVal ValueNr_MarkStart As Integer,  _
                    ByVal PartNr_MarkEnd As Integer,  _
                    ByVal GroupNr_MarkEnd As Integer,  _
                    ByVal CharNr_MarkEnd As Integer,  _
                    ByVal ValueNr_MarkEnd As Integer,  _
                    ByVal NrOfColumns As Integer,  _
                    ByVal NrOfRows As Integer,  _
                    ByVal Width As Integer,  _
                    ByVal Height As Integer,  _
                    ByVal ConfigID As Integer,  _
                    ByVal PageBlockStart_X As Integer,  _
                    ByVal PageBlockStart_Y As Integer,  _
                    ByVal OutputFormat As Integer)
            ' Straight field copies in parameter order. Values are not validated or normalized, so
            ' the request carries exactly what the caller passed.
            MyBase.New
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
            Me.PartNr_MarkStart = PartNr_MarkStart
            Me.GroupNr_MarkStart = GroupNr_MarkStart
            Me.CharNr_MarkStart = CharNr_MarkStart
            Me.ValueNr_MarkStart = ValueNr_MarkStart
            Me.PartNr_MarkEnd = PartNr_MarkEnd
            Me.GroupNr_MarkEnd = GroupNr_MarkEnd
            Me.CharNr_MarkEnd = CharNr_MarkEnd
            Me.ValueNr_MarkEnd = ValueNr_MarkEnd
            Me.NrOfColumns = NrOfColumns
            Me.NrOfRows = NrOfRows
            Me.Width = Width
            Me.Height = Height
            Me.ConfigID = ConfigID
            Me.PageBlockStart_X = PageBlockStart_X
            Me.PageBlockStart_Y = PageBlockStart_Y
            Me.OutputFormat = OutputFormat
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for GetGraphicExt2, wrapped in GetGraphicExt2Response. Unlike the GetGraphicExt
    ''' reply, it adds two block counts between Result and GraphicStr, so GraphicStr moves to Order
    ''' 3.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetGraphicExt2Response", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service",  _
     IsWrapped:=true)>  _
    Public Class GetGraphicExt2Response
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=0)>  _
        Public Result As Integer
        
        ''' <summary>
        ''' NrOfBlocksInPage_X and NrOfBlocksInPage_Y at Order 1 and 2 are Integers and read as 0 if
        ''' the reply omits them. Callers that use them to compute a next PageBlockStart must handle
        ''' that 0.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=1)>  _
        Public NrOfBlocksInPage_X As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=2)>  _
        Public NrOfBlocksInPage_Y As Integer
        
        ''' <summary>
        ''' GraphicStr is last here at Order 3, compared with Order 1 in the GetGraphicExt and
        ''' GetGraphicExt4 replies.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=3)>  _
        Public GraphicStr As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameter order Result, X count, Y count, GraphicStr matches Order 0 to 3. The two
        ''' counts are both Integer, so swapping them at a call site would not be caught.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal NrOfBlocksInPage_X As Integer, ByVal NrOfBlocksInPage_Y As Integer, ByVal GraphicStr As String)
            MyBase.New
            Me.Result = Result
            Me.NrOfBlocksInPage_X = NrOfBlocksInPage_X
            Me.NrOfBlocksInPage_Y = NrOfBlocksInPage_Y
            Me.GraphicStr = GraphicStr
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for GetGraphicExt3, wrapped in GetGraphicExt3. It has 30 members, Order 0
    ''' through 29. It keeps the GetGraphicExt2 sequence, but the ten x and y selector fields are
    ''' String, and Handle_Mark is inserted at Order 13 ahead of the mark blocks, which shifts every
    ''' later Order by one.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetGraphicExt3", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service",  _
     IsWrapped:=true)>  _
    Public Class GetGraphicExt3Request
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=1)>  _
        Public GraphicNr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=2)>  _
        Public GraphicSubNr As Integer
        
        ''' <summary>
        ''' From PartNr_x (Order 3) through NrOfValues_y (Order 12) the selectors are String rather
        ''' than Integer. They are sent as given, with no parsing or number check, and an unset one
        ''' stays Nothing instead of 0.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=3)>  _
        Public PartNr_x As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=4)>  _
        Public GroupNr_x As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=5)>  _
        Public CharNr_x As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=6)>  _
        Public ValueNr_x As String
        
        ''' <summary>
        ''' NrOfValues_x is also a String here, so it is sent as given with no numeric parsing. By
        ''' contrast, the mark fields and the layout fields after the selectors stay Integer.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=7)>  _
        Public NrOfValues_x As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=8)>  _
        Public PartNr_y As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=9)>  _
        Public GroupNr_y As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=10)>  _
        Public CharNr_y As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=11)>  _
        Public ValueNr_y As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=12)>  _
        Public NrOfValues_y As String
        
        ''' <summary>
        ''' Handle_Mark at Order 13 is the only field with no counterpart in the GetGraphicExt2
        ''' request. Because of it, PartNr_MarkStart moves from Order 13 there to Order 14 here, and
        ''' every following field shifts by one, ending with OutputFormat at 29.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=13)>  _
        Public Handle_Mark As Integer
        
        ''' <summary>
        ''' The mark start and end blocks remain Integer, Order 14 to 17 and 18 to 21, with the same
        ''' Part, Group, Char, Value order as in GetGraphicExt2Request.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=14)>  _
        Public PartNr_MarkStart As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=15)>  _
        Public GroupNr_MarkStart As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=16)>  _
        Public CharNr_MarkStart As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=17)>  _
        Public ValueNr_MarkStart As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=18)>  _
        Public PartNr_MarkEnd As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=19)>  _
        Public GroupNr_MarkEnd As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=20)>  _
        Public CharNr_MarkEnd As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=21)>  _
        Public ValueNr_MarkEnd As Integer
        
        ''' <summary>
        ''' NrOfColumns through OutputFormat (Order 22 to 29) follow the same sequence as in
        ''' GetGraphicExt2Request, just shifted by one.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=22)>  _
        Public NrOfColumns As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=23)>  _
        Public NrOfRows As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=24)>  _
        Public Width As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=25)>  _
        Public Height As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=26)>  _
        Public ConfigID As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=27)>  _
        Public PageBlockStart_X As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=28)>  _
        Public PageBlockStart_Y As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=29)>  _
        Public OutputFormat As Integer
        
        ''' <summary>
        ''' Leaves the ten String selectors at Nothing and every Integer field at 0.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameters follow Order 0 to 29. The switch from Integer to String at PartNr_x, and back
        ''' at Handle_Mark, means a call written for the GetGraphicExt2 constructor will not compile
        ''' here with Option Strict on, instead of silently shifting values.
        ''' </summary>
        Public Sub New( _
                    ByVal Handle As Integer,  _
                    ByVal GraphicNr As Integer,  _
                    ByVal GraphicSubNr As Integer,  _
                    ByVal PartNr_x As String,  _
                    ByVal GroupNr_x As String,  _
                    ByVal CharNr_x As String,  _
                    ByVal ValueNr_x As String,  _
                    ByVal NrOfValues_x As String,  _
                    ByVal PartNr_y As String,  _
                    ByVal GroupNr_y As String,  _
                    ByVal CharNr_y As String,  _
                    ByVal ValueNr_y As String,  _
                    ByVal NrOfValues_y As String,  _
                    ByVal Handle_Mark As Integer,  _
                    ByVal PartNr_MarkStart As Integer,  _
                    ByVal GroupNr_MarkStart As Integer,  _
                    ByVal CharNr_MarkStart As Integer,  _
                    ByVal ValueNr_MarkStart As Integer,  _
                    ByVal PartNr_MarkEnd As Integer,  _
                    ByVal GroupNr_MarkEnd As Integer,  _
                    ByVal CharNr_MarkEnd As Integer,  _
                    ByVal ValueNr_MarkEnd As Integer,  _
                    ByVal NrOfColumns As Integer,  _
                    ByVal NrOfRows As Integer,  _
                    ByVal Width As Integer,  _
                    ByVal Height As Integer,  _
                    ByVal ConfigID As Integer,  _
                    ByVal PageBlockStart_X As Integer,  _
                    ByVal PageBlockStart_Y As Integer,  _
                    ByVal OutputFormat As Integer)
            ' Each field is assigned from its same-named parameter. Strings are stored as
            ' references, with no trimming or empty-string substitution.
            MyBase.New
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
            Me.Handle_Mark = Handle_Mark
            Me.PartNr_MarkStart = PartNr_MarkStart
            Me.GroupNr_MarkStart = GroupNr_MarkStart
            Me.CharNr_MarkStart = CharNr_MarkStart
            Me.ValueNr_MarkStart = ValueNr_MarkStart
            Me.PartNr_MarkEnd = PartNr_MarkEnd
            Me.GroupNr_MarkEnd = GroupNr_MarkEnd
            Me.CharNr_MarkEnd = CharNr_MarkEnd
            Me.ValueNr_MarkEnd = ValueNr_MarkEnd
            Me.NrOfColumns = NrOfColumns
            Me.NrOfRows = NrOfRows
            Me.Width = Width
            Me.Height = Height
            Me.ConfigID = ConfigID
            Me.PageBlockStart_X = PageBlockStart_X
            Me.PageBlockStart_Y = PageBlockStart_Y
            Me.OutputFormat = OutputFormat
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for GetGraphicExt3, wrapped in GetGraphicExt3Response. Its four fields have the
    ''' same names, types and Order as GetGraphicExt2Response, so code that reads one can read the
    ''' other with only the type changed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetGraphicExt3Response", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service",  _
     IsWrapped:=true)>  _
    Public Class GetGraphicExt3Response
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=0)>  _
        Public Result As Integer
        
        ''' <summary>
        ''' The per-page block counts are Integer here, even though the request selectors in
        ''' GetGraphicExt3 are String.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=1)>  _
        Public NrOfBlocksInPage_X As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=2)>  _
        Public NrOfBlocksInPage_Y As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=3)>  _
        Public GraphicStr As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Same four-value constructor as the Ext2 reply, in Order 0 to 3, with no validation of
        ''' the counts or the string.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal NrOfBlocksInPage_X As Integer, ByVal NrOfBlocksInPage_Y As Integer, ByVal GraphicStr As String)
            MyBase.New
            Me.Result = Result
            Me.NrOfBlocksInPage_X = NrOfBlocksInPage_X
            Me.NrOfBlocksInPage_Y = NrOfBlocksInPage_Y
            Me.GraphicStr = GraphicStr
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for GetGraphicExt4, wrapped in GetGraphicExt4. Its 19 Integer members match
    ''' GetGraphicExtRequest in name, type and Order, so only the wrapper name GetGraphicExt4 tells
    ''' the service which operation is meant.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetGraphicExt4", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service",  _
     IsWrapped:=true)>  _
    Public Class GetGraphicExt4Request
        
        ''' <summary>
        ''' Handle leads at Order 0, as in every request layout in this file.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=1)>  _
        Public GraphicNr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=2)>  _
        Public GraphicSubNr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=3)>  _
        Public PartNr_x As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=4)>  _
        Public CharNr_x As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=5)>  _
        Public ValueNr_x As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=6)>  _
        Public NrOfValues_x As Integer
        
        ''' <summary>
        ''' GroupNr_x at Order 7 ends the x block, matching the GetGraphicExt layout and not the
        ''' Ext2 or Ext3 placement after PartNr_x.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=7)>  _
        Public GroupNr_x As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=8)>  _
        Public PartNr_y As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=9)>  _
        Public CharNr_y As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=10)>  _
        Public ValueNr_y As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=11)>  _
        Public NrOfValues_y As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=12)>  _
        Public GroupNr_y As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=13)>  _
        Public Width As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=14)>  _
        Public Height As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=15)>  _
        Public NrOfColumns As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=16)>  _
        Public NrOfRows As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=17)>  _
        Public ConfigID As Integer
        
        ''' <summary>
        ''' OutputFormat at Order 18 closes the body. No page block fields exist here, and the
        ''' matching reply carries no block counts.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=18)>  _
        Public OutputFormat As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Same 19-parameter order as the GetGraphicExt request constructor, so an argument list
        ''' written for one compiles unchanged for the other.
        ''' </summary>
        Public Sub New( _
                    ByVal Handle As Integer,  _
                    ByVal GraphicNr As Integer,  _
                    ByVal GraphicSubNr As Integer,  _
                    ByVal PartNr_x As Integer,  _
                    ByVal CharNr_x As Integer,  _
                    ByVal ValueNr_x As Integer,  _
                    ByVal NrOfValues_x As Integer,  _
                    ByVal GroupNr_x As Integer,  _
                    ByVal PartNr_y As Integer,  _
                    ByVal CharNr_y As Integer,  _
                    ByVal ValueNr_y As Integer,  _
                    ByVal NrOfValues_y As Integer,  _
                    ByVal GroupNr_y As Integer,  _
                    ByVal Width As Integer,  _
                    ByVal Height As Integer,  _
                    ByVal NrOfColumns As Integer,  _
                    ByVal NrOfRows As Integer,  _
                    ByVal ConfigID As Integer,  _
                    ByVal OutputFormat As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.GraphicNr = GraphicNr
            Me.GraphicSubNr = GraphicSubNr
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
            Me.Width = Width
            Me.Height = Height
            Me.NrOfColumns = NrOfColumns
            Me.NrOfRows = NrOfRows
            Me.ConfigID = ConfigID
            Me.OutputFormat = OutputFormat
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for GetGraphicExt4, wrapped in GetGraphicExt4Response, with only Result and
    ''' GraphicStr at Order 0 and 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetGraphicExt4Response", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service",  _
     IsWrapped:=true)>  _
    Public Class GetGraphicExt4Response
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=0)>  _
        Public Result As Integer
        
        ''' <summary>
        ''' GraphicStr is Nothing if the reply element is absent, the same as in the other replies.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
        Order:=1)>  _
        Public GraphicStr As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores Result and GraphicStr as given. The parameterless constructor above leaves them
        ''' at 0 and Nothing.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal GraphicStr As String)
            MyBase.New
            Me.Result = Result
            Me.GraphicStr = GraphicStr
        End Sub
    End Class
End Namespace
