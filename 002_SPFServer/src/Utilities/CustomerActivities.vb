' Three classes use the shared activity base class to query activities for different scopes: one
' or more machines, one or more users, or the factory of the current configuration. Each stores
' its scope in the constructor. A Get method passes that scope and a date range to a base-class
' fetch. Serialize then writes an MMSActivities element whose attributes give the scope, keywords
' and dates, appends it to the given node, and passes it to the base Serialize. An empty scope or
' empty keyword list is written as "*".
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Xml

Imports System.Activities
Imports System.Activities.Statements

Imports SPF.Server.Activities.Primitives
Imports SPF.Server.Utilities
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Collections

Imports SPF.Server.Context
Imports SPF.Server.Schema.Query

Imports SPF.Server.Activities.Statements
Imports SPF.Server.Schema.Constants.Generated

Namespace Utilities
    ''' <summary>
    ''' Activity query scoped to a machine UID, which may also be a comma-separated list of UIDs.
    ''' </summary>
    Public Class MMSMachineActivityUtilities
        Inherits MMSActivityBaseUtilities

        Private mstrMachineUID As String
        ''' <summary>
        ''' Filled only by GetMachineActivities, so Serialize writes a resolved name only if that
        ''' method ran first.
        ''' </summary>
        Dim mstrMachineName As String

        Public Sub New(pstrMachineUID As String)
            Me.mstrMachineUID = pstrMachineUID
        End Sub

        ''' <summary>
        ''' The name is looked up before the fetch because the fetch takes both the UID and the
        ''' name. The user name is passed through as an extra filter.
        ''' </summary>
        Public Sub GetMachineActivities(pstrUserName As String, pstrActivityStartDate As String, pstrActivityEndDate As String)

            mstrMachineName = GetMachineNameByUID(Me.mstrMachineUID)

            GetActivitiesForMachine(Me.mstrMachineUID, mstrMachineName, pstrUserName, pstrActivityStartDate, pstrActivityEndDate)

        End Sub

        Public Overrides Sub Serialize(pobjNode As XmlNode)
            Dim mobjAttributeNode As XmlAttribute = Nothing

            Dim mobjActivityNode As XmlNode = pobjNode.OwnerDocument.CreateElement("MMSActivities")

            ' The attribute name follows the number of UIDs: "A1" gives Machine, "A1,B2" splits
            ' into 2 parts and gives Machines, and an empty UID gives Machines with the value "*".
            If (String.IsNullOrEmpty(Me.mstrMachineUID) OrElse Me.mstrMachineUID.Split(","c).Count > 1) Then
                mobjAttributeNode = pobjNode.OwnerDocument.CreateAttribute("Machines")

            Else
                mobjAttributeNode = pobjNode.OwnerDocument.CreateAttribute("Machine")

            End If

            If (Not String.IsNullOrEmpty(Me.mstrMachineUID)) Then

                ' Writes the resolved name, not the UID, so a list of UIDs is written as whatever
                ' the name lookup returned for the whole string.
                mobjAttributeNode.InnerText = Me.mstrMachineName
            Else
                mobjAttributeNode.InnerText = "*"
            End If
            mobjActivityNode.Attributes.SetNamedItem(mobjAttributeNode)

            mobjAttributeNode = pobjNode.OwnerDocument.CreateAttribute("ActivityKeyWords")
            If (Not String.IsNullOrEmpty(MyBase.ActivityKeyWords)) Then

                mobjAttributeNode.InnerText = MyBase.ActivityKeyWords
            Else
                mobjAttributeNode.InnerText = "*"
            End If
            mobjActivityNode.Attributes.SetNamedItem(mobjAttributeNode)

            mobjAttributeNode = pobjNode.OwnerDocument.CreateAttribute("StartDate")
            ' The dates come from the base-class properties, not from the arguments of
            ' GetMachineActivities.
            mobjAttributeNode.InnerText = MyBase.ActivityStartDate
            mobjActivityNode.Attributes.SetNamedItem(mobjAttributeNode)

            mobjAttributeNode = pobjNode.OwnerDocument.CreateAttribute("EndDate")
            mobjAttributeNode.InnerText = MyBase.ActivityEndDate
            mobjActivityNode.Attributes.SetNamedItem(mobjAttributeNode)

            ' The element is attached before the base Serialize runs, so the base works on a node
            ' that is already in the document.
            pobjNode.AppendChild(mobjActivityNode)

            MyBase.Serialize(mobjActivityNode)

        End Sub
    End Class

    ''' <summary>
    ''' Activity query scoped to a user name, or to a comma-separated list of user names.
    ''' </summary>
    Public Class MMSUserActivityUtilities
        Inherits MMSActivityBaseUtilities

        Private mstrUserName As String = String.Empty

        Public Sub New(pstrUserName As String)
            MyBase.New
            Me.mstrUserName = pstrUserName
        End Sub

        Public Sub GetUserActivities(pstrActivityStartDate As String, pstrActivityEndDate As String)

            GetActivitiesForUser(Me.mstrUserName, pstrActivityStartDate, pstrActivityEndDate)

        End Sub

        Public Overrides Sub Serialize(pobjNode As XmlNode)
            Dim mobjAttributeNode As XmlAttribute = Nothing

            Dim mobjActivityNode As XmlNode = pobjNode.OwnerDocument.CreateElement("MMSActivities")

            ' "ann" gives a User attribute, and "ann,bob" gives Users. An empty name gives Users
            ' with the value "*". Unlike the machine class, the raw string is written as the
            ' value.
            If (String.IsNullOrEmpty(Me.mstrUserName) OrElse Me.mstrUserName.Split(","c).Count > 1) Then
                mobjAttributeNode = pobjNode.OwnerDocument.CreateAttribute("Users")

            Else
                mobjAttributeNode = pobjNode.OwnerDocument.CreateAttribute("User")

            End If

            If (Not String.IsNullOrEmpty(Me.mstrUserName)) Then

                mobjAttributeNode.InnerText = Me.mstrUserName
            Else
                mobjAttributeNode.InnerText = "*"
            End If
            mobjActivityNode.Attributes.SetNamedItem(mobjAttributeNode)

            mobjAttributeNode = pobjNode.OwnerDocument.CreateAttribute("ActivityKeyWords")
            If (Not String.IsNullOrEmpty(MyBase.ActivityKeyWords)) Then

                mobjAttributeNode.InnerText = MyBase.ActivityKeyWords
            Else
                mobjAttributeNode.InnerText = "*"
            End If
            mobjActivityNode.Attributes.SetNamedItem(mobjAttributeNode)

            mobjAttributeNode = pobjNode.OwnerDocument.CreateAttribute("StartDate")
            mobjAttributeNode.InnerText = MyBase.ActivityStartDate
            mobjActivityNode.Attributes.SetNamedItem(mobjAttributeNode)

            mobjAttributeNode = pobjNode.OwnerDocument.CreateAttribute("EndDate")
            mobjAttributeNode.InnerText = MyBase.ActivityEndDate
            mobjActivityNode.Attributes.SetNamedItem(mobjAttributeNode)

            pobjNode.AppendChild(mobjActivityNode)

            MyBase.Serialize(mobjActivityNode)

        End Sub
    End Class

    ''' <summary>
    ''' Notification query for the factory of the current configuration, labelled in the output with
    ''' the requesting user's name.
    ''' </summary>
    Public Class NotificationUtilities
        Inherits MMSActivityBaseUtilities

        Private mstrUserName As String = String.Empty
        Private mstrFactoryUID As String = String.Empty

        Public Sub New()
            MyBase.New
            ' The user name is read from the request context and is used only when serializing.
            ' The fetch does not use it.
            mstrUserName = SPFRequestContext.Instance.UserName

            Dim mobjConfigItem As ISPFConfigurationItem
            mobjConfigItem = SPFRequestContext.Instance.CreateConfiguration.GetCurrentConfig

            Me.mstrFactoryUID = mobjConfigItem.UID

            ' The fallback runs when the current configuration has no UID or is the top level,
            ' because the top level is not treated as a factory.
            If (String.IsNullOrEmpty(Me.mstrFactoryUID) OrElse
                Me.mstrFactoryUID = "CF_ConfigurationTop") Then

                Dim mobjCFLevelEnum As IObjectEnumerator
                mobjCFLevelEnum = (SPFRequestContext.Instance.QueryConfiguration.Levels).GetEnumerator

                ' Each level that is not the top level overwrites the field, so the last such
                ' level wins. For example, levels Top, F1, F2 give F2. If there are no other
                ' levels, the field keeps the empty or top-level value.
                Do While mobjCFLevelEnum.MoveNext

                    If (mobjCFLevelEnum.Value.UID <> "CF_ConfigurationTop") Then
                        Me.mstrFactoryUID = mobjCFLevelEnum.Value.UID
                    End If

                Loop

                mobjCFLevelEnum = Nothing
            End If

        End Sub

        Public Sub GetNotifications(pstrStartDate As String, pstrEndDate As String)

            ' Only the factory UID and the dates reach the fetch.
            GetNotificationsForFactory(Me.mstrFactoryUID, pstrStartDate, pstrEndDate)

        End Sub

        Public Overrides Sub Serialize(pobjNode As XmlNode)
            Dim mobjAttributeNode As XmlAttribute = Nothing

            Dim mobjActivityNode As XmlNode = pobjNode.OwnerDocument.CreateElement("MMSActivities")

            ' Same rule as the user class: a comma in the request user name gives Users, and no
            ' name gives Users with the value "*".
            If (String.IsNullOrEmpty(Me.mstrUserName) OrElse Me.mstrUserName.Split(","c).Count > 1) Then
                mobjAttributeNode = pobjNode.OwnerDocument.CreateAttribute("Users")

            Else
                mobjAttributeNode = pobjNode.OwnerDocument.CreateAttribute("User")

            End If

            If (Not String.IsNullOrEmpty(Me.mstrUserName)) Then

                mobjAttributeNode.InnerText = Me.mstrUserName
            Else
                mobjAttributeNode.InnerText = "*"
            End If
            mobjActivityNode.Attributes.SetNamedItem(mobjAttributeNode)

            mobjAttributeNode = pobjNode.OwnerDocument.CreateAttribute("ActivityKeyWords")
            If (Not String.IsNullOrEmpty(MyBase.ActivityKeyWords)) Then

                mobjAttributeNode.InnerText = MyBase.ActivityKeyWords
            Else
                mobjAttributeNode.InnerText = "*"
            End If
            mobjActivityNode.Attributes.SetNamedItem(mobjAttributeNode)

            mobjAttributeNode = pobjNode.OwnerDocument.CreateAttribute("StartDate")
            mobjAttributeNode.InnerText = MyBase.ActivityStartDate
            mobjActivityNode.Attributes.SetNamedItem(mobjAttributeNode)

            mobjAttributeNode = pobjNode.OwnerDocument.CreateAttribute("EndDate")
            mobjAttributeNode.InnerText = MyBase.ActivityEndDate
            mobjActivityNode.Attributes.SetNamedItem(mobjAttributeNode)

            pobjNode.AppendChild(mobjActivityNode)

            MyBase.Serialize(mobjActivityNode)

        End Sub
    End Class
End Namespace
