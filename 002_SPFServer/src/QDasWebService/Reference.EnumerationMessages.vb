Imports SPF.Server
Namespace Global.QDasWebService
    
    ''' <summary>
    ''' The First/Next/Skip response classes below have identical members but must stay separate
    ''' types, because each WrapperName must match the root element of a different operation's
    ''' response. Merging them would break that matching. The parameterless constructor is the one
    ''' deserialization uses, so it must stay public.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstModuleResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetFirstModuleResponse
        
        ''' <summary>
        ''' Namespace:="" makes every body element unqualified, so only the wrapper element carries
        ''' the urn namespace. Giving a member a namespace would stop it matching the service's
        ''' element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        ''' <summary>
        ''' The brackets are needed only because Module is a Visual Basic keyword. The element name
        ''' on the wire is still "Module", and Me.Module after member access needs no brackets.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public [Module] As Integer
        
        ''' <summary>
        ''' Order fixes the sequence of child elements inside the wrapper: 0, then 1, then 2.
        ''' Changing an Order value, or inserting a member between existing ones, changes the
        ''' sequence the service expects.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public ModuleName As String
        
        ''' <summary>
        ''' Deserialization creates the instance through this constructor and then sets the fields.
        ''' A new instance therefore starts with Result and [Module] at 0 and ModuleName at Nothing.
        ''' </summary>
        Public Sub New()
            ' Calling MyBase.New runs only Object's constructor. No field is assigned here, so the
            ' instance waits for the serializer or a caller to fill it.
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' This constructor only copies its arguments into the fields, so no value is checked or
        ''' converted.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal [Module] As Integer, ByVal ModuleName As String)
            ' The parameters follow the Order values 0, 1 and 2. New(0, 5, "X") fills Result,
            ' [Module] and ModuleName in the same sequence they appear inside the wrapper element.
            MyBase.New
            ' Me. is required because the parameter Result shadows the field. A bare Result =
            ' Result would assign the parameter to itself and leave the field at 0.
            Me.Result = Result
            ' On the right, [Module] names the parameter, not the field. The brackets are still
            ' needed there because the keyword stands alone as an identifier.
            Me.Module = [Module]
            ' A ModuleName of Nothing is stored as given, because nothing in this constructor
            ' replaces it with an empty string.
            Me.ModuleName = ModuleName
        End Sub
    End Class
    
    ''' <summary>
    ''' This class has the same three elements as GetFirstModuleResponse but is matched by the
    ''' GetNextModuleResponse root element, so the next-module reply maps to this type.
    ''' DebuggerStepThrough makes the debugger step over its members, and EditorBrowsable Advanced
    ''' lets code completion hide the type.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetNextModuleResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetNextModuleResponse
        
        ''' <summary>
        ''' Result is read from the first child of the GetNextModuleResponse wrapper, at Order 0,
        ''' ahead of Module and ModuleName.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        ''' <summary>
        ''' [Module] is read from an unqualified element named Module, the same name
        ''' GetFirstModuleResponse uses, so code can copy the value between the two types field by
        ''' field.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public [Module] As Integer
        
        ''' <summary>
        ''' As a String, ModuleName is the one member here that can hold Nothing. A caller reading
        ''' this reply must check for that before calling string methods on it.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public ModuleName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The argument order Result, [Module], ModuleName matches the Order values. New(0, 2, "B")
        ''' sets Result to 0, [Module] to 2 and ModuleName to "B".
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal [Module] As Integer, ByVal ModuleName As String)
            MyBase.New
            Me.Result = Result
            Me.Module = [Module]
            Me.ModuleName = ModuleName
        End Sub
    End Class
    
    ''' <summary>
    ''' The Ext variant has the same member names, types and Order values as GetFirstModuleResponse.
    ''' Only the GetFirstModuleExtResponse wrapper name tells the two replies apart, so the two
    ''' types cannot stand in for each other when a message is read.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstModuleExtResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetFirstModuleExtResponse
        
        ''' <summary>
        ''' Result keeps Order 0 in every response type in this namespace, so it is always the first
        ''' child of the wrapper.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        ''' <summary>
        ''' Even in the Ext reply the element is still named Module, not an Ext-specific name, so
        ''' the same field access works across all four module response types.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public [Module] As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public ModuleName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Both leading parameters are Integer. Swapping the Result and [Module] arguments
        ''' therefore compiles, but it stores each value in the other field.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal [Module] As Integer, ByVal ModuleName As String)
            MyBase.New
            Me.Result = Result
            Me.Module = [Module]
            Me.ModuleName = ModuleName
        End Sub
    End Class
    
    ''' <summary>
    ''' GetNextModuleExtResponse pairs with GetFirstModuleExtResponse the way GetNextModuleResponse
    ''' pairs with GetFirstModuleResponse. All four module responses read the same Result, Module
    ''' and ModuleName children.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetNextModuleExtResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetNextModuleExtResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public [Module] As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public ModuleName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The constructor assigns the fields in Order sequence, but that assignment order has no
        ''' effect on the wire. Only the Order attribute values decide the element sequence.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal [Module] As Integer, ByVal ModuleName As String)
            MyBase.New
            Me.Result = Result
            Me.Module = [Module]
            Me.ModuleName = ModuleName
        End Sub
    End Class
    
    ''' <summary>
    ''' The graphic responses replace Module and ModuleName with GraphicNr and GraphicName. They
    ''' keep Result at Order 0 and put the number before the name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstGraphicResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetFirstGraphicResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        ''' <summary>
        ''' GraphicNr is read from an Integer element of the same name. The requests that take a
        ''' graphic number call it either GraphicNr or Num, so a value read here must go into
        ''' whichever field the target request declares.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public GraphicNr As Integer
        
        ''' <summary>
        ''' GraphicName has the same element name in the first, next and skip graphic responses, so
        ''' one routine can read it from any of them.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public GraphicName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' New(0, 3, "Chart") gives a reply whose GraphicNr holds 3 and whose GraphicName holds
        ''' "Chart", both placed after Result.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal GraphicNr As Integer, ByVal GraphicName As String)
            MyBase.New
            Me.Result = Result
            Me.GraphicNr = GraphicNr
            Me.GraphicName = GraphicName
        End Sub
    End Class
    
    ''' <summary>
    ''' GetNextGraphicResponse has the same members as GetFirstGraphicResponse. Its own wrapper
    ''' name, GetNextGraphicResponse, is what binds it to the next-graphic reply.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetNextGraphicResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetNextGraphicResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public GraphicNr As Integer
        
        ''' <summary>
        ''' GraphicName stays at Order 2 here, as in the first-graphic reply, so both replies read
        ''' number and name in the same positions.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public GraphicName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Result As Integer, ByVal GraphicNr As Integer, ByVal GraphicName As String)
            MyBase.New
            Me.Result = Result
            Me.GraphicNr = GraphicNr
            Me.GraphicName = GraphicName
        End Sub
    End Class
    
    ''' <summary>
    ''' Unlike the response types, this request's WrapperName has no Response suffix. The outgoing
    ''' root element is SkipGraphic, in the same urn namespace, holding Handle, Module and Num in
    ''' that order.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SkipGraphic", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class SkipGraphicRequest
        
        ''' <summary>
        ''' Handle is always the first element of each request here. It is sent unchanged in every
        ''' call that uses it.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        ''' <summary>
        ''' [Module] sits at Order 1, between Handle and Num. The same Handle, Module pair also
        ''' opens GetGraphicNameRequest.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public [Module] As Integer
        
        ''' <summary>
        ''' Num here is a separate element name from GraphicNr in GetGraphicNameRequest. The two
        ''' cannot be swapped without changing what the service receives.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Num As Integer
        
        ''' <summary>
        ''' The parameterless constructor leaves all three Integer fields at 0. A request built this
        ''' way and sent unchanged carries Handle 0, Module 0 and Num 0.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' New(h, m, n) maps its arguments to Handle, [Module] and Num by position. Because all
        ''' three are Integer, passing them in another order compiles and sends the wrong values in
        ''' each element.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal [Module] As Integer, ByVal Num As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.Module = [Module]
            Me.Num = Num
        End Sub
    End Class
    
    ''' <summary>
    ''' SkipGraphicResponse is the reply counterpart of SkipGraphicRequest. Its wrapper name is the
    ''' request's wrapper name, SkipGraphic, with Response appended.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SkipGraphicResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class SkipGraphicResponse
        
        ''' <summary>
        ''' SkipGraphicResponse has the same members as GetFirstGraphicResponse and
        ''' GetNextGraphicResponse, so it returns a graphic number and name in the same shape.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        ''' <summary>
        ''' GraphicNr is read from an element named GraphicNr here, even though SkipGraphicRequest
        ''' sends its number in an element named Num.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public GraphicNr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public GraphicName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The argument order follows the Order values, as in the other graphic responses: Result,
        ''' then GraphicNr, then GraphicName.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal GraphicNr As Integer, ByVal GraphicName As String)
            MyBase.New
            Me.Result = Result
            Me.GraphicNr = GraphicNr
            Me.GraphicName = GraphicName
        End Sub
    End Class
    
    ''' <summary>
    ''' GetGraphicNameRequest names a graphic by Handle, Module and GraphicNr, while
    ''' GetGraphicNameExtRequest uses three keys. The root element sent is GetGraphicName.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetGraphicName", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetGraphicNameRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public [Module] As Integer
        
        ''' <summary>
        ''' GraphicNr is the third element, at Order 2. A GraphicNr value taken from one of the
        ''' graphic responses can be passed here directly, since both are Integer with the same
        ''' element name.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public GraphicNr As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' With New(h, m, 4), the GraphicNr element carries 4, after Handle h and Module m.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal [Module] As Integer, ByVal GraphicNr As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.Module = [Module]
            Me.GraphicNr = GraphicNr
        End Sub
    End Class
    
    ''' <summary>
    ''' GetGraphicNameExtRequest is the only request here with four elements: Handle at Order 0,
    ''' followed by the three keys at Orders 1 through 3. Its root element is GetGraphicNameExt.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetGraphicNameExt", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetGraphicNameExtRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        ''' <summary>
        ''' This request identifies a graphic by three integer keys instead of a module and graphic
        ''' number. All three are sent even when a caller sets only some of them; an unset key goes
        ''' out as 0.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public GraphicKey As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public GraphicSubKey As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public GraphicAddKey As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The arguments are taken as Handle, GraphicKey, GraphicSubKey and GraphicAddKey. New(h,
        ''' 10, 0, 0) sends the keys 10, 0 and 0 at Orders 1 to 3.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal GraphicKey As Integer, ByVal GraphicSubKey As Integer, ByVal GraphicAddKey As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.GraphicKey = GraphicKey
            Me.GraphicSubKey = GraphicSubKey
            Me.GraphicAddKey = GraphicAddKey
        End Sub
    End Class
    
    ''' <summary>
    ''' The reply to GetGraphicNameExt is read from the GetGraphicNameExtResponse root element, with
    ''' Result first as in every response here.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetGraphicNameExtResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetGraphicNameExtResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        ''' <summary>
        ''' The Ext response returns a long and a short name, with no graphic number and no single
        ''' GraphicName member.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public GraphicLongName As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public GraphicShortName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The parameters follow Order, with the long name second and the short name third. Both
        ''' are String, so swapping them compiles but reverses the two names.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal GraphicLongName As String, ByVal GraphicShortName As String)
            MyBase.New
            Me.Result = Result
            Me.GraphicLongName = GraphicLongName
            Me.GraphicShortName = GraphicShortName
        End Sub
    End Class
    
    ''' <summary>
    ''' The report responses carry four elements rather than three: after Result come a number, a
    ''' name and a file name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstReportResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetFirstReportResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        ''' <summary>
        ''' The underscores in Report_Nr, Report_Name and Report_Filename are part of the element
        ''' names. Renaming these fields to match the other classes' style would change the wire
        ''' format.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public Report_Nr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Report_Name As String
        
        ''' <summary>
        ''' Report_Filename at Order 3 is the last element. A report reply therefore has one more
        ''' child than the module, graphic and strategy replies.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public Report_Filename As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' New(0, 1, "R", "r.txt") sets Report_Nr to 1, Report_Name to "R" and Report_Filename to
        ''' "r.txt". The two String parameters can be swapped without a compile error.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal Report_Nr As Integer, ByVal Report_Name As String, ByVal Report_Filename As String)
            MyBase.New
            Me.Result = Result
            Me.Report_Nr = Report_Nr
            Me.Report_Name = Report_Name
            Me.Report_Filename = Report_Filename
        End Sub
    End Class
    
    ''' <summary>
    ''' GetNextReportResponse shares all four members and their Orders with GetFirstReportResponse.
    ''' Only the wrapper name differs.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetNextReportResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetNextReportResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public Report_Nr As Integer
        
        ''' <summary>
        ''' Report_Name keeps Order 2 here, matching the first-report reply, so code that reads one
        ''' reply reads the other the same way.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Report_Name As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public Report_Filename As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Result As Integer, ByVal Report_Nr As Integer, ByVal Report_Name As String, ByVal Report_Filename As String)
            MyBase.New
            Me.Result = Result
            Me.Report_Nr = Report_Nr
            Me.Report_Name = Report_Name
            Me.Report_Filename = Report_Filename
        End Sub
    End Class
    
    ''' <summary>
    ''' GetReportNameResponse drops the number, so its name and file name sit at Orders 1 and 2
    ''' instead of 2 and 3.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetReportNameResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetReportNameResponse
        
        ''' <summary>
        ''' GetReportNameResponse has no Report_Nr, so the number must be kept from the call that
        ''' produced it.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        ''' <summary>
        ''' Report_Name is at Order 1 here, one position earlier than in the first and next report
        ''' replies.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public Report_Name As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Report_Filename As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The constructor takes three values, not four. A number passed out of habit would bind to
        ''' Report_Name and fail to compile, because it is not a String.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal Report_Name As String, ByVal Report_Filename As String)
            MyBase.New
            Me.Result = Result
            Me.Report_Name = Report_Name
            Me.Report_Filename = Report_Filename
        End Sub
    End Class
    
    ''' <summary>
    ''' The two strategy requests are the only ones here that use the spelling Modul. The root
    ''' element sent is GetFirstEvaluationStrategy.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstEvaluationStrategy", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetFirstEvaluationStrategyRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        ''' <summary>
        ''' This field is spelled Modul, unlike [Module] elsewhere, and the spelling is the element
        ''' name the service receives. Correcting it to Module would send an element the service
        ''' does not match.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public Modul As Integer
        
        ''' <summary>
        ''' Study is sent at Order 2, after Modul. The First and Next strategy requests carry the
        ''' same three elements in the same order.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Study As Integer
        
        ''' <summary>
        ''' With the parameterless constructor, Modul and Study both start at 0 and are sent as 0
        ''' unless they are set.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' New(h, 2, 7) sends Modul 2 and Study 7. Modul needs no brackets because, unlike Module,
        ''' it is not a Visual Basic keyword.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal Modul As Integer, ByVal Study As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.Modul = Modul
            Me.Study = Study
        End Sub
    End Class
    
    ''' <summary>
    ''' This is the reply to GetFirstEvaluationStrategy, read from the
    ''' GetFirstEvaluationStrategyResponse root element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstEvaluationStrategyResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetFirstEvaluationStrategyResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        ''' <summary>
        ''' StratNr and StratName come back at Orders 1 and 2 after Result, the same layout as the
        ''' module and graphic responses.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public StratNr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public StratName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' New(0, 4, "S") sets StratNr to 4 and StratName to "S". Result stays first, in both the
        ''' parameter list and the wire order.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal StratNr As Integer, ByVal StratName As String)
            MyBase.New
            Me.Result = Result
            Me.StratNr = StratNr
            Me.StratName = StratName
        End Sub
    End Class
    
    ''' <summary>
    ''' GetNextEvaluationStrategyRequest differs from the First request only in its wrapper name,
    ''' GetNextEvaluationStrategy.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetNextEvaluationStrategy", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetNextEvaluationStrategyRequest
        
        ''' <summary>
        ''' The Next request repeats Handle, Modul and Study, which lets a caller send the same
        ''' values it used for the First request.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public Modul As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Study As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The arguments map to Handle, Modul and Study by position, as in the First request, so
        ''' one set of values can build either request.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal Modul As Integer, ByVal Study As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.Modul = Modul
            Me.Study = Study
        End Sub
    End Class
    
    ''' <summary>
    ''' GetNextEvaluationStrategyResponse has the same three members as the First strategy reply,
    ''' told apart only by its GetNextEvaluationStrategyResponse wrapper name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetNextEvaluationStrategyResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetNextEvaluationStrategyResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public StratNr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public StratName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The arguments are copied into Result, StratNr and StratName in Order sequence. New(0, 5,
        ''' "T") sets StratNr to 5 and StratName to "T".
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal StratNr As Integer, ByVal StratName As String)
            MyBase.New
            Me.Result = Result
            Me.StratNr = StratNr
            Me.StratName = StratName
        End Sub
    End Class
    
End Namespace
