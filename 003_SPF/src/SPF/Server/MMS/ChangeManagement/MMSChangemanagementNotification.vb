' Builds and sends change-manager e-mails and creates MMS notification objects for changed product
' revisions. SendChangeManagerNotification creates a message from the
' EM_MMSChangeManagerNotification template and appends a text summary of impacted items from
' BuildImpactedItemsString. It then hands the message to SendNotification, which resolves the
' MMSChangeManager role to its users through MMSRoleUsers relationships. HasChangeImapctedItems
' finds the previous revision in the configuration and expands it with the impact graph definition
' to decide whether there is anything to report. All queries go through the shared
' SPFRequestContext QueryRequest, so criteria are added immediately before each run call.
Imports SPF.Diagnostics
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Namespace SPF.Server.MMS.ChangeManagement

    Public Class MMSChangemanagementNotification

#Region "Public Methods"

        ''' <summary>
        ''' Failures here, including a missing role, are traced and swallowed, so callers get no
        ''' signal that no mail went out.
        ''' </summary>
        Public Sub SendNotification(ByVal pstrMMSRoleName As String, ByVal pobjEmail As ISPFEmail)
            Try
                Dim objMMSRole As IObject = Nothing
                'Find the MMS Role object
                SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSRole")
                SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSChangeManagementRole")
                SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "Name", pstrMMSRoleName)
                Dim objResults As SPF.Server.Schema.Collections.IObjectDictionary = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery

                ' If several roles share the name, only the first result is used; zero results
                ' leave the role Nothing and raise the exception below.
                If objResults.Count > 0 Then
                    objMMSRole = objResults.Item(0)
                End If
                If objMMSRole Is Nothing Then
                    Throw New Exception("MMS Role is not found, role name: " & pstrMMSRoleName)
                End If

                'Find the related MMS Role Users
                Dim objRelatedUsers As SPF.Server.Schema.Collections.IObjectDictionary = objMMSRole.GetEnd1Relationships.
                            GetRels("MMSRoleUsers").GetEnd2s

                'Send email notice to Change Manager
                Dim objEmailServer As ISPFEmailServer = SPF.Server.Context.SPFRequestContext.Instance.EmailServer
                ' Each user related through MMSRoleUsers gets a separate SendEmail call with the
                ' same message object.
                For Each objLoginUser As IObject In objRelatedUsers
                    Dim objEmailLoginUser As ISPFLoginUser = objLoginUser.Interfaces("ISPFLoginUser")
                    ' Users with a null or empty address are skipped rather than failing the loop.
                    If Not String.IsNullOrEmpty(objEmailLoginUser.SPFEmailAddress) Then
                        objEmailServer.SendEmail(objEmailLoginUser.SPFEmailAddress, pobjEmail)
                    End If
                Next

            Catch ex As Exception
                Tracing.Error(TracingTypes.Framework, ex)
            End Try

        End Sub

        Public Sub SendChangeManagerNotification(ByVal pobjImpactedItem As StructuredObject, ByVal pobjCurrentItem As IObject)

            Dim objEmail As ISPFEmail = Nothing
            Dim objEmailDefinition As ISPFEmailDef = Nothing

            Dim objEmailServer As ISPFEmailServer = SPF.Server.Context.SPFRequestContext.Instance.EmailServer
            ' With no e-mail server configured the notification is dropped silently.
            If objEmailServer Is Nothing Then
                Return
            Else
                'Create a new email and get the email template by its UID
                objEmail = objEmailServer.NewMessage(True)
                Dim objEmailTemplDict As SPF.Server.Schema.Collections.IObjectDictionary = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.RunByUID("EM_MMSChangeManagerNotification")
                ' Count is converted to Boolean here, so any non-zero count takes the first
                ' template returned for that UID.
                If objEmailTemplDict.Count Then
                    Dim objEmailTemplate As IObject = objEmailTemplDict.Item(0)
                    objEmailDefinition = objEmailTemplate.Interfaces("ISPFEmailDef")
                End If
            End If

            ' Either a message the server could not create or a missing template ends the call
            ' before anything is sent.
            If objEmail Is Nothing OrElse objEmailDefinition Is Nothing Then
                Return
            End If

            'Build the email notification body
            objEmail.SPFSubject = objEmailDefinition.SPFSubjectText
            If pobjImpactedItem IsNot Nothing Then
                ' The impacted-items text starts with two blank lines, which separate it from the
                ' template body.
                objEmail.SPFBody = objEmailDefinition.SPFBodyText & BuildImpactedItemsString(pobjImpactedItem, pobjCurrentItem)
            Else
                objEmail.SPFBody = objEmailDefinition.SPFBodyText
            End If

            'Send email notice to Change Manager
            SendNotification("MMSChangeManager", objEmail)

        End Sub

        ''' <summary>
        ''' Returns Nothing when there is no previous revision or when the expanded previous
        ''' revision has no children; otherwise it returns that expanded structure for use as the
        ''' impacted item.
        ''' </summary>
        Public Function HasChangeImapctedItems(pobjProductRevision As IObject) As StructuredObject
            Dim pobjImpactedItem As StructuredObject = Nothing
            'Prepare the needed object for calling Expand Graph
            Dim pobjCurrentAsBuiltRev As ISPFDocumentRevision = DirectCast(pobjProductRevision.ToInterface("ISPFDocumentRevision"), ISPFDocumentRevision)
            'Check whether has previous revis and its impacted items changed
            Dim objOldRevision As ISPFDocumentRevision = Utilities.DocMgmtUtilities.GetPreviousRevisionInConfig(pobjCurrentAsBuiltRev, False)

            If objOldRevision IsNot Nothing Then
                Dim objImpactedItems As StructuredObjectCollection = GetPreviousRevisionImpactedItems(objOldRevision)

                ' The first item of the expansion result is treated as the previous revision's
                ' root, whose children are the impacted items.
                Dim pobjOldAsBuildStructObj As StructuredObject = objImpactedItems.Item(0)
                If pobjOldAsBuildStructObj.Children.Count > 0 Then
                    pobjImpactedItem = pobjOldAsBuildStructObj
                End If


            End If
            Return pobjImpactedItem

        End Function

        ''' <summary>
        ''' Runs in its own transaction; errors are traced and the transaction rolled back, but the
        ''' exception is not rethrown.
        ''' </summary>
        Public Sub CreateMMSNotification(ByVal pobjCurrentItem As IObject)
            Try
                SPF.Server.Context.SPFRequestContext.Instance.Transaction.Begin()

                Dim mobjContainer As New SPF.Server.Schema.Collections.ContainerDictionary
                'Create MMS Notification
                Dim pstrGrouPrdNumber As String = String.Empty
                ' For an item named "Bracket" the notification is named "CAD model changed for
                ' Bracket".
                Dim pstrName As String = "CAD model changed for " & pobjCurrentItem.Name
                ' A fresh GUID string is supplied as the identifier, so each call creates a new
                ' notification object.
                Dim pobjMMSNotification As SPF.Server.Schema.Interface.Generated.IObject = mobjContainer.CreateObject("MMSInfoNotify", pstrName, "", "", Guid.NewGuid.ToString)
                ' FinishCreate must run before Commit so the object is completed inside the
                ' transaction.
                pobjMMSNotification.GetClassDefinition.FinishCreate(pobjMMSNotification)

                SPF.Server.Context.SPFRequestContext.Instance.Transaction.Commit()
            Catch ex As Exception

                Tracing.Error(TracingTypes.Framework, ex)
                If SPF.Server.Context.SPFRequestContext.Instance.Transaction.InTransaction Then SPF.Server.Context.SPFRequestContext.Instance.Transaction.Rollback()

            End Try
        End Sub
        Public Function GetPreviousRevisionImpactedItems(ByVal pobjPreviousRev As ISPFDocumentRevision) As StructuredObjectCollection
            'Method to call the Expand graph definition to retrieve the Impacted Items for the previous revision
            'pobjPreviousRev: previous revision
            Dim mobjPreviousImpactedItem As StructuredObjectCollection = Nothing

            'Prepare the needed object for calling Expand Graph
            Dim mobjImpactedItemsCollection As StructuredObjectCollection
            mobjImpactedItemsCollection = New StructuredObjectCollection

            ' The expand request takes a collection, so the single revision is wrapped in one.
            mobjImpactedItemsCollection.Add(pobjPreviousRev)

            'Call Expand Graph Defintion to retrieve the previous impaced items

            SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(mobjImpactedItemsCollection)
            ' AddObjectsToExpand above must precede this call, because the graph definition is run
            ' against the objects queued on the shared QueryRequest.
            mobjPreviousImpactedItem = SPF.Server.Context.SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew("DGD_MMSChangeManagementImpactGraph", False)

            Return mobjPreviousImpactedItem
        End Function
        ''' <summary>
        ''' Only MMSProgram and MMSInspectionPlan children are reported; other child classes are
        ''' ignored, and pobjCurrentItem is never read.
        ''' </summary>
        Public Function BuildImpactedItemsString(ByVal pobjImpactedItem As StructuredObject, ByVal pobjCurrentItem As IObject) As String
            Dim strImpactedItem As String = String.Empty
            Dim objRevObject As IObject = pobjImpactedItem.IObject

            Dim strCADItems As New System.Text.StringBuilder
            strCADItems.AppendLine("")
            strCADItems.AppendLine("")
            strCADItems.AppendLine("Part Information:")
            strCADItems.AppendLine("   Name: " & objRevObject.Name)
            ' Display values are used, so the text shows what the property would show in the
            ' client rather than raw stored values.
            strCADItems.AppendLine("   Product ID: " & objRevObject.Interfaces("IMMSExternalProductRevision").Properties("ProductID").ToDisplayValue)
            strCADItems.AppendLine("   Product Revision: " & objRevObject.Interfaces("IMMSExternalProductRevision").Properties("ProductRevisionRevision").ToDisplayValue)
            strCADItems.AppendLine("")
            strCADItems.AppendLine("This part has the following impacted items:")
            For Each objChild As StructuredObject In pobjImpactedItem.Children
                If objChild.IObject.ClassDefinitionUID = "MMSProgram" Then
                    ' Append followed by AppendLine puts the first routine on the header line:
                    ' routines R1 and R2 give "   Measurement routine: R1" and then " R2" on the
                    ' next line.
                    strCADItems.Append("   Measurement routine:")
                    For Each objRoutine As StructuredObject In objChild.Children
                        strCADItems.AppendLine(" " & objRoutine.IObject.Name)
                    Next
                    strCADItems.AppendLine("")
                ElseIf objChild.IObject.ClassDefinitionUID = "MMSInspectionPlan" Then
                    strCADItems.AppendLine("   Inspection plan: " & objChild.IObject.Name)
                    ' Feature names are appended to one line, so plan features F1 and F2 give "
                    ' Features: F1 F2"; non-feature children of the plan are skipped.
                    strCADItems.Append("       Features:")
                    For Each objChildOfPlan As StructuredObject In objChild.Children
                        If objChildOfPlan.IObject.ClassDefinitionUID = "MMSFeature" Then
                            strCADItems.Append(" " & objChildOfPlan.IObject.Name)
                        End If

                    Next
                    strCADItems.AppendLine("")
                End If
            Next

            strImpactedItem = strCADItems.ToString
            Return strImpactedItem
        End Function

#End Region

    End Class

End Namespace
