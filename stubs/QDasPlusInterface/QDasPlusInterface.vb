' Stand-in for QDasPlusInterface, the Q-DAS statistics engine's interface (a Windows DLL that can't be
' had here). It is not the engine: it holds no Q-DAS database and opens no session, so every Handle is
' unknown to it and each call answers as the engine does for a handle it doesn't know. It grants no
' licence: the licence count is always 0 with none free.

''' <summary>
''' The eight calls QdasInterfaceServices passes on, with the engine's result codes.
''' </summary>
Public NotInheritable Class QDasPlusInterface

    ''' <summary>Result the engine gives when the handle names no open session.</summary>
    Public Const RESULT_INVALID_HANDLE As Integer = -1
    ''' <summary>Result the engine gives when no licence can be had.</summary>
    Public Const RESULT_NO_LICENCE As Integer = -2

    Private Sub New()
    End Sub

    Public Shared Function GetProcessManagerTree(ByVal Handle As Integer, ByVal TreeType As Integer, ByVal StartNodeGuid As String, ByVal MaxNodeLevel As Integer) As String
        ' No session, so no tree: an empty string.
        Return String.Empty
    End Function

    Public Shared Function GetNodeBenchmark(ByVal Handle As Integer, ByVal GraphicKey As Integer, ByVal GraphicSubKey As Integer, ByVal BenchmModule As Integer, ByVal BenchmEvalStrat As Integer, ByVal NodeId As String, ByVal DivBySubNodes As Boolean, ByVal TimeUnit As Integer, ByVal DateTimeStart As Date, ByVal DateTimeEnd As Date, ByVal PartSumField As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal OutputFormat As Integer, ByRef GraphicStr As String, ByRef GrafiktransferInfo As String) As Integer
        GraphicStr = String.Empty
        GrafiktransferInfo = String.Empty
        Return RESULT_INVALID_HANDLE
    End Function

    Public Shared Function LoadDataOfNode(ByVal Handle As Integer, ByVal NodeId As String, ByVal LoadProcessChars As Boolean, ByVal QueryOptions As String, ByVal DateTimeStart As Date, ByVal DateTimeEnd As Date, ByVal FilterConditions As String) As Integer
        Return RESULT_INVALID_HANDLE
    End Function

    Public Shared Function LoadOeeDataOfNode(ByVal Handle As Integer, ByVal NodeId As String, ByVal TimeUnit As Integer, ByVal DateTimeStart As Date, ByVal DateTimeEnd As Date) As Integer
        Return RESULT_INVALID_HANDLE
    End Function

    Public Shared Function LoadReportOfNode(ByVal Handle As Integer, ByVal NodeId As String, ByVal ReportModule As Integer, ByVal ReportEvalStrat As Integer, ByVal TimeUnit As Integer, ByVal DateTimeStart As Date, ByVal ReportName As String) As Integer
        Return RESULT_INVALID_HANDLE
    End Function

    Public Shared Function ReloadRawValues(ByVal Handle As Integer, ByVal PartNo As Integer, ByVal GroupNo As Integer, ByVal CharNo As Integer, ByVal Evaluate As Boolean) As Integer
        Return RESULT_INVALID_HANDLE
    End Function

    Public Shared Function ProductLicenceFreeCount(ByRef LicenceCount As Integer, ByRef FreeLicCount As Integer) As Integer
        LicenceCount = 0
        FreeLicCount = 0
        Return RESULT_NO_LICENCE
    End Function

    Public Shared Function Logout(ByVal Handle As Integer) As Integer
        Return RESULT_INVALID_HANDLE
    End Function

End Class
