' Activity-log entries are built from data rows and written out as XML elements. The base class
' holds the activity kind and uses it to find the timestamp for sorting, by casting itself to the
' subclass for that kind. It also creates the output element and turns row columns into strings.
' The object subclass covers objects that were created or deleted: it fills its fields from a row
' by column position and writes USER, DATE and OPERATION attributes. Serialize must run on the
' base first, because SerializeAttribute writes only onto the element that the base creates.
Imports System.Xml
Imports SPF.Server.Schema.Interface.Generated

Namespace Utilities

''' <summary>
''' Base class for creating the different derived types
''' </summary>
''' <remarks></remarks>
Public Class MMSActivityBase
    Implements IMMSActivityBase
    ''' <summary>
    ''' Backing field for ActivityType; the constructor sets it through the property, and GetKey
    ''' reads it directly.
    ''' </summary>
    Private meMMSActivityType As MMSActvityTypes

    Public Property ActivityType As MMSActvityTypes Implements IMMSActivityBase.ActivityType
        Get
            Return meMMSActivityType
        End Get
        Set(value As MMSActvityTypes)
            meMMSActivityType = value
        End Set
    End Property

    Public Sub New(ByVal peActivityType As MMSActvityTypes)
        ActivityType = peActivityType
    End Sub


    ''' <summary>
    ''' Get the date/time for sorting
    ''' </summary>
    Public Function GetDateTime() As String Implements IMMSActivityBase.GetDateTime
        ' Stays empty when the kind matches none of the branches below, so such entries sort with
        ' an empty timestamp.
        Dim strDateTime As String = String.Empty

        ' Each branch casts Me to the subclass that matches the kind, so an instance built with a
        ' kind from another class makes CType throw InvalidCastException.
        If ActivityType = MMSActvityTypes.CreatedObject Or ActivityType = MMSActvityTypes.TerminatedObject Then
            Dim objThis As MMSActivityObject = CType(Me, MMSActivityObject)
            ' A created kind yields the creation date and a terminated kind yields the termination
            ' date; the values are strings, so any sort on them compares text.
            If ActivityType = MMSActvityTypes.CreatedObject Then strDateTime = objThis.CREATIONDATE Else strDateTime = objThis.TERMINATIONDATE
        ElseIf ActivityType = MMSActvityTypes.CreatedRelation Or ActivityType = MMSActvityTypes.TerminatedRelation Then
            Dim objThis As MMSActivityRelation = CType(Me, MMSActivityRelation)
            If ActivityType = MMSActvityTypes.CreatedRelation Then strDateTime = objThis.CREATIONDATE Else strDateTime = objThis.TERMINATIONDATE
        ElseIf ActivityType = MMSActvityTypes.UpdatedValueCreated Or ActivityType = MMSActvityTypes.UpdatedValueTerminated Then
            Dim objThis As MMSActivityProperty = CType(Me, MMSActivityProperty)
            If ActivityType = MMSActvityTypes.UpdatedValueCreated Then strDateTime = objThis.CREATIONDATE_P Else strDateTime = objThis.TERMINATIONDATE_P
        ElseIf ActivityType = MMSActvityTypes.MachineUserLogin Then
            Dim objThis As MMSActivityLogin = CType(Me, MMSActivityLogin)
            strDateTime = objThis.LoginTime
        ElseIf ActivityType = MMSActvityTypes.MachineUserLogout Then
            Dim objThis As MMSActivityLogout = CType(Me, MMSActivityLogout)
            strDateTime = objThis.LogoutTime
        ElseIf ActivityType = MMSActvityTypes.MachineStartExecute Then
            Dim objThis As MMSActivityStartExecute = CType(Me, MMSActivityStartExecute)
            strDateTime = objThis.StartTime
        ElseIf ActivityType = MMSActvityTypes.MachineEndExecute Then
            Dim objThis As MMSActivityEndExecute = CType(Me, MMSActivityEndExecute)
            strDateTime = objThis.EndTime
        ElseIf ActivityType = MMSActvityTypes.MachineCreateReport Then
            Dim objThis As MMSActivityCreateReport = CType(Me, MMSActivityCreateReport)
            strDateTime = objThis.CREATIONDATE
        ElseIf ActivityType = MMSActvityTypes.UserLogin Then
            ' Login and logout both come from the same class, and the kind decides whether
            ' LoginTime or LogoutTime is read.
            Dim objThis As MMSActivityUserLoginLogout = CType(Me, MMSActivityUserLoginLogout)
            strDateTime = objThis.LoginTime
        ElseIf ActivityType = MMSActvityTypes.UserLogout Then
            Dim objThis As MMSActivityUserLoginLogout = CType(Me, MMSActivityUserLoginLogout)
            strDateTime = objThis.LogoutTime
        End If

        Return strDateTime
    End Function

    ''' <summary>
    ''' The base does nothing here; subclasses override it to fill their own fields from the row.
    ''' </summary>
    Public Overridable Sub ConvertFromDataRow(pobjRow As DataRow) Implements IMMSActivityBase.ConvertFromDataRow
    End Sub

    ''' <summary>
    ''' Holds the element made by the most recent Serialize call; SerializeAttribute writes nothing
    ''' while it is Nothing.
    ''' </summary>
    Private mobjActivityeNode As XmlNode = Nothing
    Public Overridable Sub Serialize(pobjNode As System.Xml.XmlNode)
        ' Each call creates a new element and appends it as the last child of pobjNode, which must
        ' belong to a document because OwnerDocument is used.
        mobjActivityeNode = pobjNode.OwnerDocument.CreateElement("MMSActivity")
        pobjNode.AppendChild(mobjActivityeNode)
    End Sub

    Protected Sub SerializeAttribute(pstrAttribute As String, pstrValue As String)
        If Not mobjActivityeNode Is Nothing Then
            Dim eAttr As XmlAttribute = mobjActivityeNode.OwnerDocument.CreateAttribute(pstrAttribute)

            ' A Nothing value is written as an empty attribute rather than leaving the attribute
            ' out.
            If String.IsNullOrEmpty(pstrValue) Then
                eAttr.InnerText = ""
            Else
                eAttr.InnerText = pstrValue
            End If

            ' SetNamedItem replaces any attribute of the same name, so writing a name twice keeps
            ' the last value.
            mobjActivityeNode.Attributes.SetNamedItem(eAttr)
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string for a column index past the end of the row and for DBNull, so short
    ''' rows leave fields empty instead of throwing; for example, index 5 on a four-column row gives
    ''' "".
    ''' </summary>
    Protected Function GetDataRowItem(pobjRow As DataRow, pintIndex As Integer) As String
        'Check to make sure we have enough columns
        If pintIndex >= pobjRow.Table.Columns.Count Then Return String.Empty
        If TypeOf pobjRow.Item(pintIndex) Is DBNull Then Return String.Empty Else Return pobjRow.Item(pintIndex).ToString
    End Function
    ''' <summary>
    ''' Maps a definition UID to the word used in operation text, and any UID not listed is returned
    ''' unchanged.
    ''' </summary>
    Protected Function GetOBJDEFUIDDisplay(pstrOBJDEFUID As String) As String
        Select Case pstrOBJDEFUID
            Case "SPFLoginUser" : Return "User"
            Case "SPFSchedulerTask" : Return "Scheduler task"
            Case "SPFPlant" : Return "Factory"
            Case "MMSSubFactory" : Return "Sub-factory"
            Case "SPFVault" : Return "Vault"
            Case "MMSCategory" : Return "Category"
            Case "MMSLoginKindRecord" : Return "Login record"
            Case "MMSMachine" : Return "Machine"
            Case "MMSProgram" : Return "Routine"
            Case "MMSBatchProgram" : Return "Batch routine"
            Case "MMSException" : Return "Exception"
            Case "MMSExecuteRecord" : Return "Execute record"
            Case "MMSInService" : Return "In service"
            Case "MMSReport" : Return "Report"
            Case "MMSFile" : Return "File"
            Case "MMSInfoNotify" : Return "Notification"
            Case Else : Return pstrOBJDEFUID
        End Select
    End Function

    ''' <summary>
    ''' The base key is only the kind name; subclasses append their own fields to tell entries
    ''' apart.
    ''' </summary>
    Public Overridable Function GetKey() As String
        Return meMMSActivityType.ToString
    End Function

End Class

''' <summary>
''' CREATE/TERMINATE OBJECT
''' </summary>
''' <remarks></remarks>
Public Class MMSActivityObject
    Inherits MMSActivityBase

#Region "Own members"

    Public Property IObject As IObject
    Public Property OBJDEFUID As String
    Public Property OBJNAME As String

    Public Property CREATIONDATE As String
    Public Property TERMINATIONDATE As String
    Public Property CREATIONUSER As String
    Public Property TERMINATIONUSER As String

#End Region

    Public Sub New(ByVal peActivityType As MMSActvityTypes)
        MyBase.New(peActivityType)
    End Sub

    ''' <summary>
    ''' Only CreatedObject is treated as a creation, and every other kind is written as a deletion.
    ''' </summary>
    Public Overrides Sub Serialize(pobjNode As XmlNode)
        MyBase.Serialize(pobjNode)

        If ActivityType = MMSActvityTypes.CreatedObject Then
            SerializeAttribute("USER", Me.CREATIONUSER)
            SerializeAttribute("DATE", Me.CREATIONDATE)
            'Operation: create 'object name'
            Dim strDescription As String = "Create " & GetOBJDEFUIDDisplay(Me.OBJDEFUID) & ": '" & Me.OBJNAME & "'"
            ' The text is replaced only when IObject is set; ConvertFromDataRow never sets it, so
            ' an entry filled from a row alone keeps the default text.
            If Not IObject Is Nothing Then
                If Me.OBJDEFUID = "MMSException" Then
                    'Exception: take content instead 'Error: content'
                    If Not IObject.Interfaces("IMMSException").Properties("MMSExceptionContent") Is Nothing Then
                        strDescription = "Error: '" & IObject.Interfaces("IMMSException").Properties("MMSExceptionContent").ToDisplayValue & "'"
                    End If
                ElseIf Me.OBJDEFUID = "MMSInService" Then
                    'In service: service 'MMSInServiceContent'
                    If Not IObject.Interfaces("IMMSInService").Properties("MMSInServiceContent") Is Nothing Then
                        strDescription = "Service: '" & IObject.Interfaces("IMMSInService").Properties("MMSInServiceContent").ToDisplayValue & "'"
                    End If
                ElseIf Me.OBJDEFUID = "MMSInfoNotify" Then
                    'Notification: content, otherwise the object name
                    If Not IObject.Interfaces("IMMSInfoNotify").Properties("MMSInfoNotifyInfoContent") Is Nothing Then
                        ' Notification content is used without a prefix; if the property is
                        ' missing, the live object's Name is used rather than OBJNAME.
                        strDescription = IObject.Interfaces("IMMSInfoNotify").Properties("MMSInfoNotifyInfoContent").ToDisplayValue
                    Else
                        strDescription = IObject.Name
                    End If
                End If
            End If
            SerializeAttribute("OPERATION", strDescription)
        Else
            ' The termination user and date are used here, matching what GetDateTime returns for
            ' TerminatedObject.
            SerializeAttribute("USER", Me.TERMINATIONUSER)
            SerializeAttribute("DATE", Me.TERMINATIONDATE)
            'Operation: delete 'object name'
            SerializeAttribute("OPERATION", "Delete " & GetOBJDEFUIDDisplay(Me.OBJDEFUID) & ": '" & Me.OBJNAME & "'")
        End If
    End Sub

    Public Overrides Sub ConvertFromDataRow(pobjRow As DataRow)
        ' Column order is 0 name, 1 definition UID, 2 creation date, 3 termination date, 4
        ' creation user and 5 termination user; any column that is missing becomes empty.
        Me.OBJNAME = GetDataRowItem(pobjRow, 0)
        Me.OBJDEFUID = GetDataRowItem(pobjRow, 1)
        Me.CREATIONDATE = GetDataRowItem(pobjRow, 2)
        Me.TERMINATIONDATE = GetDataRowItem(pobjRow, 3)
        Me.CREATIONUSER = GetDataRowItem(pobjRow, 4)
        Me.TERMINATIONUSER = GetDataRowItem(pobjRow, 5)
    End Sub

    Public Overrides Function GetKey() As String
        If ActivityType = MMSActvityTypes.CreatedObject Then
            ' The fields are joined with no separator; for example, CreatedObject with name "M1"
            ' and user "admin" gives "CreatedObjectM1admin" followed by the date text.
            Return MyBase.GetKey & OBJNAME & CREATIONUSER & CREATIONDATE
        Else
            Return MyBase.GetKey & OBJNAME & TERMINATIONUSER & TERMINATIONDATE
        End If
    End Function

End Class

End Namespace
