' Brings the database schema in line with the core MMS schema file, at most once per process. The
' file's SchemaRevVer for the MMSComponentCore component is checked against the database first.
' When it is not current, a file compare yields object differences, a few relationship definitions
' are dropped, and the rest become load instructions stamped with the file's Container attributes
' and loaded inside a request transaction. A shared flag, read before and after taking a shared
' lock, keeps a second thread from repeating the work. The flag is set only when the schema is
' current, nothing is left to load, or the load commits without throwing.
Imports System.Xml
Imports SPF.Common.DifferenceClasses
Imports SPF.Diagnostics
Imports SPF.Server.Context
Imports SPF.Server.Modules
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.SerializationHelpers

Namespace Utilities

    ''' <summary>
    ''' This class will check the Resource Schema file and the database version.  If the schema file
    ''' does not match the current database version the schema will be updated.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class MMSSchemaUtilities

        ''' <summary>
        ''' This object is used as a syncronization object to ensure that only one user
        ''' can trigger a schema update at a time.
        ''' </summary>
        ''' <remarks></remarks>
        Private Shared mobjSyncLock As New Object
        ''' <summary>
        ''' Stays False after a commit validation failure or any thrown error, so the next call runs
        ''' the check again.
        ''' </summary>
        Private Shared mbSchemaChecked As Boolean = False

        ''' <summary>
        ''' Check and update the schema files in the MMSServer/SPFfiles/Schema directory
        ''' This method will ensure that only one thread can run the schema update at a time.
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared Sub CheckAndUpdateSchema()

            ' Fast path without the lock once a run has succeeded.
            If mbSchemaChecked Then
                Return
            End If

            SyncLock (mobjSyncLock)

                ' Checked again inside the lock because another thread may have finished the
                ' update while this one waited.
                If mbSchemaChecked = False Then
                    OnCheckAndUpdateSchema()
                End If

            End SyncLock

        End Sub

        Private Shared Sub OnCheckAndUpdateSchema()

            Dim lstrFilename As String
            lstrFilename = System.IO.Path.Combine(MMSCommonUtilities.GetSPFFilesFolder(), "Models\MMS\Schema_MMSCore.xml")
            If Not IO.File.Exists(lstrFilename) Then
                Throw New SPFException(1806, "File not found.", lstrFilename)
            End If
            Diagnostics.Tracing.Info(Diagnostics.TracingTypes.ServerConsole, "Checking component schema version for schema file: " & lstrFilename)
            Dim lxmldoc As New XmlDocument
            ' With no resolver, Load does not fetch external DTDs or entities referenced by the
            ' file.
            lxmldoc.XmlResolver = Nothing
            lxmldoc.Load(lstrFilename)

            ' Only the first CompSchema whose IObject UID is MMSComponentCore and that carries
            ' SchemaRevVer decides; if none matches, the code goes straight to the full compare.
            For Each lxmlNode As XmlNode In lxmldoc.SelectNodes("//Container/CompSchema")
                Dim lxmlIObject As XmlNode = lxmlNode.SelectSingleNode("IObject")
                If lxmlIObject IsNot Nothing AndAlso lxmlIObject.Attributes.GetNamedItem("UID").InnerText = "MMSComponentCore" Then
                    Dim lxmlISChemaObj As XmlNode = lxmlNode.SelectSingleNode("ISchemaObj")
                    If lxmlISChemaObj IsNot Nothing AndAlso lxmlISChemaObj.Attributes.GetNamedItem("SchemaRevVer") IsNot Nothing Then
                        ' If the version is up to date, do nothing
                        Dim lstrSchemaRevVer As String = lxmlISChemaObj.Attributes.GetNamedItem("SchemaRevVer").InnerText
                        Diagnostics.Tracing.Info(Diagnostics.TracingTypes.ServerConsole, "Schema Revision version number: " & lstrSchemaRevVer)
                        Dim lobjDBQuery As New MMSDBQueryUtilities
                        ' An up-to-date database ends the run here; otherwise Exit For below
                        ' leaves the loop and the update proceeds.
                        If lobjDBQuery.IsComponentSchemaUpToDate(lstrSchemaRevVer) Then
                            mbSchemaChecked = True
                            Diagnostics.Tracing.Info(Diagnostics.TracingTypes.ServerConsole, "Schema is up-to-date, we don't need to update")
                            Return
                        End If
                        Exit For

                    End If
                End If
            Next

            ' Collects the Container element's attributes keyed by name; they are later copied
            ' onto the root of the load instructions.
            Dim lobjUpdateInfo As New SortedList()
            Diagnostics.Tracing.Info(Diagnostics.TracingTypes.ServerConsole, "Attempt to load the file and extract the container properties.")
            Dim lXmlDocSettings As New System.Xml.XmlReaderSettings
            lXmlDocSettings.ValidationType = ValidationType.None
            lXmlDocSettings.IgnoreWhitespace = True
            lXmlDocSettings.IgnoreComments = True
            lXmlDocSettings.IgnoreProcessingInstructions = True

            'Now we need to extract the contaienr properties from the file.
            Dim lXmlReader As Xml.XmlReader = Nothing
            lXmlReader = Xml.XmlReader.Create(lstrFilename)

            Dim lblnIsValidContainer As Boolean = False
            Dim strContainerID As String = ""
            Dim lstrContainerName As String = String.Empty
            Try
                While (lXmlReader.Read())
                    ' The name is compared upper-cased, so Container matches in any case; only the
                    ' first such element is read, as Exit While follows.
                    If lXmlReader.Name.ToUpper = "CONTAINER" And (lXmlReader.NodeType = XmlNodeType.Element) Then
                        'Add the properties to the list of update info items.
                        Do While lXmlReader.MoveToNextAttribute()
                            lobjUpdateInfo.Add(lXmlReader.Name, lXmlReader.Value)
                        Loop
                        lblnIsValidContainer = True
                        Exit While
                    End If
                End While
            Catch ex As Exception
                ' Any read error, including malformed XML, is rethrown with the original as inner
                ' exception; Finally still closes the reader.
                Throw New Exception("The selected file does not contain valid XML, unable to continue.", ex)
            Finally
                If Not lXmlReader Is Nothing Then
                    lXmlReader.Close()
                    lXmlReader = Nothing
                End If
            End Try
            If Not lblnIsValidContainer Then
                ' Reached when the file has no Container element.
                Throw New Exception("This Is Not a valid SPF container file, cannot continue.")
            End If

            'We need to user a enumerator since we finding out what the container id property is
            Dim lobjEnumerator As IDictionaryEnumerator = lobjUpdateInfo.GetEnumerator
            Do While lobjEnumerator.MoveNext
                If lobjEnumerator.Key.ToString = "ContainerID" OrElse lobjEnumerator.Key.ToString = "IObject_ContainerID" Then
                    strContainerID = lobjEnumerator.Value.ToString
                    lstrContainerName = lobjEnumerator.Value.ToString
                    Exit Do
                End If
            Loop
            lobjEnumerator = Nothing

            Diagnostics.Tracing.Info(Diagnostics.TracingTypes.ServerConsole, "Run the compare operation.")
            Dim lobjSchemaDiffTool As SchemaCompareUtilities = New SchemaCompareUtilities()
            ' The compare writes its result to a file and returns the path; a missing file ends
            ' the run with an error.
            Dim lstrNewFile As String = lobjSchemaDiffTool.RunFileContextCompare(lstrFilename, False, True)
            If Not IO.File.Exists(lstrNewFile) Then
                Throw New SPFException(1854, "File Not found", lstrNewFile)
            End If

            Diagnostics.Tracing.Info(Diagnostics.TracingTypes.ServerConsole, "Instantiate the differences collection.")
            Dim lobjDifferences As New ObjectDifferenceCollection(lstrNewFile)
            ' The collection has read the file by now, so the temporary file can be deleted.
            IO.File.Delete(lstrNewFile)

            'Now we remove the IObject_RelQueryName from relationships if it exists in the file.
            Dim UpdateDifferences As New ObjectDifferenceCollection
            ' Copied so the instructions built from the filtered collection keep the container
            ' properties.
            UpdateDifferences.ContainerProperties = lobjDifferences.ContainerProperties
            For Each lobjDiff As ObjectDifference In lobjDifferences
                ' Every non-RELDEF difference is kept. A RELDEF is kept only when its IObject
                ' interface has a UID property whose value is not one of the three listed; one
                ' lacking either is dropped.
                If lobjDiff.ClassDefinitionUID.ToUpper = "RELDEF" Then
                    If Not lobjDiff.Interfaces("IObject") Is Nothing Then
                        If Not DirectCast(lobjDiff.Interfaces("IObject"), InterfaceDifference).Properties("UID") Is Nothing Then
                            Dim lstrUID As String = DirectCast(DirectCast(lobjDiff.Interfaces("IObject"), InterfaceDifference).Properties("UID"), PropertyDifference).Value
                            ' An empty Value falls back to NewValue, so the UID is found whichever
                            ' of the two carries it.
                            If lstrUID = "" Then lstrUID = DirectCast(DirectCast(lobjDiff.Interfaces("IObject"), InterfaceDifference).Properties("UID"), PropertyDifference).NewValue
                            If lstrUID <> "EquipmentComponentComposition" AndAlso lstrUID <> "PBSItemCollection" AndAlso lstrUID <> "PBSItemNotes" Then
                                UpdateDifferences.Add(lobjDiff)
                            End If
                        End If
                    End If
                Else
                    UpdateDifferences.Add(lobjDiff)
                End If
            Next
            ' When filtering leaves nothing, the run counts as done and no transaction is started.
            If UpdateDifferences.Count = 0 Then
                Diagnostics.Tracing.Info(Diagnostics.TracingTypes.ServerConsole, "No differences found.")
                mbSchemaChecked = True
                Return
            End If

            'Now we need to add root properties to the Container node before we load the file ...
            Diagnostics.Tracing.Info(Diagnostics.TracingTypes.ServerConsole, "Prepare Data for load.")
            Dim lxmldocDiffs As XmlDocument = UpdateDifferences.GetInstructions()

            Dim lobjSortedList As IDictionaryEnumerator = lobjUpdateInfo.GetEnumerator
            Do While lobjSortedList.MoveNext
                ' When the file has ContainerID but not IObject_ContainerID, the value is written
                ' under both names: ContainerID=C1 gives the root IObject_ContainerID=C1 and
                ' ContainerID=C1.
                If lobjSortedList.Key.ToString = "ContainerID" AndAlso Not lobjUpdateInfo.Contains("IObject_ContainerID") Then
                    'If we find ContainerID we need to create the real property we should use which is the Core ContainerID property.
                    lxmldocDiffs.DocumentElement.SetAttribute("IObject_ContainerID", lobjSortedList.Value.ToString)
                End If
                ' Every collected attribute is copied onto the instruction root, overwriting any
                ' attribute of the same name.
                lxmldocDiffs.DocumentElement.SetAttribute(lobjSortedList.Key.ToString, lobjSortedList.Value.ToString)
            Loop
            lobjSortedList = Nothing

            Dim lobjloadReport As LoadReport
            Try
                ' Begun before the loader is created so all loaded changes commit or roll back
                ' together.
                SPFRequestContext.Instance.Transaction.Begin()
                Dim lobjLoader As ISPFLoader = GeneralUtilities.InstantiateObject("SPFLoader", "SPFLoader", "SPFLoader", "ADMIN", True).Interfaces("ISPFLoader")
                ' Only the Container node of the instructions is loaded, in Items format.
                lobjloadReport = lobjLoader.LoadXmlDocument(lxmldocDiffs.DocumentElement.SelectSingleNode("//Container"), DocumentLoadFormat.Items)

                ' Full pre-processing validation runs only when no item failed; with failed items
                ' the rest is committed without validation.
                If lobjloadReport.FailedItems.Count = 0 Then
                    SPFRequestContext.Instance.Transaction.Commit(True, CommitValidationOptions.AllPreProcessing)
                    ' The request's pending new and refreshed items are merged into the report
                    ' without duplicates.
                    lobjloadReport.CreatedObjects.AddRangeUniquely(SPFRequestContext.Instance.NewItemsToSerialize)
                    lobjloadReport.UpdatedObjects.AddRangeUniquely(SPFRequestContext.Instance.RefreshItemsToSerialize)
                Else
                    SPFRequestContext.Instance.Transaction.Commit(True, CommitValidationOptions.NoValidation)
                End If
                ' Reached after either commit branch, as neither threw.
                mbSchemaChecked = True 'No errors were thrown during the schema update

            Catch ex As SPFCommitValidationException
                ' A validation failure is rolled back and not rethrown; the flag stays False so
                ' the check repeats on the next call.
                If SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Rollback()
                End If
            Catch ex As Exception
                If SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Rollback()
                End If
                ' Any other error is rolled back if a transaction is open and rethrown wrapped in
                ' SPFException.
                Throw New SPFException(1329, "There was an error updating the database", ex)
            End Try


        End Sub

    End Class
End Namespace
