' Turns one property-value change row into an activity entry. ConvertFromDataRow copies ten
' columns by position into the fields, and Serialize derives a readable OPERATION sentence from
' the property definition name. GetKey concatenates the identifying fields into one string. USER,
' DATE and OPERATION are written only for UpdatedValueCreated; other activity types get only the
' base output.
Namespace Utilities
''' <summary>
''' Property value store class for activity of Property.
''' </summary>
Public Class MMSActivityProperty
    Inherits MMSActivityBase

    Public Property OBJNAME As String
    Public Property OBJDEFUID As String
    Public Property CREATIONDATE As String
    Public Property TERMINATIONDATE As String
    Public Property PROPERTYDEFUID As String
    Public Property STRVALUE As String
    Public Property CREATIONDATE_P As String
    Public Property TERMINATIONDATE_P As String
    Public Property CREATIONUSER As String
    Public Property TERMINATIONUSER As String

    Public Sub New(ByVal peActivityType As MMSActvityTypes)
        MyBase.New(peActivityType)
    End Sub

    Public Overrides Sub Serialize(ByVal pobjNode As System.Xml.XmlNode)
        MyBase.Serialize(pobjNode)
        Dim strOperation As String = String.Empty
        ' Picks the sentence by property definition name; e.g. PROPERTYDEFUID "Name" with STRVALUE
        ' "Line A" gives "Rename <display of OBJDEFUID> to: 'Line A'".
        Select Case Me.PROPERTYDEFUID
            Case "MMSUserIsLocked"
                ' Lower-casing makes "True" and "TRUE" count as locked; any other value, including
                ' an empty one, is reported as unlocked.
                If Me.STRVALUE.ToLower() = "true" Then
                    strOperation = "User '" + OBJNAME + "' is locked because login failures reach 5 time."
                Else
                    strOperation = "User '" + OBJNAME + "' is unlocked."
                End If
            Case "SPFPassword"
                strOperation = "Update password for user: '" + OBJNAME + "'"
            Case "MMSExceptionEndTime"
                strOperation = "End exception for " + OBJNAME
            Case "MMSInServiceEndTime"
                strOperation = "End service for " + OBJNAME
            Case "Name"
                strOperation = "Rename " + GetOBJDEFUIDDisplay(Me.OBJDEFUID) + " to: '" + Me.STRVALUE + "'"
            Case Else
                ' Any other property, e.g. PROPERTYDEFUID "Speed" with STRVALUE "10" on object
                ' "M1", gives "Update <display>: 'M1', Speed = '10'".
                strOperation = "Update " + GetOBJDEFUIDDisplay(Me.OBJDEFUID) + ": '" + OBJNAME + "', " + Me.PROPERTYDEFUID + " = '" + Me.STRVALUE + "'"
        End Select

        ' The sentence is built for every type, but it is written only here; DATE comes from
        ' CREATIONDATE_P in column 6, not from CREATIONDATE in column 2.
        If Me.ActivityType = MMSActvityTypes.UpdatedValueCreated Then
            SerializeAttribute("USER", CREATIONUSER)
            SerializeAttribute("DATE", CREATIONDATE_P)
            SerializeAttribute("OPERATION", strOperation)
        End If
    End Sub

    ''' <summary>
    ''' Reads by position, so the row must supply columns 0 to 9 in exactly this order.
    ''' </summary>
    Public Overrides Sub ConvertFromDataRow(ByVal pobjRow As DataRow)
        OBJNAME = GetDataRowItem(pobjRow, 0)
        OBJDEFUID = GetDataRowItem(pobjRow, 1)
        CREATIONDATE = GetDataRowItem(pobjRow, 2)
        TERMINATIONDATE = GetDataRowItem(pobjRow, 3)
        PROPERTYDEFUID = GetDataRowItem(pobjRow, 4)
        STRVALUE = GetDataRowItem(pobjRow, 5)
        CREATIONDATE_P = GetDataRowItem(pobjRow, 6)
        TERMINATIONDATE_P = GetDataRowItem(pobjRow, 7)
        CREATIONUSER = GetDataRowItem(pobjRow, 8)
        TERMINATIONUSER = GetDataRowItem(pobjRow, 9)
    End Sub

    ''' <summary>
    ''' Ends in creation user and date for UpdatedValueCreated and in termination user and date for
    ''' any other type, so the same value set and later ended yields two distinct keys.
    ''' </summary>
    Public Overrides Function GetKey() As String
        If Me.ActivityType = MMSActvityTypes.UpdatedValueCreated Then
            Return MyBase.GetKey() + Me.OBJDEFUID + Me.OBJNAME + Me.PROPERTYDEFUID + Me.STRVALUE + Me.CREATIONUSER + Me.CREATIONDATE_P
        Else
            Return MyBase.GetKey() + Me.OBJDEFUID + Me.OBJNAME + Me.PROPERTYDEFUID + Me.STRVALUE + Me.TERMINATIONUSER + Me.TERMINATIONDATE_P
        End If
    End Function
End Class
End Namespace
