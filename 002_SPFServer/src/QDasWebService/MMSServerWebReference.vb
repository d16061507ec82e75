' Defines typed SOAP request and response message contracts for a service whose wrapper elements
' live in the urn:Qdas_Web_ServiceIntf-IQdas_Web_Service namespace. Every request class starts
' with an integer Handle and QueryHandle, then adds the operation's own arguments. WCF serializes
' the public fields as child elements of a wrapper element named after the operation. The two
' response classes carry an integer Result plus a filter level, ident and name. Callers either
' fill every field through the full constructor or create an empty instance and set the fields
' afterwards; either way, the Order values fix the element sequence the service sees.
Option Strict Off
Option Explicit On

Imports SPF.Server
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.ServiceModel

Namespace Global.QDasWebService

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="ExecuteQuery", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class ExecuteQueryRequest

        ''' <summary>
        ''' Namespace:="" makes this element unqualified even though its wrapper sits in the urn
        ''' namespace, so the body reads as a plain Handle element under ExecuteQuery. Order 0 puts
        ''' it first, and every other request class here keeps Handle at the same position.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer

        ''' <summary>
        ''' QueryHandle always follows Handle at Order 1 in every request class, so code that builds
        ''' these messages can set both the same way whatever the operation.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public QueryHandle As Integer

        ''' <summary>
        ''' The string is sent as one element with no splitting or checking on this side, so any
        ''' list format inside it is left to the service to interpret.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Part_Char_List As String

        ''' <summary>
        ''' Leaves Handle and QueryHandle at 0 and Part_Char_List at Nothing; a caller using this
        ''' constructor must set each field before sending, or those defaults go out as they are.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' The parameters share the fields' names, so the Me. qualifier is what makes each line
        ''' assign to the field rather than to the parameter itself.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal Part_Char_List As String)
            MyBase.New
            Me.Handle = Handle
            Me.QueryHandle = QueryHandle
            Me.Part_Char_List = Part_Char_List
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="ExecuteQuery_Ext", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class ExecuteQuery_ExtRequest

        ''' <summary>
        ''' Its first three elements match ExecuteQueryRequest in name and order, so on the wire it
        ''' differs only by the ExecuteQuery_Ext wrapper name and the two trailing Boolean elements.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public QueryHandle As Integer

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Part_Char_List As String

        ''' <summary>
        ''' ReadWrite and LoadValues take Orders 3 and 4. Inserting a new member before them would
        ''' shift their positions, so a new member should get a higher Order instead.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public ReadWrite As Boolean

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public LoadValues As Boolean

        ''' <summary>
        ''' Both Boolean fields default to False here, so an unset flag is sent as false rather than
        ''' left out.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Example: New(5, 7, "a", True, False) yields Handle 5, QueryHandle 7, Part_Char_List "a",
        ''' ReadWrite true and LoadValues false, in that order, under the ExecuteQuery_Ext element.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal Part_Char_List As String, ByVal ReadWrite As Boolean, ByVal LoadValues As Boolean)
            MyBase.New
            Me.Handle = Handle
            Me.QueryHandle = QueryHandle
            Me.Part_Char_List = Part_Char_List
            Me.ReadWrite = ReadWrite
            Me.LoadValues = LoadValues
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstPartQuery", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class GetFirstPartQueryRequest

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public QueryHandle As Integer

        ''' <summary>
        ''' KFieldList takes Order 2, the slot where the ExecuteQuery requests put Part_Char_List,
        ''' so the third element's name depends on which class is sent.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public KFieldList As String

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal KFieldList As String)
            MyBase.New
            Me.Handle = Handle
            Me.QueryHandle = QueryHandle
            Me.KFieldList = KFieldList
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SkipPartQuery", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class SkipPartQueryRequest

        ''' <summary>
        ''' SkipPartQueryRequest, SkipCharQueryRequest and SkipValueQueryRequest have the same three
        ''' integer fields in the same order. Only the wrapper name tells the service which
        ''' operation to run, so choosing the class chooses the operation.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public QueryHandle As Integer

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Num As Integer

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Num is copied without a range check, so zero or negative values reach the service
        ''' unchanged.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal Num As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.QueryHandle = QueryHandle
            Me.Num = Num
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstCharQuery", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class GetFirstCharQueryRequest

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public QueryHandle As Integer

        ''' <summary>
        ''' Part_Key at Order 2 pushes KFieldList to Order 3, one place later than in
        ''' GetFirstPartQueryRequest.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Part_Key As Integer

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public KFieldList As String

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal Part_Key As Integer, ByVal KFieldList As String)
            MyBase.New
            Me.Handle = Handle
            Me.QueryHandle = QueryHandle
            Me.Part_Key = Part_Key
            Me.KFieldList = KFieldList
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SkipCharQuery", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class SkipCharQueryRequest

        ''' <summary>
        ''' Same layout as SkipPartQueryRequest; the only difference on the wire is the
        ''' SkipCharQuery wrapper name.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public QueryHandle As Integer

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Num As Integer

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Argument order matches element order, so New(1, 2, 3) sends Handle 1, QueryHandle 2 and
        ''' Num 3.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal Num As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.QueryHandle = QueryHandle
            Me.Num = Num
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstValueQuery", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class GetFirstValueQueryRequest

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public QueryHandle As Integer

        ''' <summary>
        ''' Part_Key and Char_Key both precede KFieldList, which moves to Order 4, the latest
        ''' position KFieldList takes among these requests.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Part_Key As Integer

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public Char_Key As Integer

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public KFieldList As String

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Example: New(1, 2, 10, 20, "k") sends Handle 1, QueryHandle 2, Part_Key 10, Char_Key 20
        ''' and KFieldList "k" as five elements in that order.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal Part_Key As Integer, ByVal Char_Key As Integer, ByVal KFieldList As String)
            MyBase.New
            Me.Handle = Handle
            Me.QueryHandle = QueryHandle
            Me.Part_Key = Part_Key
            Me.Char_Key = Char_Key
            Me.KFieldList = KFieldList
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SkipValueQuery", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class SkipValueQueryRequest

        ''' <summary>
        ''' Same three-integer shape as the other skip requests, told apart only by the
        ''' SkipValueQuery wrapper name.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public QueryHandle As Integer

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Num As Integer

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal Handle As Integer, ByVal QueryHandle As Integer, ByVal Num As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.QueryHandle = QueryHandle
            Me.Num = Num
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstFilterNameExtResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class GetFirstFilterNameExtResponse

        ''' <summary>
        ''' Here the wrapper name itself ends in Response. An incoming message is read into this
        ''' class only when its wrapper element carries exactly this name and namespace.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer

        ''' <summary>
        ''' FilterLevel, FilterIdent and FilterName follow Result at Orders 1 to 3, so the reply's
        ''' elements are matched in that sequence.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public FilterLevel As Integer

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public FilterIdent As Integer

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public FilterName As String

        ''' <summary>
        ''' A new instance starts with Result, FilterLevel and FilterIdent at 0 and FilterName at
        ''' Nothing until the fields are filled.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal Result As Integer, ByVal FilterLevel As Integer, ByVal FilterIdent As Integer, ByVal FilterName As String)
            MyBase.New
            Me.Result = Result
            Me.FilterLevel = FilterLevel
            Me.FilterIdent = FilterIdent
            Me.FilterName = FilterName
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetNextFilterNameExtResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Partial Public Class GetNextFilterNameExtResponse

        ''' <summary>
        ''' Same four fields in the same order as GetFirstFilterNameExtResponse, so code that reads
        ''' a first reply and then the next replies can handle their fields the same way.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public FilterLevel As Integer

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public FilterIdent As Integer

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public FilterName As String

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Assigns the four values straight to the fields with no checks, in the same order as
        ''' their Order values.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal FilterLevel As Integer, ByVal FilterIdent As Integer, ByVal FilterName As String)
            MyBase.New
            Me.Result = Result
            Me.FilterLevel = FilterLevel
            Me.FilterIdent = FilterIdent
            Me.FilterName = FilterName
        End Sub
    End Class
End Namespace
