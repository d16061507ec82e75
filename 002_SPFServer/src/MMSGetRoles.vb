' Lists every role found by a name query on "*" and, when asked, nests the roles each one manages
' under it. OnDeSerialize reads the request flag IncludeMangedRoles. The handler builds a
' StructuredObjectCollection from the query result, and OnSerialize writes that collection beneath
' a Reply element.
Imports System.Xml

Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities
Imports SPF.Diagnostics
Imports SPF.Server.Schema.Collections

Public Class MMSGetRoles
    Inherits ServerAPI
    Dim mobjRolesResult As StructuredObjectCollection
    Dim mstrIncludeMangedRoles As String = String.Empty

    Protected Overrides Sub OnDeSerialize()
        Dim objXMLHelper As New XMLRequestHelper()
        mstrIncludeMangedRoles = objXMLHelper.XMLSelectSingleNodeValue("IncludeMangedRoles")
    End Sub

    Protected Overrides Sub OnHandlerBody()
        'The Rolemanager provides only the role Name , so we have to add the interface IMMSRole or ISPFRole to get other needed information
        SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSRole")
        SPFRequestContext.Instance.QueryRequest.AddQueryInterface("ISPFRole")

        Dim oRes As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName("*")
        mobjRolesResult = New StructuredObjectCollection()
        mobjRolesResult.AddRange(oRes)

        'if InlcludeMangaged roles, we are going to expand managed roles.
        If mstrIncludeMangedRoles.ToUpper = "TRUE" Then
            ' Reached only when the flag, upper-cased, equals "TRUE", so "true" or "True" also
            ' enable expansion; any other value leaves the list flat.
            Dim objDBQueryUtil As New MMSDBQueryUtilities()
            For Each objStructuredObject As StructuredObject In mobjRolesResult
                ' The expansion returns UIDs of managed roles, which can include the role's own
                ' UID; that one is skipped so a role never becomes its own child.
                Dim objStringCollectionChildrenDEFUIDs As Specialized.StringCollection = objDBQueryUtil.ExpandRoleForManagedRoles(objStructuredObject.IObject.UID)
                If ((Not objStringCollectionChildrenDEFUIDs Is Nothing) AndAlso (objStringCollectionChildrenDEFUIDs.Count > 0)) Then

                    For Each strSingleChildDEFUID As String In objStringCollectionChildrenDEFUIDs
                        If strSingleChildDEFUID <> objStructuredObject.IObject.UID Then
                            ' Children are taken from the same query result, so a managed role UID
                            ' absent from it is not added. The Contains check prevents duplicates,
                            ' and the loop stops at the first UID match.
                            Dim objitem As IObjectEnumerator = oRes.GetEnumerator()
                            While objitem.MoveNext()
                                If ((objitem.Value.UID = strSingleChildDEFUID) _
                                    AndAlso (Not objStructuredObject.Children.Contains(objitem.Value))) Then
                                    objStructuredObject.Children.Add(objitem.Value)
                                    Exit While
                                End If
                            End While
                            objitem = Nothing
                        End If
                    Next
                End If
            Next
        End If

    End Sub

    Protected Overrides Sub OnSerialize()
        Dim mobjReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
        Dim PGroups As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(mobjRolesResult, New SPF.Server.Components.Core.Serialization.EFXmlSerializationWriter())
        mobjReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(PGroups, True))
    End Sub
End Class
