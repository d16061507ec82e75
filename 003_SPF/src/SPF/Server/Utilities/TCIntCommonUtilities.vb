' Shared helpers that find design documents and products by staging criteria on the request-wide
' QueryRequest and then running an advanced query. Several of them take the first matching object,
' though one revision lookup keeps the last. EnsureMaster reduces revisions and versions to their
' master, and the assembly walkers and GetTopLineAssembly rely on it to move along the
' MMSAssemblyAssemblyChild relationship in either direction. The walkers build a nested
' StructuredObjectCollection and share a ByRef level counter to limit depth. Other members build
' the view-directory URL and local folder from app settings, and one runs an external process and
' reports its exit code.
Imports SPF.Server
Imports SPF.Server.Context
Imports SPF.Diagnostics
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports System.IO
Imports System.Configuration

Namespace SPF.Server.Utilities
    Public Class TCIntCommonUtilities
        ''' <summary>
        ''' These are app-settings keys read by PrepareMMSViewDirURL and GetMMSViewDirFolder.
        ''' </summary>
        Const MMSVIEWDIR As String = "MMSViewDir"
        Const FILESERVICEDIRECTORY As String = "FileServiceDirectory"
        Const MMSVIEWDIRHOSTIP As String = "MMSViewDirHostIP"

        ''' <summary>
        ''' Retrieves an assembly based on a given product ID.
        ''' </summary>
        ''' <param name="pstrProductID">Product ID.</param>
        ''' <returns>IObject instance.</returns>
        Public Shared Function GetAssemblyByProductID(ByVal pstrProductID As String) As IObject
            ' The criteria are staged on the shared request object and take effect only when
            ' RunByAdvancedQuery runs.
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "SPFDesignDocMaster")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExternalProduct", "MMSProductProductID", pstrProductID)
            Dim odict As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
            Dim oenu As IObjectEnumerator = odict.GetEnumerator
            Do While oenu.MoveNext
                ' Results are checked again by class, and the first SPFDesignDocMaster is
                ' returned; when none matches, the function returns Nothing.
                If oenu.Value.ClassDefinitionUID = "SPFDesignDocMaster" Then
                    Return oenu.Value
                End If
            Loop
            Return Nothing
        End Function

        ''' <summary>
        ''' Retrieves an assembly based on name of the assembly.
        ''' </summary>
        ''' <param name="pstrName">Assembly Name</param>
        ''' <returns>IObject instance.</returns>
        Public Shared Function GetAssemblyByName(ByVal pstrName As String) As IObject
            Dim assembly As IObject = Nothing
            ' This follows the same pattern as GetAssemblyByProductID but matches on the object
            ' name instead of the product ID.
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "SPFDesignDocMaster")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "Name", pstrName)
            Dim oDict As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
            Dim oEnu As IObjectEnumerator = oDict.GetEnumerator
            Do While oEnu.MoveNext
                If oEnu.Value.ClassDefinitionUID = "SPFDesignDocMaster" Then
                    Return oEnu.Value
                End If
            Loop
            Return Nothing
        End Function

        ''' <summary>
        ''' Retrieves an assembly based on ProductID and AssemblyName
        ''' </summary>
        ''' <param name="pstrProductID">ProductID of the assembly.</param>
        ''' <param name="pstrName">Assembly Name</param>
        Public Shared Function GetAssemblyByProductIdAndName(ByVal pstrProductID As String, ByVal pstrName As String) As IObject
            Dim assembly As IObject = Nothing
            ' All three criteria are staged together, so a result must match the class, the
            ' product ID and the name.
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "SPFDesignDocMaster")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExternalProduct", "MMSProductProductID", pstrProductID)
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "Name", pstrName)
            Dim oDict As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
            Dim oEnu As IObjectEnumerator = oDict.GetEnumerator
            Do While oEnu.MoveNext
                If oEnu.Value.ClassDefinitionUID = "SPFDesignDocMaster" Then
                    Return oEnu.Value
                End If
            Loop
            Return Nothing
        End Function

        ''' <summary>
        ''' Retrieves a list of products based on a Product ID and Name.
        ''' </summary>
        ''' <param name="pstrProductID">Product ID.</param>
        ''' <param name="pstrProductName">Product Name.</param>
        ''' <returns>IObjectDictionary instance.</returns>
        Public Shared Function GetProducts(ByVal pstrProductID As String, ByVal pstrProductName As String) As IObjectDictionary
            ' Defaults to top-line filtering with no age filter, so an empty or wildcard ID lists
            ' only top-line assemblies.
            Return GetProducts(pstrProductID, pstrProductName, True, String.Empty)
        End Function

        ''' <summary>
        ''' Retrieves a list of products based on a Product ID and Name.
        ''' </summary>
        ''' <param name="pstrProductID">Product ID.</param>
        ''' <param name="pstrProductName">Product Name.</param>
        ''' <returns>IObjectDictionary instance.</returns>
        Public Shared Function GetProducts(ByVal pstrProductID As String, ByVal pstrProductName As String, ByVal pbTopLine As Boolean, ByVal pstrCreatedInDays As String) As IObjectDictionary
            ' Top-line mode applies only to an empty or wildcard ID; for example, "AB*" adds
            ' MMSAssemblyIsTopLine = True, while an exact "AB123" or pbTopLine False requires the
            ' IMMSExternalProduct interface instead.
            If pbTopLine AndAlso (String.IsNullOrEmpty(pstrProductID) OrElse pstrProductID.Contains("*")) Then
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSAssembly", "MMSAssemblyIsTopLine", "True")
            Else
                SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSExternalProduct")
            End If

            If Not String.IsNullOrEmpty(pstrProductID) Then
                ' A "*" or "%" switches to a LIKE match; for example, "AB*" is sent as "LIKE AB*",
                ' and any other ID is matched exactly.
                If pstrProductID.Contains("*") OrElse pstrProductID.Contains("%") Then
                    SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExternalProduct", "MMSProductProductID", "LIKE " & pstrProductID)
                Else
                    SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExternalProduct", "MMSProductProductID", pstrProductID)
                End If
            End If
            If Not String.IsNullOrEmpty(pstrProductName) Then
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "Name", pstrProductName)
            End If
            If Not String.IsNullOrEmpty(pstrCreatedInDays) Then
                Dim nCreatedInDays As Integer = 0
                ' A non-numeric day count is silently ignored. For example, "7" becomes
                ' CreationDate ">=" the server string for the current UTC time minus 7 days.
                If Int32.TryParse(pstrCreatedInDays, nCreatedInDays) Then
                    Dim strCreationDate As String = SPFDate.CreateServer(DateTime.UtcNow.AddDays(-nCreatedInDays)).ToServerString
                    SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "CreationDate", ">=" & strCreationDate)
                End If

            End If
            Return SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
        End Function

        ''' <summary>
        ''' Blank or whitespace-only arguments count as absent. Without a part ID, the query still
        ''' requires the IMMSExternalProduct interface, and the whole result set is returned
        ''' unfiltered.
        ''' </summary>
        Public Shared Function GetParts(ByVal pstrPartID As String, ByVal pstrName As String) As IObjectDictionary
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "SPFDesignDocMaster")
            If Not String.IsNullOrWhiteSpace(pstrName) Then
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "Name", pstrName)
            End If
            If Not String.IsNullOrWhiteSpace(pstrPartID) Then
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExternalProduct", "MMSProductProductID", pstrPartID)
            Else
                SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSExternalProduct")
            End If
            Dim oResultSet As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
            Return oResultSet
        End Function

        ''' <summary>
        ''' Retrieves an assembly based on ProductID.
        ''' </summary>
        ''' <param name="pstrProductID">ProductID.</param>
        ''' <param name="pstrProductRevision">Revision of the Product.</param>
        Public Shared Function GetAssemblyByProductIDAndRevision(ByVal pstrProductID As String, ByVal pstrProductRevision As String) As IObject
            Dim assembly As IObject = Nothing
            ' This targets revision objects, matched on their revision and product ID properties.
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "SPFDesignDocRevision")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExternalProductRevision", "ProductRevisionRevision", pstrProductRevision)
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExternalProductRevision", "ProductID", pstrProductID)
            Dim oDict As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
            Dim oEnu As IObjectEnumerator = oDict.GetEnumerator
            ' Each match overwrites the previous one, so the last SPFDesignDocRevision in
            ' enumeration order is returned, or Nothing when none matches.
            Do While oEnu.MoveNext
                If oEnu.Value.ClassDefinitionUID = "SPFDesignDocRevision" Then
                    assembly = oEnu.Value
                End If
            Loop
            Return assembly
        End Function

        ''' <summary>
        ''' Retrieves an assembly based on Name and ProductRevision
        ''' </summary>
        ''' <param name="pstrName">Name of the Assembly</param>
        ''' <param name="pstrProductRevision">Revision of the product</param>
        Public Shared Function GetAssemblyByNameAndProductRevision(ByVal pstrName As String, ByVal pstrProductRevision As String) As IObject
            Dim assembly As IObject = Nothing
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "SPFDesignDocRevision")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "Name", pstrName)
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExternalProductRevision", "ProductRevisionRevision", pstrProductRevision)
            Dim oDict As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
            ' The entry at index 0 is taken without checking its class again; an empty result
            ' gives Nothing.
            If oDict.Count > 0 Then
                assembly = oDict.Item(0)
            End If
            Return assembly
        End Function

        ''' <summary>
        ''' This combines the name, product ID and revision criteria on revision objects and returns
        ''' the entry at index 0, or Nothing.
        ''' </summary>
        Public Shared Function GetAssemblyByNameIDAndProductRevision(ByVal pstrName As String, ByVal pstrProductID As String, ByVal pstrProductRevision As String) As IObject
            Dim assembly As IObject = Nothing
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "SPFDesignDocRevision")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "Name", pstrName)
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExternalProductRevision", "ProductRevisionRevision", pstrProductRevision)
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExternalProductRevision", "ProductID", pstrProductID)
            Dim oDict As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
            If oDict.Count > 0 Then
                assembly = oDict.Item(0)
            End If
            Return assembly
        End Function
        ''' <summary>
        ''' Normalises a design document to its master: a master returns itself, a revision returns
        ''' its master, and a version goes through its revision to the master. Nothing or any other
        ''' class yields Nothing.
        ''' </summary>
        Public Shared Function EnsureMaster(ByVal pobjDoc As IObject) As IObject
            If pobjDoc Is Nothing Then
                Return Nothing
            Else
                If pobjDoc.ClassDefinitionUID = "SPFDesignDocMaster" Then
                    Return pobjDoc
                ElseIf pobjDoc.ClassDefinitionUID = "SPFDesignDocRevision" Then
                    Dim docRevision As ISPFDocumentRevision = pobjDoc.Interfaces.Item("ISPFDocumentRevision")
                    Return docRevision.GetDocumentMaster
                ElseIf pobjDoc.ClassDefinitionUID = "SPFDesignDocVersion" Then
                    Dim docVer As ISPFDocumentVersion = pobjDoc.Interfaces.Item("ISPFDocumentVersion")
                    Return docVer.GetDocumentRevision.GetDocumentMaster
                Else
                    Return Nothing
                End If
            End If
        End Function
        ''' <summary>
        ''' Retrieves all sub-components of an assembly.
        ''' </summary>
        ''' <param name="pobjComponent">Component IObject Instance</param>
        ''' <param name="pobjSubComponents">StructuredObjectCollection instance containing the sub-components.</param>
        ''' <param name="pintCurrentLevel">Level of expansion.</param>
        ''' <param name="pintLevelDepth">Depth of expansion.</param>
        Public Shared Sub GetSubComponents(ByVal pobjComponent As IObject, ByRef pobjSubComponents As StructuredObjectCollection, ByRef pintCurrentLevel As Integer, ByVal pintLevelDepth As Integer)

            ' Builds a tree in pobjSubComponents where each component is stored as its master and
            ' its children nest under its entry's Children.
            If pobjComponent Is Nothing Then Exit Sub
            Dim objMaster As IObject = EnsureMaster(pobjComponent)
            ' The collection is created on demand; because it is passed ByRef, a caller passing
            ' Nothing gets the new collection back.
            If pobjSubComponents Is Nothing Then pobjSubComponents = New StructuredObjectCollection
            ' Objects that are neither an assembly nor an assembly child are left out of the tree
            ' entirely.
            If Not objMaster.Interfaces.Contains("IMMSAssembly") AndAlso Not objMaster.Interfaces.Contains("IMMSAssemblyChild") Then Exit Sub
            Dim lvlStruct As StructuredObject = pobjSubComponents.Add(objMaster)
            ' Assembly children that are not themselves assemblies are added as leaves and not
            ' expanded.
            If Not objMaster.Interfaces.Contains("IMMSAssembly") Then Exit Sub 'Subcomponent is not an assembly then quit
            ' A depth of zero or less means unlimited. For example, with depth 2 starting at level
            ' 0, the root and its children expand, and grandchildren are added but not expanded.
            If pintLevelDepth > 0 AndAlso pintCurrentLevel = pintLevelDepth Then Exit Sub

            Dim subComponents As IObjectDictionary = Nothing
            Dim utils As New MMSDBQueryUtilities
            ' The End2 side of MMSAssemblyAssemblyChild holds the child components, fetched here
            ' by a database query on the master's UID.
            subComponents = utils.MMSGetEnd2s(objMaster.UID, "MMSAssemblyAssemblyChild", "SPFAUTHORING")
            Tracing.Info(TracingTypes.Utilities, "Expand using MMSGetEnd2s for component Name: " & objMaster.Name & ", UID: " & objMaster.UID & ", Result: " & subComponents.Count)
            If Not subComponents Is Nothing AndAlso subComponents.Count > 0 Then
                ' The ByRef level is raised for the recursive calls and lowered afterwards, so
                ' sibling branches see the same level.
                pintCurrentLevel = pintCurrentLevel + 1
                Dim subCompEnumerator As IObjectEnumerator = subComponents.GetEnumerator
                Do While subCompEnumerator.MoveNext
                    Dim intermediateAssembly As IObject = subCompEnumerator.Value
                    GetSubComponents(intermediateAssembly, lvlStruct.Children, pintCurrentLevel, pintLevelDepth)
                Loop
                pintCurrentLevel = pintCurrentLevel - 1
            End If
        End Sub

        ''' <summary>
        ''' Retrieves all sub-components of an assembly along with the associated files.
        ''' </summary>
        ''' <param name="pobjComponent">Component IObject Instance</param>
        ''' <param name="pobjSubComponents">StructuredObjectCollection instance containing the sub-components.</param>
        ''' <param name="pintCurrentLevel">Level of expansion.</param>
        ''' <param name="pintLevelDepth">Depth of expansion.</param>
        Public Shared Sub GetSubComponentsWithFiles(ByVal pobjComponent As IObject, ByRef pobjSubComponents As StructuredObjectCollection, ByRef pintCurrentLevel As Integer, ByVal pintLevelDepth As Integer)

            ' The collection is created before the Nothing check, so a Nothing component still
            ' returns an empty collection to the caller.
            If pobjSubComponents Is Nothing Then pobjSubComponents = New StructuredObjectCollection
            If pobjComponent Is Nothing Then Exit Sub
            If Not pobjComponent.Interfaces.Contains("IMMSAssembly") AndAlso Not pobjComponent.Interfaces.Contains("IMMSAssemblyChild") Then Exit Sub
            Dim lvlStruct As StructuredObject = pobjSubComponents.Add(EnsureMaster(pobjComponent))
            'Add the file objects to the list of files to prevent assembly from being removed
            Dim objMasterList As IObjectDictionary = CType(pobjComponent.ToInterface("ISPFDocumentMaster"), ISPFDocumentMaster).GetLatestRevisions
            If Not objMasterList Is Nothing AndAlso objMasterList.Count > 0 Then
                Dim objVerList As IObjectDictionary = CType(objMasterList(0).ToInterface("ISPFDocumentRevision"), ISPFDocumentRevision).GetLatestVersion
                If Not objVerList Is Nothing AndAlso objVerList.Count > 0 Then
                    Dim docVer As ISPFDocumentVersion = CType(objVerList(0).ToInterface("ISPFDocumentVersion"), ISPFDocumentVersion)
                    'Get implicit version files
                    lvlStruct.Children.AddRange(CType(docVer, ISPFFileComposition).GetAllFiles())
                End If
            End If

            ' As in GetSubComponents, non-assemblies are added as leaves, and the shared level
            ' counter enforces the depth limit.
            If Not pobjComponent.Interfaces.Contains("IMMSAssembly") Then Exit Sub 'Subcomponent is not an assembly then quit
            If pintLevelDepth > 0 AndAlso pintCurrentLevel = pintLevelDepth Then Exit Sub

            ' Children come from the object's own End1 relationships rather than a database query,
            ' and they are passed on without being reduced to masters first.
            Dim subComponents As IObjectDictionary = pobjComponent.GetEnd1Relationships().GetRels("MMSAssemblyAssemblyChild").GetEnd2s
            If subComponents.Count > 0 Then
                pintCurrentLevel = pintCurrentLevel + 1
                Dim subCompEnumerator As IObjectEnumerator = subComponents.GetEnumerator
                Do While subCompEnumerator.MoveNext
                    Dim intermediateAssembly As IObject = subCompEnumerator.Value
                    GetSubComponentsWithFiles(intermediateAssembly, lvlStruct.Children, pintCurrentLevel, pintLevelDepth)
                Loop
                pintCurrentLevel = pintCurrentLevel - 1
            End If
        End Sub

        ''' <summary>
        ''' Retrieves the Top Line Assembly of a given assembly
        ''' </summary>
        ''' <param name="pobjAssembly">Assembly IObject instance</param>
        ''' <returns>Top line Assembly IObject instance</returns>
        Public Shared Function GetTopLineAssembly(ByVal pobjAssembly As IObject) As IObject
            ' The walk climbs the End1 side of MMSAssemblyAssemblyChild. An assembly that is not
            ' also a child is already top-line and is returned as is.
            If pobjAssembly Is Nothing Then Return Nothing
            If Not pobjAssembly.Interfaces.Contains("IMMSAssembly") AndAlso Not pobjAssembly.Interfaces.Contains("IMMSAssemblyChild") Then Return Nothing
            If Not pobjAssembly.Interfaces.Contains("IMMSAssemblyChild") Then Return pobjAssembly
            Dim objParent As IObject = Nothing
            Dim objChild As IObject = pobjAssembly.GetEnd2Relationships().GetRel("MMSAssemblyAssemblyChild").GetEnd1
            objChild = EnsureMaster(objChild)
            ' Each parent is reduced to its master, and the walk stops at the first parent that is
            ' not a child. For example, for C under B under A, the loop visits B, then A, and
            ' returns A. If a parent resolves to Nothing, the last parent found is returned.
            Do While Not objChild Is Nothing
                objParent = objChild
                If objChild.Interfaces.Contains("IMMSAssemblyChild") Then
                    objChild = objChild.GetEnd2Relationships().GetRel("MMSAssemblyAssemblyChild").GetEnd1
                    objChild = EnsureMaster(objChild)
                Else
                    Exit Do
                End If
            Loop
            Return objParent
        End Function

        Public Shared Function PrepareMMSViewDirURL() As String
            Dim MMSViewDirUrl As String = String.Empty
            Dim hostName As String = String.Empty
            ' Defaults to http when the request URL is missing, relative or unreadable; a failure
            ' here is only logged.
            Dim scheme As String = "http"
            Try
                Dim serverURL As Uri = SPFRequestContext.Instance.RequestUrl
                If Not serverURL Is Nothing AndAlso serverURL.IsAbsoluteUri Then
                    scheme = serverURL.Scheme
                    hostName = serverURL.Host
                    Tracing.Info(TracingTypes.Utilities, "Identified server host from request url ~ " & hostName)
                End If
            Catch ex As Exception
                Tracing.Error(TracingTypes.Utilities, "Exception thrown while trying to determine scheme and host from server request url", ex)
            End Try

            ' An empty or localhost host is replaced by the machine name and then by its DNS host
            ' name if the lookup succeeds, so the URL works from other machines.
            If String.IsNullOrWhiteSpace(hostName) OrElse hostName.Trim.ToUpper.Equals("LOCALHOST") Then
                hostName = System.Environment.MachineName
                Dim entry As System.Net.IPHostEntry = Nothing
                Try
                    entry = System.Net.Dns.GetHostEntry(hostName)
                Catch ex As Exception
                    Tracing.Error(TracingTypes.Utilities, "Unable to retrieve host entry for " & hostName, ex)
                End Try
                If Not entry Is Nothing Then
                    hostName = entry.HostName
                    Tracing.Info(TracingTypes.Utilities, "Retrieved host entry ~ " & hostName)
                End If
            End If

            Dim strFileServiceDirectory As String = ""
            If ConfigurationManager.AppSettings(FILESERVICEDIRECTORY) IsNot Nothing Then
                strFileServiceDirectory = ConfigurationManager.AppSettings(FILESERVICEDIRECTORY)
            End If

            Dim strMMSViewDirHostIP As String = ""
            If ConfigurationManager.AppSettings(MMSVIEWDIRHOSTIP) IsNot Nothing Then
                strMMSViewDirHostIP = ConfigurationManager.AppSettings(MMSVIEWDIRHOSTIP)
            End If

            ' A non-empty MMSViewDirHostIP setting overrides any host found above.
            If strMMSViewDirHostIP <> "" Then
                hostName = strMMSViewDirHostIP
            End If

            MMSViewDirUrl = scheme & Uri.SchemeDelimiter & hostName & "/MMSViewDir/" & strFileServiceDirectory & "/"
            Tracing.Info(TracingTypes.Utilities, "Built MMS view directory url as ~ " & MMSViewDirUrl)
            Return MMSViewDirUrl
        End Function

        Public Shared Function GetMMSViewDirFolder() As String
            Dim MMSViewDirFolder As String = ""
            ' MMSViewDir is required and FileServiceDirectory is optional; a missing or blank
            ' MMSViewDir throws.
            If ConfigurationManager.AppSettings(MMSVIEWDIR) IsNot Nothing Then
                MMSViewDirFolder = ConfigurationManager.AppSettings(MMSVIEWDIR)
            End If
            If String.IsNullOrWhiteSpace(MMSViewDirFolder) Then
                Throw New Exception("Unable to retrieve MMSViewDir value from configuration file.")
            End If

            Dim strFileServiceDirectory As String = ""
            If ConfigurationManager.AppSettings(FILESERVICEDIRECTORY) IsNot Nothing Then
                strFileServiceDirectory = ConfigurationManager.AppSettings(FILESERVICEDIRECTORY)
            End If

            ' When FileServiceDirectory is empty, Path.Combine returns MMSViewDir alone. The
            ' directory is created if absent, so the returned path exists.
            Dim fsDirectory As String = Path.Combine(MMSViewDirFolder, strFileServiceDirectory)
            If Not Directory.Exists(fsDirectory) Then
                Directory.CreateDirectory(fsDirectory)
            End If
            Return fsDirectory
        End Function


        ''' <summary>
        ''' Starts the executable in the given working directory and blocks with no timeout until it
        ''' exits.
        ''' </summary>
        Public Shared Function ExecCMDP(ByVal pstrExecutableName As String, ByVal pstrWorkingDir As String, ByVal pstrArguments As String) As Integer
            Dim intResult As Integer = 0
            Dim myProc As New Process()
            myProc.StartInfo.FileName = pstrExecutableName
            myProc.StartInfo.WorkingDirectory = pstrWorkingDir
            myProc.StartInfo.Arguments = pstrArguments
            myProc.Start()
            myProc.WaitForExit()

            ' Returns 0 on success; otherwise the failure is logged and the process's nonzero exit
            ' code is returned.
            If myProc.ExitCode = 0 Then
                'Success
            Else
                Dim ex As Exception
                ex = New Exception("Failed to run command with error " & Err.LastDllError)
                SPF.Diagnostics.Tracing.Error(TracingTypes.Utilities, ex)
                intResult = myProc.ExitCode
            End If
            Return intResult
        End Function
    End Class
End Namespace
