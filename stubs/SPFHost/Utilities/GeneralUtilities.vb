' Stand-in for the engineering-data server: makes new objects and relationships in the current
' request's container (from values, or from their XML).
Imports System.Xml
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Utilities

    Public NotInheritable Class GeneralUtilities

        Private Const NotYet As String = "GeneralUtilities: objects are made in the store (issue 5)"

        Private Sub New()
        End Sub

        Public Shared Function InstantiateObject(ByVal pstrClassDefUID As String, ByVal pstrName As String, ByVal pstrDescription As String, ByVal pstrDomainUID As String, ByVal pblnInstantiateRequiredItems As Boolean) As IObject
            Throw New NotImplementedException(NotYet)
        End Function

        Public Shared Function InstantiateObject(ByVal pstrClassDefUID As String, ByVal pstrName As String, ByVal pstrDescription As String, ByVal pstrDomainUID As String, ByVal pstrUID As String, ByVal pblnInstantiateRequiredItems As Boolean) As IObject
            Throw New NotImplementedException(NotYet)
        End Function

        Public Shared Function InstantiateObject(ByVal pobjNode As XmlNode) As IObject
            Throw New NotImplementedException(NotYet)
        End Function

        Public Shared Function InstantiateRelation(ByVal pstrRelDefUID As String, ByVal pobjEnd1 As IObject, ByVal pobjEnd2 As IObject, ByVal pblnInstantiateRequiredItems As Boolean) As IObject
            Throw New NotImplementedException(NotYet)
        End Function

        Public Shared Function InstantiateRelation(ByVal pobjNode As XmlNode) As IObject
            Throw New NotImplementedException(NotYet)
        End Function

    End Class

End Namespace
