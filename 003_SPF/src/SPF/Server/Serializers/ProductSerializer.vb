' Builds XML reply fragments that describe products and their component trees. SerializeProduct
' writes a Product element with part attributes and a write-access flag, then walks the child
' structured objects recursively. Objects of class "MMSFile" become File elements, and all other
' objects become Part elements. Part attributes come from the object's ISPFDocumentMaster
' interface, with ID and Revision taken from one of its latest revisions.
' SerializeStructruedObjects hands its work to the request context serializer, while
' SerializeFlatParts lists only "SPFDesignDocMaster" objects under a single Parts element.
Imports SPF.Server
Imports SPF.Server.Context
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Components.Core.Serialization
Imports System.Xml

Namespace SPF.Server.Serializers
    Public Class ProductSerializer

        Public Sub SerializeProduct(ByVal pnodReply As XmlNode, _
                                    ByVal pobjProduct As StructuredObject)
            Dim lnodProduct As XmlNode = pnodReply.OwnerDocument.CreateElement("Product")

            SerializePartAttributes(pobjProduct.IObject, lnodProduct)
            SerializeWriteAccessAttributes(pobjProduct.IObject, lnodProduct)
            pnodReply.AppendChild(lnodProduct)

            ' SerializeSubComponents does nothing on an empty collection, so this guard only skips
            ' a call that would have no effect.
            If(pobjProduct.Children.Count > 0) Then _
                SerializeSubComponents(pobjProduct.Children, lnodProduct)

        End Sub

        Private Sub SerializeSubComponents(ByVal pobjSubComponents As StructuredObjectCollection, _
                                           ByVal lnodProd As XmlNode)
            ' Each child is appended before its own children are serialized, so the XML nesting
            ' mirrors the object tree. Recursion depth equals tree depth.
            For Each lobjSubComponent As StructuredObject In pobjSubComponents

                Dim lnodPart As XmlNode = Nothing

                ' File elements get only a Name attribute, so file objects are never read through
                ' ISPFDocumentMaster.
                If(lobjSubComponent.IObject.ClassDefinitionUID = "MMSFile") Then
                    lnodPart = lnodProd.OwnerDocument.CreateElement("File")
                    SerializeFileAttributes(lobjSubComponent.IObject, lnodPart)
                Else
                    lnodPart = lnodProd.OwnerDocument.CreateElement("Part")
                    SerializePartAttributes(lobjSubComponent.IObject, lnodPart)
                End If

                lnodProd.AppendChild(lnodPart)

                SerializeSubComponents(lobjSubComponent.Children, lnodPart)
            Next
        End Sub

        Private Sub SerializeFileAttributes(ByVal pobjFile As Schema.Interface.Generated.IObject, ByVal pnodPart As XmlNode)
            Dim lattName As XmlAttribute = pnodPart.OwnerDocument.CreateAttribute("Name")
            lattName.InnerText = pobjFile.Name
            pnodPart.Attributes.SetNamedItem(lattName)
        End Sub

        Private Sub SerializePartAttributes(ByVal pobjPart As Schema.Interface.Generated.IObject, ByVal pnodPart As XmlNode)
            Dim lobjMasterInterface As Schema.Interface.Generated.ISPFDocumentMaster
            ' Every object passed here is read through this interface. Its UID also becomes the
            ' MasterUID attribute below.
            lobjMasterInterface = pobjPart.Interfaces("ISPFDocumentMaster")
            Dim lobjRevision As Schema.Interface.Generated.IObject = Nothing
            Dim lcolRevisions As Schema.Collections.IObjectDictionary
            Dim lpropId As IProperty
            Dim lpropRevision As IProperty

            lcolRevisions = lobjMasterInterface.GetLatestRevisions
            ' The order left by this sort decides which revision is kept, because the loop below
            ' keeps only the final entry. For example, if the sort leaves revisions A, B and C in
            ' that order, C supplies ID and Revision.
            lcolRevisions.Sort("IMMSExternalProductRevision", "ProductRevisionRevision")

            Dim lenuRevisions As Schema.Collections.IObjectEnumerator = lcolRevisions.GetEnumerator
            ' This loop reads every entry and keeps the last one. With no latest revisions,
            ' lobjRevision stays Nothing and the ID and Revision attributes are left out, while
            ' Name, CreationDate and MasterUID are still written.
            While lenuRevisions.MoveNext
                lobjRevision = lenuRevisions.Value
            End While
            lenuRevisions = Nothing

            If(lobjRevision IsNot Nothing) Then
                lpropId = lobjRevision.Interfaces("IMMSExternalProductRevision").Properties("ProductID")
                lpropRevision = lobjRevision.Interfaces("IMMSExternalProductRevision").Properties("ProductRevisionRevision")

                Dim lattID As XmlAttribute = pnodPart.OwnerDocument.CreateAttribute("ID")
                lattID.InnerText = lpropId.ToDisplayValue()
                pnodPart.Attributes.SetNamedItem(lattID)

                Dim lattRev As XmlAttribute = pnodPart.OwnerDocument.CreateAttribute("Revision")
                lattRev.InnerText = lpropRevision.ToDisplayValue()
                pnodPart.Attributes.SetNamedItem(lattRev)
            End If

            Dim lattName As XmlAttribute = pnodPart.OwnerDocument.CreateAttribute("Name")
            lattName.InnerText = pobjPart.Name
            pnodPart.Attributes.SetNamedItem(lattName)

            Dim lattCreationDate As XmlAttribute = pnodPart.OwnerDocument.CreateAttribute("CreationDate")
            lattCreationDate.InnerText = pobjPart.CreationDate.ToString()
            pnodPart.Attributes.SetNamedItem(lattCreationDate)

            Dim lattMasterID As XmlAttribute = pnodPart.OwnerDocument.CreateAttribute("MasterUID")
            lattMasterID.InnerText = lobjMasterInterface.UID
            pnodPart.Attributes.SetNamedItem(lattMasterID)
        End Sub

        ''' <summary>
        ''' The attribute text is always "True", whatever pobjPart holds.
        ''' </summary>
        Private Sub SerializeWriteAccessAttributes(ByVal pobjPart As Schema.Interface.Generated.IObject, ByVal pnodPart As XmlNode)
            'Get write access
            Dim lbooWriteAccess As Boolean = True
            Dim lattWriteAccess As XmlAttribute = pnodPart.OwnerDocument.CreateAttribute("WriteAccess")
            lattWriteAccess.InnerText = lbooWriteAccess.ToString
            pnodPart.Attributes.SetNamedItem(lattWriteAccess)
        End Sub

        Public Sub SerializeStructruedObjects(ByVal pnodReply As XmlNode, _
                                              ByVal pobjStructObjects As StructuredObjectCollection)
            Dim lnodStructObjects As XmlElement
            ' ImportNode with deep set to True copies the element and its descendants into the
            ' reply's document. AppendChild accepts only nodes owned by the reply's document.
            lnodStructObjects = SPFRequestContext.Instance.Serializer.Serialize(pobjStructObjects, New ExpandGraphSerializationWriter)

            pnodReply.AppendChild(pnodReply.OwnerDocument.ImportNode(lnodStructObjects, True))
        End Sub

        Public Sub SerializeFlatParts(ByVal pnodReply As XmlNode, _
                                      ByVal pobjParts As Schema.Collections.IObjectDictionary)
            ' AppendChild returns the appended node, so lnodParts refers to the element already in
            ' the reply. The Parts element is written even when no entry matches.
            Dim lnodParts As XmlNode = pnodReply.AppendChild(pnodReply.OwnerDocument.CreateElement("Parts"))
            Dim lenuParts As Schema.Collections.IObjectEnumerator = pobjParts.GetEnumerator
            While lenuParts.MoveNext
                Dim lobjPart As Schema.Interface.Generated.IObject = lenuParts.Value
                ' Objects of any other class are skipped, so the list stays flat and contains only
                ' design document masters, never their children.
                If(lobjPart.ClassDefinitionUID = "SPFDesignDocMaster") Then
                    Dim lnodPart As XmlNode = pnodReply.OwnerDocument.CreateElement("Part")
                    SerializePartAttributes(lobjPart, lnodPart)
                    lnodParts.AppendChild(lnodPart)
                End If
            End While
            lenuParts = Nothing
        End Sub
    End Class
End Namespace
