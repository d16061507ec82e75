' Stand-in for the engineering-data server: objects made from XML in a request (a copy of a workflow
' template) are known to the request by UID until they are created or dropped, so a
' relationship made from XML between them joins them in memory, as one made between two objects does.
Imports System.Runtime.CompilerServices
Imports System.Xml
Imports SPF.Server.Context
Imports SPF.Server.Schema.Interface.Default
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Utilities

    Partial Public NotInheritable Class GeneralUtilities

        ''' <summary>The objects made from XML in each request, by UID.</summary>
        Private Shared ReadOnly mcolInstantiated As New ConditionalWeakTable(Of SPFRequestContext, Dictionary(Of String, IObject))

        ''' <summary>Remembers an object made from XML in the current request.</summary>
        Private Shared Sub RememberInstantiated(ByVal pobjObject As IObject)
            If String.IsNullOrEmpty(pobjObject.UID) Then Return
            mcolInstantiated.GetOrCreateValue(SPFRequestContext.Instance)(pobjObject.UID) = pobjObject
        End Sub

        ''' <summary>The object of the UID made from XML in the current request and not yet created or dropped; else Nothing.</summary>
        Private Shared Function InstantiatedObject(ByVal pstrUID As String) As IObject
            Dim lcolObjects As Dictionary(Of String, IObject) = Nothing
            Dim lobjObject As IObject = Nothing
            If String.IsNullOrEmpty(pstrUID) OrElse Not mcolInstantiated.TryGetValue(SPFRequestContext.Instance, lcolObjects) OrElse Not lcolObjects.TryGetValue(pstrUID, lobjObject) Then Return Nothing
            Return If(IObjectDefault.CoreOf(lobjObject).IsBeingCreated, lobjObject, Nothing)
        End Function

        ''' <summary>
        ''' The property is not the interface's and the element of its own interface gives it too (an
        ''' object written with every value under each interface, as MMSCommonUtilities.GetNode writes a
        ''' workflow template to copy it): that element's value is the one set.
        ''' </summary>
        Private Shared Function IsHeldByItsInterface(ByVal pobjNode As XmlNode, ByVal pstrInterfaceDefUID As String, ByVal pstrPropertyDefUID As String) As Boolean
            Dim lobjInterfaceDef As SPF.Server.Schema.InterfaceDefInfo = SPF.Server.Schema.SchemaDefinitions.InterfaceDef(pstrInterfaceDefUID)
            If lobjInterfaceDef IsNot Nothing AndAlso lobjInterfaceDef.Properties.Contains(pstrPropertyDefUID) Then Return False
            For Each lobjOther As XmlElement In pobjNode.ChildNodes.OfType(Of XmlElement)()
                Dim lobjOtherDef As SPF.Server.Schema.InterfaceDefInfo = SPF.Server.Schema.SchemaDefinitions.InterfaceDef(lobjOther.Name)
                If lobjOtherDef IsNot Nothing AndAlso lobjOtherDef.Properties.Contains(pstrPropertyDefUID) AndAlso lobjOther.HasAttribute(pstrPropertyDefUID) Then Return True
            Next
            Return False
        End Function

    End Class

End Namespace
