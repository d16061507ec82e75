' Defines the SOAP messages for a service reached through System.ServiceModel. Request classes
' carry the call inputs, such as grid, alarm and reporting-job arguments, and response classes
' carry a Result code plus job fields. Each class names a wrapper element in the
' urn:Qdas_Web_ServiceIntf-IQdas_Web_Service namespace, and its public fields become that
' wrapper's children in the sequence set by Order. Every request class here puts Handle at Order
' 0. LoadReportingJobByIDResponse returns a JobHandle integer, and the last three request classes
' each send a field of that same name and type.
Imports SPF.Server
Imports System.ComponentModel
Imports System.ServiceModel
Imports System.Xml.Serialization

Namespace Global.QDasWebService
    
    ''' <summary>
    ''' The wrapper element is named DoAction_Ext, not after this class. Renaming the class leaves
    ''' the wire format unchanged, but editing WrapperName or WrapperNamespace changes what the
    ''' service receives. IsWrapped:=true places all six fields inside that one element.
    ''' DebuggerStepThrough makes the debugger skip these members, and EditorBrowsable Advanced
    ''' hides the class from default IntelliSense lists.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="DoAction_Ext", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class DoAction_ExtRequest
        
        ''' <summary>
        ''' Namespace:="" keeps each child element unqualified even though the wrapper sits in the
        ''' urn namespace. Orders 0 to 5 fix the element sequence, so swapping two Order values
        ''' reorders the XML body.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public Fkt_group As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public Fkt_nummer As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public Fkt_sub_nummer As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public Fkt_zus_nummer As Integer
        
        ''' <summary>
        ''' Parameters travels as one string, so any structure inside it is escaped as character
        ''' data rather than emitted as child elements.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=5)>  _
        Public Parameters As String
        
        ''' <summary>
        ''' The empty constructor leaves the integers at 0 and Parameters at Nothing, and nothing
        ''' checks that fields are filled before the message is sent.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Each argument is copied into the field of the same name, and Me. is needed because the
        ''' parameters shadow the fields. Example: New DoAction_ExtRequest(7, 1, 2, 0, 0, "x")
        ''' yields Handle 7, Fkt_group 1, Fkt_nummer 2, Fkt_sub_nummer 0, Fkt_zus_nummer 0 and
        ''' Parameters "x", serialized in that order. No value is validated, so 0, negatives and a
        ''' Nothing string pass through unchanged.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal Fkt_group As Integer, ByVal Fkt_nummer As Integer, ByVal Fkt_sub_nummer As Integer, ByVal Fkt_zus_nummer As Integer, ByVal Parameters As String)
            MyBase.New
            Me.Handle = Handle
            Me.Fkt_group = Fkt_group
            Me.Fkt_nummer = Fkt_nummer
            Me.Fkt_sub_nummer = Fkt_sub_nummer
            Me.Fkt_zus_nummer = Fkt_zus_nummer
            Me.Parameters = Parameters
        End Sub
    End Class
    
    ''' <summary>
    ''' The wrapper GetGridInfo holds Handle, GridKey, GridSubKey and ParamXml at Orders 0 to 3.
    ''' SetGridInfoRequest below repeats these four at the same Orders.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetGridInfo", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetGridInfoRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public GridKey As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public GridSubKey As Integer
        
        ''' <summary>
        ''' ParamXml is a plain String, so XML text placed in it is escaped into character data and
        ''' is not parsed as nested elements.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public ParamXml As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Example: New GetGridInfoRequest(5, 10, 0, "&lt;p/&gt;") produces children Handle 5,
        ''' GridKey 10, GridSubKey 0, then ParamXml holding the escaped text.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal GridKey As Integer, ByVal GridSubKey As Integer, ByVal ParamXml As String)
            MyBase.New
            Me.Handle = Handle
            Me.GridKey = GridKey
            Me.GridSubKey = GridSubKey
            Me.ParamXml = ParamXml
        End Sub
    End Class
    
    ''' <summary>
    ''' The wrapper SetGridInfo takes the same first four members as GetGridInfo at matching Orders,
    ''' so code that builds one from the other can copy them across directly.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SetGridInfo", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class SetGridInfoRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public GridKey As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public GridSubKey As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public ParamXml As String
        
        ''' <summary>
        ''' GridInfoXml comes last at Order 4, after the shared members. Giving a new member a lower
        ''' Order would shift where this element appears.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public GridInfoXml As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The parameter order follows the Order sequence, so the two strings come last: ParamXml
        ''' fourth, GridInfoXml fifth.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal GridKey As Integer, ByVal GridSubKey As Integer, ByVal ParamXml As String, ByVal GridInfoXml As String)
            MyBase.New
            Me.Handle = Handle
            Me.GridKey = GridKey
            Me.GridSubKey = GridSubKey
            Me.ParamXml = ParamXml
            Me.GridInfoXml = GridInfoXml
        End Sub
    End Class
    
    ''' <summary>
    ''' The wrapper name GetAlarmStatusforKField keeps its lowercase "for". XML names are
    ''' case-sensitive, so changing the case produces a different element name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetAlarmStatusforKField", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetAlarmStatusforKFieldRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public KField As Integer
        
        ''' <summary>
        ''' KFieldContent is the only string in this request and is sent after the integer KField.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public KFieldContent As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Handle As Integer, ByVal KField As Integer, ByVal KFieldContent As String)
            MyBase.New
            Me.Handle = Handle
            Me.KField = KField
            Me.KFieldContent = KFieldContent
        End Sub
    End Class
    
    ''' <summary>
    ''' In this response class, the wrapper name equals the class name including the Response
    ''' suffix, unlike the request classes. Its fields are filled from the reply rather than sent,
    ''' with Result at Order 0 ahead of the job fields.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetFirstReportingJobNameResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetFirstReportingJobNameResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public JobId As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public JobName As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public JobState As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Copies the four reply values unchanged. The empty constructor leaves JobName at Nothing
        ''' and the integers at 0.
        ''' </summary>
        Public Sub New(ByVal Result As Integer, ByVal JobId As Integer, ByVal JobName As String, ByVal JobState As Integer)
            MyBase.New
            Me.Result = Result
            Me.JobId = JobId
            Me.JobName = JobName
            Me.JobState = JobState
        End Sub
    End Class
    
    ''' <summary>
    ''' This class has the same four members at the same Orders as GetFirstReportingJobNameResponse.
    ''' The two are still separate types with different wrapper names, so shared handling code must
    ''' copy fields between them or treat each type on its own.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetNextReportingJobNameResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class GetNextReportingJobNameResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public JobId As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public JobName As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public JobState As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Result As Integer, ByVal JobId As Integer, ByVal JobName As String, ByVal JobState As Integer)
            MyBase.New
            Me.Result = Result
            Me.JobId = JobId
            Me.JobName = JobName
            Me.JobState = JobState
        End Sub
    End Class
    
    ''' <summary>
    ''' The reply for the wrapper LoadReportingJobByIDResponse holds Result, then JobName, then
    ''' JobHandle.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="LoadReportingJobByIDResponse", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class LoadReportingJobByIDResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Result As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public JobName As String
        
        ''' <summary>
        ''' JobHandle matches, in name and Integer type, the JobHandle member of the three request
        ''' classes below.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public JobHandle As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Result As Integer, ByVal JobName As String, ByVal JobHandle As Integer)
            MyBase.New
            Me.Result = Result
            Me.JobName = JobName
            Me.JobHandle = JobHandle
        End Sub
    End Class
    
    ''' <summary>
    ''' The wrapper SetReportingJobProperties holds Handle and JobHandle, then a PropertyKey integer
    ''' and a string payload, at Orders 0 to 3.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SetReportingJobProperties", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class SetReportingJobPropertiesRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public JobHandle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public PropertyKey As Integer
        
        ''' <summary>
        ''' ReportingJobInfoXml is a plain String, so its XML content is escaped as text within the
        ''' element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public ReportingJobInfoXml As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Handle As Integer, ByVal JobHandle As Integer, ByVal PropertyKey As Integer, ByVal ReportingJobInfoXml As String)
            MyBase.New
            Me.Handle = Handle
            Me.JobHandle = JobHandle
            Me.PropertyKey = PropertyKey
            Me.ReportingJobInfoXml = ReportingJobInfoXml
        End Sub
    End Class
    
    ''' <summary>
    ''' SaveReportingJobRequest puts JobName at Order 1 and JobHandle at Order 2. This matches
    ''' LoadReportingJobByIDResponse, whereas the other job requests put JobHandle at Order 1. Keep
    ''' these Orders when aligning the classes.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SaveReportingJob", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class SaveReportingJobRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public JobName As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public JobHandle As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The constructor parameters follow the same sequence, so the string goes second, as in
        ''' New SaveReportingJobRequest(3, "Job", 12).
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal JobName As String, ByVal JobHandle As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.JobName = JobName
            Me.JobHandle = JobHandle
        End Sub
    End Class
    
    ''' <summary>
    ''' The wrapper SetReportingJobState holds Handle, JobHandle and JobState at Orders 0 to 2.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SetReportingJobState", WrapperNamespace:="urn:Qdas_Web_ServiceIntf-IQdas_Web_Service", IsWrapped:=true)>  _
    Public Class SetReportingJobStateRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public Handle As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public JobHandle As Integer
        
        ''' <summary>
        ''' JobState has the same Integer type as the JobState returned by the two job name
        ''' responses, and this class places no limit on its range.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public JobState As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Copies the three integers unchanged. No check links JobHandle to any earlier reply.
        ''' </summary>
        Public Sub New(ByVal Handle As Integer, ByVal JobHandle As Integer, ByVal JobState As Integer)
            MyBase.New
            Me.Handle = Handle
            Me.JobHandle = JobHandle
            Me.JobState = JobState
        End Sub
    End Class
End Namespace
