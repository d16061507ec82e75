' Stand-in for the engineering-data server: the layer of its loader (ISPFLoader), which loads a
' container of items in the serializer's form into the store, in the request's transaction: an item
' whose UID the store holds in its class def is updated with the values given, any other is created;
' relationships (<Rel>) after the objects. An item that fails is reported, and the others still load.
Imports System.Xml
Imports SPF.Server.DataAccess
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.SerializationHelpers
Imports SPF.Server.Utilities

Namespace SPF.Server.Schema.Interface.Default

    ''' <summary>The ISPFLoader layer of a loader.</summary>
    Public Class ISPFLoaderDefault
        Inherits InterfaceBase
        Implements ISPFLoader

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFLoader", pblnInstantiateRequiredItems)
        End Sub

        Public Function LoadXmlDocument(ByVal pobjContainer As XmlNode, ByVal penuFormat As DocumentLoadFormat) As LoadReport Implements ISPFLoader.LoadXmlDocument
            Dim lobjReport As New LoadReport()
            Dim lcolItems As List(Of XmlElement) = pobjContainer.ChildNodes.OfType(Of XmlElement)().ToList()
            For Each lobjItem As XmlElement In lcolItems.Where(Function(e) e.Name <> "Rel").Concat(lcolItems.Where(Function(e) e.Name = "Rel"))
                Dim lstrUID As String = lobjItem.SelectSingleNode("IObject/@UID")?.Value
                Try
                    Dim lobjStored As IObject = If(lobjItem.Name = "Rel", Nothing, SPFStore.Current.GetByUID(lstrUID).FirstOrDefault(Function(o) o.ClassDefinitionUID = lobjItem.Name))
                    If lobjStored Is Nothing Then
                        Dim lobjNew As IObject = If(lobjItem.Name = "Rel", GeneralUtilities.InstantiateRelation(lobjItem), GeneralUtilities.InstantiateObject(lobjItem))
                        lobjNew.GetClassDefinition().FinishCreate(lobjNew)
                        lobjReport.CreatedObjects.Add(lobjNew)
                    Else
                        lobjStored.BeginUpdate()
                        For Each lobjInterface As XmlElement In lobjItem.ChildNodes.OfType(Of XmlElement)()
                            For Each lobjAttribute As XmlAttribute In lobjInterface.Attributes
                                If lobjInterface.Name = "IObject" AndAlso lobjAttribute.Name = "UID" Then Continue For
                                lobjStored.Interfaces.Item(lobjInterface.Name, True).Properties.Item(lobjAttribute.Name).SetValue(lobjAttribute.Value)
                            Next
                        Next
                        lobjStored.FinishUpdate()
                        lobjReport.UpdatedObjects.Add(lobjStored)
                    End If
                Catch ex As Exception
                    SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.ServerConsole, ex)
                    lobjReport.FailedItems.Add(lobjItem.Name & " " & lstrUID & ": " & ex.Message)
                End Try
            Next
            Return lobjReport
        End Function
    End Class

End Namespace
