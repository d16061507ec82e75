' Declares a report object contract with type, type ID and remark strings, part, batch and other
' ID strings, and integer counts of dimensions and of positive and negative tolerances; its one
' relation getter pair returns a single IMMSExecuteRecord.
Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections
Namespace Schema.Interface.Generated
    Partial Public Interface IMMSReport
        Inherits IObject
        Property MMSReportType() As String
        Property MMSReportTypeID() As String
        Property MMSReportRemark() As String
        ''' <summary>
        ''' These three IDs carry the MMSExecuteRecord prefix although they are declared on the
        ''' report.
        ''' </summary>
        Property MMSExecuteRecordPartID() As String
        Property MMSExecuteRecordBatchID() As String
        Property MMSExecuteRecordOtherID() As String
        Property MMSReportDimensionCount() As Integer
        Property MMSReportPositiveToleranceCount() As Integer
        Property MMSReportNegativeToleranceCount() As Integer
        '\\Gets an object from relationship MMSExecuteRecordReport (1:1)
        Function GetExecuteRecord() As IMMSExecuteRecord
        '\\Gets an object from relationship MMSExecuteRecordReport (1:1)
        Function GetExecuteRecord(ByVal pblnCacheOnly As Boolean) As IMMSExecuteRecord

    End Interface 'IMMSReport
End Namespace
