' Stand-in for the engineering-data server: makes new objects and relationships in the current
' request's create configuration, from values or from their XML (the form the serializer writes:
' an element named after the class def, a child element per interface, an attribute per property;
' a relationship is a <Rel> whose IRel element gives DefUID, UID1 and UID2). Each is created by
' its class def's FinishCreate (or Commit).
Imports System.Xml
Imports SPF.Server.Context
Imports SPF.Server.Schema.Interface.Default
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Namespace SPF.Server.Utilities

    Public NotInheritable Class GeneralUtilities

        Private Sub New()
        End Sub

        Public Shared Function InstantiateObject(ByVal pstrClassDefUID As String, ByVal pstrName As String, ByVal pstrDescription As String, ByVal pstrDomainUID As String, ByVal pblnInstantiateRequiredItems As Boolean) As IObject
            Return InstantiateObject(pstrClassDefUID, pstrName, pstrDescription, pstrDomainUID, String.Empty, pblnInstantiateRequiredItems)
        End Function

        Public Shared Function InstantiateObject(ByVal pstrClassDefUID As String, ByVal pstrName As String, ByVal pstrDescription As String, ByVal pstrDomainUID As String, ByVal pstrUID As String, ByVal pblnInstantiateRequiredItems As Boolean) As IObject
            Return IObjectDefault.NewInstance(pstrClassDefUID, pstrName, pstrDescription, pstrDomainUID, pstrUID, SPFRequestContext.Instance.CreateConfiguration()).Head
        End Function

        ''' <summary>An object from its XML: the element's name is the class def, each child an interface with its property values.</summary>
        Public Shared Function InstantiateObject(ByVal pobjNode As XmlNode) As IObject
            Dim lobjIObject As XmlElement = TryCast(pobjNode.SelectSingleNode("IObject"), XmlElement)
            Dim lobjCore As IObjectDefault = IObjectDefault.NewInstance(pobjNode.Name, String.Empty, String.Empty,
                If(lobjIObject Is Nothing, String.Empty, lobjIObject.GetAttribute("DomainUID")), If(lobjIObject Is Nothing, String.Empty, lobjIObject.GetAttribute("UID")),
                SPFRequestContext.Instance.CreateConfiguration())
            SetValues(lobjCore, pobjNode)
            RememberInstantiated(lobjCore.Head)
            Return lobjCore.Head
        End Function

        Public Shared Function InstantiateRelation(ByVal pstrRelDefUID As String, ByVal pobjEnd1 As IObject, ByVal pobjEnd2 As IObject, ByVal pblnInstantiateRequiredItems As Boolean) As IObject
            Return IObjectDefault.NewRel(pstrRelDefUID, pobjEnd1, pobjEnd2, SPFRequestContext.Instance.CreateConfiguration()).Head
        End Function

        ''' <summary>
        ''' A relationship from its XML; its ends are the objects of UID1 and UID2, and its row records their
        ''' OBIDs and domains, and lies in their domain (unless the XML names one), as one made between two objects does.
        ''' </summary>
        Public Shared Function InstantiateRelation(ByVal pobjNode As XmlNode) As IObject
            Dim lobjRel As IObject = InstantiateObject(pobjNode)
            Dim lobjEnds As IRelDefault = TryCast(lobjRel.ToInterface("IRel"), IRelDefault)
            If lobjEnds Is Nothing Then Return lobjRel
            ' An end made from XML in this request and not yet created is joined in memory.
            Dim lobjEnd1 As IObject = If(InstantiatedObject(lobjEnds.UID1), lobjEnds.GetEnd1())
            Dim lobjEnd2 As IObject = If(InstantiatedObject(lobjEnds.UID2), lobjEnds.GetEnd2())
            If lobjEnd1 IsNot Nothing AndAlso lobjEnd2 IsNot Nothing Then
                lobjEnds.SetEnds(lobjEnd1, lobjEnd2)
                IObjectDefault.CoreOf(lobjRel).JoinEnds(lobjEnd1, lobjEnd2)
                If String.IsNullOrEmpty(CType(pobjNode.SelectSingleNode("IObject/@DomainUID"), XmlNode)?.Value) Then lobjRel.DomainUID = IObjectDefault.RelDomainUID(lobjEnd1, lobjEnd2)
            End If
            Return lobjRel
        End Function

        ''' <summary>Sets the values of the XML on the object: each child element's attributes, through that interface's layer.</summary>
        Private Shared Sub SetValues(ByVal pobjCore As IObjectDefault, ByVal pobjNode As XmlNode)
            For Each lobjInterface As XmlNode In pobjNode.ChildNodes
                If Not TypeOf lobjInterface Is XmlElement Then Continue For
                Dim lobjLayer As IInterface = pobjCore.Interfaces.Item(lobjInterface.Name, True)
                For Each lobjAttribute As XmlAttribute In lobjInterface.Attributes
                    If IsHeldByItsInterface(pobjNode, lobjInterface.Name, lobjAttribute.Name) Then Continue For
                    lobjLayer.Properties.Item(lobjAttribute.Name).SetValue(lobjAttribute.Value)
                Next
            Next
        End Sub

    End Class

End Namespace
