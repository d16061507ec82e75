Imports System.Timers
Imports System.Xml
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Schema.Interface.Generated

Namespace APIs
    ''' <summary>
    ''' Returns the expanded data graph for one machine, found by name inside a named factory,
    ''' provided the login user can access that factory.
    ''' </summary>
    Public Class MMSSOIGetMachineByName
        Inherits ServerAPI

        Private mstrMachineName As String = ""
        Private mstrFactoryName As String = ""
        ''' <summary>
        ''' Graph definition expanded from the single machine found.
        ''' </summary>
        Private mstrGraphDefUIDForData As String = "DGD_MMSSOIMachineGraph"
        Private mcolSOIDataResult As Schema.Model.StructuredObjectCollection

        Protected Overrides Sub OnDeSerialize()
            Dim reqHelper As New Utilities.XMLRequestHelper()
            ' MachineName and FactoryName are both required, since the machine is resolved within
            ' the factory.
            mstrMachineName = reqHelper.XMLSelectSingleNodeValue("MachineName")
            If mstrMachineName = "" Then
                Throw New Exception("MachineName is not provided in the request for MMSSOIGetMachineByName")
            End If

            mstrFactoryName = reqHelper.XMLSelectSingleNodeValue("FactoryName")
            If mstrFactoryName = "" Then
                Throw New Exception("FactoryName is not provided in the request for MMSSOIGetMachineByName")
            End If
        End Sub

        Protected Overrides Sub OnHandlerBody()
            ' Saved before the Try so that both the normal path and the Catch block can restore
            ' it.
            Dim bOriginalIgnoreConfiguration As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
            Try
                Dim sw As New StopWatch
                sw.Start()

                ' For an inaccessible factory nothing is queried, IgnoreConfiguration is never
                ' changed, and mcolSOIDataResult stays Nothing, so an empty collection is
                ' serialized.
                If Utilities.MMSCommonUtilities.IsFactoryAccessible(mstrFactoryName) Then
                    ' Set only after the access check has passed, so the check itself runs under
                    ' the normal configuration.
                    SPFRequestContext.Instance.IgnoreConfiguration = True

                    ' The name is looked up within the given factory, so machines of the same name
                    ' in other factories are not returned.
                    Dim machine As IObject = Utilities.MMSCommonUtilities.GetMachineByNameInFactory(mstrMachineName, mstrFactoryName)

                    If Not machine Is Nothing Then
                        Dim tmpCollection As New Schema.Model.StructuredObjectCollection
                        tmpCollection.Add(machine)
                        SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(tmpCollection)
                        mcolSOIDataResult = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(mstrGraphDefUIDForData, True)

                        ' Timing is logged only when a machine was found, and covers the access
                        ' check, the lookup and the expansion.
                        sw.Stop()
                        Diagnostics.Tracing.Info(Diagnostics.TracingTypes.OtherMMSDataAccessAPI, "Time elapsed for Server API MMSSOIGetMachineByName: " & sw.ToString())
                    End If
                    ' Restores the setting on the normal path; the Catch block does the same when
                    ' any step throws.
                    SPFRequestContext.Instance.IgnoreConfiguration = bOriginalIgnoreConfiguration
                End If

            Catch ex As Exception
                SPFRequestContext.Instance.IgnoreConfiguration = bOriginalIgnoreConfiguration
                Diagnostics.Tracing.Error(Diagnostics.TracingTypes.OtherMMSDataAccessAPI, ex)
                Throw ex
            End Try

        End Sub

        Protected Overrides Sub OnSerialize()
            Dim parentElement As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

            If Me.mcolSOIDataResult Is Nothing Then
                Me.mcolSOIDataResult = New Schema.Model.StructuredObjectCollection
            End If

            ' The result, or the empty collection created just above, is serialized with
            ' MMSAccessControlSerializationWriter and imported into the response document.
            Dim SOIDataElement As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(mcolSOIDataResult, New MMSAccessControlSerializationWriter())
            parentElement.AppendChild(SPFRequestContext.Instance.Response.ImportNode(SOIDataElement, True))
        End Sub

    End Class
End Namespace
