' Stand-in for the engineering-data server: the unique key of an object. A class def's unique key
' definition (attribute UniqueKey of its ClassDef in a schema file, the SPFUniqueKeyDef of
' ISPFClassDefExt on the class def item) names property defs joined by "+"; the key is the class def
' UID followed by the values of those properties, each after "_" (an unset one as empty text). The
' store keeps it in the UNIQUEKEY column of the object's OBJ row, written at each create and update.
Imports SPF.Server.Schema.Model

Namespace SPF.Server.Schema.Interface.Default

    Partial Public Class IObjectDefault

        ''' <summary>The unique key of the object as its class def's unique key definition builds it; Nothing when the class def has none.</summary>
        Public Function GetUniqueKey() As String
            Dim lobjClassDef As ClassDefInfo = SchemaDefinitions.ClassDef(ClassDefinitionUID)
            If lobjClassDef Is Nothing OrElse String.IsNullOrEmpty(lobjClassDef.UniqueKeyDef) Then Return Nothing
            Dim lobjKey As New System.Text.StringBuilder(ClassDefinitionUID)
            For Each lstrPropertyDefUID As String In lobjClassDef.UniqueKeyDef.Split("+"c)
                Dim lobjProperty As IProperty = Properties.Item(lstrPropertyDefUID.Trim(), False)
                lobjKey.Append("_").Append(If(lobjProperty Is Nothing, Nothing, SchemaDefinitions.ToText(lobjProperty.Value)))
            Next
            Return lobjKey.ToString()
        End Function

    End Class

End Namespace
