' Builds viewer data for one product. It finds the MMSmyVRView objects for a product ID and
' optional revision, and regenerates them when none carries a remote file name. It returns them
' either expanded through a graph definition into a three-level tree or as a plain serialized
' list. OnHandlerBody leaves its results in BaseDictionary and mcolmyVRViewData, and OnSerialize
' picks the output shape from whichever is filled. File names become URLs under
' TCIntCommonUtilities.PrepareMMSViewDirURL, with myVR/ for view files and reports/ for report
' charts.
Imports System.Collections.Generic
Imports System.Web
Imports System.Xml
Imports SPF.Diagnostics
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities

Namespace SPF.Server.APIs
    ''' <summary>
    ''' MMSGetmyVRViewData is used to get myVRView data to build the view data need for game engine.
    ''' </summary>
    Public Class MMSGetmyVRViewData
        Inherits ServerAPI

        ''' <summary>
        ''' Graph definition expanded from each found view; its result is what
        ''' OnSerializeThreeLevels walks.
        ''' </summary>
        Private Const CONST_myVRDataGraphUID As String = "DGD_MMSmyVRViewDataGraphNew"

        Private mstrProductRevision As String = ""
        Private mstrProductID As String = ""
        Private mbViewFileOnly As Boolean = False
        ''' <summary>
        ''' Stays Nothing when no views are found, when ViewFileOnly is true, or when the handler
        ''' fails before the expansion.
        ''' </summary>
        Private mcolmyVRViewData As StructuredObjectCollection = Nothing

        Protected Overrides Sub OnDeSerialize()

            Dim objXMLHelper As New XMLRequestHelper

            mstrProductRevision = objXMLHelper.XMLSelectSingleNodeValue("ProductRevision")
            mstrProductID = objXMLHelper.XMLSelectSingleNodeValue("ProductID")
            ' Only the ID is mandatory; an empty revision drops the revision criterion from every
            ' query below.
            If String.IsNullOrWhiteSpace(mstrProductID) Then
                Throw New Exception("Product ID is not provided in the server request for MMSGetmyVRViewData")
            End If
            Dim strProductViewFileOnly As String = objXMLHelper.XMLSelectSingleNodeValue("ViewFileOnly")
            If Not String.IsNullOrEmpty(strProductViewFileOnly) Then Boolean.TryParse(strProductViewFileOnly, mbViewFileOnly)

        End Sub

        Protected Overrides Sub OnHandlerBody()
            Try
                ' The same criteria are added again before each later RunByAdvancedQuery call in
                ' this method.
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSmyVRView")
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSmyVRView", "MMSmyVRViewProductID", mstrProductID)
                If Not String.IsNullOrWhiteSpace(mstrProductRevision) Then
                    SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSmyVRView", "MMSmyVRViewProductRevision", mstrProductRevision)
                End If
                Me.BaseDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery

                Tracing.Info(TracingTypes.API, "MMSGetmyVRViewData, first query MMSmyVRView count: " & Me.BaseDictionary.Count)
                ' Becomes True as soon as any existing view has a non-empty
                ' MMSmyVRViewRemoteFileName; it decides below whether view files are generated.
                Dim blnNonSymbolicLink As Boolean = False
                ' Lets the transaction begin at most once, on the first view that must be deleted,
                ' and be committed or rolled back only when it was opened.
                Dim blnInsideTransaction As Boolean = False
                If Me.BaseDictionary.Count > 0 Then
                    Try
                        Dim objmyVRView As IObjectEnumerator = Me.BaseDictionary.GetEnumerator
                        While objmyVRView.MoveNext
                            ' Views with a remote file name are kept and every other view is
                            ' deleted. Example: three views, one with a file name and two without,
                            ' give two deletions, one commit, a fresh query and no regeneration.
                            If objmyVRView.Value.Interfaces("IMMSmyVRView").Properties.Contains("MMSmyVRViewRemoteFileName") AndAlso Not String.IsNullOrEmpty(objmyVRView.Value.Interfaces("IMMSmyVRView").Properties("MMSmyVRViewRemoteFileName").ToDisplayValue) Then
                                blnNonSymbolicLink = True
                            Else
                                If Not blnInsideTransaction Then
                                    SPFRequestContext.Instance.Transaction.Begin()
                                    blnInsideTransaction = True
                                End If
                                objmyVRView.Value.BeginUpdate()
                                objmyVRView.Value.Delete()
                                objmyVRView.Value.FinishUpdate()
                            End If
                        End While
                        objmyVRView = Nothing
                        If blnInsideTransaction Then
                            SPFRequestContext.Instance.Transaction.Commit()
                            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSmyVRView")
                            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSmyVRView", "MMSmyVRViewProductID", mstrProductID)
                            If Not String.IsNullOrWhiteSpace(mstrProductRevision) Then
                                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSmyVRView", "MMSmyVRViewProductRevision", mstrProductRevision)
                            End If
                            ' Re-running the query after the commit leaves BaseDictionary holding
                            ' only the views that survived the deletions.
                            Me.BaseDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
                        End If
                    Catch ex As Exception
                        ' A failure while deleting rolls the deletions back but is not rethrown,
                        ' so processing goes on with BaseDictionary as it stood.
                        If blnInsideTransaction AndAlso SPFRequestContext.Instance.Transaction.InTransaction Then SPFRequestContext.Instance.Transaction.Rollback()
                    End Try
                End If

                ' Runs when no view had a remote file name, which includes the case where the
                ' first query found no views. Example: two views without file names are both
                ' deleted above and then regenerated here.
                If Not blnNonSymbolicLink Then
                    SPFRequestContext.Instance.Transaction.Begin()
                    ' Generation has its own transaction; if it throws, the outer Catch rolls it
                    ' back.
                    Dim objmyVRViews As IObjectDictionary = MMSCADUtilities.GeneratemyVRViewFilesNew(mstrProductID, mstrProductRevision)
                    SPFRequestContext.Instance.Transaction.Commit()
                    ' BaseDictionary is refreshed only when generation returned at least one
                    ' object; otherwise it keeps the earlier result.
                    If objmyVRViews IsNot Nothing AndAlso objmyVRViews.Count > 0 Then
                        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSmyVRView")
                        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSmyVRView", "MMSmyVRViewProductID", mstrProductID)
                        If Not String.IsNullOrWhiteSpace(mstrProductRevision) Then
                            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSmyVRView", "MMSmyVRViewProductRevision", mstrProductRevision)
                        End If
                        Me.BaseDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
                    End If

                End If


                ' With ViewFileOnly true the graph expansion is skipped, so OnSerialize falls back
                ' to the flat BaseDictionary output.
                If Me.BaseDictionary.Count > 0 AndAlso Not mbViewFileOnly Then
                    Dim mcolmyVRViews As New StructuredObjectCollection
                    mcolmyVRViews.AddRange(Me.BaseDictionary)

                    SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(mcolmyVRViews)
                    mcolmyVRViewData = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(CONST_myVRDataGraphUID, False)
                End If
            Catch ex As Exception
                ' Errors are logged, not rethrown, so OnSerialize still runs and emits whatever
                ' BaseDictionary and mcolmyVRViewData hold, possibly an empty Container.
                If SPFRequestContext.Instance.Transaction.InTransaction Then SPFRequestContext.Instance.Transaction.Rollback()
                Tracing.Error(TracingTypes.API, ex)
            End Try
        End Sub

        Protected Overrides Sub OnSerialize()
            DisableSerializationOfModifiedItems = True
            ' The three-level tree is used when graph expansion produced anything. Otherwise the
            ' flat view list is written with a ServerURL element, and failing that a Reply with an
            ' empty Container.
            If mcolmyVRViewData IsNot Nothing AndAlso mcolmyVRViewData.Count > 0 Then
                OnSerializeThreeLevels(mcolmyVRViewData)
            Else
                Dim replyNode As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
                If BaseDictionary IsNot Nothing AndAlso BaseDictionary.Count > 0 Then
                    replyNode.AppendChild(SPFRequestContext.Instance.Response.ImportNode(SPFRequestContext.Instance.Serializer.Serialize(BaseDictionary, New EFXmlSerializationWriter), True))
                    ' In this branch the serialized file names stay as stored, and the client gets
                    ' the myVR directory URL in a separate ServerURL element.
                    Dim myVRViewURL As String = TCIntCommonUtilities.PrepareMMSViewDirURL() & "myVR/"
                    Dim objServerURLNode As XmlNode = SPFRequestContext.Instance.Response.CreateElement("ServerURL")
                    objServerURLNode.InnerText = myVRViewURL
                    replyNode.AppendChild(objServerURLNode)
                Else
                    Dim objSIDContainerNode As XmlNode = replyNode.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Container"))
                End If

            End If
        End Sub

        ''' <summary>
        ''' This is keep the same as original myVRViewData Reply way, all level of nodes are under Reply Node. And it is flat for each kind of myVR file other than Reports.
        ''' </summary>
        Private Sub OnSerializeFlat()
            Dim replyNode As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

            Dim myVRViewData As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(BaseDictionary, New EFXmlSerializationWriter)
            Dim myVRViewURL As String = TCIntCommonUtilities.PrepareMMSViewDirURL() & "myVR/"

            ' Each view's MMSmyVRViewRemoteFileName attribute is rewritten in place to a full URL.
            ' For example, a.dat becomes the view directory URL followed by myVR/a.dat;
            ' backslashes are left as they are here.
            For Each objmyVRView As XmlNode In myVRViewData.SelectNodes(".//MMSmyVRView")
                If objmyVRView.SelectSingleNode("IMMSmyVRView") IsNot Nothing Then
                    Dim objMyVRViewFile As XmlNode = objmyVRView.SelectSingleNode("IMMSmyVRView").Attributes.GetNamedItem("MMSmyVRViewRemoteFileName")
                    If objMyVRViewFile IsNot Nothing Then
                        Dim strFile As String = objMyVRViewFile.Value
                        objMyVRViewFile.InnerText = myVRViewURL & strFile
                    End If
                End If
            Next

            ' Imported after the rewrite, so the copy placed in the response carries the URLs.
            replyNode.AppendChild(SPFRequestContext.Instance.Response.ImportNode(myVRViewData, True))
        End Sub

        ''' <summary>
        ''' There are three level of nodes. MMSmyVRView, and MMSFeature, and Report
        ''' </summary>
        ''' <param name="pcolmyVRViewData"></param>
        Private Sub OnSerializeThreeLevels(ByVal pcolmyVRViewData As StructuredObjectCollection)
            ' Kept without the myVR/ suffix because level 3 builds report URLs under reports/ from
            ' the same base.
            Dim myVRViewURL As String = TCIntCommonUtilities.PrepareMMSViewDirURL()

            Dim replyNode As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))

            For Each objmyVRView As StructuredObject In pcolmyVRViewData
                Dim objFeaturesData As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(objmyVRView.IObject, New EFXmlSerializationWriter)
                ' Looks for the first MMSmyVRView below the serialized element; objects with none
                ' are skipped along with their children.
                Dim objFeatureNode As XmlNode = objFeaturesData.SelectSingleNode(".//MMSmyVRView")
                If objFeatureNode IsNot Nothing Then
                    Dim objFileNode As XmlNode = objFeaturesData.SelectSingleNode(".//IMMSmyVRView").Attributes.GetNamedItem("MMSmyVRViewRemoteFileName")
                    If objFileNode IsNot Nothing Then
                        Dim strValue As String = objFileNode.Value
                        ' Backslash separators are converted for URL use; for example, sub\a.dat
                        ' becomes the base URL followed by myVR/sub/a.dat.
                        strValue = strValue.Replace("\", "/")
                        objFileNode.InnerText = myVRViewURL & "myVR/" & strValue
                    End If

                    ' The attribute is changed before ImportNode because the import makes a deep
                    ' copy, and later edits to the source would not reach the response. The
                    ' appended copy is kept so that children go under the node actually in Reply.
                    objFeatureNode = replyNode.AppendChild(SPFRequestContext.Instance.Response.ImportNode(objFeatureNode, True))

                    If objmyVRView.Children.Count > 0 Then
                        OnSerializeThreeLevelsForLevel2(myVRViewURL, objFeatureNode, objmyVRView.Children)
                    End If
                End If


            Next
        End Sub

        ''' <summary>
        ''' Serialize level 2 nodes
        ''' </summary>
        ''' <param name="pstrViewURL">domain view URL</param>
        ''' <param name="pobjmyVRNode">Xml node to receive the data</param>
        ''' <param name="pobjFeatures">Features</param>
        Private Sub OnSerializeThreeLevelsForLevel2(ByVal pstrViewURL As String, ByVal pobjmyVRNode As XmlNode, ByVal pobjFeatures As StructuredObjectCollection)
            For Each objFeature As StructuredObject In pobjFeatures
                Dim objFeatureData As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(objFeature.IObject, New EFXmlSerializationWriter)
                ' Only MMSFeature nodes are carried over; a child without one is skipped together
                ' with its own children.
                Dim objFeatureXMLNode As XmlNode = objFeatureData.SelectSingleNode(".//MMSFeature")
                If objFeatureXMLNode IsNot Nothing Then
                    objFeatureXMLNode = pobjmyVRNode.AppendChild(SPFRequestContext.Instance.Response.ImportNode(objFeatureXMLNode, True))
                    If objFeature.Children.Count > 0 Then
                        OnSerializeThreeLevelsForLevel3(pstrViewURL, objFeatureXMLNode, objFeature.Children)
                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' Serialize level 3 nodes
        ''' </summary>
        ''' <param name="pstrViewURL">domain view URL</param>
        ''' <param name="pobjFeatureNode">Xml node to receive the data</param>
        ''' <param name="pobjReportCharts">Report Charts</param>
        Private Sub OnSerializeThreeLevelsForLevel3(ByVal pstrViewURL As String, ByVal pobjFeatureNode As XmlNode, ByVal pobjReportCharts As StructuredObjectCollection)
            ' Each report chart with an MMSReportChartRemoteFile attribute becomes a newly built
            ' Report element carrying just Name, DisplayType and ReportURL, not a copy of its
            ' serialized data.
            For Each objReport As StructuredObject In pobjReportCharts
                Dim objReportData As XmlElement = SPFRequestContext.Instance.Serializer.Serialize(objReport.IObject, New EFXmlSerializationWriter)
                If objReportData.SelectSingleNode(".//IMMSReportChart") IsNot Nothing Then
                    Dim objReportFileNode As XmlNode = objReportData.SelectSingleNode(".//IMMSReportChart").Attributes.GetNamedItem("MMSReportChartRemoteFile")
                    If objReportFileNode IsNot Nothing Then
                        Dim objReportNode As XmlNode = SPFRequestContext.Instance.Response.CreateElement("Report")
                        Dim objReportnameattr As XmlAttribute = SPFRequestContext.Instance.Response.CreateAttribute("Name")
                        objReportnameattr.InnerText = objReport.IObject.Name
                        objReportNode.Attributes.SetNamedItem(objReportnameattr)
                        Dim objDisplayTypeAttr As XmlAttribute = SPFRequestContext.Instance.Response.CreateAttribute("DisplayType")
                        ' Names ending in .BMP in any letter case are shown as labels; for
                        ' example, Chart1.bmp gives label and Chart1.pdf gives report.
                        If objReport.IObject.Name.EndsWith(".BMP", StringComparison.InvariantCultureIgnoreCase) Then
                            objDisplayTypeAttr.InnerText = "label"
                        Else
                            objDisplayTypeAttr.InnerText = "report"
                        End If
                        objReportNode.Attributes.SetNamedItem(objDisplayTypeAttr)
                        Dim objReportURLAttr As XmlAttribute = SPFRequestContext.Instance.Response.CreateAttribute("ReportURL")
                        ' Unlike view files, the report file value is appended without converting
                        ' backslashes.
                        objReportURLAttr.InnerText = pstrViewURL & "reports/" & objReportFileNode.Value
                        objReportNode.Attributes.SetNamedItem(objReportURLAttr)
                        pobjFeatureNode.AppendChild(SPFRequestContext.Instance.Response.ImportNode(objReportNode, True))
                    End If
                End If
            Next

        End Sub
    End Class
End Namespace
