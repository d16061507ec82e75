' Defines the wrapped SOAP message contracts that WCF uses to carry the inputs and outputs of
' several remote service operations: catalog-entry lookups in plain, "Complete" and "_Ext" forms,
' an environment setting and an action call. Each request class holds an operation's inputs and
' each response class its outputs, all as public fields. WCF writes each field as a child element
' of one wrapper element named after the operation, in ascending Order, inside the namespace
' urn:Qdas_Web_ServiceIntf-IQdas_Web_Service. The classes hold no logic and share no state: a
' caller fills a request through its full constructor and the proxy sends it; a reply is read into
' a new response object and its fields are set from the body. Response shapes repeat their leading
' Result and EntryKey elements, so code that reads one lookup reply can read the matching "Next"
' reply the same way.
Option Strict On
Option Explicit On


Imports SPF.Server
Namespace Global.QDasWebService
    
    ''' <summary>
    ''' With IsWrapped set to True, the body is sent as a single element named GetFirstCatalogEntry
    ''' in the urn namespace, and the fields below become its children. The service matches the
    ''' operation by this wrapper name, so it must agree with the service's contract exactly,
    ''' including case.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstCatalogEntry", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetFirstCatalogEntryRequest
        
        ''' <summary>
        ''' Namespace "" leaves the child element unqualified, so it is written as a plain Handle
        ''' element rather than one in the wrapper's namespace. Order 0 makes it the first child.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        ''' <summary>
        ''' The Order values, not the order of the field declarations, fix the sequence on the wire:
        ''' Handle, CatalogKey, SubCatalog, ColKey. Swapping two Order numbers reorders the XML even
        ''' if the fields stay where they are.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public CatalogKey As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public SubCatalog As Integer
        
        ''' <summary>
        ''' ColKey is the one input that sets this request apart from the Complete request further
        ''' down, which sends only the first three elements.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public ColKey As Integer
        
        ''' <summary>
        ''' The parameterless constructor leaves every Integer at 0, so a request built this way and
        ''' sent unchanged carries zeros in all four elements.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The parameters share the fields' names, so the Me. qualifier is what reaches the field.
        ''' Without it, Handle = Handle would assign the parameter to itself and leave the field at
        ''' 0.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal CatalogKey As Integer, ByVal SubCatalog As Integer, ByVal ColKey As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.CatalogKey = CatalogKey
            Me.SubCatalog = SubCatalog
            Me.ColKey = ColKey
        End Sub
    End Class
    
    ''' <summary>
    ''' The reply is expected under the GetFirstCatalogEntryResponse wrapper element in the same urn
    ''' namespace as the request.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstCatalogEntryResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetFirstCatalogEntryResponse
        
        ''' <summary>
        ''' Result comes first in the reply. This class passes its value through unchanged; what
        ''' each value means is decided by the service.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public EntryKey As Integer
        
        ''' <summary>
        ''' OutStr is a reference type, so it can be Nothing, for example after the parameterless
        ''' constructor. Callers reading it should allow for Nothing as well as empty text.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public OutStr As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The arguments map to the fields one by one, in the same order as their Order values 0 to
        ''' 2.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal EntryKey As Integer, ByVal OutStr As String)
            MyBase.New
            Me.Result = Result
            Me.EntryKey = EntryKey
            Me.OutStr = OutStr
        End Sub
    End Class
    
    ''' <summary>
    ''' This class has the same three elements in the same Order as GetFirstCatalogEntryResponse.
    ''' Code that walks entries with a First call followed by Next calls can therefore read both
    ''' replies with the same logic.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetNextCatalogEntryResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetNextCatalogEntryResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public EntryKey As Integer
        
        ''' <summary>
        ''' As in the First reply, OutStr is the only text element, at Order 2 after the two
        ''' integers.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public OutStr As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The fields are assigned in Order sequence; only the wrapper name separates this reply
        ''' from the First and GetAnotherColumn replies.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal EntryKey As Integer, ByVal OutStr As String)
            MyBase.New
            Me.Result = Result
            Me.EntryKey = EntryKey
            Me.OutStr = OutStr
        End Sub
    End Class
    
    ''' <summary>
    ''' This is a third reply with the identical Result, EntryKey, OutStr layout under its own
    ''' wrapper name, GetAnotherColumnResponse.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetAnotherColumnResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetAnotherColumnResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public EntryKey As Integer
        
        ''' <summary>
        ''' OutStr again sits at Order 2. Moving it would change where it appears in the XML, and
        ''' that position has to match the service's reply.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public OutStr As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The same three-argument pattern as the two replies above; Me. again separates each field
        ''' from the parameter of the same name.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal EntryKey As Integer, ByVal OutStr As String)
            MyBase.New
            Me.Result = Result
            Me.EntryKey = EntryKey
            Me.OutStr = OutStr
        End Sub
    End Class
    
    ''' <summary>
    ''' This request has the same first three elements as GetFirstCatalogEntryRequest but no ColKey.
    ''' Its wrapper name, GetFirstCatalogEntryComplete, selects the operation that answers with ten
    ''' elements instead of three.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstCatalogEntryComplete", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetFirstCatalogEntryCompleteRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public CatalogKey As Integer
        
        ''' <summary>
        ''' SubCatalog is the last element here, at Order 2.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public SubCatalog As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' This constructor takes three integers; all share one type, so swapping CatalogKey and
        ''' SubCatalog at a call site still compiles and silently sends the wrong values.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal CatalogKey As Integer, ByVal SubCatalog As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.CatalogKey = CatalogKey
            Me.SubCatalog = SubCatalog
        End Sub
    End Class
    
    ''' <summary>
    ''' The reply carries ten body elements with Order 0 to 9: two integers followed by eight
    ''' strings.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstCatalogEntryCompleteResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetFirstCatalogEntryCompleteResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public EntryKey As Integer
        
        ''' <summary>
        ''' After NumberStr and NameStr the text elements are named String3 to String8. The digit in
        ''' each name is one less than its Order: String3 is Order 4 and String8 is Order 9.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public NumberStr As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public NameStr As String
        
        ''' <summary>
        ''' String3 is the first of the numbered text elements. It keeps its own element name in the
        ''' XML, so renaming the field would change the element the reply is read from.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public String3 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=5)>  _
        Public String4 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=6)>  _
        Public String5 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=7)>  _
        Public String6 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=8)>  _
        Public String7 As String
        
        ''' <summary>
        ''' String8 closes this shape at Order 9; the _Ext reply continues the same run with String9
        ''' and String10.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=9)>  _
        Public String8 As String
        
        ''' <summary>
        ''' Strings left unset by this constructor stay Nothing, and all integers stay 0.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Ten positional arguments, eight of them String: passing NameStr in the NumberStr slot
        ''' compiles without warning. The only guide is the order here, which follows Order 0 to 9.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal EntryKey As Integer, ByVal NumberStr As String, ByVal NameStr As String, ByVal String3 As String, ByVal String4 As String, ByVal String5 As String, ByVal String6 As String, ByVal String7 As String, ByVal String8 As String)
            MyBase.New
            Me.Result = Result
            Me.EntryKey = EntryKey
            Me.NumberStr = NumberStr
            Me.NameStr = NameStr
            Me.String3 = String3
            Me.String4 = String4
            Me.String5 = String5
            Me.String6 = String6
            Me.String7 = String7
            Me.String8 = String8
        End Sub
    End Class
    
    ''' <summary>
    ''' GetNextCatalogEntryCompleteResponse has the same ten-element layout as the First Complete
    ''' reply, so both can be read by shared code.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetNextCatalogEntryCompleteResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetNextCatalogEntryCompleteResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public EntryKey As Integer
        
        ''' <summary>
        ''' NumberStr and NameStr hold Order 2 and 3 here, just as in the First Complete reply.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public NumberStr As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public NameStr As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public String3 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=5)>  _
        Public String4 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=6)>  _
        Public String5 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=7)>  _
        Public String6 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=8)>  _
        Public String7 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=9)>  _
        Public String8 As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The same argument order as the First Complete constructor; each assignment copies one
        ''' argument into the field of the same name.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal EntryKey As Integer, ByVal NumberStr As String, ByVal NameStr As String, ByVal String3 As String, ByVal String4 As String, ByVal String5 As String, ByVal String6 As String, ByVal String7 As String, ByVal String8 As String)
            MyBase.New
            Me.Result = Result
            Me.EntryKey = EntryKey
            Me.NumberStr = NumberStr
            Me.NameStr = NameStr
            Me.String3 = String3
            Me.String4 = String4
            Me.String5 = String5
            Me.String6 = String6
            Me.String7 = String7
            Me.String8 = String8
        End Sub
    End Class
    
    ''' <summary>
    ''' This request has the same three inputs as GetFirstCatalogEntryCompleteRequest, and only the
    ''' wrapper name differs. That name, GetFirstCatalogEntryComplete_Ext, is what asks for the
    ''' fourteen-element reply.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstCatalogEntryComplete_Ext", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetFirstCatalogEntryComplete_ExtRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public CatalogKey As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public SubCatalog As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Handle, CatalogKey and SubCatalog are set in Order sequence 0 to 2.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal CatalogKey As Integer, ByVal SubCatalog As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.CatalogKey = CatalogKey
            Me.SubCatalog = SubCatalog
        End Sub
    End Class
    
    ''' <summary>
    ''' The reply extends the Complete layout: Order 0 to 9 are unchanged, then String9, String10,
    ''' Comment and State follow at Order 10 to 13.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstCatalogEntryComplete_ExtResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetFirstCatalogEntryComplete_ExtResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public EntryKey As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public NumberStr As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public NameStr As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public String3 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=5)>  _
        Public String4 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=6)>  _
        Public String5 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=7)>  _
        Public String6 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=8)>  _
        Public String7 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=9)>  _
        Public String8 As String
        
        ''' <summary>
        ''' String9 and String10 continue the numbering rule, so String9 is Order 10 and String10 is
        ''' Order 11.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=10)>  _
        Public String9 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=11)>  _
        Public String10 As String
        
        ''' <summary>
        ''' Comment is the last text element, at Order 12.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=12)>  _
        Public Comment As String
        
        ''' <summary>
        ''' State is the only unsigned member, with a range of 0 to 4294967295. Under Option Strict
        ''' On, putting an Integer into it needs CUInt, and CUInt(-1) throws OverflowException
        ''' instead of wrapping.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=13)>  _
        Public State As UInteger
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Fourteen positional arguments: twelve strings in Order sequence, then one Integer and
        ''' one UInteger. Result takes an Integer and State a UInteger, so an Integer variable
        ''' passed for State must be converted explicitly.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal EntryKey As Integer, ByVal NumberStr As String, ByVal NameStr As String, ByVal String3 As String, ByVal String4 As String, ByVal String5 As String, ByVal String6 As String, ByVal String7 As String, ByVal String8 As String, ByVal String9 As String, ByVal String10 As String, ByVal Comment As String, ByVal State As UInteger)
            MyBase.New
            Me.Result = Result
            Me.EntryKey = EntryKey
            Me.NumberStr = NumberStr
            Me.NameStr = NameStr
            Me.String3 = String3
            Me.String4 = String4
            Me.String5 = String5
            Me.String6 = String6
            Me.String7 = String7
            Me.String8 = String8
            Me.String9 = String9
            Me.String10 = String10
            Me.Comment = Comment
            Me.State = State
        End Sub
    End Class
    
    ''' <summary>
    ''' GetNextCatalogEntryComplete_ExtResponse mirrors the First _Ext reply element for element,
    ''' Order 0 to 13, so a paging loop reads both the same way.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetNextCatalogEntryComplete_ExtResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetNextCatalogEntryComplete_ExtResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public EntryKey As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public NumberStr As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public NameStr As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public String3 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=5)>  _
        Public String4 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=6)>  _
        Public String5 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=7)>  _
        Public String6 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=8)>  _
        Public String7 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=9)>  _
        Public String8 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=10)>  _
        Public String9 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=11)>  _
        Public String10 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=12)>  _
        Public Comment As String
        
        ''' <summary>
        ''' As in the First _Ext reply, State is unsigned and comes last, at Order 13.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=13)>  _
        Public State As UInteger
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The argument order matches the First _Ext constructor, so code that builds either reply
        ''' can share one call pattern.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal EntryKey As Integer, ByVal NumberStr As String, ByVal NameStr As String, ByVal String3 As String, ByVal String4 As String, ByVal String5 As String, ByVal String6 As String, ByVal String7 As String, ByVal String8 As String, ByVal String9 As String, ByVal String10 As String, ByVal Comment As String, ByVal State As UInteger)
            MyBase.New
            Me.Result = Result
            Me.EntryKey = EntryKey
            Me.NumberStr = NumberStr
            Me.NameStr = NameStr
            Me.String3 = String3
            Me.String4 = String4
            Me.String5 = String5
            Me.String6 = String6
            Me.String7 = String7
            Me.String8 = String8
            Me.String9 = String9
            Me.String10 = String10
            Me.Comment = Comment
            Me.State = State
        End Sub
    End Class
    
    ''' <summary>
    ''' SetLTEnvironmentRequest sends Handle followed by two integers and one string, wrapped as
    ''' SetLTEnvironment.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SetLTEnvironment", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class SetLTEnvironmentRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        ''' <summary>
        ''' LTModule and LTStrategy are sent as plain integers; this class checks no range.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public LTModule As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public LTStrategy As Integer
        
        ''' <summary>
        ''' LTAufteilung is the only reference-type input and can be Nothing after the parameterless
        ''' constructor.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public LTAufteilung As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The arguments map to Order 0 to 3 in the order given.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal LTModule As Integer, ByVal LTStrategy As Integer, ByVal LTAufteilung As String)
            MyBase.New
            Me.Handle = Handle
            Me.LTModule = LTModule
            Me.LTStrategy = LTStrategy
            Me.LTAufteilung = LTAufteilung
        End Sub
    End Class
    
    ''' <summary>
    ''' DoActionRequest is wrapped as DoAction and sends Handle followed by four integer selectors.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="DoAction", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class DoActionRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        ''' <summary>
        ''' Fkt_group, Fkt_nummer, Fkt_sub_nummer and Fkt_zus_nummer take Order 1 to 4 in that
        ''' sequence. The service reads them by that position and name.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public Fkt_group As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Fkt_nummer As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public Fkt_sub_nummer As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public Fkt_zus_nummer As Integer
        
        ''' <summary>
        ''' With this constructor all five elements go out as 0 unless they are set afterwards.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' All five parameters are Integer, so the compiler cannot catch a swapped pair such as
        ''' Fkt_nummer and Fkt_sub_nummer; the argument order must follow Order 0 to 4.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal Fkt_group As Integer, ByVal Fkt_nummer As Integer, ByVal Fkt_sub_nummer As Integer, ByVal Fkt_zus_nummer As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.Fkt_group = Fkt_group
            Me.Fkt_nummer = Fkt_nummer
            Me.Fkt_sub_nummer = Fkt_sub_nummer
            Me.Fkt_zus_nummer = Fkt_zus_nummer
        End Sub
    End Class
End Namespace
