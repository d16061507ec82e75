Namespace Components.Core.Serialization
    ''' <summary>
    ''' Serializes only objects that MMSCommonUtilities.IsAccessibleItem accepts.
    ''' </summary>
    Public Class MMSAccessControlSerializationWriter
        Inherits EFXmlSerializationWriter

#Region "Constructor"

        Public Sub New()
            MyBase.New()
        End Sub

#End Region

#Region "Overrides"

        'Only output object info for IMMSAccessItem objects, in not the parent Windchill item is kept
        'but the children of that Windchill item are removed since they are not Accessible items
        Protected Overrides Sub WriteStructureLevel(pobjStructure As Schema.Model.StructuredObjectCollection)
            Dim objStructuredObject As Schema.Model.StructuredObject
            Dim objItemEnumerator As IEnumerator = pobjStructure.GetEnumerator
            While objItemEnumerator.MoveNext
                objStructuredObject = CType(objItemEnumerator.Current, Schema.Model.StructuredObject)
                ' A rejected object drops its whole subtree, because recursion happens only inside
                ' this branch. The children of a kept object are each checked again.
                If Utilities.MMSCommonUtilities.IsAccessibleItem(objStructuredObject.IObject) Then
                    MyBase.WriteStartElement("obj")
                    MyBase.WriteAttribute("obid", objStructuredObject.IObject.OBID)
                    Dim objDictionaryEnumerator As IDictionaryEnumerator = objStructuredObject.Properties.GetEnumerator
                    While objDictionaryEnumerator.MoveNext
                        MyBase.WriteAttribute(CType(objDictionaryEnumerator.Key, String), CType(objDictionaryEnumerator.Value, String))
                    End While
                    If objStructuredObject.Children.Count > 0 Then
                        Me.WriteStructureLevel(objStructuredObject.Children)
                    End If

                    MyBase.WriteEndElement()
                End If
            End While

        End Sub

        ''' <summary>
        ''' Left empty so that no dynamic properties are written.
        ''' </summary>
        Protected Overrides Sub WriteDynProperties(ByRef pobjProperties As Schema.Model.DynamicCollection, ByVal e As EFSerializerEventArgs)
            'Do nothing, we dont want any properties on Access Control link
        End Sub

#End Region

    End Class

End Namespace
