' Defines WCF message contracts for the node-oriented operations. Request classes hold the inputs
' of an incoming call as public fields. Two response classes pair an Integer Result with an
' operation's out values. Each class is a wrapped message, so its fields are serialized as child
' elements of a single wrapper element, named by WrapperName in the
' urn:Qdas_Web_ServiceIntf-IQdas_Web_Service namespace, in ascending Order. Every class pairs an
' empty constructor with one that copies each same-named argument into its field.
Imports SPF.Server
Namespace Global.QDasWebService

    ''' <summary>
    ''' Request wrapper for GetProcessManagerTree. Its four fields, Order 0 to 3, follow the
    ''' operation's parameter sequence, and changing an Order value changes the element order on the
    ''' wire.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetProcessManagerTree", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=True)>
    Public Class GetProcessManagerTreeRequest

        ''' <summary>
        ''' An empty Namespace leaves this element unqualified inside the wrapper. Every body member
        ''' in this file does the same.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>
        Public Handle As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>
        Public TreeType As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2)>
        Public StartNodeGuid As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3)>
        Public MaxNodeLevel As Integer

        ''' <summary>
        ''' With this constructor every field keeps its default: 0 for the integers and Nothing for
        ''' StartNodeGuid.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Me. is required because each argument has the same name as its field. Without it, each
        ''' assignment would write the argument back to itself and leave the field unset.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal TreeType As Integer, ByVal StartNodeGuid As String, ByVal MaxNodeLevel As Integer)
            MyBase.New()
            Me.Handle = Handle
            Me.TreeType = TreeType
            Me.StartNodeGuid = StartNodeGuid
            Me.MaxNodeLevel = MaxNodeLevel
        End Sub
    End Class

    ''' <summary>
    ''' Request wrapper for GetNodeBenchmark, carrying the operation's fourteen input parameters as
    ''' Order 0 through 13. The interface's two out parameters have no field here; they appear in
    ''' GetNodeBenchmarkResponse.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetNodeBenchmark", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=True)>
    Public Class GetNodeBenchmarkRequest

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>
        Public Handle As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>
        Public GraphicKey As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2)>
        Public GraphicSubKey As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3)>
        Public BenchmModule As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=4)>
        Public BenchmEvalStrat As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=5)>
        Public NodeId As String

        ''' <summary>
        ''' A Boolean field always serializes as true or false, so an instance from the empty
        ''' constructor sends false here.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=6)>
        Public DivBySubNodes As Boolean

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=7)>
        Public TimeUnit As Integer

        ''' <summary>
        ''' Date is a value type, so an instance built with the empty constructor holds
        ''' Date.MinValue here, not Nothing. The same applies to DateTimeEnd.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=8)>
        Public DateTimeStart As Date

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=9)>
        Public DateTimeEnd As Date

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=10)>
        Public PartSumField As Integer

        ''' <summary>
        ''' Width and Height are independent integers. Nothing in this class checks their range or
        ''' sign.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=11)>
        Public Width As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=12)>
        Public Height As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=13)>
        Public OutputFormat As Integer

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The arguments are positional. Swapping two of the same type, such as Width with Height
        ''' or GraphicKey with GraphicSubKey, still compiles but sends the wrong values. For
        ''' example, New(h, 5, 2, …) sets GraphicKey to 5 and GraphicSubKey to 2.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal GraphicKey As Integer, ByVal GraphicSubKey As Integer, ByVal BenchmModule As Integer, ByVal BenchmEvalStrat As Integer, ByVal NodeId As String, ByVal DivBySubNodes As Boolean, ByVal TimeUnit As Integer, ByVal DateTimeStart As Date, ByVal DateTimeEnd As Date, ByVal PartSumField As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal OutputFormat As Integer)
            MyBase.New()
            Me.Handle = Handle
            Me.GraphicKey = GraphicKey
            Me.GraphicSubKey = GraphicSubKey
            Me.BenchmModule = BenchmModule
            Me.BenchmEvalStrat = BenchmEvalStrat
            Me.NodeId = NodeId
            Me.DivBySubNodes = DivBySubNodes
            Me.TimeUnit = TimeUnit
            Me.DateTimeStart = DateTimeStart
            Me.DateTimeEnd = DateTimeEnd
            Me.PartSumField = PartSumField
            Me.Width = Width
            Me.Height = Height
            Me.OutputFormat = OutputFormat
        End Sub
    End Class

    ''' <summary>
    ''' Reply wrapper shaped like GetNodeBenchmark's result. Result at Order 0 holds the Integer,
    ''' followed by GraphicStr at 1 and GrafiktransferInfo at 2, the values the operation returns
    ''' through Out parameters.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetNodeBenchmarkResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=True)>
    Public Class GetNodeBenchmarkResponse

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>
        Public Result As Integer

        ''' <summary>
        ''' Both string members stay Nothing when the empty constructor is used and nothing assigns
        ''' them afterwards.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>
        Public GraphicStr As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2)>
        Public GrafiktransferInfo As String

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The same Me. rule applies here: each argument shares its field's name.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal GraphicStr As String, ByVal GrafiktransferInfo As String)
            MyBase.New()
            Me.Result = Result
            Me.GraphicStr = GraphicStr
            Me.GrafiktransferInfo = GrafiktransferInfo
        End Sub
    End Class

    ''' <summary>
    ''' Request wrapper for LoadDataOfNode. Its seven fields follow the operation's parameter order,
    ''' and QueryOptions and FilterConditions travel as plain strings that this class does not
    ''' interpret.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="LoadDataOfNode", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=True)>
    Public Class LoadDataOfNodeRequest

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>
        Public Handle As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>
        Public NodeId As String

        ''' <summary>
        ''' LoadProcessChars comes third, between NodeId and QueryOptions. A client that puts its
        ''' elements in a different order no longer matches this contract.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2)>
        Public LoadProcessChars As Boolean

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3)>
        Public QueryOptions As String

        ''' <summary>
        ''' DateTimeStart and DateTimeEnd are separate fields, and this class places no ordering
        ''' rule between them.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=4)>
        Public DateTimeStart As Date

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=5)>
        Public DateTimeEnd As Date

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=6)>
        Public FilterConditions As String

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Sets all seven fields in declaration order. Omitting an argument is not possible, so
        ''' callers must supply at least Nothing for the three strings.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal NodeId As String, ByVal LoadProcessChars As Boolean, ByVal QueryOptions As String, ByVal DateTimeStart As Date, ByVal DateTimeEnd As Date, ByVal FilterConditions As String)
            MyBase.New()
            Me.Handle = Handle
            Me.NodeId = NodeId
            Me.LoadProcessChars = LoadProcessChars
            Me.QueryOptions = QueryOptions
            Me.DateTimeStart = DateTimeStart
            Me.DateTimeEnd = DateTimeEnd
            Me.FilterConditions = FilterConditions
        End Sub
    End Class

    ''' <summary>
    ''' Request wrapper for LoadOeeDataOfNode with five fields. It shares Handle, NodeId and the two
    ''' dates with LoadDataOfNodeRequest but carries TimeUnit at Order 2 in place of the load
    ''' options.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="LoadOeeDataOfNode", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=True)>
    Public Class LoadOeeDataOfNodeRequest

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>
        Public Handle As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>
        Public NodeId As String

        ''' <summary>
        ''' TimeUnit sits between NodeId and the dates here, whereas in GetNodeBenchmarkRequest it
        ''' sits after DivBySubNodes. Each class keeps its own operation's order.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2)>
        Public TimeUnit As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3)>
        Public DateTimeStart As Date

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=4)>
        Public DateTimeEnd As Date

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Handle As Integer, ByVal NodeId As String, ByVal TimeUnit As Integer, ByVal DateTimeStart As Date, ByVal DateTimeEnd As Date)
            MyBase.New()
            Me.Handle = Handle
            Me.NodeId = NodeId
            Me.TimeUnit = TimeUnit
            Me.DateTimeStart = DateTimeStart
            Me.DateTimeEnd = DateTimeEnd
        End Sub
    End Class

    ''' <summary>
    ''' Request wrapper for LoadReportOfNode. Unlike the other load requests, it carries only
    ''' DateTimeStart with no end time, and ReportName comes last at Order 6.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="LoadReportOfNode", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=True)>
    Public Class LoadReportOfNodeRequest

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>
        Public Handle As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>
        Public NodeId As String

        ''' <summary>
        ''' ReportModule and ReportEvalStrat are adjacent integers at Order 2 and 3, so their
        ''' positions, not their values, tell them apart on the wire.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2)>
        Public ReportModule As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3)>
        Public ReportEvalStrat As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=4)>
        Public TimeUnit As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=5)>
        Public DateTimeStart As Date

        ''' <summary>
        ''' ReportName is the only string besides NodeId. Its content is passed on as is.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=6)>
        Public ReportName As String

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Handle As Integer, ByVal NodeId As String, ByVal ReportModule As Integer, ByVal ReportEvalStrat As Integer, ByVal TimeUnit As Integer, ByVal DateTimeStart As Date, ByVal ReportName As String)
            MyBase.New()
            Me.Handle = Handle
            Me.NodeId = NodeId
            Me.ReportModule = ReportModule
            Me.ReportEvalStrat = ReportEvalStrat
            Me.TimeUnit = TimeUnit
            Me.DateTimeStart = DateTimeStart
            Me.ReportName = ReportName
        End Sub
    End Class

    ''' <summary>
    ''' Request wrapper for ReloadRawValues. It addresses its target through three integers, PartNo,
    ''' GroupNo and CharNo, rather than a NodeId string, and Evaluate comes last at Order 4.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="ReloadRawValues", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=True)>
    Public Class ReloadRawValuesRequest

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>
        Public Handle As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>
        Public PartNo As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2)>
        Public GroupNo As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3)>
        Public CharNo As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=4)>
        Public Evaluate As Boolean

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Argument order matches field Order. For example, New(h, 3, 1, 7, True) sets PartNo 3,
        ''' GroupNo 1, CharNo 7 and Evaluate True.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal PartNo As Integer, ByVal GroupNo As Integer, ByVal CharNo As Integer, ByVal Evaluate As Boolean)
            MyBase.New()
            Me.Handle = Handle
            Me.PartNo = PartNo
            Me.GroupNo = GroupNo
            Me.CharNo = CharNo
            Me.Evaluate = Evaluate
        End Sub
    End Class

    ''' <summary>
    ''' Reply wrapper matching ProductLicenceFreeCount's shape. Result at Order 0 holds the Integer,
    ''' followed by LicenceCount and FreeLicCount, the two out values. It has no Handle field
    ''' because that operation takes no Handle.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="ProductLicenceFreeCountResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=True)>
    Public Class ProductLicenceFreeCountResponse

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>
        Public Result As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>
        Public LicenceCount As Integer

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2)>
        Public FreeLicCount As Integer

        ''' <summary>
        ''' An instance from this constructor reports 0 for all three members until they are
        ''' assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Copies the three values into the same-named fields. The constructor does not compare
        ''' FreeLicCount with LicenceCount.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal LicenceCount As Integer, ByVal FreeLicCount As Integer)
            MyBase.New()
            Me.Result = Result
            Me.LicenceCount = LicenceCount
            Me.FreeLicCount = FreeLicCount
        End Sub
    End Class

End Namespace
