Imports System.Timers
Imports System.Xml
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities

Namespace APIs
    ''' <summary>
    ''' Return a list of accessible factories and their machines for the current user
    ''' </summary>
    ''' <remarks></remarks>
    Public Class MMSGetFactoryData
        Inherits ServerAPI

        ''' <summary>
        ''' UID of the graph definition expanded from the accessible factories; OnSerialize writes
        ''' each child of a factory in the result as a Machine element.
        ''' </summary>
        Private mstrDataGraph As String = "DGD_MMSFactoryDataGraph"
        ''' <summary>
        ''' Stays Nothing when the user has no accessible factories; OnSerialize then writes an
        ''' empty Factories element.
        ''' </summary>
        Private mobjFactoriesData As StructuredObjectCollection = Nothing

        ''' <summary>
        ''' No request parameters are read, so the factory list depends only on the login user and
        ''' the data graph.
        ''' </summary>
        Protected Overrides Sub OnDeSerialize()
        End Sub

        Protected Overrides Sub OnHandlerBody()
            ' Ignoring configuration.
            Dim originalIgnoreConfiguration As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
            ' The original value was saved first, and the Finally block restores it whether the
            ' query succeeds or throws, so the rest of the request sees the setting it started
            ' with.
            SPFRequestContext.Instance.IgnoreConfiguration = True
            Try
                ' Get the factory list
                Dim objFactoryList As IObjectDictionary = MMSCommonUtilities.GetAccessibleFactoriesForLoginUser()

                ' With no accessible factories no query runs at all and mobjFactoriesData keeps
                ' its Nothing value.
                If Not objFactoryList Is Nothing AndAlso objFactoryList.Count > 0 Then
                    ' The factories are copied into a StructuredObjectCollection because that is
                    ' the type AddObjectsToExpand takes.
                    Dim tmpCollectionForExpand As New StructuredObjectCollection
                    tmpCollectionForExpand.AddRange(objFactoryList)

                    ' Adding the interested objects for expand
                    SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(tmpCollectionForExpand)

                    ' Expands the graph from the objects queued above; the top-level items of the
                    ' result are the factories and their Children hold the related objects.
                    mobjFactoriesData = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(mstrDataGraph, False)
                End If

            Catch ex As Exception
                ' The error is logged under the MMS data access trace type and rethrown, so the
                ' request still fails.
                Diagnostics.Tracing.Error(Diagnostics.TracingTypes.OtherMMSDataAccessAPI, ex)
                Throw ex
            Finally
                SPFRequestContext.Instance.IgnoreConfiguration = originalIgnoreConfiguration
            End Try
        End Sub

        Protected Overrides Sub OnSerialize()
            ' Serialize a response node
            Dim parentElement As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
            ' Add machine specific data to parentElement
            Dim FactoriesElement As XmlElement = SPFRequestContext.Instance.Response.CreateElement("Factories")

            ' Example: two factories, the first with three children, give Reply/Factories with two
            ' Factory elements and three Machine elements under the first.
            If Not mobjFactoriesData Is Nothing AndAlso mobjFactoriesData.Count > 0 Then
                Dim factoryData As StructuredObject
                Dim factoryElement As XmlElement
                For Each factoryData In mobjFactoriesData
                    factoryElement = SPFRequestContext.Instance.Response.CreateElement("Factory")
                    ' Factory and Machine elements carry the same four attributes: Name, UID, OBID
                    ' and DomainUID.
                    factoryElement.SetAttribute("Name", factoryData.IObject.Name)
                    factoryElement.SetAttribute("UID", factoryData.IObject.UID)
                    factoryElement.SetAttribute("OBID", factoryData.IObject.OBID)
                    factoryElement.SetAttribute("DomainUID", factoryData.IObject.DomainUID)

                    Dim machineData As StructuredObject
                    Dim machineElement As XmlElement
                    For Each machineData In factoryData.Children
                        machineElement = SPFRequestContext.Instance.Response.CreateElement("Machine")
                        machineElement.SetAttribute("Name", machineData.IObject.Name)
                        machineElement.SetAttribute("UID", machineData.IObject.UID)
                        machineElement.SetAttribute("OBID", machineData.IObject.OBID)
                        machineElement.SetAttribute("DomainUID", machineData.IObject.DomainUID)

                        factoryElement.AppendChild(machineElement)
                    Next

                    FactoriesElement.AppendChild(factoryElement)
                Next
            End If

            ' Appended even when empty, so a reply always contains Reply/Factories.
            parentElement.AppendChild(FactoriesElement)

        End Sub

    End Class

End Namespace
