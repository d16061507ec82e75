' Defines the SOAP message shapes that a WCF client uses to talk to the QDas web service, one
' class per request or response body. Each class is a wrapped message contract. Its public fields
' are written as unqualified child elements inside a wrapper element named by WrapperName, in the
' namespace "urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", and the Order values fix their sequence
' on the wire. Each request shown puts Handle first, and each response shown puts Result first.
' `Global.` anchors the namespace at the top level, so it stays QDasWebService whatever the
' project's root namespace is.
Imports SPF.Server
Imports System.ServiceModel

Namespace Global.QDasWebService

#Region "raw contracts"
    ''' <summary>
    ''' Reply body for the GetStatResultEx operation. It carries up to five string results and five
    ''' Double results, with OutputCount placed between the two groups. Each field name becomes its
    ''' element name because MessageBodyMember sets no Name, so renaming a field changes the XML and
    ''' the service would no longer match it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced),
     MessageContract(WrapperName:="GetStatResultExResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=True)>
    Public Class GetStatResultExResponse

        ''' <summary>
        ''' Order 0 puts Result first inside the GetStatResultExResponse wrapper, the same position
        ''' Result takes in the other two response classes here.
        ''' </summary>
        <MessageBodyMember(Namespace:="", Order:=0)>
        Public Result As Integer

        <MessageBodyMember(Namespace:="", Order:=1)>
        Public StatResult_str1 As String

        <MessageBodyMember(Namespace:="", Order:=2)>
        Public StatResult_str2 As String

        <MessageBodyMember(Namespace:="", Order:=3)>
        Public StatResult_str3 As String

        <MessageBodyMember(Namespace:="", Order:=4)>
        Public StatResult_str4 As String

        <MessageBodyMember(Namespace:="", Order:=5)>
        Public StatResult_str5 As String

        ''' <summary>
        ''' OutputCount sits at Order 6, after StatResult_str5 (5) and before StatResult_dbl1 (7).
        ''' Moving it to the end would reorder the elements, and the remote side would read the
        ''' message differently.
        ''' </summary>
        <MessageBodyMember(Namespace:="", Order:=6)>
        Public OutputCount As Integer

        ''' <summary>
        ''' The five Double fields take Orders 7 through 11. Being value types, they hold 0.0
        ''' whenever they are never assigned.
        ''' </summary>
        <MessageBodyMember(Namespace:="", Order:=7)>
        Public StatResult_dbl1 As Double

        <MessageBodyMember(Namespace:="", Order:=8)>
        Public StatResult_dbl2 As Double

        <MessageBodyMember(Namespace:="", Order:=9)>
        Public StatResult_dbl3 As Double

        <MessageBodyMember(Namespace:="", Order:=10)>
        Public StatResult_dbl4 As Double

        <MessageBodyMember(Namespace:="", Order:=11)>
        Public StatResult_dbl5 As Double

        ''' <summary>
        ''' Leaves every field at its default: 0 for Integer and Double, Nothing for String. Members
        ''' can then be assigned one at a time.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Parameters follow the Order sequence 0 to 11, so positional calls line up with the wire
        ''' layout. Swapping two same-typed parameters such as StatResult_dbl1 and StatResult_dbl2
        ''' would compile but silently exchange their values.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal StatResult_str1 As String, ByVal StatResult_str2 As String, ByVal StatResult_str3 As String, ByVal StatResult_str4 As String, ByVal StatResult_str5 As String, ByVal OutputCount As Integer, ByVal StatResult_dbl1 As Double, ByVal StatResult_dbl2 As Double, ByVal StatResult_dbl3 As Double, ByVal StatResult_dbl4 As Double, ByVal StatResult_dbl5 As Double)
            MyBase.New()
            ' Each parameter shares its field's name, so Me. is what selects the field. Without
            ' it, the statement would assign the parameter to itself and leave the field unset.
            Me.Result = Result
            Me.StatResult_str1 = StatResult_str1
            Me.StatResult_str2 = StatResult_str2
            Me.StatResult_str3 = StatResult_str3
            Me.StatResult_str4 = StatResult_str4
            Me.StatResult_str5 = StatResult_str5
            Me.OutputCount = OutputCount
            Me.StatResult_dbl1 = StatResult_dbl1
            Me.StatResult_dbl2 = StatResult_dbl2
            Me.StatResult_dbl3 = StatResult_dbl3
            Me.StatResult_dbl4 = StatResult_dbl4
            Me.StatResult_dbl5 = StatResult_dbl5
        End Sub
    End Class

    ''' <summary>
    ''' Request body wrapped as the GetSingleValueEx operation: fifteen members sent in Order 0 to
    ''' 14. Most are Integers, and Transformation and Sorted are Booleans.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced),
     MessageContract(WrapperName:="GetSingleValueEx", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=True)>
    Public Class GetSingleValueExRequest

        <MessageBodyMember(Namespace:="", Order:=0)>
        Public Handle As Integer

        <MessageBodyMember(Namespace:="", Order:=1)>
        Public Part_Nr As Integer

        <MessageBodyMember(Namespace:="", Order:=2)>
        Public Char_Nr As Integer

        <MessageBodyMember(Namespace:="", Order:=3)>
        Public ResultKey As Integer

        <MessageBodyMember(Namespace:="", Order:=4)>
        Public ResultSubKey As Integer

        ''' <summary>
        ''' reserved1 and reserved2 still occupy Orders 5 and 6. Because they are Integers they are
        ''' always written, as 0 if never set, and removing them would shift every later member.
        ''' </summary>
        <MessageBodyMember(Namespace:="", Order:=5)>
        Public reserved1 As Integer

        <MessageBodyMember(Namespace:="", Order:=6)>
        Public reserved2 As Integer

        <MessageBodyMember(Namespace:="", Order:=7)>
        Public OutputType As Integer

        ''' <summary>
        ''' The Booleans at Orders 8 and 9 default to False when the parameterless constructor is
        ''' used.
        ''' </summary>
        <MessageBodyMember(Namespace:="", Order:=8)>
        Public Transformation As Boolean

        <MessageBodyMember(Namespace:="", Order:=9)>
        Public Sorted As Boolean

        <MessageBodyMember(Namespace:="", Order:=10)>
        Public Value_sp_nr As Integer

        ''' <summary>
        ''' gc_n, gc_r, gc_k and gc_l are the last four members, Orders 11 to 14, in exactly this
        ''' sequence.
        ''' </summary>
        <MessageBodyMember(Namespace:="", Order:=11)>
        Public gc_n As Integer

        <MessageBodyMember(Namespace:="", Order:=12)>
        Public gc_r As Integer

        <MessageBodyMember(Namespace:="", Order:=13)>
        Public gc_k As Integer

        <MessageBodyMember(Namespace:="", Order:=14)>
        Public gc_l As Integer

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Fifteen parameters in the same order as the Order attributes, 0 to 14. Nine consecutive
        ''' Integers from Handle to OutputType make position mistakes easy to miss at compile time.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal Part_Nr As Integer, ByVal Char_Nr As Integer, ByVal ResultKey As Integer, ByVal ResultSubKey As Integer, ByVal reserved1 As Integer, ByVal reserved2 As Integer, ByVal OutputType As Integer, ByVal Transformation As Boolean, ByVal Sorted As Boolean, ByVal Value_sp_nr As Integer, ByVal gc_n As Integer, ByVal gc_r As Integer, ByVal gc_k As Integer, ByVal gc_l As Integer)
            MyBase.New()
            Me.Handle = Handle
            Me.Part_Nr = Part_Nr
            Me.Char_Nr = Char_Nr
            Me.ResultKey = ResultKey
            Me.ResultSubKey = ResultSubKey
            Me.reserved1 = reserved1
            Me.reserved2 = reserved2
            Me.OutputType = OutputType
            Me.Transformation = Transformation
            Me.Sorted = Sorted
            Me.Value_sp_nr = Value_sp_nr
            Me.gc_n = gc_n
            Me.gc_r = gc_r
            Me.gc_k = gc_k
            Me.gc_l = gc_l
        End Sub
    End Class

    ''' <summary>
    ''' Reply body for GetSingleValueEx: an Integer Result plus both a string and a Double slot for
    ''' the returned value.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced),
     MessageContract(WrapperName:="GetSingleValueExResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=True)>
    Public Class GetSingleValueExResponse

        <MessageBodyMember(Namespace:="", Order:=0)>
        Public Result As Integer

        ''' <summary>
        ''' Result_str stays Nothing when built with the parameterless constructor, so readers
        ''' should allow for a null string.
        ''' </summary>
        <MessageBodyMember(Namespace:="", Order:=1)>
        Public Result_str As String

        <MessageBodyMember(Namespace:="", Order:=2)>
        Public Result_dbl As Double

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Arguments map one to one onto Orders 0, 1 and 2.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal Result_str As String, ByVal Result_dbl As Double)
            MyBase.New()
            Me.Result = Result
            Me.Result_str = Result_str
            Me.Result_dbl = Result_dbl
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Request body wrapped as EvaluateChar, six members in Order 0 to 5, with the Boolean
    ''' SPCEvaluation at Order 3 between the three Integers before it and Reserve1 and Reserve2
    ''' after it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced),
     MessageContract(WrapperName:="EvaluateChar", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=True)>
    Public Class EvaluateCharRequest

        <MessageBodyMember(Namespace:="", Order:=0)>
        Public Handle As Integer

        <MessageBodyMember(Namespace:="", Order:=1)>
        Public Part_Nr As Integer

        <MessageBodyMember(Namespace:="", Order:=2)>
        Public Char_Nr As Integer

        <MessageBodyMember(Namespace:="", Order:=3)>
        Public SPCEvaluation As Boolean

        ''' <summary>
        ''' Reserve1 and Reserve2 are still serialized and hold 0 unless assigned.
        ''' </summary>
        <MessageBodyMember(Namespace:="", Order:=4)>
        Public Reserve1 As Integer

        <MessageBodyMember(Namespace:="", Order:=5)>
        Public Reserve2 As Integer

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Only Handle is marked ByVal, but VB passes parameters without a modifier by value too,
        ''' so all six behave the same.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, Part_Nr As Integer, Char_Nr As Integer, SPCEvaluation As Boolean, Reserve1 As Integer, Reserve2 As Integer)
            MyBase.New()
            Me.Handle = Handle
            Me.Part_Nr = Part_Nr
            Me.Char_Nr = Char_Nr
            Me.SPCEvaluation = SPCEvaluation
            Me.Reserve1 = Reserve1
            Me.Reserve2 = Reserve2
        End Sub
    End Class

    ''' <summary>
    ''' Request body wrapped as SetEvaluationStrategy, with three Integer members: Handle, Study and
    ''' StratNr, in Orders 0, 1 and 2.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced),
     MessageContract(WrapperName:="SetEvaluationStrategy", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=True)>
    Public Class SetEvaluationStrategyRequest

        <MessageBodyMember(Namespace:="", Order:=0)>
        Public Handle As Integer

        <MessageBodyMember(Namespace:="", Order:=1)>
        Public Study As Integer

        <MessageBodyMember(Namespace:="", Order:=2)>
        Public StratNr As Integer

        Public Sub New()
        End Sub

        Public Sub New(ByVal Handle As Integer, ByVal Study As Integer, ByVal StratNr As Integer)
            MyBase.New()
            Me.Handle = Handle
            Me.Study = Study
            Me.StratNr = StratNr
        End Sub
    End Class


    ''' <summary>
    ''' Request body wrapped as GetGlobalInfo. It has the same Handle, Part_Nr and Char_Nr layout as
    ''' EvaluateCharRequest, followed by Op_Code at Order 3.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced),
     MessageContract(WrapperName:="GetGlobalInfo", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=True)>
    Public Class GetGlobalInfoRequest

        <MessageBodyMember(Namespace:="", Order:=0)>
        Public Handle As Integer

        <MessageBodyMember(Namespace:="", Order:=1)>
        Public Part_Nr As Integer

        <MessageBodyMember(Namespace:="", Order:=2)>
        Public Char_Nr As Integer

        <MessageBodyMember(Namespace:="", Order:=3)>
        Public Op_Code As Integer

        Public Sub New()
        End Sub

        Public Sub New(ByVal Handle As Integer, ByVal Part_Nr As Integer, ByVal Char_Nr As Integer, ByVal Op_Code As Integer)
            MyBase.New()
            Me.Handle = Handle
            Me.Part_Nr = Part_Nr
            Me.Char_Nr = Char_Nr
            Me.Op_Code = Op_Code
        End Sub
    End Class

    ''' <summary>
    ''' Request body wrapped as GetGraphicPages, with eighteen Integer members in Order 0 to 17. Its
    ''' graphic number field is named GraphicNr, whereas GetGraphicRequest uses Graphic_Nr, so the
    ''' two messages use different element names for it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced),
     MessageContract(WrapperName:="GetGraphicPages", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=True)>
    Public Class GetGraphicPagesRequest

        <MessageBodyMember(Namespace:="", Order:=0)>
        Public Handle As Integer

        <MessageBodyMember(Namespace:="", Order:=1)>
        Public GraphicNr As Integer

        <MessageBodyMember(Namespace:="", Order:=2)>
        Public GraphicSubNr As Integer

        ''' <summary>
        ''' Orders 3 to 7 form the _x group: PartNr_x, GroupNr_x, CharNr_x, ValueNr_x and
        ''' NrOfValues_x.
        ''' </summary>
        <MessageBodyMember(Namespace:="", Order:=3)>
        Public PartNr_x As Integer

        <MessageBodyMember(Namespace:="", Order:=4)>
        Public GroupNr_x As Integer

        <MessageBodyMember(Namespace:="", Order:=5)>
        Public CharNr_x As Integer

        <MessageBodyMember(Namespace:="", Order:=6)>
        Public ValueNr_x As Integer

        <MessageBodyMember(Namespace:="", Order:=7)>
        Public NrOfValues_x As Integer

        ''' <summary>
        ''' Orders 8 to 12 repeat the same five-field pattern with the _y suffix, so both groups
        ''' must keep matching positions.
        ''' </summary>
        <MessageBodyMember(Namespace:="", Order:=8)>
        Public PartNr_y As Integer

        <MessageBodyMember(Namespace:="", Order:=9)>
        Public GroupNr_y As Integer

        <MessageBodyMember(Namespace:="", Order:=10)>
        Public CharNr_y As Integer

        <MessageBodyMember(Namespace:="", Order:=11)>
        Public ValueNr_y As Integer

        <MessageBodyMember(Namespace:="", Order:=12)>
        Public NrOfValues_y As Integer

        ''' <summary>
        ''' NrOfColumns and NrOfRows (Orders 13 and 14) are followed by Width, Height and ConfigID
        ''' (15 to 17).
        ''' </summary>
        <MessageBodyMember(Namespace:="", Order:=13)>
        Public NrOfColumns As Integer

        <MessageBodyMember(Namespace:="", Order:=14)>
        Public NrOfRows As Integer

        <MessageBodyMember(Namespace:="", Order:=15)>
        Public Width As Integer

        <MessageBodyMember(Namespace:="", Order:=16)>
        Public Height As Integer

        <MessageBodyMember(Namespace:="", Order:=17)>
        Public ConfigID As Integer

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Eighteen Integer parameters, one per Order from 0 to 17. Because every type matches, the
        ''' compiler cannot catch a transposed pair such as Width and Height, or the _x and _y
        ''' groups.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal GraphicNr As Integer, ByVal GraphicSubNr As Integer, ByVal PartNr_x As Integer, ByVal GroupNr_x As Integer, ByVal CharNr_x As Integer, ByVal ValueNr_x As Integer, ByVal NrOfValues_x As Integer, ByVal PartNr_y As Integer, ByVal GroupNr_y As Integer, ByVal CharNr_y As Integer, ByVal ValueNr_y As Integer, ByVal NrOfValues_y As Integer, ByVal NrOfColumns As Integer, ByVal NrOfRows As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal ConfigID As Integer)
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
            Me.Width = Width
            Me.Height = Height
            Me.ConfigID = ConfigID
        End Sub
    End Class


    ''' <summary>
    ''' Reply body for GetGraphicPages: Result first, then NrOfPages and the block counts
    ''' BlocksPerPage_X and BlocksPerPage_Y, in Orders 1 to 3.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced),
     MessageContract(WrapperName:="GetGraphicPagesResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=True)>
    Public Class GetGraphicPagesResponse

        <MessageBodyMember(Namespace:="", Order:=0)>
        Public Result As Integer

        <MessageBodyMember(Namespace:="", Order:=1)>
        Public NrOfPages As Integer

        <MessageBodyMember(Namespace:="", Order:=2)>
        Public BlocksPerPage_X As Integer

        <MessageBodyMember(Namespace:="", Order:=3)>
        Public BlocksPerPage_Y As Integer


        Public Sub New()
        End Sub

        Public Sub New(ByVal Result As Integer, ByVal NrOfPages As Integer, ByVal BlocksPerPage_X As Integer, ByVal BlocksPerPage_Y As Integer)
            MyBase.New()
            Me.Result = Result
            Me.NrOfPages = NrOfPages
            Me.BlocksPerPage_X = BlocksPerPage_X
            Me.BlocksPerPage_Y = BlocksPerPage_Y
        End Sub
    End Class


    ''' <summary>
    ''' Request body wrapped as GetGraphic, with six Integers: Handle, Graphic_Nr, Part_Nr, Char_Nr,
    ''' Width and Height, in Order 0 to 5.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced),
     MessageContract(WrapperName:="GetGraphic", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=True)>
    Public Class GetGraphicRequest

        <MessageBodyMember(Namespace:="", Order:=0)>
        Public Handle As Integer

        <MessageBodyMember(Namespace:="", Order:=1)>
        Public Graphic_Nr As Integer

        <MessageBodyMember(Namespace:="", Order:=2)>
        Public Part_Nr As Integer

        <MessageBodyMember(Namespace:="", Order:=3)>
        Public Char_Nr As Integer

        <MessageBodyMember(Namespace:="", Order:=4)>
        Public Width As Integer

        <MessageBodyMember(Namespace:="", Order:=5)>
        Public Height As Integer

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Parameter order matches Orders 0 to 5, so a call such as New GetGraphicRequest(h, g, p,
        ''' c, 800, 600) sets Width to 800 and Height to 600.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal Graphic_Nr As Integer, ByVal Part_Nr As Integer, ByVal Char_Nr As Integer, ByVal Width As Integer, ByVal Height As Integer)
            MyBase.New()
            Me.Handle = Handle
            Me.Graphic_Nr = Graphic_Nr
            Me.Part_Nr = Part_Nr
            Me.Char_Nr = Char_Nr
            Me.Width = Width
            Me.Height = Height
        End Sub
    End Class

    ''' <summary>
    ''' Request body wrapped as GetGraphic2. It has the same members as GetGraphicRequest plus
    ''' GraphicSubNr, and it is a separate operation with its own wrapper name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced),
     MessageContract(WrapperName:="GetGraphic2", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=True)>
    Public Class GetGraphic2Request

        <MessageBodyMember(Namespace:="", Order:=0)>
        Public Handle As Integer

        <MessageBodyMember(Namespace:="", Order:=1)>
        Public Graphic_Nr As Integer

        ''' <summary>
        ''' Inserting GraphicSubNr at Order 2 shifts the rest by one compared with
        ''' GetGraphicRequest: Part_Nr moves from 2 to 3, and Height from 5 to 6.
        ''' </summary>
        <MessageBodyMember(Namespace:="", Order:=2)>
        Public GraphicSubNr As Integer

        <MessageBodyMember(Namespace:="", Order:=3)>
        Public Part_Nr As Integer

        <MessageBodyMember(Namespace:="", Order:=4)>
        Public Char_Nr As Integer

        <MessageBodyMember(Namespace:="", Order:=5)>
        Public Width As Integer

        <MessageBodyMember(Namespace:="", Order:=6)>
        Public Height As Integer

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Seven parameters in Order 0 to 6. The extra GraphicSubNr comes third, so code switching
        ''' from the GetGraphicRequest constructor must insert an argument there rather than append
        ''' it.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal Graphic_Nr As Integer, ByVal GraphicSubNr As Integer, ByVal Part_Nr As Integer, ByVal Char_Nr As Integer, ByVal Width As Integer, ByVal Height As Integer)
            MyBase.New()
            Me.Handle = Handle
            Me.Graphic_Nr = Graphic_Nr
            Me.GraphicSubNr = GraphicSubNr
            Me.Part_Nr = Part_Nr
            Me.Char_Nr = Char_Nr
            Me.Width = Width
            Me.Height = Height
        End Sub
    End Class

End Namespace
