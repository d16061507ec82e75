' Turns one relationship row into an activity entry. ConvertFromDataRow copies twelve columns by
' position, and Serialize picks a readable OPERATION sentence by relationship definition name and
' activity type. GetKey joins the two related UIDs with the acting user and date. CreatedRelation
' entries use the creation user and date, and every other type uses the termination pair. For file
' composition the displayed file name is looked up again through the request context, so Serialize
' can run a query.
Namespace Utilities
''' <summary>
''' Store data for activity of Relationship.
''' </summary>
Public Class MMSActivityRelation
    Inherits MMSActivityBase

    Public Property OBJUID As String
    Public Property UID1 As String
    Public Property UID2 As String
    Public Property DEFUID As String
    Public Property CREATIONDATE As String
    Public Property TERMINATIONDATE As String
    Public Property OBJNAME1 As String
    Public Property OBJDEFUID1 As String
    Public Property OBJNAME2 As String
    Public Property OBJDEFUID2 As String
    Public Property CREATIONUSER As String
    Public Property TERMINATIONUSER As String
    Public Sub New(ByVal peActivityType As MMSActvityTypes)
        MyBase.New(peActivityType)
    End Sub

    Public Overrides Sub Serialize(ByVal pobjNode As System.Xml.XmlNode)
        MyBase.Serialize(pobjNode)
        Dim strOperation As String = String.Empty
        ' In most cases OBJNAME1 is the container and OBJNAME2 the item added or removed; e.g.
        ' DEFUID "MMSCategoryPrograms", CreatedRelation, OBJNAME1 "Daily", OBJNAME2 "Backup" gives
        ' "Add routine: 'Backup' to category 'Daily'."
        Select Case Me.DEFUID
            Case "MMSBatchProgramComposition"
                If Me.ActivityType = MMSActvityTypes.CreatedRelation Then
                    strOperation = "Add routine: '" + OBJNAME2 + "' to batch routine '" + OBJNAME1 + "'."
                Else
                    strOperation = "Remove routine: '" + OBJNAME2 + "' from batch routine '" + OBJNAME1 + "'."
                End If
            Case "MMSCategoryPrograms"
                If Me.ActivityType = MMSActvityTypes.CreatedRelation Then
                    strOperation = "Add routine: '" + OBJNAME2 + "' to category '" + OBJNAME1 + "'."
                Else
                    strOperation = "Remove routine: '" + OBJNAME2 + "' from category '" + OBJNAME1 + "'."
                End If
            Case "MMSExecuteException"
                If Me.ActivityType = MMSActvityTypes.CreatedRelation Then
                    strOperation = "Add exception: '" + OBJNAME2 + "' for execution '" + OBJNAME1 + "'."
                Else
                    strOperation = "Remove exception: '" + OBJNAME2 + "' from execution '" + OBJNAME1 + "'."
                End If
            Case "MMSExecuteMachine"
                ' Here the order is reversed: OBJNAME1 is the execution and OBJNAME2 the machine.
                If Me.ActivityType = MMSActvityTypes.CreatedRelation Then
                    strOperation = "Start execution: '" + OBJNAME1 + "' on machine '" + OBJNAME2 + "'."
                Else
                    strOperation = "Remove execution: '" + OBJNAME1 + "' from machine '" + OBJNAME2 + "'."
                End If
            Case "MMSExecuteProgram"
                If Me.ActivityType = MMSActvityTypes.CreatedRelation Then
                    strOperation = "Relate routine: '" + OBJNAME2 + "' to execute record '" + OBJNAME1 + "'."
                Else
                    strOperation = "Remove routine: '" + OBJNAME2 + "' from execute record '" + OBJNAME1 + "'."
                End If
            Case "MMSExecuteReport"
                If Me.ActivityType = MMSActvityTypes.CreatedRelation Then
                    strOperation = "Relate report: '" + OBJNAME2 + "' to execute record '" + OBJNAME1 + "'."
                Else
                    strOperation = "Remove report: '" + OBJNAME2 + "' from execute record '" + OBJNAME1 + "'."
                End If
            Case "MMSFactorySubFactories"
                ' Factory and sub-factory parents share the same wording, differing only in the
                ' parent noun.
                If Me.ActivityType = MMSActvityTypes.CreatedRelation Then
                    strOperation = "Relate sub-factory: '" + OBJNAME2 + "' to factory '" + OBJNAME1 + "'."
                Else
                    strOperation = "Remove sub-factory: '" + OBJNAME2 + "' from factory '" + OBJNAME1 + "'."
                End If
            Case "MMSSubFactorySubFactories"
                If Me.ActivityType = MMSActvityTypes.CreatedRelation Then
                    strOperation = "Relate sub-factory: '" + OBJNAME2 + "' to sub-factory '" + OBJNAME1 + "'."
                Else
                    strOperation = "Remove sub-factory: '" + OBJNAME2 + "' from sub-factory '" + OBJNAME1 + "'."
                End If
            Case "MMSFactoryMachines"
                If Me.ActivityType = MMSActvityTypes.CreatedRelation Then
                    strOperation = "Relate machine: '" + OBJNAME2 + "' to factory '" + OBJNAME1 + "'."
                Else
                    strOperation = "Remove machine: '" + OBJNAME2 + "' from factory '" + OBJNAME1 + "'."
                End If
            Case "MMSSubFactoryMachines"
                If Me.ActivityType = MMSActvityTypes.CreatedRelation Then
                    strOperation = "Relate machine: '" + OBJNAME2 + "' to sub-factory '" + OBJNAME1 + "'."
                Else
                    strOperation = "Remove machine: '" + OBJNAME2 + "' from sub-factory '" + OBJNAME1 + "'."
                End If
            Case "MMSFactoryPrograms"
                If Me.ActivityType = MMSActvityTypes.CreatedRelation Then
                    strOperation = "Relate routine: '" + OBJNAME2 + "' to factory '" + OBJNAME1 + "'."
                Else
                    strOperation = "Remove routine: '" + OBJNAME2 + "' from factory '" + OBJNAME1 + "'."
                End If
            Case "MMSMachineBatchProgram"
                If Me.ActivityType = MMSActvityTypes.CreatedRelation Then
                    strOperation = "Relate batch routine: '" + OBJNAME2 + "' to machine '" + OBJNAME1 + "'."
                Else
                    strOperation = "Remove batch routine: '" + OBJNAME2 + "' from machine '" + OBJNAME1 + "'."
                End If
            Case "MMSMachineException"
                ' Creation reports the exception starting on the machine, and termination reports
                ' its end.
                If Me.ActivityType = MMSActvityTypes.CreatedRelation Then
                    strOperation = "Exception: '" + OBJNAME2 + "' occurred on machine '" + OBJNAME1 + "'."
                Else
                    strOperation = "End of exception: '" + OBJNAME2 + "' from machine '" + OBJNAME1 + "'."
                End If
            Case "MMSMachineInService"
                If Me.ActivityType = MMSActvityTypes.CreatedRelation Then
                    strOperation = "In service: '" + OBJNAME2 + "' for machine '" + OBJNAME1 + "'."
                Else
                    strOperation = "End of service: '" + OBJNAME2 + "' from machine '" + OBJNAME1 + "'."
                End If
            Case "MMSMachinePrograms"
                If Me.ActivityType = MMSActvityTypes.CreatedRelation Then
                    strOperation = "Relate routine: '" + OBJNAME2 + "' to machine '" + OBJNAME1 + "'."
                Else
                    strOperation = "Remove routine: '" + OBJNAME2 + "' from machine '" + OBJNAME1 + "'."
                End If
            Case "MMSUserFactory"
                ' Reversed as well: the user is OBJNAME1 and the factory OBJNAME2.
                If Me.ActivityType = MMSActvityTypes.CreatedRelation Then
                    strOperation = "Add user: '" + OBJNAME1 + "' to factory '" + OBJNAME2 + "'."
                Else
                    strOperation = "Remove user: '" + OBJNAME1 + "' from factory '" + OBJNAME2 + "'."
                End If
            Case "SPFFileComposition"
                ' Only relations whose second end is a routine (OBJDEFUID2 "MMSProgram") get text;
                ' any other file composition leaves OPERATION empty.
                If OBJDEFUID2 = "MMSProgram" Then
                    ' Falls back to the relation's first object name when the lookup below finds
                    ' nothing.
                    Dim strFileName As String = OBJNAME1
                    ' Re-reads the object with UID UID1 through the current request's query, so
                    ' the local file name can be shown instead of the object name.
                    Dim objFiles As SPF.Server.Schema.Collections.IObjectDictionary = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.RunByUID(UID1)
                    ' Cast to ICollection to read the count; if several objects come back, only
                    ' the first is used.
                    If CType(objFiles, ICollection).Count > 0 Then
                        ' Takes the display value of SPFLocalFileName on the ISPFFile interface;
                        ' e.g. "main.nc" replaces the object name in the sentence.
                        strFileName = objFiles.Item(0).Interfaces("ISPFFile").Properties("SPFLocalFileName").ToDisplayValue
                    End If
                    If Me.ActivityType = MMSActvityTypes.CreatedRelation Then
                        strOperation = "Upload routine file: '" + strFileName + "' for routine '" + OBJNAME2 + "'."
                    ElseIf Me.ActivityType = MMSActvityTypes.TerminatedRelation Then
                        strOperation = "Remove routine file: '" + strFileName + "' from routine '" + OBJNAME2 + "'."
                    End If
                End If
            ' Unknown definitions show both names plus their display names from
            ' GetOBJDEFUIDDisplay, e.g. "Create relationship: 'A' and 'B' (<display1> and
            ' <display2>)".
            Case Else
                If Me.ActivityType = MMSActvityTypes.CreatedRelation Then
                    strOperation = "Create relationship: '" + OBJNAME1 + "' and '" + OBJNAME2 + "' (" + GetOBJDEFUIDDisplay(Me.OBJDEFUID1) + " and " + GetOBJDEFUIDDisplay(Me.OBJDEFUID2) + ")"
                Else
                    strOperation = "Delete relationship: '" + OBJNAME1 + "' and '" + OBJNAME2 + "' (" + GetOBJDEFUIDDisplay(Me.OBJDEFUID1) + " and " + GetOBJDEFUIDDisplay(Me.OBJDEFUID2) + ")"
                End If
        End Select
        ' The USER and DATE pair follows the same type test as the sentence, so a terminated entry
        ' reports who ended the relation and when.
        If Me.ActivityType = MMSActvityTypes.CreatedRelation Then
            SerializeAttribute("USER", CREATIONUSER)
            SerializeAttribute("DATE", CREATIONDATE)
        Else
            SerializeAttribute("USER", TERMINATIONUSER)
            SerializeAttribute("DATE", TERMINATIONDATE)
        End If
        ' Written for every type, even when no case set the text and it is still empty.
        SerializeAttribute("OPERATION", strOperation)
    End Sub

    ''' <summary>
    ''' Reads by position; columns 0 to 11 must arrive in this order.
    ''' </summary>
    Public Overrides Sub ConvertFromDataRow(ByVal pobjRow As DataRow)
        Me.OBJUID = GetDataRowItem(pobjRow, 0)
        Me.UID1 = GetDataRowItem(pobjRow, 1)
        Me.UID2 = GetDataRowItem(pobjRow, 2)
        Me.DEFUID = GetDataRowItem(pobjRow, 3)
        Me.CREATIONDATE = GetDataRowItem(pobjRow, 4)
        Me.TERMINATIONDATE = GetDataRowItem(pobjRow, 5)
        Me.OBJNAME1 = GetDataRowItem(pobjRow, 6)
        Me.OBJDEFUID1 = GetDataRowItem(pobjRow, 7)
        Me.OBJNAME2 = GetDataRowItem(pobjRow, 8)
        Me.OBJDEFUID2 = GetDataRowItem(pobjRow, 9)
        Me.CREATIONUSER = GetDataRowItem(pobjRow, 10)
        Me.TERMINATIONUSER = GetDataRowItem(pobjRow, 11)
    End Sub

    ''' <summary>
    ''' Identifies an entry by both related UIDs plus the acting user and date; DEFUID and OBJUID
    ''' are not part of it, so two relation kinds between the same pair, made by the same user at
    ''' the same date, share a key.
    ''' </summary>
    Public Overrides Function GetKey() As String
        If Me.ActivityType = MMSActvityTypes.CreatedRelation Then
            Return MyBase.GetKey() + Me.UID1 + Me.UID2 + Me.CREATIONUSER + Me.CREATIONDATE
        Else
            Return MyBase.GetKey() + Me.UID1 + Me.UID2 + Me.TERMINATIONUSER + Me.TERMINATIONDATE
        End If
    End Function
End Class
End Namespace
