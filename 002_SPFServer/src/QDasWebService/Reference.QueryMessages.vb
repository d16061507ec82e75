' Defines the wrapped SOAP request and response messages for a query web service whose contract
' namespace is urn:Qdas_Web_ServiceIntf-IQdas_Web_Service. WCF writes each class as one wrapper
' element, named by WrapperName, and writes its public fields as child elements in ascending
' Order. The responses return an integer Result, plus either a QueryHandle with a Part_Char_List
' string or a strategy number and name. Most requests send a Handle and a QueryHandle, so a
' QueryHandle taken from a response can be passed into the filter, sort, list, property and save
' requests. The classes hold no logic of their own; each one only stores field values for
' serialization.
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
    ''' Reply that carries a strategy number and a name with the Result. Its wrapper element is
    ''' named GetDefaultEvaluationStrategyResponse in the service namespace, so the message on the
    ''' wire has to use exactly that name and namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetDefaultEvaluationStrategyResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetDefaultEvaluationStrategyResponse
        
        ''' <summary>
        ''' Namespace "" leaves the child elements unqualified, even though the wrapper sits in the
        ''' urn namespace. Order 0 makes Result the first child, ahead of StratNr and StratName.
        ''' Changing either setting changes the XML that is expected.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=1)>  _
        Public StratNr As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=2)>  _
        Public StratName As String
        
        ''' <summary>
        ''' Leaves every field at its type default: 0 for the integers and Nothing for StratName.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The parameters have the same names as the fields, so the Me. qualifier is needed.
        ''' Without it, each line would assign a parameter to itself and the fields would keep their
        ''' defaults.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal StratNr As Integer, ByVal StratName As String)
            MyBase.New
            Me.Result = Result
            Me.StratNr = StratNr
            Me.StratName = StratName
        End Sub
    End Class
    
    ''' <summary>
    ''' Has the same three fields, in the same order, as LoadQueryExt2Response. It is kept as a
    ''' separate class because its wrapper element name is different, and the wrapper name is what
    ''' tells the two replies apart on the wire.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="LoadQueryExtResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class LoadQueryExtResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=1)>  _
        Public QueryHandle As Integer
        
        ''' <summary>
        ''' Comes back as one string. Nothing in these classes splits or parses it, so whatever
        ''' reads it must handle its format.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=2)>  _
        Public Part_Char_List As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Result As Integer, ByVal QueryHandle As Integer, ByVal Part_Char_List As String)
            MyBase.New
            Me.Result = Result
            Me.QueryHandle = QueryHandle
            Me.Part_Char_List = Part_Char_List
        End Sub
    End Class
    
    ''' <summary>
    ''' The wrapper name is LoadQueryExt2, without the Request suffix, so renaming this class has no
    ''' effect on the XML. Editing WrapperName would change the element the service receives.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="LoadQueryExt2", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class LoadQueryExt2Request
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=1)>  _
        Public QueryName As String
        
        ''' <summary>
        ''' DefaultOptions and DefaultSort are plain flags that go out in positions 2 and 3. What
        ''' they do is decided by the receiver, not by this class.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=2)>  _
        Public DefaultOptions As Boolean
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=3)>  _
        Public DefaultSort As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Fills the fields in constructor order. For example, New(5, "Q1", True, False) sends
        ''' Handle 5, QueryName "Q1", DefaultOptions True and DefaultSort False as children 0 to 3.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal QueryName As String, ByVal DefaultOptions As Boolean, ByVal DefaultSort As Boolean)
            MyBase.New
            Me.Handle = Handle
            Me.QueryName = QueryName
            Me.DefaultOptions = DefaultOptions
            Me.DefaultSort = DefaultSort
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply whose wrapper is LoadQueryExt2Response. It carries Result, QueryHandle and
    ''' Part_Char_List at Orders 0, 1 and 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="LoadQueryExt2Response", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class LoadQueryExt2Response
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=1)>  _
        Public QueryHandle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=2)>  _
        Public Part_Char_List As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Result As Integer, ByVal QueryHandle As Integer, ByVal Part_Char_List As String)
            MyBase.New
            Me.Result = Result
            Me.QueryHandle = QueryHandle
            Me.Part_Char_List = Part_Char_List
        End Sub
    End Class
    
    ''' <summary>
    ''' Has the same shape as LoadQueryExt2Request but no QueryName. Because of that, the two flags
    ''' move up to Orders 1 and 2 instead of 2 and 3.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="CreateQueryExt", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class CreateQueryExtRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=1)>  _
        Public DefaultOptions As Boolean
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=2)>  _
        Public DefaultSort As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Handle As Integer, ByVal DefaultOptions As Boolean, ByVal DefaultSort As Boolean)
            MyBase.New
            Me.Handle = Handle
            Me.DefaultOptions = DefaultOptions
            Me.DefaultSort = DefaultSort
        End Sub
    End Class
    
    ''' <summary>
    ''' Sends six values in a fixed order: Handle, QueryHandle, FilterHandle, QueryLevel, Part_Key
    ''' and Char_Key. The field names are the same as in AddFilterToQueryExtRequest, but the wrapper
    ''' element is different.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="AddFilterToQuery", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class AddFilterToQueryRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=1)>  _
        Public QueryHandle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=2)>  _
        Public FilterHandle As Integer
        
        ''' <summary>
        ''' Declared as Byte, so only 0 to 255 fits. A wider numeric value has to be narrowed before
        ''' it is assigned here.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=3)>  _
        Public QueryLevel As Byte
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=4)>  _
        Public Part_Key As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=5)>  _
        Public Char_Key As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Option Strict Off lets an Integer be passed straight to the QueryLevel parameter. With
        ''' the default overflow checking, a value such as 300 throws an OverflowException at the
        ''' call, and a value such as 2 is stored as the Byte 2.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal FilterHandle As Integer, ByVal QueryLevel As Byte, ByVal Part_Key As Integer, ByVal Char_Key As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.QueryHandle = QueryHandle
            Me.FilterHandle = FilterHandle
            Me.QueryLevel = QueryLevel
            Me.Part_Key = Part_Key
            Me.Char_Key = Char_Key
        End Sub
    End Class
    
    ''' <summary>
    ''' Repeats the six fields of AddFilterToQueryRequest at the same Orders and adds ReplaceMode
    ''' last, at Order 6. The shared fields therefore keep their positions in both messages.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="AddFilterToQueryExt", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class AddFilterToQueryExtRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=1)>  _
        Public QueryHandle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=2)>  _
        Public FilterHandle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=3)>  _
        Public QueryLevel As Byte
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=4)>  _
        Public Part_Key As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=5)>  _
        Public Char_Key As Integer
        
        ''' <summary>
        ''' Another Byte field, limited to 0 to 255. It is serialized after Char_Key.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=6)>  _
        Public ReplaceMode As Byte
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Keeps the same parameter order as AddFilterToQueryRequest with ReplaceMode added at the
        ''' end, so calls written for the shorter form only need one more argument.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal FilterHandle As Integer, ByVal QueryLevel As Byte, ByVal Part_Key As Integer, ByVal Char_Key As Integer, ByVal ReplaceMode As Byte)
            MyBase.New
            Me.Handle = Handle
            Me.QueryHandle = QueryHandle
            Me.FilterHandle = FilterHandle
            Me.QueryLevel = QueryLevel
            Me.Part_Key = Part_Key
            Me.Char_Key = Char_Key
            Me.ReplaceMode = ReplaceMode
        End Sub
    End Class
    
    ''' <summary>
    ''' Sends a sort key and a Byte direction for the query given by QueryHandle, with Handle first
    ''' as in the other requests.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="AddSortToQuery", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class AddSortToQueryRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=1)>  _
        Public QueryHandle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=2)>  _
        Public SortKey As Integer
        
        ''' <summary>
        ''' A Byte, so implicit narrowing from Integer follows the same overflow rule as QueryLevel.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=3)>  _
        Public Direction As Byte
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal SortKey As Integer, ByVal Direction As Byte)
            MyBase.New
            Me.Handle = Handle
            Me.QueryHandle = QueryHandle
            Me.SortKey = SortKey
            Me.Direction = Direction
        End Sub
    End Class
    
    ''' <summary>
    ''' Sends Part_Char_List as one string. It has the same name and type as the field in
    ''' LoadQueryExtResponse and LoadQueryExt2Response, so a value read from either response can be
    ''' assigned here without conversion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="AddPartCharacteristicListToQuery", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class AddPartCharacteristicListToQueryRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=1)>  _
        Public QueryHandle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=2)>  _
        Public Part_Char_List As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal Part_Char_List As String)
            MyBase.New
            Me.Handle = Handle
            Me.QueryHandle = QueryHandle
            Me.Part_Char_List = Part_Char_List
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries one key and value pair for the query. The integer PropertyKey picks the property and
    ''' PropertyValue holds the value as text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SetQueryProperty", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class SetQueryPropertyRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=1)>  _
        Public QueryHandle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=2)>  _
        Public PropertyKey As Integer
        
        ''' <summary>
        ''' The value is always a string, so a caller with a number or a flag must turn it into text
        ''' first. Nothing in this class converts or checks it.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=3)>  _
        Public PropertyValue As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal PropertyKey As Integer, ByVal PropertyValue As String)
            MyBase.New
            Me.Handle = Handle
            Me.QueryHandle = QueryHandle
            Me.PropertyKey = PropertyKey
            Me.PropertyValue = PropertyValue
        End Sub
    End Class
    
    ''' <summary>
    ''' Unlike the other requests, QueryHandle comes last here, at Order 2, after QueryName. Code
    ''' that builds this message by position has to follow that order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SaveQuery", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class SaveQueryRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=1)>  _
        Public QueryName As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="",  _
            Order:=2)>  _
        Public QueryHandle As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The parameters follow the wire order. For example, New(5, "Saved1", 12) sends Handle 5,
        ''' QueryName "Saved1" and QueryHandle 12, so swapping the last two arguments will not
        ''' compile unless the name is numeric text, because Option Strict Off allows implicit
        ''' conversions.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal QueryName As String, ByVal QueryHandle As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.QueryName = QueryName
            Me.QueryHandle = QueryHandle
        End Sub
    End Class
End Namespace
