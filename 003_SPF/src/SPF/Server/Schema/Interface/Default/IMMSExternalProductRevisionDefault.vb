' Server behaviour for external product revisions: a uniqueness check before creation and handling
' of product changes. OnCreatingValidation asks UniqueKeyUtilities about the revision's unique key
' and cancels creation with a message when it is already used. HandleProductChanges first sends
' the change-manager e-mail, then creates an MMS notification object. Both steps go through one
' MMSChangemanagementNotification instance that is created on first use and reused.
Imports SPF.Diagnostics
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities
Imports SPF.Server.MMS.ChangeManagement

Namespace SPF.Server.Schema.Interface.Default


    Public Class IMMSExternalProductRevisionDefault
        Inherits SPF.Server.Schema.Interface.Generated.IMMSExternalProductRevisionBase

        'MMSChangemanagementNotification class has handling of sending change manager notication and
        'creating MMS notification.
        Private mobjNotificationUtil As MMSChangemanagementNotification = Nothing

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub

#Region "Overrides"

        Public Overrides Sub OnCreatingValidation(e As CancelEventArgs)
            Dim strUniqueKey As String = DirectCast(Interfaces("IObject"), IObjectDefault).GetUniqueKey
            Tracing.Info(TracingTypes.Framework, "Checking uniqueness for unique key: '" & strUniqueKey & ", UID: '" & UID & "'")
            ' Status 0 means unique; 1 means another process created the same key; any other
            ' non-zero value means the key already exists in the database.
            Dim intUniqueKeyStatus As Integer = UniqueKeyUtilities.IsUniqueKeyUnique(strUniqueKey, Me)
            ' The Integer is converted to Boolean, so any non-zero status takes the rejection
            ' branch.
            If intUniqueKeyStatus Then

                Dim strErrorMsg As String = String.Empty
                If intUniqueKeyStatus = 1 Then
                    strErrorMsg = String.Format("Unique Key is not unique for Product Revision {0}, another revision with same number {1} has been created by another process", Name, ProductRevisionRevision)
                Else
                    strErrorMsg = String.Format("Unique Key is not unique for Product Revision {0}, another revision with same number {1} exists in the database", Name, ProductRevisionRevision)
                End If
                ' Cancelling here stops the creation, and the message is what the caller reports.
                e.Cancel = True
                e.CancelMessage = strErrorMsg
                Tracing.Warning(TracingTypes.Framework, strErrorMsg)
            Else
                Tracing.Info(TracingTypes.Framework, "Unique key: " & strUniqueKey & " is unique in database")
            End If

        End Sub

        Public Overrides Sub HandleProductChanges(ByVal pobjImpactedItem As SPF.Server.Schema.Model.StructuredObject)

            'Send Change Manager notice and create MMS notification
            SendEmailNotificationForChange(pobjImpactedItem)
            ' Runs after the e-mail step; failures inside SendNotification are traced there, so
            ' they do not stop this call.
            CreateMMSNotificationForChange(pobjImpactedItem)

        End Sub

        Public Overrides Sub SendEmailNotificationForChange(ByVal pobjImpactedItem As SPF.Server.Schema.Model.StructuredObject)
            If mobjNotificationUtil Is Nothing Then
                mobjNotificationUtil = New MMSChangemanagementNotification()
            End If
            ' The revision itself is passed as the current item.
            mobjNotificationUtil.SendChangeManagerNotification(pobjImpactedItem, Me)
        End Sub

        Public Overrides Sub CreateMMSNotificationForChange(ByVal pobjImpactedItem As SPF.Server.Schema.Model.StructuredObject)
            If mobjNotificationUtil Is Nothing Then
                mobjNotificationUtil = New MMSChangemanagementNotification()
            End If
            ' The impacted item argument is not used; the notification is named from this
            ' revision.
            mobjNotificationUtil.CreateMMSNotification(Me)
        End Sub
#End Region

    End Class


End Namespace
