Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Schema
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Utilities
Imports SPF.Server.Schema.Model
Imports System.Xml
Imports SPF.Diagnostics
Imports System.Collections.Specialized
Namespace APIs
''' <summary>
''' Builds a tree of every factory the login user can access, with each factory's machines and each
''' machine's linked objects beneath it.
''' </summary>
Public Class MMSGetMachineStatusDataForFactories
    Inherits ServerAPI

    Private mcolMachineStatusResult As StructuredObjectCollection
    ''' <summary>
    ''' The request carries no parameters; the result depends only on the login user.
    ''' </summary>
    Protected Overrides Sub OnDeSerialize()
    End Sub

    Protected Overrides Sub OnHandlerBody()
        Dim bOriginalIgnoreConfiguration As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
        Try
            ' Configuration filtering is off for the whole body and is restored in Finally.
            SPFRequestContext.Instance.IgnoreConfiguration = True

            ' Created before any query, so OnSerialize, which has no Nothing check, gets a
            ' collection whenever the body got past this line.
            mcolMachineStatusResult = New StructuredObjectCollection
            'Get factory
            Dim objDic As SPF.Server.Schema.Collections.IObjectDictionary = MMSCommonUtilities.GetAccessibleFactoriesForLoginUser()
            mcolMachineStatusResult.AddRange(objDic)

            ' The factory UIDs are gathered so that all machines can be fetched with a single
            ' query instead of one query per factory.
            Dim objStr As New StringCollection()
            Dim objObjEnum As SPF.Server.Schema.Collections.IObjectEnumerator = objDic.GetEnumerator()
            While objObjEnum.MoveNext()
                objStr.Add(objObjEnum.Value.UID)
            End While
            objObjEnum = Nothing

            Dim objMMSDBQueryUtilities As New MMSDBQueryUtilities()

            Dim objMachineDic As SPF.Server.Schema.Collections.IObjectDictionary = objMMSDBQueryUtilities.GetAllMachinesInFactories(objStr)
            If objMachineDic IsNot Nothing AndAlso objMachineDic.Count > 0 Then
                Dim objDicRel As SPF.Server.Schema.Collections.IObjectDictionary = objMachineDic.GetEnd2Relationships().GetRels("MMSLinkedInMachine").GetEnd1s()
                For Each objStructuredObject As StructuredObject In mcolMachineStatusResult
                    Dim objObjEnum2 As SPF.Server.Schema.Collections.IObjectEnumerator = objMachineDic.GetEnumerator()
                    While objObjEnum2.MoveNext()
                        ' A machine belongs to a factory when its Config equals the factory UID.
                        ' Machines whose Config matches no accessible factory are left out. Every
                        ' factory scans the full machine set, so the work grows with factories
                        ' times machines.
                        If objObjEnum2.Value.Config = objStructuredObject.IObject.UID Then
                            Dim objStructObj As StructuredObject = objStructuredObject.Children.Add(objObjEnum2.Value)
                            ' The End1 objects of the machine's MMSLinkedInMachine relationships
                            ' become grandchildren under that machine's node.
                            Dim objDicRel2 As SPF.Server.Schema.Collections.IObjectDictionary = objObjEnum2.Value.GetEnd2Relationships().GetRels("MMSLinkedInMachine", True).GetEnd1s()
                            If objDicRel2.Count > 0 Then
                                objStructObj.Children.AddRange(objDicRel2)
                            End If
                        End If
                    End While
                    objObjEnum2 = Nothing
                Next
            End If

        Catch ex As Exception
            Tracing.Error(TracingTypes.Application, ex)
            Throw ex
        Finally
            SPFRequestContext.Instance.IgnoreConfiguration = bOriginalIgnoreConfiguration
        End Try
    End Sub

    Protected Overrides Sub OnSerialize()
        Dim objReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
        Dim objResult As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(mcolMachineStatusResult, New ExpandGraphSerializationWriter())
        objReply.AppendChild(SPFRequestContext.Instance.Response.ImportNode(objResult, True))
    End Sub
End Class
End Namespace
