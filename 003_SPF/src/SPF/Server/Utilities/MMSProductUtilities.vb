' Walks up an assembly hierarchy from a given part to its topmost ancestor by querying the
' database for each level's parent. GetPartLocationInProduct calls GetParentPart repeatedly until
' no parent comes back. Each call builds a new CADPart for the parent and links parent and child
' to each other, so the part returned heads a single chain that reaches down to the starting part.
Imports SPF.Common.DataAccessLayer

Namespace SPF.Server.Utilities
Public Class MMSProductUtilities
    Inherits MMSDBQueryUtilities


    ''' <summary>
    ''' Returns the topmost ancestor, or the part itself when it has no parent. For example, with C
    ''' under B under A: the loop sets top to C and finds B, then sets top to B and finds A, then
    ''' sets top to A and finds Nothing, so A is returned.
    ''' </summary>
    Public Function GetPartLocationInProduct(pobjCADPart As CADPart) As CADPart
        Dim objCADPart As CADPart
        objCADPart = pobjCADPart

        Dim objTopPart As CADPart = Nothing

        Do
            objTopPart = objCADPart
            Dim objParent As CADPart = GetParentPart(objCADPart)
            objCADPart = objParent

        Loop Until objCADPart Is Nothing

        Return objTopPart
    End Function

    Private Function GetParentPart(pobjChildPart As CADPart) As CADPart
        Dim objCADPart As CADPart = Nothing


        ' Selects the name and UID1 of a SPFDesignDocMaster object that is the UID1 end of an
        ' MMSAssemblyAssemblyChild relationship whose UID2 is the child. Both the object and the
        ' relationship are filtered on TERMINATION_DATE.
        Dim objSPFSQL As New DataRetrieval.SPFSQL()
        ' Single quotes are doubled so the UID stays inside the SQL literal, and a Nothing UID
        ' becomes an empty string.
        objSPFSQL.AppendLine("SELECT o.OBJNAME, r.UID1 FROM DATAOBJ o, DATAREL r WHERE r.UID2 = '" & If(pobjChildPart.UID, "").Replace("'", "''") & "' ")
        objSPFSQL.AppendLine(" AND o.OBJDEFUID = 'SPFDesignDocMaster' AND o.OBJUID = r.UID1")
        objSPFSQL.AppendLine(" AND o.TERMINATIONDATE = '" & TERMINATION_DATE & "'")
        objSPFSQL.AppendLine(" AND r.DEFUID = 'MMSAssemblyAssemblyChild' ")
        objSPFSQL.AppendLine(" AND r.TERMINATIONDATE = '" & TERMINATION_DATE & "'")
        Dim dt As DataTable = Me.ExecuteDataTable(objSPFSQL)
        If Not dt Is Nothing And dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows
                If Not TypeOf dr.Item(0) Is DBNull Then
                    objCADPart = New CADPart
                    objCADPart.Name = dr.Item(0).ToString()
                End If

                If Not TypeOf dr.Item(1) Is DBNull Then
                    objCADPart.UID = dr.Item(1).ToString()
                End If

                ' The parent gets a new Children list holding only this child, so its other
                ' children are not loaded.
                objCADPart.Children = New List(Of CADPart)
                objCADPart.Children.Add(pobjChildPart)
                pobjChildPart.Parent = objCADPart

                ' Only the first matching row is used, so each part gets at most one parent.
                Exit For
            Next
        End If

        Return objCADPart
    End Function

End Class

Public Class CADPart
    Public Name As String
    Public UID As String
    Public Parent As CADPart
    Public Children As List(Of CADPart)
End Class
End Namespace
