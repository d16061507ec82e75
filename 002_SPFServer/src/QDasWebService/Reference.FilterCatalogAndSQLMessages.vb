' Holds the wrapped message shapes for filter, direct SQL and catalog operations of a web service:
' each request class carries the arguments a client sends and each response class carries the
' values that come back. Every class is a message contract whose wrapper element takes the
' WrapperName, with its public fields written as body elements in ascending Order and with no
' namespace of their own. The classes share no state and call nothing; they only hold values,
' filled either field by field after the empty constructor or all at once through the constructor
' that takes every field. Each first/next pair has identical fields, so code that reads one reply
' of a pair can read the other the same way.
Option Strict On
Option Explicit On


Imports SPF.Server
Namespace Global.QDasWebService
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="LoadFilterByIDResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class LoadFilterByIDResponse
        
        ''' <summary>
        ''' Order 0 puts Result as the first element inside the wrapper, ahead of FilterName and
        ''' FilterHandle; renumbering any Order value changes the element sequence the other side of
        ''' the exchange expects.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        ''' <summary>
        ''' Namespace:="" writes the element unqualified, so it does not pick up the wrapper
        ''' namespace.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public FilterName As String
        
        ''' <summary>
        ''' The same name and type appear on SaveFilterRequest, so a value read here can be passed
        ''' back there without conversion.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public FilterHandle As Integer
        
        ''' <summary>
        ''' Keeps an empty instance constructible so a serializer can create the object first and
        ''' then set each public field while reading a message.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameters share the field names, and Visual Basic ignores case, so each assignment
        ''' below needs Me. to reach the field; without it, Result = Result would assign the
        ''' parameter to itself and leave the field at 0.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal FilterName As String, ByVal FilterHandle As Integer)
            MyBase.New
            Me.Result = Result
            Me.FilterName = FilterName
            Me.FilterHandle = FilterHandle
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="CreateFilterFromFilters", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class CreateFilterFromFiltersRequest
        
        ''' <summary>
        ''' The request wrapper is named CreateFilterFromFilters, without the Request suffix of the
        ''' class name, so the wire element names the operation itself.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        ''' <summary>
        ''' Operator is a Visual Basic keyword, so the field name must stay in brackets; as a Byte
        ''' it only holds 0 to 255, and under Option Strict an Integer needs an explicit CByte,
        ''' which throws OverflowException for a value such as 256.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public [Operator] As Byte
        
        ''' <summary>
        ''' Carried as one plain String; nothing here splits or checks its contents, so any list
        ''' format is left to the caller and the receiving side.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public SourceFilters As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Fills all three body members in one step, in the same order as their Order values.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal [Operator] As Byte, ByVal SourceFilters As String)
            MyBase.New
            Me.Handle = Handle
            ' The brackets are required here as well, both on the field and on the parameter,
            ' because the bare word would be read as the keyword.
            Me.[Operator] = [Operator]
            Me.SourceFilters = SourceFilters
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="CreateFilter", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class CreateFilterRequest
        
        ''' <summary>
        ''' Handle comes first in every request in this file, always at Order 0.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        ''' <summary>
        ''' Byte range applies, so callers converting from Integer must keep the value within 0 to
        ''' 255 or the explicit conversion fails.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public k_r_key As Byte
        
        ''' <summary>
        ''' Unlike k_r_key and CompOp, ausgabepunkt is an Integer, so it accepts the full 32-bit
        ''' signed range.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public ausgabepunkt As Integer
        
        ''' <summary>
        ''' Condition is a String and CompOp a separate Byte, so the comparison is sent as a code
        ''' beside the text rather than inside it.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public Condition As String
        
        ''' <summary>
        ''' Order 4 makes CompOp the last element in the wrapper, after Condition.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public CompOp As Byte
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Takes the five values in the same sequence as their Order numbers, so positional calls
        ''' match the wire layout.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal k_r_key As Byte, ByVal ausgabepunkt As Integer, ByVal Condition As String, ByVal CompOp As Byte)
            MyBase.New
            Me.Handle = Handle
            Me.k_r_key = k_r_key
            Me.ausgabepunkt = ausgabepunkt
            Me.Condition = Condition
            Me.CompOp = CompOp
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SaveFilter", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class SaveFilterRequest
        
        ''' <summary>
        ''' SaveFilterRequest mirrors LoadFilterByIDResponse except that Handle replaces Result at
        ''' Order 0.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        ''' <summary>
        ''' Reference copy only; a String cannot be changed after assignment, so later edits by the
        ''' caller cannot alter this field.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public FilterName As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public FilterHandle As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Same pattern as the other constructors: Me. separates each field from the same-named
        ''' parameter.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal FilterName As String, ByVal FilterHandle As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.FilterName = FilterName
            Me.FilterHandle = FilterHandle
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="ExecuteDirectSQL", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class ExecuteDirectSQLRequest
        
        ''' <summary>
        ''' The same Handle and SQLHandle pair at Orders 0 and 1 appears in all three SQL requests
        ''' in this file.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public SQLHandle As Integer
        
        ''' <summary>
        ''' SQLString is placed into the message as given; this class neither checks nor escapes it.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public SQLString As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns the two handles before the statement text, following their Order values.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal SQLHandle As Integer, ByVal SQLString As String)
            MyBase.New
            Me.Handle = Handle
            Me.SQLHandle = SQLHandle
            Me.SQLString = SQLString
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstDirectSQLRow", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class GetFirstDirectSQLRowRequest
        
        ''' <summary>
        ''' Same layout as GetNextDirectSQLRowRequest; only the wrapper name, and so the operation,
        ''' differs.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public SQLHandle As Integer
        
        ''' <summary>
        ''' The Boolean is written as an XML boolean element; an unset field is sent as False.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public pdf As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets Handle, SQLHandle and pdf in their Order positions.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal SQLHandle As Integer, ByVal pdf As Boolean)
            MyBase.New
            Me.Handle = Handle
            Me.SQLHandle = SQLHandle
            Me.pdf = pdf
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetNextDirectSQLRow", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class GetNextDirectSQLRowRequest
        
        ''' <summary>
        ''' Fields match GetFirstDirectSQLRowRequest one for one, so both requests can be built from
        ''' the same three values.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public SQLHandle As Integer
        
        ''' <summary>
        ''' Defaults to False when the empty constructor is used and the field is left unset.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public pdf As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Mirrors the GetFirstDirectSQLRowRequest constructor field for field.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal SQLHandle As Integer, ByVal pdf As Boolean)
            MyBase.New
            Me.Handle = Handle
            Me.SQLHandle = SQLHandle
            Me.pdf = pdf
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstCatalogResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class GetFirstCatalogResponse
        
        ''' <summary>
        ''' Result leads each response in this file at Order 0, before the payload fields.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        ''' <summary>
        ''' CatalogKey is an Integer, so a missing element leaves it at 0 after reading.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public CatalogKey As Integer
        
        ''' <summary>
        ''' ColumnKeyList is a single String, not a collection, so any list inside it is kept as
        ''' plain text.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public ColumnKeyList As String
        
        ''' <summary>
        ''' SubCatalogs is an Integer, not a collection; the subcatalog replies below carry their
        ''' own SubCatalog and SubCatalogName fields.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public SubCatalogs As Integer
        
        ''' <summary>
        ''' CatalogName comes last at Order 4, even though it describes the same catalog as
        ''' CatalogKey.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public CatalogName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Accepts the five values in Order sequence, so a reply can be built in one call.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal CatalogKey As Integer, ByVal ColumnKeyList As String, ByVal SubCatalogs As Integer, ByVal CatalogName As String)
            MyBase.New
            Me.Result = Result
            Me.CatalogKey = CatalogKey
            Me.ColumnKeyList = ColumnKeyList
            Me.SubCatalogs = SubCatalogs
            Me.CatalogName = CatalogName
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetNextCatalogResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class GetNextCatalogResponse
        
        ''' <summary>
        ''' GetNextCatalogResponse repeats GetFirstCatalogResponse field for field, so one routine
        ''' can read either reply.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public CatalogKey As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public ColumnKeyList As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public SubCatalogs As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public CatalogName As String
        
        ''' <summary>
        ''' Required empty constructor, as on every class here, so the instance can be filled field
        ''' by field.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameter list matches GetFirstCatalogResponse exactly, in both names and order.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal CatalogKey As Integer, ByVal ColumnKeyList As String, ByVal SubCatalogs As Integer, ByVal CatalogName As String)
            MyBase.New
            Me.Result = Result
            Me.CatalogKey = CatalogKey
            Me.ColumnKeyList = ColumnKeyList
            Me.SubCatalogs = SubCatalogs
            Me.CatalogName = CatalogName
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstSubCatalogResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class GetFirstSubCatalogResponse
        
        ''' <summary>
        ''' Same Result-first convention as the catalog replies.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        ''' <summary>
        ''' Singular SubCatalog carries one Integer per reply, unlike the plural SubCatalogs count
        ''' field in the catalog replies.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public SubCatalog As Integer
        
        ''' <summary>
        ''' Name text for the SubCatalog value above, sent at Order 2.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public SubCatalogName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets Result, SubCatalog and SubCatalogName in their Order positions.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal SubCatalog As Integer, ByVal SubCatalogName As String)
            MyBase.New
            Me.Result = Result
            Me.SubCatalog = SubCatalog
            Me.SubCatalogName = SubCatalogName
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetNextSubCatalogResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class GetNextSubCatalogResponse
        
        ''' <summary>
        ''' GetNextSubCatalogResponse matches GetFirstSubCatalogResponse field for field.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public SubCatalog As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public SubCatalogName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Identical to the GetFirstSubCatalogResponse constructor, including the use of Me. to
        ''' reach same-named fields.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal SubCatalog As Integer, ByVal SubCatalogName As String)
            MyBase.New
            Me.Result = Result
            Me.SubCatalog = SubCatalog
            Me.SubCatalogName = SubCatalogName
        End Sub
    End Class
End Namespace
