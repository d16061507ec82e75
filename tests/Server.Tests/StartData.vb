''' <summary>
''' Items of a data file for the start, in the form the serializer writes (the form the start loads).
''' </summary>
Friend Module StartData

    ''' <summary>An object as the serializer writes it.</summary>
    Friend Function Obj(ByVal pstrClassDefUID As String, ByVal pstrUID As String, ByVal pstrConfig As String, Optional ByVal pstrMore As String = "", Optional ByVal pstrIObject As String = "") As String
        Return "<" & pstrClassDefUID & "><IObject UID=""" & pstrUID & """ Name=""" & pstrUID & """ Config=""" & pstrConfig & """ " & pstrIObject & "/>" & pstrMore & "</" & pstrClassDefUID & ">"
    End Function

    Friend Function Rel(ByVal pstrRelDefUID As String, ByVal pstrUID1 As String, ByVal pstrUID2 As String, Optional ByVal pstrConfig As String = "CF_ConfigurationTop", Optional ByVal pstrIObject As String = "") As String
        Return "<Rel><IObject UID=""" & pstrUID1 & "." & pstrUID2 & """ Config=""" & pstrConfig & """ " & pstrIObject & "/><IRel DefUID=""" & pstrRelDefUID & """ UID1=""" & pstrUID1 & """ UID2=""" & pstrUID2 & """/></Rel>"
    End Function

End Module
