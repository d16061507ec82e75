' Declares the WCF service contract that extends the inherited IQdasInterfaceServices operations
' with node-oriented calls. These calls read a process tree, load data, OEE data or a report for a
' node, render a benchmark graphic, reload raw values, report licence counts and end a session.
' Every operation except ProductLicenceFreeCount takes an integer Handle as its first argument, so
' each call is tied to a handle the caller already holds.
Imports SPF.Server
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices
Imports SPFCommon.Tablenames
Imports System.Activities
Imports System.Activities.Statements
Imports System.Activities.DurableInstancing
Imports SPFCommon.FileLocations

Namespace Global.QDasWebService
''' <summary>
''' WCF uses the urn:Qdas_Web_ServiceIntf namespace for the contract's SOAP actions and message
''' elements, so changing it breaks clients built against the current contract.
''' </summary>
<ServiceContract(Namespace:="urn:Qdas_Web_ServiceIntf")>
Public Interface IQdasInterfaceServices_WithPlusInterface
    Inherits IQdasInterfaceServices

#Region "QDasPlus"


    <OperationContract()>
    Function GetProcessManagerTree(Handle As Integer, TreeType As Integer, StartNodeGuid As String, MaxNodeLevel As Integer) As String

    ''' <summary>
    ''' WCF sends both Out parameters back in the reply message alongside the Integer result, so a
    ''' client gets the graphic and its transfer info in one round trip.
    ''' </summary>
    <OperationContract()>
    Function GetNodeBenchmark(Handle As Integer, GraphicKey As Integer, GraphicSubKey As Integer,
                               BenchmModule As Integer, BenchmEvalStrat As Integer, NodeId As String,
                               DivBySubNodes As Boolean, TimeUnit As Integer, DateTimeStart As Date,
                               DateTimeEnd As Date, PartSumField As Integer, Width As Integer, Height As Integer, OutputFormat As Integer,
                               <Out()> ByRef GraphicStr As String, <Out()> ByRef GrafiktransferInfo As String) As Integer

    <OperationContract()>
    Function LoadDataOfNode(Handle As Integer, NodeId As String, LoadProcessChars As Boolean, QueryOptions As String, DateTimeStart As Date, DateTimeEnd As Date, FilterConditions As String) As Integer

    <OperationContract()>
    Function LoadOeeDataOfNode(Handle As Integer, NodeId As String, TimeUnit As Integer, DateTimeStart As Date, DateTimeEnd As Date) As Integer

    <OperationContract()>
    Function LoadReportOfNode(Handle As Integer, NodeId As String, ReportModule As Integer, ReportEvalStrat As Integer, TimeUnit As Integer, DateTimeStart As Date, ReportName As String) As Integer

    <OperationContract()>
    Function ReloadRawValues(Handle As Integer, PartNo As Integer, GroupNo As Integer, CharNo As Integer, Evaluate As Boolean) As Integer


    ''' <summary>
    ''' This is the only operation without a Handle argument. Both counts return as out values next
    ''' to the Integer result.
    ''' </summary>
    <OperationContract()>
    Function ProductLicenceFreeCount(<Out()> ByRef LicenceCount As Integer, <Out()> ByRef FreeLicCount As Integer) As Integer

    <OperationContract()>
    Function Logout(Handle As Integer) As Integer


#End Region

End Interface

End Namespace
