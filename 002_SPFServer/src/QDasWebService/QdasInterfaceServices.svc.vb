' Implements the extended contract by forwarding each operation to QDasPlusInterface with the same
' arguments in the same order, and returns its result unchanged. Because
' IQdasInterfaceServices_WithPlusInterface inherits IQdasInterfaceServices, this class must also
' satisfy the base contract. No validation, conversion or state lives in these members. Behaviour
' for an unknown handle, an empty or Nothing NodeId, or a start time after the end time is
' therefore decided entirely by QDasPlusInterface. Adding an operation to the interface means
' adding a matching Implements member here.
Imports SPF.Server
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.ComponentModel.Composition
Imports System.Activities
Imports System.Activities.Statements
Imports System.Web.Script.Serialization
Imports SPFCommon.Tablenames
Imports SPFCommon.FileLocations
Namespace Global.QDasWebService
Partial Public Class QdasInterfaceServices
    Implements IQdasInterfaceServices_WithPlusInterface


#Region "PlusInterface"
    ''' <summary>
    ''' Only a start time is forwarded, unlike LoadDataOfNode and LoadOeeDataOfNode, which pass both
    ''' a start and an end.
    ''' </summary>
    Public Function LoadReportOfNode(Handle As Integer, NodeId As String, ReportModule As Integer, ReportEvalStrat As Integer, TimeUnit As Integer, DateTimeStart As Date, ReportName As String) As Integer Implements IQdasInterfaceServices_WithPlusInterface.LoadReportOfNode
        Return QDasPlusInterface.LoadReportOfNode(Handle, NodeId, ReportModule, ReportEvalStrat, TimeUnit, DateTimeStart, ReportName)
    End Function

    Public Function LoadOeeDataOfNode(Handle As Integer, NodeId As String, TimeUnit As Integer, DateTimeStart As Date, DateTimeEnd As Date) As Integer Implements IQdasInterfaceServices_WithPlusInterface.LoadOeeDataOfNode
        Return QDasPlusInterface.LoadOeeDataOfNode(Handle, NodeId, TimeUnit, DateTimeStart, DateTimeEnd)
    End Function

    ''' <summary>
    ''' GraphicStr and GrafiktransferInfo are handed straight on. Whatever they hold when this
    ''' method returns is what WCF places in the reply.
    ''' </summary>
    Public Function GetNodeBenchmark(ByVal Handle As Integer, ByVal GraphicKey As Integer, ByVal GraphicSubKey As Integer, ByVal BenchmModule As Integer, ByVal BenchmEvalStrat As Integer, ByVal NodeId As String, ByVal DivBySubNodes As Boolean, ByVal TimeUnit As Integer, ByVal DateTimeStart As Date, ByVal DateTimeEnd As Date, ByVal PartSumField As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal OutputFormat As Integer, <Runtime.InteropServices.Out()> ByRef GraphicStr As String, <Runtime.InteropServices.Out()> ByRef GrafiktransferInfo As String) As Integer Implements IQdasInterfaceServices_WithPlusInterface.GetNodeBenchmark
        Return QDasPlusInterface.GetNodeBenchmark(Handle, GraphicKey, GraphicSubKey, BenchmModule, BenchmEvalStrat, NodeId, DivBySubNodes, TimeUnit, DateTimeStart, DateTimeEnd, PartSumField, Width, Height, OutputFormat, GraphicStr, GrafiktransferInfo)
    End Function

    ''' <summary>
    ''' The String returned by QDasPlusInterface goes to the caller as is, with no Integer status
    ''' code to check.
    ''' </summary>
    Public Function GetProcessManagerTree(Handle As Integer, TreeType As Integer, StartNodeGuid As String, MaxNodeLevel As Integer) As String Implements IQdasInterfaceServices_WithPlusInterface.GetProcessManagerTree
        Return QDasPlusInterface.GetProcessManagerTree(Handle, TreeType, StartNodeGuid, MaxNodeLevel)
    End Function

    Public Function Logout(Handle As Integer) As Integer Implements IQdasInterfaceServices_WithPlusInterface.Logout
        Return QDasPlusInterface.Logout(Handle)
    End Function

    ''' <summary>
    ''' QueryOptions and FilterConditions pass through as raw strings; no parsing or checking
    ''' happens at this layer.
    ''' </summary>
    Public Function LoadDataOfNode(ByVal Handle As Integer, ByVal NodeId As String, ByVal LoadProcessChars As Boolean, ByVal QueryOptions As String, ByVal DateTimeStart As Date, ByVal DateTimeEnd As Date, ByVal FilterConditions As String) As Integer Implements IQdasInterfaceServices_WithPlusInterface.LoadDataOfNode
        Return QDasPlusInterface.LoadDataOfNode(Handle, NodeId, LoadProcessChars, QueryOptions, DateTimeStart, DateTimeEnd, FilterConditions)

    End Function

    Public Function ReloadRawValues(ByVal Handle As Integer, ByVal PartNo As Integer, ByVal GroupNo As Integer, ByVal CharNo As Integer, ByVal Evaluate As Boolean) As Integer Implements IQdasInterfaceServices_WithPlusInterface.ReloadRawValues
        ' The part, group and characteristic numbers are forwarded as three separate integers,
        ' with Evaluate last, in the order the contract declares.
        Return QDasPlusInterface.ReloadRawValues(Handle, PartNo, GroupNo, CharNo, Evaluate)
    End Function

    ''' <summary>
    ''' The caller receives only what LicenceCount and FreeLicCount hold when this call returns;
    ''' nothing here sets them itself.
    ''' </summary>
    Public Function ProductLicenceFreeCount(<Runtime.InteropServices.Out()> ByRef LicenceCount As Integer, <Runtime.InteropServices.Out()> ByRef FreeLicCount As Integer) As Integer Implements IQdasInterfaceServices_WithPlusInterface.ProductLicenceFreeCount
        Return QDasPlusInterface.ProductLicenceFreeCount(LicenceCount, FreeLicCount)

    End Function


#End Region

End Class
End Namespace
