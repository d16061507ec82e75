' Builds a document-tree reply listing the tree-loading methods available to the login user.
' OnHandlerBody loads the client methods configured for that user in the current configuration and
' keeps only those whose ISPFMethod SPFArgument3 display value is "LoadTree", storing them in
' mobjMethods. OnSerialize then writes a Reply/TreeNodes XML document with one TreeNode per kept
' method. Each node's content depends on SPFArgument1: document class members, accessible
' factories, or filtered products marked with a has-child flag. OnSerialize reads mobjMethods,
' which is only created in OnHandlerBody, so it relies on that method running first.
Imports SPF.Server

Public Class MMSGetDocTreeData
    Inherits SPF.Server.APIs.MMSGetProductsFiltered

    ''' <summary>
    ''' Carries the filtered methods from OnHandlerBody to OnSerialize; it stays Nothing until
    ''' OnHandlerBody runs.
    ''' </summary>
    Private mobjMethods As Schema.Collections.IObjectDictionary = Nothing

    Protected Overrides Sub OnDeSerialize()
        MyBase.OnDeSerialize()

        Me.SerializeAs = "IObject"
    End Sub

    Protected Overrides Sub OnHandlerBody()
        ' A fresh dictionary on each call means a user with no configured methods ends up with an
        ' empty set, and the trace line logs a count of 0.
        mobjMethods = New Schema.Collections.ObjectDictionary
        Dim objMMSDBQueryUtilities As Utilities.MMSDBQueryUtilities = New Utilities.MMSDBQueryUtilities
        Dim objClientMMSMethodsForLoginUser As Schema.Collections.IObjectDictionary = objMMSDBQueryUtilities.GetMMSClientMethodsForUserInConfig(Context.SPFRequestContext.Instance.LoginUser.UID, Context.SPFApplicationContext.Instance.ConfigurationTop.UID)
        If objClientMMSMethodsForLoginUser IsNot Nothing Then
            Dim mobjEnumerator As Schema.Collections.IObjectEnumerator = objClientMMSMethodsForLoginUser.GetEnumerator
            Do While (mobjEnumerator.MoveNext)
                ' The property is checked for Nothing before ToDisplayValue, so methods without an
                ' SPFArgument3 value are skipped instead of failing.
                If (mobjEnumerator.Value.Interfaces.Item("ISPFMethod").Properties.Item("SPFArgument3") IsNot Nothing AndAlso mobjEnumerator.Value.Interfaces.Item("ISPFMethod").Properties.Item("SPFArgument3").ToDisplayValue = "LoadTree") Then
                    mobjMethods.Add(mobjEnumerator.Value)
                End If
            Loop
            mobjEnumerator = Nothing
        End If

        SPF.Diagnostics.Tracing.Info(SPF.Diagnostics.TracingTypes.SQADebug, "Accessible methods for LoadTree, count = " & CStr(mobjMethods.Count))
    End Sub

    Protected Overrides Sub OnSerialize()
        Dim objTreeNodes As Xml.XmlNode
        ' The Reply root holds a single TreeNodes element, and each method kept in OnHandlerBody
        ' adds one TreeNode under it.
        Dim objTreeRoot As Xml.XmlNode = Context.SPFRequestContext.Instance.Response.AppendChild(Context.SPFRequestContext.Instance.Response.CreateElement("Reply"))
        objTreeNodes = objTreeRoot.AppendChild(Context.SPFRequestContext.Instance.Response.CreateElement("TreeNodes"))

        Dim mobjEnumerator As Schema.Collections.IObjectEnumerator = mobjMethods.GetEnumerator
        Do While (mobjEnumerator.MoveNext)
            Dim objISPFMethod As Schema.Interface.Generated.ISPFMethod = mobjEnumerator.Value.ToInterface("ISPFMethod")

            Dim objTreeNode As System.Xml.XmlNode = objTreeNodes.AppendChild(Context.SPFRequestContext.Instance.Response.CreateElement("TreeNode"))
            objTreeNode.InnerText = objISPFMethod.SPFArgument3
            Dim objTypeAttriute As Xml.XmlAttribute = Context.SPFRequestContext.Instance.Response.CreateAttribute("Type")
            ' The Type attribute copies SPFArgument1, the same value the branches below use to
            ' choose the node's content.
            objTypeAttriute.InnerText = objISPFMethod.SPFArgument1
            objTreeNode.Attributes.SetNamedItem(objTypeAttriute)

            ' An SPFArgument1 value not matched here leaves a TreeNode that has only its text and
            ' Type attribute.
            If (objISPFMethod.SPFArgument1 = "DocumentTypes") Then
                Context.SPFRequestContext.Instance.QueryRequest.AddQueryInterface("ISQDocumentClass")
                ' Only the first object returned is used, and its SPFClassMember end-2 objects are
                ' serialized; if the query finds nothing, the node stays empty.
                Dim mobjODToSerialize As Schema.Collections.IObjectDictionary = Context.SPFRequestContext.Instance.QueryRequest.RunByUID("DC_SmartQuality_Document_Category_1")

                If mobjODToSerialize.Count > 0 Then
                    Dim mobjObjectDictClassMembers As Schema.Collections.IObjectDictionary = mobjODToSerialize(0).GetEnd1Relationships.GetRels("SPFClassMember").GetEnd2s
                    ' ImportNode with deep set to True copies the serialized tree into the
                    ' response document, because XmlDocument rejects a node owned by another
                    ' document.
                    objTreeNode.AppendChild(Context.SPFRequestContext.Instance.Response.ImportNode(Context.SPFRequestContext.Instance.Serializer.Serialize(mobjObjectDictClassMembers, New Components.Core.Serialization.EFXmlSerializationWriter), True))
                End If
            ElseIf (objISPFMethod.SPFArgument1 = "Factory") Then
                Dim mobjFactoryInsEnumerator As Schema.Collections.IObjectDictionary = Utilities.MMSCommonUtilities.GetAccessibleFactoriesForLoginUser()
                objTreeNode.AppendChild(Context.SPFRequestContext.Instance.Response.ImportNode(Context.SPFRequestContext.Instance.Serializer.Serialize(mobjFactoryInsEnumerator, New Components.Core.Serialization.EFXmlSerializationWriter), True))
            ElseIf (objISPFMethod.SPFArgument1 = "Product") Then
                Dim mobjObjectDictProducts As SPF.Server.Schema.Collections.IObjectDictionary = QueryFilteredProducts()
                ' Selects the MMSAssemblyAssemblyChild relationships whose end 1 is one of the
                ' returned products; each one marks its end-1 object as having a child.
                Dim mobjRelDictProductAssemblyTosubAssemblies As SPF.Server.Schema.Collections.IRelDictionary = (mobjObjectDictProducts.GetEnd1Relationships.GetRels("MMSAssemblyAssemblyChild"))

                Dim mobjEnumerator1 As SPF.Server.Schema.Collections.IObjectEnumerator = mobjRelDictProductAssemblyTosubAssemblies.GetEnumerator
                Do While (mobjEnumerator1.MoveNext)
                    Dim IsPFRel As SPF.Server.Schema.Interface.Generated.IRel = mobjEnumerator1.Value.Interfaces.Item("IRel")
                    Dim objISPFObject As SPF.Server.Schema.Interface.Generated.IObject = IsPFRel.GetEnd1

                    ' An object without IMMSAssembly goes through the two-argument Item call. An
                    ' object that has it gets the property only if it is missing, so a parent with
                    ' several child relations is flagged once.
                    If (Not objISPFObject.Interfaces.Contains("IMMSAssembly")) Then
                        objISPFObject.Interfaces.Item("IMMSAssembly", True).DynamicProperties.Add("DynProductHasChild", "True")
                    Else
                        Dim objDynamicProperty As Schema.Model.DynamicProperty = objISPFObject.Interfaces.Item("IMMSAssembly").DynamicProperties.Item("DynProductHasChild")
                        If (objDynamicProperty Is Nothing) Then
                            objISPFObject.Interfaces.Item("IMMSAssembly").DynamicProperties.Add("DynProductHasChild", "True")
                        End If
                    End If
                Loop
                mobjEnumerator1 = Nothing
                ' Products are serialized after the marking loop so that DynProductHasChild is
                ' present in the output.
                objTreeNode.AppendChild(Context.SPFRequestContext.Instance.Response.ImportNode(Context.SPFRequestContext.Instance.Serializer.Serialize(mobjObjectDictProducts, New Components.Core.Serialization.EFXmlSerializationWriter), True))
            End If
        Loop
        mobjEnumerator = Nothing
    End Sub

End Class
