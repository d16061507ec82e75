Imports System.Xml
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Context
Imports SPF.Server.Components.Core
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Utilities

Namespace APIs
    ''' <summary>
    ''' Get the roles assigned to a user
    ''' </summary>
    ''' <remarks></remarks>
    Public Class MMSGetUserRoles
        Inherits ServerAPI

        ''' <summary>
        ''' Created fresh in OnHandlerBody and holds only roles that expose IMMSRole; OnSerialize
        ''' writes it as the reply body.
        ''' </summary>
        Private mcolResults As ObjectDictionary
        Private mstrUserUID As String = String.Empty

        ''' <summary>
        ''' Parse the request parameters
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDeSerialize()
            ' UserUID is the only parameter; a missing or empty value stops the request before any
            ' query runs.
            Dim reqHelper As New XMLRequestHelper()
            mstrUserUID = reqHelper.XMLSelectSingleNodeValue("UserUID")
            If String.IsNullOrEmpty(mstrUserUID) Then
                Throw New Exception("UserUID is required for this server API.")
            End If
        End Sub

        ''' <summary>
        ''' Called to do the work
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub OnHandlerBody()
            ' Created before the user lookup so that, when the user is missing, OnSerialize still
            ' has an empty dictionary to serialize.
            mcolResults = New ObjectDictionary
            ' A missing user is only a warning, not an error: the reply is sent with no roles.
            Dim targetUser As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain(mstrUserUID, "ADMIN")
            If targetUser Is Nothing Then
                Diagnostics.Tracing.Warning(Diagnostics.TracingTypes.OtherMMSDataAccessAPI, "Can't find user where UID = " & mstrUserUID)
                Return
            End If

            'Get all roles of this user
            Dim roleAssignments As IObjectDictionary = targetUser.GetEnd2Relationships.GetRels("SPFRoleAssignmentUser").GetEnd1s
            ' Two hops: the user is end 2 of SPFRoleAssignmentUser rels whose end 1 objects are
            ' role assignments, and those assignments are end 1 of SPFRoleAssignmentRole rels
            ' whose end 2 objects are the roles.
            Dim roles As IObjectDictionary = roleAssignments.GetEnd1Relationships.GetRels("SPFRoleAssignmentRole").GetEnd2s

            For Each itemRole As IObject In roles
                ' Roles without IMMSRole are left out of the reply.
                If itemRole.Interfaces.Contains("IMMSRole") Then
                    mcolResults.Add(itemRole)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Build the results
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub OnSerialize()
            Dim parentElement As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
            Dim roleData As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(mcolResults, New EFXmlSerializationWriter(False, False))
            ' ImportNode with deep = True copies the whole serialized subtree into the response
            ' document, since XmlDocument only accepts nodes it owns.
            parentElement.AppendChild(SPFRequestContext.Instance.Response.ImportNode(roleData, True))
        End Sub

    End Class
End Namespace
