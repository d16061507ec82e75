' Stand-in for the engineering-data server: the relationships of an object, by rel def.
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Schema.Collections

    Public Interface IRelDictionary
        Inherits IObjectDictionary
        Shadows Default ReadOnly Property Item(ByVal pintIndex As Integer) As IRel
        Function GetRels(ByVal pstrRelDefUID As String) As IRelDictionary
        Function GetRels(ByVal pstrRelDefUID As String, ByVal pblnCacheOnly As Boolean) As IRelDictionary
        Function GetRel(ByVal pstrRelDefUID As String) As IRel
        Function GetRel(ByVal pstrRelDefUID As String, ByVal pblnCacheOnly As Boolean) As IRel
        Function GetEnd1s() As IObjectDictionary
        Function GetEnd2s() As IObjectDictionary
        Function Union(ByVal pcolRels As IRelDictionary) As IRelDictionary
    End Interface

    Public Class RelDictionary
        Inherits ObjectDictionary
        Implements IRelDictionary

        Public Sub New()
        End Sub

        Public Sub New(ByVal pcolRels As IEnumerable)
            MyBase.New(pcolRels)
        End Sub

        Default Public Shadows ReadOnly Property Item(ByVal pintIndex As Integer) As IRel Implements IRelDictionary.Item
            Get
                Return DirectCast(MyBase.Item(pintIndex), IRel)
            End Get
        End Property

        Public Function GetRels(ByVal pstrRelDefUID As String) As IRelDictionary Implements IRelDictionary.GetRels
            Return GetRels(pstrRelDefUID, False)
        End Function

        ''' <summary>The relationships of the rel def named (all of them when it is empty), or along the edge def named.</summary>
        Public Function GetRels(ByVal pstrRelDefUID As String, ByVal pblnCacheOnly As Boolean) As IRelDictionary Implements IRelDictionary.GetRels
            Dim lobjEdgeDef As SPF.Server.Schema.Interface.Default.IEdgeDefDefault = SPF.Server.Schema.Interface.Default.IEdgeDefDefault.Find(pstrRelDefUID)
            If lobjEdgeDef IsNot Nothing Then Return lobjEdgeDef.RelsAlong(Me)
            Dim lcolRels As New RelDictionary()
            For Each lobjRel As IRel In Me
                If String.IsNullOrEmpty(pstrRelDefUID) OrElse String.Equals(lobjRel.DefUID, pstrRelDefUID, StringComparison.Ordinal) Then lcolRels.Add(lobjRel)
            Next
            Return lcolRels
        End Function

        Public Function GetRel(ByVal pstrRelDefUID As String) As IRel Implements IRelDictionary.GetRel
            Return GetRel(pstrRelDefUID, False)
        End Function

        ''' <summary>The first relationship of the rel def named, or Nothing.</summary>
        Public Function GetRel(ByVal pstrRelDefUID As String, ByVal pblnCacheOnly As Boolean) As IRel Implements IRelDictionary.GetRel
            For Each lobjRel As IRel In GetRels(pstrRelDefUID, pblnCacheOnly)
                Return lobjRel
            Next
            Return Nothing
        End Function

        Public Function GetEnd1s() As IObjectDictionary Implements IRelDictionary.GetEnd1s
            Dim lcolEnds As New ObjectDictionary()
            For Each lobjRel As IRel In Me
                lcolEnds.Add(lobjRel.GetEnd1())
            Next
            Return lcolEnds
        End Function

        Public Function GetEnd2s() As IObjectDictionary Implements IRelDictionary.GetEnd2s
            Dim lcolEnds As New ObjectDictionary()
            For Each lobjRel As IRel In Me
                lcolEnds.Add(lobjRel.GetEnd2())
            Next
            Return lcolEnds
        End Function

        Public Function Union(ByVal pcolRels As IRelDictionary) As IRelDictionary Implements IRelDictionary.Union
            Dim lcolRels As New RelDictionary(Me)
            lcolRels.AddRange(pcolRels)
            Return lcolRels
        End Function

    End Class

End Namespace
