' Turns an inspection plan file attached to a plan or routine into database objects.
' LoadInspectionPlanFile chooses an attached file, downloads it to the temp folder and hands it to
' MMSPlannerLoadFile. That method parses the file by extension into a planner container and,
' inside one transaction, creates the objects and marks the file loaded. LoadPlanFileForRoutine
' and AddPlanFileForPlan parse a local .XML file directly. Creation runs in a fixed order: plan
' header, then features, datums and dimensions, then the relationships between them. Every created
' object and relationship is recorded in the shared mobjCreatedObjectsContainer, and the
' relationship step finds its ends only there, by name.
Imports System.IO
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Context
Imports SPF.Diagnostics
Imports IMMS = RENVATEC

Namespace SPF.Server.Utilities
    ''' <summary>
    ''' Holds two pieces of state that live as long as the instance: the record of created objects
    ''' and the UID mode flag. No shown method resets either of them, so successive loads on one
    ''' instance see each other's recorded objects and keep the mode left by AddPlanFileForPlan.
    ''' </summary>
    Public Class MMSInspectionPlanUtilities

        ''' <summary>
        ''' Record of every feature, datum, dimension and relationship created through this
        ''' instance, in creation order. It starts as Nothing and is built on first use by
        ''' MMSPlannerAddCreatedObjectToContainer, which takes it ByRef.
        ''' MMSPlannerGetCreatedObjectByName returns the first name match, so if two loads on the
        ''' same instance create objects with equal names, relationships from the later load attach
        ''' to the earlier object.
        ''' </summary>
        Private mobjCreatedObjectsContainer As CreatedObjectsContainer = Nothing
        ''' <summary>
        ''' While True, IObject.UID is left as object creation set it. AddPlanFileForPlan sets it to
        ''' False, and from then on every feature, datum and dimension created by this instance also
        ''' gets its parsed UID written to IObject.UID.
        ''' </summary>
        Private mbTreatAsNewObjects As Boolean = True

#Region "Load Inspection Plan File"

        ''' <summary>
        ''' Finds the file related to the plan through SPFFileComposition and skips it when its
        ''' MMSFileLoadStatus already has a value; otherwise it downloads the file to the temp
        ''' folder and loads it. Any failure marks the file "Failed" in a separate transaction, is
        ''' traced and is rethrown. The temp copy is deleted in the Finally block whatever the
        ''' outcome. With no attached file the method does nothing and raises no error.
        ''' </summary>
        Public Sub LoadInspectionPlanFile(pojInspectionPlan As IObject)

            ' Load the plan file into database
            ' 1. Get interface ISPFFile.SPFFileName to locate the physical file on File Server
            ' 2. Download the file to the local hard drive

            Dim objPlanFile As FileInfo = Nothing
            ' Declared outside the Try so the Catch block can still reach the chosen file and
            ' record "Failed" on it.
            Dim objInspectionPlanFile As IObject = Nothing

            Try
                ' file name, temp location
                Dim objFiles As IObjectDictionary =
                        pojInspectionPlan.GetEnd2Relationships().GetRels("SPFFileComposition").GetEnd1s()
                Tracing.Info(TracingTypes.MMS, objFiles.Count.ToString & " file(s) attached to inspection plan: " & pojInspectionPlan.Name)
                ' Zero attached files leaves objInspectionPlanFile as Nothing, so the whole load
                ' block below is skipped.
                If objFiles.Count > 0 Then
                    ' Check if one of attached file is .XML
                    Dim enumFile As IObjectEnumerator = objFiles.GetEnumerator()
                    While enumFile.MoveNext()
                        ' The extension test is case-insensitive through ToLower: "Plan.XML"
                        ' matches, "plan.xml.bak" does not. The first matching file in enumeration
                        ' order wins and the loop stops there.
                        If enumFile.Value.Name.ToLower.EndsWith(".xml") Then
                            objInspectionPlanFile = enumFile.Value
                            Exit While
                        End If
                    End While
                    enumFile = Nothing

                    ' If none .XMl, use the first file
                    If objInspectionPlanFile Is Nothing Then
                        ' With no XML attached, the first file is used. MMSPlannerLoadFile then
                        ' parses an .IP file, or only logs a warning for another and writes no status.
                        objInspectionPlanFile = objFiles.Item(0)
                    End If
                End If

                ' Load file into database
                If objInspectionPlanFile IsNot Nothing Then
                    ' Any non-empty status counts as loaded, and the Catch below writes "Failed",
                    ' so later calls skip a file whose load failed once just as they skip a
                    ' successful one. An empty status, left when the parser produced nothing, lets
                    ' a later call try again.
                    If Not MMSInspectionFileLoaded(objInspectionPlanFile) Then
                        Dim ojbSPFFile As ISPFFile = DirectCast(objInspectionPlanFile.Interfaces("ISPFFile"), ISPFFile)
                        ' The temp copy takes the file's SPFLocalFileName inside the temp folder,
                        ' so that name's extension is what MMSPlannerLoadFile later uses to pick a
                        ' parser.
                        Dim strDestPath As String = IO.Path.Combine(IO.Path.GetTempPath, ojbSPFFile.SPFLocalFileName)
                        ojbSPFFile.Download(strDestPath, False)
                        ' objPlanFile is set only after the download call returns, so the Finally
                        ' block deletes a copy only when one was downloaded; if the download
                        ' threw, objPlanFile stays Nothing.
                        objPlanFile = New FileInfo(strDestPath)
                        Tracing.Info(TracingTypes.MMS, "Downloaded inspection plan file to: " & strDestPath)

                        ' If attached file is new one or the file was not loaded before, load inspection plan file

                        If objPlanFile.Exists Then
                            ' Parse inspection plan xml file and load data into database
                            MMSPlannerLoadFile(pojInspectionPlan, objInspectionPlanFile, objPlanFile)
                            ' This is traced even when MMSPlannerLoadFile parsed nothing and only
                            ' logged an unsupported extension, so this trace alone does not prove
                            ' that data was written.
                            Tracing.Info(TracingTypes.MMS, "Loaded inspection plan file: " & strDestPath)
                        End If
                    End If
                End If

            Catch ex As Exception
                ' MMSPlannerLoadFile rolls back its own transaction before rethrowing, and
                ' download errors happen before any transaction, so this Begin starts a fresh
                ' transaction that records only the "Failed" status. If the failure came while the
                ' file was being chosen, objInspectionPlanFile may still be Nothing and no status
                ' is written.
                If objInspectionPlanFile IsNot Nothing Then
                    SPFRequestContext.Instance.Transaction.Begin()
                    objInspectionPlanFile.BeginUpdate()
                    objInspectionPlanFile.Interfaces("IMMSFile").Properties("MMSFileLoadStatus").SetValue("Failed")
                    objInspectionPlanFile.FinishUpdate()
                    SPFRequestContext.Instance.Transaction.Commit()
                End If
                Tracing.Error(TracingTypes.MMS, ex)
                ' Rethrows after tracing so the caller sees the exception; the "Failed" status
                ' above is already committed by then.
                Throw ex
            Finally
                ' Runs on success and on failure, so the downloaded copy is removed whenever
                ' FileInfo reports it present.
                If objPlanFile IsNot Nothing Then
                    If objPlanFile.Exists Then
                        objPlanFile.Delete()
                        objPlanFile.Delete()
                        Tracing.Info(TracingTypes.MMS, "Deleted inspection plan file: " & objPlanFile.FullName)
                    End If
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Parses a local .XML file and creates its objects under the given routine or other
        ''' object. The extension check uses ToUpper, so ".xml" and ".Xml" pass; any other extension
        ''' throws, is traced with the routine's name, creator and creation date, and is rethrown.
        ''' Unlike MMSPlannerLoadFile, it begins no transaction and writes no file status. The
        ''' relationship definitions follow the target's ClassDefinitionUID: "MMSProgram" gets the
        ''' routine variants, any other class the plan variants.
        ''' </summary>
        Public Sub LoadPlanFileForRoutine(pobjRoutine As IObject, pobjFileInfo As FileInfo)

            Try
                Dim objparser As IMMS.InspectionPlan.IMMSPlannerParser = Nothing
                Dim objPCont As IMMS.InspectionPlan.MMSPlannerContainer = Nothing

                ' Use parser to create PlannerContainer Object
                If pobjFileInfo.Extension.ToUpper = ".XML" Then
                    objparser = New IMMS.InspectionPlan.MMSPlannerXMLParser(pobjFileInfo.FullName)
                    ' MMSPlannerReadFile parses the whole file in one call; any parse exception
                    ' lands in the Catch below.
                    objPCont = objparser.MMSPlannerReadFile()
                Else
                    ' "Only support XML file at this point."
                    Throw New Exception("Only support .XML file type for inspection plan file loading. File extension is: " & pobjFileInfo.Extension)
                End If
                ' A parser that returns Nothing leaves the routine untouched and raises no error.
                If objPCont IsNot Nothing Then
                    MMSPlannerLoadPlannerContainer(pobjRoutine, objPCont)
                End If

            Catch ex As Exception
                ' Built inside the Catch so the trace names both the file and the routine; the
                ' exception is passed to Tracing.Error with the text before it is rethrown.
                Dim strErrMsg As String = "Failed to load plan file for routine, file name = " & pobjFileInfo.Name &
                ", routine: " & pobjRoutine.Name &
                ", created by " & pobjRoutine.CreationUser & ", on " & pobjRoutine.CreationDate.ToString
                Tracing.Error(TracingTypes.MMS, strErrMsg, ex)
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Adds a parsed .XML file's contents to a plan that already has data. It creates only the
        ''' features, datums and dimensions whose UID is not already on an object related to the
        ''' plan, and it does not touch the plan header or comments. Dimensions_IP entries are not
        ''' processed on this path. Like LoadPlanFileForRoutine, it opens no transaction and sets no
        ''' file status.
        ''' </summary>
        Public Sub AddPlanFileForPlan(pobjPlan As IObject, pobjFileInfo As FileInfo)

            ' We may need to consider some checking to add mode plan data int a existing plan 
            ' mainly to overcome the risk of re-creating existing data
            ' For now I will just add the new data again

            Try
                Dim objparser As IMMS.InspectionPlan.IMMSPlannerParser = Nothing
                Dim objPCont As IMMS.InspectionPlan.MMSPlannerContainer = Nothing

                ' Use parser to create PlannerContainer Object
                If pobjFileInfo.Extension.ToUpper = ".XML" Then
                    objparser = New IMMS.InspectionPlan.MMSPlannerXMLParser(pobjFileInfo.FullName)
                    objPCont = objparser.MMSPlannerReadFile()
                Else
                    ' "Only support XML file at this point."
                    Throw New Exception("Only support .XML file type for inspection plan file loading. File extension is: " & pobjFileInfo.Extension)
                End If
                If objPCont IsNot Nothing Then
                    ' Set before any object is created so that each new feature, datum and
                    ' dimension also gets its parsed UID as IObject.UID. Nothing sets the flag
                    ' back to True, so later LoadInspectionPlanFile or LoadPlanFileForRoutine
                    ' calls on this same instance keep that behaviour.
                    mbTreatAsNewObjects = False
                    MMSPlannerAddPlannerContainer(pobjPlan, objPCont)
                End If

            Catch ex As Exception
                Dim strErrMsg As String = "Failed to add plan file for inspection plan, file name = " & pobjFileInfo.Name &
                ", plan: " & pobjPlan.Name &
                ", created by " & pobjPlan.CreationUser & ", on " & pobjPlan.CreationDate.ToString
                Tracing.Error(TracingTypes.MMS, strErrMsg, ex)
                Throw ex
            End Try
        End Sub

#Region "Private Methods for Data Loading"

#Region "Plan Level Data Loading"

        ''' <summary>
        ''' Parses the downloaded copy and, on success, creates its objects and marks the file
        ''' "Successful" in one transaction. A file neither .XML nor .IP is only traced as a warning,
        ''' so the caller sees no error and no status is set.
        ''' </summary>
        Private Sub MMSPlannerLoadFile(pobjInspectionPlan As IObject, pobjInspectionPlanFile As IObject, pobjFileInfo As FileInfo)

            ' This should be done within the context of a transaction
            ' begin transaction
            ' check if transation has begun
            ' catch error rollback transaction
            ' end catch rollback transaction

            Try
                ' The parser is chosen by the downloaded copy's extension, compared in upper case:
                ' ".xml" uses the XML parser, ".ip" the IP parser, and any other extension leaves
                ' objPCont as Nothing after a warning.
                Dim objparser As IMMS.InspectionPlan.IMMSPlannerParser = Nothing
                Dim objPCont As IMMS.InspectionPlan.MMSPlannerContainer = Nothing

                ' Use parser to create PlannerContainer Object
                If pobjFileInfo.Extension.ToUpper = ".XML" Then
                    objparser = New IMMS.InspectionPlan.MMSPlannerXMLParser(pobjFileInfo.FullName)
                    objPCont = objparser.MMSPlannerReadFile()
                ElseIf pobjFileInfo.Extension.ToUpper = ".IP" Then
                    objparser = New IMMS.InspectionPlan.MMSPlannerIPParser(pobjFileInfo.FullName)
                    objPCont = objparser.MMSPlannerReadFile()
                Else
                    ' "Only support XML and IP files at this point."
                    Tracing.Warning(TracingTypes.MMS, "Only support .XML and .IP file types for inspection plan file loading. File extension is: " & pobjFileInfo.Extension)
                End If
                ' A Nothing container, from an unsupported extension or an empty parse, skips the
                ' transaction and the status update, and the method returns normally. The file's
                ' status stays empty, so a later LoadInspectionPlanFile call downloads and tries
                ' it again.
                If objPCont IsNot Nothing Then
                    ' Object creation and the "Successful" status share one transaction: if any
                    ' creation throws, the Catch rolls the transaction back, so a failed creation
                    ' does not commit the status.
                    SPFRequestContext.Instance.Transaction.Begin()
                    MMSPlannerLoadPlannerContainer(pobjInspectionPlan, objPCont)

                    ' Update MMSFile.MMSFileLoadStatus
                    pobjInspectionPlanFile.BeginUpdate()
                    ' Reached only after every object and relationship of the container was
                    ' created without an exception.
                    pobjInspectionPlanFile.Interfaces("IMMSFile").Properties("MMSFileLoadStatus").SetValue("Successful")
                    pobjInspectionPlanFile.FinishUpdate()
                    SPFRequestContext.Instance.Transaction.Commit()
                End If

            Catch ex As Exception
                ' Parse errors occur before Begin, so the InTransaction test avoids a rollback
                ' when no transaction was started here. The rethrow lets LoadInspectionPlanFile
                ' record "Failed".
                If SPFRequestContext.Instance.Transaction.InTransaction Then SPFRequestContext.Instance.Transaction.Rollback()

                Tracing.Error(TracingTypes.MMS, ex)
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' The order matters. The plan header is updated first, and only when the target carries
        ''' IMMSInspectionPlan, so a target without it skips this step. Features, datums and both
        ''' kinds of dimensions are created next, and only then are relationships built, because
        ''' MMSPlannerCreatePlannerRelationships looks up their ends among objects already recorded.
        ''' Each call uses a new ContainerDictionary, through which every object and relationship of
        ''' this load is created. Null entries in the parsed lists are skipped, and empty or missing
        ''' lists create nothing.
        ''' </summary>
        Private Sub MMSPlannerLoadPlannerContainer(pobjPlanOrRoutine As IObject, lobjPlannerContainer As IMMS.InspectionPlan.MMSPlannerContainer)
            ' Use SPF Object Container to create database object and relationship in batch
            Dim lobjSPFInspectionPlanContainer As ContainerDictionary = New ContainerDictionary

            ' Update Inspection Plan Object
            If pobjPlanOrRoutine.Interfaces.Contains("IMMSInspectionPlan") Then MMSPlannerUpdateInspectionPlan(pobjPlanOrRoutine, lobjPlannerContainer)

            ' Create Feature
            If lobjPlannerContainer.Features IsNot Nothing AndAlso lobjPlannerContainer.Features.Count > 0 Then
                For Each lobjFeature As IMMS.InspectionPlan.MMSFeature In lobjPlannerContainer.Features
                    If lobjFeature IsNot Nothing Then MMSPlannerCreateFeature(lobjSPFInspectionPlanContainer, pobjPlanOrRoutine, lobjFeature)
                Next
            End If

            ' Create Datum
            If lobjPlannerContainer.Datums IsNot Nothing AndAlso lobjPlannerContainer.Datums.Count > 0 Then
                For Each lobjDatum As IMMS.InspectionPlan.MMSDatum In lobjPlannerContainer.Datums
                    If lobjDatum IsNot Nothing Then MMSPlannerCreateDatum(lobjSPFInspectionPlanContainer, pobjPlanOrRoutine, lobjDatum)
                Next
            End If

            ' Create Dimension
            If lobjPlannerContainer.Dimensions IsNot Nothing AndAlso lobjPlannerContainer.Dimensions.Count > 0 Then
                For Each lobjDimension As IMMS.InspectionPlan.MMSDimension In lobjPlannerContainer.Dimensions
                    If lobjDimension IsNot Nothing Then MMSPlannerCreateDimension(lobjSPFInspectionPlanContainer, pobjPlanOrRoutine, lobjDimension)
                Next
            End If
            ' Entries here are MMSDimension_IP, so the call binds to the overload that can split
            ' one entry into two dimension objects.
            If lobjPlannerContainer.Dimensions_IP IsNot Nothing AndAlso lobjPlannerContainer.Dimensions_IP.Count > 0 Then
                For Each lobjDimension As IMMS.InspectionPlan.MMSDimension_IP In lobjPlannerContainer.Dimensions_IP
                    If lobjDimension IsNot Nothing Then MMSPlannerCreateDimension(lobjSPFInspectionPlanContainer, pobjPlanOrRoutine, lobjDimension)
                Next
            End If

            ' Create relationship
            MMSPlannerCreatePlannerRelationships(lobjSPFInspectionPlanContainer, lobjPlannerContainer)
        End Sub

        ''' <summary>
        ''' Add-mode counterpart of MMSPlannerLoadPlannerContainer. For each kind, the plan's
        ''' existing related objects are read once, and a parsed item is created only when none of
        ''' them carries the same value in its UID property. Skipped items are not recorded in
        ''' mobjCreatedObjectsContainer, so the relationship step that follows cannot find them by
        ''' name and builds no relationships to or from them, unless an earlier load on this
        ''' instance recorded the same name.
        ''' </summary>
        Private Sub MMSPlannerAddPlannerContainer(pobjPlan As IObject, lobjPlannerContainer As IMMS.InspectionPlan.MMSPlannerContainer)
            ' Use SPF Object Container to create database object and relationship in batch
            Dim lobjSPFInspectionPlanContainer As ContainerDictionary = New ContainerDictionary

            ' Add Feature
            If lobjPlannerContainer.Features IsNot Nothing AndAlso lobjPlannerContainer.Features.Count > 0 Then
                ' Looks only at MMSInspectionPlanFeature, the relationship MMSPlannerCreateFeature
                ' uses when the target is not an "MMSProgram". The datum and dimension checks
                ' below likewise use MMSInspectionPlanDatums and MMSInspectionPlanTolerance.
                Dim lobjExistingFeatures As IObjectDictionary = pobjPlan.GetEnd1Relationships.GetRels("MMSInspectionPlanFeature", False).GetEnd2s
                For Each lobjFeature As IMMS.InspectionPlan.MMSFeature In lobjPlannerContainer.Features
                    ' check if UID already exists
                    If MMSCommonUtilities.DictionaryContainsObjectWithProperty(lobjExistingFeatures, "IMMSFeature", "MMSFeatureUID", lobjFeature.FeatureUID) Then
                        Tracing.Info(TracingTypes.MMS, "Feature UID exists in database, UID='" & lobjFeature.FeatureUID & "'")
                    Else
                        Tracing.Info(TracingTypes.MMS, "***Adding feature, UID='" & lobjFeature.FeatureUID & "'")
                        MMSPlannerCreateFeature(lobjSPFInspectionPlanContainer, pobjPlan, lobjFeature)
                    End If
                Next
            End If

            ' Add Datum
            If lobjPlannerContainer.Datums IsNot Nothing AndAlso lobjPlannerContainer.Datums.Count > 0 Then
                Dim lobjExistingDatums As IObjectDictionary = pobjPlan.GetEnd1Relationships.GetRels("MMSInspectionPlanDatums", False).GetEnd2s
                For Each lobjDatum As IMMS.InspectionPlan.MMSDatum In lobjPlannerContainer.Datums
                    ' check if UID already exists
                    If MMSCommonUtilities.DictionaryContainsObjectWithProperty(lobjExistingDatums, "IMMSDatum", "MMSDatumUID", lobjDatum.DatumUID) Then
                        Tracing.Info(TracingTypes.MMS, "Datum UID exists in database, UID='" & lobjDatum.DatumUID & "'")
                    Else
                        Tracing.Info(TracingTypes.MMS, "***Adding datum, UID='" & lobjDatum.DatumUID & "'")
                        MMSPlannerCreateDatum(lobjSPFInspectionPlanContainer, pobjPlan, lobjDatum)
                    End If
                Next
            End If

            ' Add Dimension
            If lobjPlannerContainer.Dimensions IsNot Nothing AndAlso lobjPlannerContainer.Dimensions.Count > 0 Then
                Dim lobjExistingDimensions As IObjectDictionary = pobjPlan.GetEnd1Relationships.GetRels("MMSInspectionPlanTolerance", False).GetEnd2s
                For Each lobjDimension As IMMS.InspectionPlan.MMSDimension In lobjPlannerContainer.Dimensions
                    ' check if UID already exists
                    If MMSCommonUtilities.DictionaryContainsObjectWithProperty(lobjExistingDimensions, "IMMSDimension", "MMSDimensionUID", lobjDimension.DimensionUID) Then
                        Tracing.Info(TracingTypes.MMS, "Dimension UID exists in database, UID='" & lobjDimension.DimensionUID & "'")
                    Else
                        Tracing.Info(TracingTypes.MMS, "***Adding dimension, UID='" & lobjDimension.DimensionUID & "'")
                        MMSPlannerCreateDimension(lobjSPFInspectionPlanContainer, pobjPlan, lobjDimension)
                    End If
                Next
            End If

            ' Create relationship
            MMSPlannerCreatePlannerRelationships(lobjSPFInspectionPlanContainer, lobjPlannerContainer)

            ' Dimensions_IP does not seem to be reentrant...neither tested in this process context yet
        End Sub

#End Region

#Region "Update Inspection Plan Object"

        ''' <summary>
        ''' Writes the header fields and comments onto the plan inside one BeginUpdate/FinishUpdate
        ''' pair. Every write goes through MMSPlannerUpdateObjectProperty, which ignores empty
        ''' values, so a field missing from the file keeps the value the plan already had rather
        ''' than being cleared. With no PlannerHeader, only the comments step runs.
        ''' </summary>
        Private Sub MMSPlannerUpdateInspectionPlan(pobjInspectionPlan As IObject, pobjPlannerContainer As IMMS.InspectionPlan.MMSPlannerContainer)

            ' IMMSPlannerCadInfo
            ' IObject
            ' IMMSInspectionPlan
            ' IMMSPlannerPlanInfo

            ' Both MMSPlannerCadInfoCADName and ObjectName have to populate the MMSPlannerCadInfo_id value.

            pobjInspectionPlan.BeginUpdate()

            ' Update planner container member objects
            If pobjPlannerContainer.PlannerHeader IsNot Nothing Then
                ' IMMSPlannerCadInfo properties
                MMSPlannerUpdateObjectProperty(pobjInspectionPlan, "IMMSPlannerCadInfo", "MMSPlannerCadInfoCADName", pobjPlannerContainer.PlannerHeader.CadInfo_id)
                ' This is the same property as the line above. When CadInfo_name is non-empty it
                ' replaces CadInfo_id, and when it is empty the id written above stays. Example:
                ' id "42" with name "" leaves "42"; id "42" with name "Bracket" leaves "Bracket".
                MMSPlannerUpdateObjectProperty(pobjInspectionPlan, "IMMSPlannerCadInfo", "MMSPlannerCadInfoCADName", pobjPlannerContainer.PlannerHeader.CadInfo_name)
                MMSPlannerUpdateObjectProperty(pobjInspectionPlan, "IMMSPlannerCadInfo", "MMSPlannerCadInfoCADRev", pobjPlannerContainer.PlannerHeader.CadInfo_revision)

                ' IObject properties
                MMSPlannerUpdateObjectProperty(pobjInspectionPlan, "IObject", "Name", pobjPlannerContainer.PlannerHeader.InspectionPlanInfo_name)
                MMSPlannerUpdateObjectProperty(pobjInspectionPlan, "IMMSInspectionPlan", "MMSPlannerUnits", pobjPlannerContainer.PlannerHeader.InspectionPlanInfo_units)

                ' IMMSInspectionPlan properties

                ' IMMSPlannerPlanInfo properties
                MMSPlannerUpdateObjectProperty(pobjInspectionPlan, "IMMSPlannerPlanInfo", "MMSPlannerPlanInfoApplication", pobjPlannerContainer.PlannerHeader.PlanInfo_application)
                MMSPlannerUpdateObjectProperty(pobjInspectionPlan, "IMMSPlannerPlanInfo", "MMSPlannerPlanInfoVendor", pobjPlannerContainer.PlannerHeader.PlanInfo_vendor)
                MMSPlannerUpdateObjectProperty(pobjInspectionPlan, "IMMSPlannerPlanInfo", "MMSPlannerPlanInfoVersion", pobjPlannerContainer.PlannerHeader.PlanInfo_version)

                MMSPlannerUpdateObjectProperty(pobjInspectionPlan, "IMMSInspectionPlan", "MMSPlannerPlanCreator", pobjPlannerContainer.PlannerHeader.PlanCreator)
                MMSPlannerUpdateObjectProperty(pobjInspectionPlan, "IMMSInspectionPlan", "MMSPlannerPlanPartName", pobjPlannerContainer.PlannerHeader.PlanPartName)
                MMSPlannerUpdateObjectProperty(pobjInspectionPlan, "IMMSInspectionPlan", "MMSPlannerDocumentationNotes", pobjPlannerContainer.PlannerHeader.PlanDocumentationNotes)
                MMSPlannerUpdateObjectProperty(pobjInspectionPlan, "IMMSInspectionPlan", "MMSPlannerPlanRevisedDateTime", pobjPlannerContainer.PlannerHeader.PlanRevisedDateTime)
                MMSPlannerUpdateObjectProperty(pobjInspectionPlan, "IMMSInspectionPlan", "MMSPlannerCreationDateTime", pobjPlannerContainer.PlannerHeader.PlanCreationDateTime)
                MMSPlannerUpdateObjectProperty(pobjInspectionPlan, "IMMSInspectionPlan", "MMSPlannerReportNotes", pobjPlannerContainer.PlannerHeader.ReportNotes)
                MMSPlannerUpdateObjectProperty(pobjInspectionPlan, "IMMSInspectionPlan", "MMSPlannerWorkinstructions", pobjPlannerContainer.PlannerHeader.WorkInstructions)
            End If

            ' Joins the parsed comments with "~". Example: "A","B","C" gives "A~B~C". A leading
            ' empty comment leaves the result empty, so the next comment starts it: "","B" gives
            ' "B". An empty comment later in the list adds a bare separator: "A","","C" gives
            ' "A~~C".
            Dim strPlannerComments As String = String.Empty
            If pobjPlannerContainer.PlannerComments IsNot Nothing AndAlso pobjPlannerContainer.PlannerComments.Count > 0 Then
                For Each strComment As String In pobjPlannerContainer.PlannerComments
                    If String.IsNullOrEmpty(strPlannerComments) Then
                        strPlannerComments = strComment
                    Else
                        strPlannerComments &= "~" & strComment
                    End If
                Next
            End If
            ' With no comments the joined string is empty and the helper writes nothing, so
            ' comments already on the plan are kept.
            MMSPlannerUpdateObjectProperty(pobjInspectionPlan, "IMMSInspectionPlan", "MMSPlannerComments", strPlannerComments)

            pobjInspectionPlan.FinishUpdate()

        End Sub
        ''' <summary>
        ''' Central setter used for objects and relationships alike. Null or empty values and a null
        ''' target are ignored, so callers can pass optional parsed fields and possibly-Nothing
        ''' relationship results without checking them first. Values are written as strings, and the
        ''' interface and property are looked up by name on each call.
        ''' </summary>
        Private Sub MMSPlannerUpdateObjectProperty(pobjObjectToUpdate As IObject, pstrInterfaceDef As String, pstrPropertyDef As String, pstrValue As String)
            If Not String.IsNullOrEmpty(pstrValue) Then
                If pobjObjectToUpdate IsNot Nothing Then pobjObjectToUpdate.Interfaces(pstrInterfaceDef).Properties(pstrPropertyDef).SetValue(pstrValue)
            End If
        End Sub

#End Region

#Region "Create MMS Object"

        ''' <summary>
        ''' Creates one MMSFeature named after the parsed Label, fills its interfaces from whichever
        ''' geometry blocks are present, completes creation, records it and relates it to the plan
        ''' or routine. The Label is also the lookup key for every later relationship: feature-set
        ''' members, a datum's FeatureLabel and a dimension's FeatureId or FeatureLabels entries
        ''' must equal it to connect.
        ''' </summary>
        Private Sub MMSPlannerCreateFeature(pobjSPFInspectionPlanContainer As ContainerDictionary, pobjPlanOrRoutine As IObject, pobjFeature As IMMS.InspectionPlan.MMSFeature)

            ' Create Feature, no interface ?, perhaps IMSBoundary for feature like line and circle

            Dim objFeatureObj As IObject = pobjSPFInspectionPlanContainer.CreateObject("MMSFeature", pobjFeature.Label, "", "", "")
            ' IMMSFeature Properties
            MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeature", "MMSFeatureFeatureType", pobjFeature.Type)
            MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeature", "MMSFeatureCADID", pobjFeature.CADPointer)
            MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeature", "MMSFeatureFeatureID", pobjFeature.UID)
            MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeature", "MMSFeatureUID", pobjFeature.FeatureUID)

            ' Only in add mode, when mbTreatAsNewObjects is False, is the parsed FeatureUID also
            ' written as IObject.UID; the helper skips an empty FeatureUID either way.
            If Not mbTreatAsNewObjects Then
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IObject", "UID", pobjFeature.FeatureUID)
            End If

            ' IMMSFeatureFlushGap Object
            MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureFlushGap", "MMSFeatureFlushGapWidth", pobjFeature.GAPWidth)

            ' IMMSFeaturePoint1 Object
            If pobjFeature.Point1 IsNot Nothing Then
                ' Each optional point, vector and shape block is written only when the parser
                ' produced it; an absent block leaves its interface's properties unset.
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeaturePoint1", "MMSFeaturePoint1_X", pobjFeature.Point1.X)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeaturePoint1", "MMSFeaturePoint1_Y", pobjFeature.Point1.Y)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeaturePoint1", "MMSFeaturePoint1_Z", pobjFeature.Point1.Z)
            End If

            ' IMMSFeaturePoint2 Object
            If pobjFeature.Point2 IsNot Nothing Then
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeaturePoint2", "MMSFeaturePoint2_X", pobjFeature.Point2.X)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeaturePoint2", "MMSFeaturePoint2_Y", pobjFeature.Point2.Y)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeaturePoint2", "MMSFeaturePoint2_Z", pobjFeature.Point2.Z)
            End If

            ' IMMSFeaturePoint3 Object
            If pobjFeature.Point3 IsNot Nothing Then
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeaturePoint3", "MMSFeaturePoint3_X", pobjFeature.Point3.X)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeaturePoint3", "MMSFeaturePoint3_Y", pobjFeature.Point3.Y)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeaturePoint3", "MMSFeaturePoint3_Z", pobjFeature.Point3.Z)
            End If

            ' IMMSFeatureVector1 Object
            If pobjFeature.Vector1 IsNot Nothing Then
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureVector1", "MMSFeatureVector1_I", pobjFeature.Vector1.I)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureVector1", "MMSFeatureVector1_J", pobjFeature.Vector1.J)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureVector1", "MMSFeatureVector1_K", pobjFeature.Vector1.K)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureVector1", "MMSFeatureVector1_type", pobjFeature.Vector1.type)
            End If

            ' IMMSFeatureVector2 Object
            If pobjFeature.Vector2 IsNot Nothing Then
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureVector2", "MMSFeatureVector2_I", pobjFeature.Vector2.I)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureVector2", "MMSFeatureVector2_J", pobjFeature.Vector2.J)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureVector2", "MMSFeatureVector2_K", pobjFeature.Vector2.K)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureVector2", "MMSFeatureVector2_type", pobjFeature.Vector2.type)
            End If

            ' IMMSFeatureVector3 Object
            If pobjFeature.Vector3 IsNot Nothing Then
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureVector3", "MMSFeatureVector3_I", pobjFeature.Vector3.I)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureVector3", "MMSFeatureVector3_J", pobjFeature.Vector3.J)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureVector3", "MMSFeatureVector3_K", pobjFeature.Vector3.K)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureVector3", "MMSFeatureVector3_type", pobjFeature.Vector3.type)
            End If

            ' Specific Feature Data ' Is the interface created for other than line, vertex, point and scan?

            ' IMMSFeatureLine Object
            If pobjFeature.LINE IsNot Nothing Then
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureLine", "MMSFeatureLineLength", pobjFeature.LINE.Length)
            End If

            ' IMMSFeatureCircle Object
            If pobjFeature.CIRCLE IsNot Nothing Then
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureCircle", "MMSFeatureCircleDiameter", pobjFeature.CIRCLE.Diameter)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureCircle", "MMSFeatureCircleIn_Out", pobjFeature.CIRCLE.IN_OUT)
            End If

            ' IMMSFeatureCylinder Object
            If pobjFeature.CYLINDER IsNot Nothing Then
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureCylinder", "MMSFeatureCylinderDiameter", pobjFeature.CYLINDER.Diameter)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureCylinder", "MMSFeatureCylinderInOut", pobjFeature.CYLINDER.IN_OUT)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureCylinder", "MMSFeatureCylinderLength", pobjFeature.CYLINDER.Length)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureCylinder", "MMSFeatureCylinderAngleStart", pobjFeature.CYLINDER.AngleStart)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureCylinder", "MMSFeatureCylinderAngleEnd", pobjFeature.CYLINDER.AngleEnd)
            End If

            ' IMMSFeatureSphere Object
            If pobjFeature.SPHERE IsNot Nothing Then
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureSphere", "MMSFeatureSphereDiameter", pobjFeature.SPHERE.Diameter)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureSphere", "MMSFeatureSphereInOut", pobjFeature.SPHERE.IN_OUT)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureSphere", "MMSFeatureSphereAngleStart", pobjFeature.SPHERE.AngleStart)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureSphere", "MMSFeatureSphereAngleEnd", pobjFeature.SPHERE.AngleEnd)
            End If

            ' IMMSFeatureSlot Object
            If pobjFeature.SLOT IsNot Nothing Then
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureSlot", "MMSFeatureSlotInOut", pobjFeature.SLOT.IN_OUT)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureSlot", "MMSFeatureSlotLength", pobjFeature.SLOT.Length)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureSlot", "MMSFeatureSlotWidth", pobjFeature.SLOT.Width)
            End If

            ' IMMSFeatureCone Object
            If pobjFeature.CONE IsNot Nothing Then
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureCone", "MMSFeatureConeAngle", pobjFeature.CONE.Angle)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureCone", "MMSFeatureConeInOut", pobjFeature.CONE.IN_OUT)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureCone", "MMSFeatureConeLength", pobjFeature.CONE.LENGTH)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureCone", "MMSFeatureConeMajorDiam", pobjFeature.CONE.MAJOR_DIAM)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureCone", "MMSFeatureConeMinorDiam", pobjFeature.CONE.MINOR_DIAM)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureCone", "MMSFeatureConeAngleStart", pobjFeature.CONE.AngleStart)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureCone", "MMSFeatureConeAngleEnd", pobjFeature.CONE.AngleEnd)
            End If

            ' IMMSFeatureEllipse Object
            If pobjFeature.ELLIPSE IsNot Nothing Then
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureEllipse", "MMSFeatureELLIPSEInOut", pobjFeature.ELLIPSE.IN_OUT)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureEllipse", "MMSFeatureEllipseDiam1", pobjFeature.ELLIPSE.Diameter1)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureEllipse", "MMSFeatureELLIPSEDiam2", pobjFeature.ELLIPSE.Diameter2)
            End If

            ' IMMSFeaturePolygon Object
            If pobjFeature.POLYGON IsNot Nothing Then
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeaturePolygon", "MMSFeaturePolygonInOut", pobjFeature.POLYGON.IN_OUT)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeaturePolygon", "MMSFeaturePolygonDiam", pobjFeature.POLYGON.Diameter)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeaturePolygon", "MMSFeaturePolygonSides", pobjFeature.POLYGON.Sides)
            End If

            ' IMMSFeatureScan Object
            If pobjFeature.SCAN IsNot Nothing Then
                ' The scan's points are stored as the single string that ScanPointsString returns,
                ' together with the spacing.
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureScan", "MMSFeatureScanScanPoints", pobjFeature.SCAN.ScanPointsString())
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureScan", "MMSFeatureScanSpacing", pobjFeature.SCAN.Spacing)
            End If

            ' IMMSFeatureFeatureSet does not seem to have any properties (most probably because it not used as an
            ' feature that creates an Object, it is used as a list of features
            ' that refer to other objects (ie lines and cirlces etc)

            If pobjFeature.FEATURESET IsNot Nothing AndAlso pobjFeature.FEATURESET.Count > 0 Then
                Dim objFeatureSetInterface As IInterface = objFeatureObj.Interfaces.Item("IMMSFeatureFeatureSet", True)
            End If

            ' Feature Generics
            If pobjFeature.Generic IsNot Nothing Then
                ' Generic values are written whenever a Generic block exists, independent of the
                ' shape blocks above, so a feature can carry both.
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureGeneric", "MMSFeatureGenericFeatureType", pobjFeature.Generic.FeatureType)

                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureGeneric", "MMSFeatureGenericAngle", pobjFeature.Generic.angle)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureGeneric", "MMSFeatureGenericDiam", pobjFeature.Generic.diameter)
                MMSPlannerUpdateObjectProperty(objFeatureObj, "IMMSFeatureGeneric", "MMSFeatureGenericLength", pobjFeature.Generic.length)
            End If

            ' save new feature object to database
            objFeatureObj.GetClassDefinition().FinishCreate(objFeatureObj)
            ' Recorded after FinishCreate so that the relationship step later finds the completed
            ' object by its Label. Recording it first also ensures mobjCreatedObjectsContainer
            ' exists when it is passed to MMSPlannerCreateRel below.
            MMSPlannerAddCreatedObjectToContainer(objFeatureObj, CreatedObjectType.Feature, mobjCreatedObjectsContainer)

            Dim strRelDefUID As String = "MMSInspectionPlanFeature"
            ' The relationship is chosen by exact class: "MMSProgram" targets use
            ' MMSRoutineFeature, and every other class, including a plan, uses
            ' MMSInspectionPlanFeature. The datum and dimension creators repeat this pattern.
            If pobjPlanOrRoutine.ClassDefinitionUID = "MMSProgram" Then strRelDefUID = "MMSRoutineFeature"
            MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, pobjPlanOrRoutine, objFeatureObj, strRelDefUID, mobjCreatedObjectsContainer)
        End Sub

        ''' <summary>
        ''' Creates one MMSDatum named after the parsed Name, which is the key
        ''' MMSPlannerCreatePlannerRelationships uses to find it for datum-feature and
        ''' datum-tolerance relationships. In add mode the DatumUID also becomes IObject.UID.
        ''' </summary>
        Private Sub MMSPlannerCreateDatum(pobjSPFInspectionPlanContainer As ContainerDictionary, pobjPlanOrRoutine As IObject, pobjDatum As IMMS.InspectionPlan.MMSDatum)

            Dim objDatumObj As IObject = pobjSPFInspectionPlanContainer.CreateObject("MMSDatum", pobjDatum.Name, "", "", "")
            ' IMMSDatum Properties
            MMSPlannerUpdateObjectProperty(objDatumObj, "IMMSDatum", "MMSDatumUID", pobjDatum.DatumUID)
            If Not mbTreatAsNewObjects Then
                MMSPlannerUpdateObjectProperty(objDatumObj, "IObject", "UID", pobjDatum.DatumUID)
            End If

            ' save new datum object to database
            objDatumObj.GetClassDefinition().FinishCreate(objDatumObj)
            MMSPlannerAddCreatedObjectToContainer(objDatumObj, CreatedObjectType.Datum, mobjCreatedObjectsContainer)

            Dim strRelDefUID As String = "MMSInspectionPlanDatums"
            If pobjPlanOrRoutine.ClassDefinitionUID = "MMSProgram" Then strRelDefUID = "MMSRoutineDatums"

            ' HasA is a containment-Relationship between a Dimension and a Datum, some questions: 
            ' MMSPlannerHasAOccurrence already exists (link), but is this one also needed separately?
            ' MMSPlannerHasA -> MMSDimension
            ' MMSPlannerHasA -> MMSDatum

            MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, pobjPlanOrRoutine, objDatumObj, strRelDefUID, mobjCreatedObjectsContainer)

        End Sub

        ''' <summary>
        ''' Creates one MMSDimension per parsed XML dimension, named after its Label, which is the
        ''' key the relationship step uses with the feature and datum references. Tolerances come
        ''' from minus_tol and plus_tol, and the ANGLE, ARITY, DISTANCE and LOCATION blocks each
        ''' fill their own properties when present.
        ''' </summary>
        Private Sub MMSPlannerCreateDimension(pobjSPFInspectionPlanContainer As ContainerDictionary, pobjPlanOrRoutine As IObject, pobjDimension As IMMS.InspectionPlan.MMSDimension)

            Dim objDimensionObj As IObject = pobjSPFInspectionPlanContainer.CreateObject("MMSDimension", pobjDimension.Label, "", "", "")
            ' IMMSDimension Properties
            MMSPlannerUpdateObjectProperty(objDimensionObj, "IMMSDimension", "MMSDimensionDimensionType", pobjDimension.DimensionType)
            MMSPlannerUpdateObjectProperty(objDimensionObj, "IMMSDimension", "MMSDimensionMTol", pobjDimension.minus_tol)
            MMSPlannerUpdateObjectProperty(objDimensionObj, "IMMSDimension", "MMSDimensionPTol", pobjDimension.plus_tol)
            MMSPlannerUpdateObjectProperty(objDimensionObj, "IMMSDimension", "MMSDimensionUID", pobjDimension.DimensionUID)
            If Not mbTreatAsNewObjects Then
                MMSPlannerUpdateObjectProperty(objDimensionObj, "IObject", "UID", pobjDimension.DimensionUID)
            End If

            ' IMMSDimensionAngle Object
            If pobjDimension.ANGLE IsNot Nothing Then
                MMSPlannerUpdateObjectProperty(objDimensionObj, "IMMSDimensionAngle", "MMSDimensionAngleRel", pobjDimension.ANGLE.Relationship)
                MMSPlannerUpdateObjectProperty(objDimensionObj, "IMMSDimensionAngle", "MMSDimensionAngleType", pobjDimension.ANGLE.type)
            End If

            ' IMMSDimensionAlity Object
            If pobjDimension.ARITY IsNot Nothing Then
                ' IMMSDimensionAlity does not seem to have a property called DatumRef

                MMSPlannerUpdateObjectProperty(objDimensionObj, "IMMSDimension", "MMSDimensionDiameterSymbol", pobjDimension.ARITY.DiameterSymbol)
                MMSPlannerUpdateObjectProperty(objDimensionObj, "IMMSDimension", "MMSDimensionMaterialModifier", pobjDimension.ARITY.MaterialModifier)

                Dim objDimensionArity As IInterface = objDimensionObj.Interfaces.Item("IMMSDimensionAlity", True)

            End If

            ' IMMSDimensionDistance Object
            If pobjDimension.DISTANCE IsNot Nothing Then
                ' IMMSDimension Properties
                MMSPlannerUpdateObjectProperty(objDimensionObj, "IMMSDimension", "MMSDimensionDiameterSymbol", pobjDimension.DISTANCE.DiameterSymbol)
                ' ARITY and DISTANCE both write MMSDimensionDiameterSymbol and
                ' MMSDimensionMaterialModifier on IMMSDimension. When both blocks exist, these
                ' DISTANCE values are written later and win, unless they are empty, in which case
                ' the ARITY values stay.
                MMSPlannerUpdateObjectProperty(objDimensionObj, "IMMSDimension", "MMSDimensionMaterialModifier", pobjDimension.DISTANCE.MaterialModifier)

                MMSPlannerUpdateObjectProperty(objDimensionObj, "IMMSDimensionDistance", "MMSDimensionDistanceAxis", pobjDimension.DISTANCE.Axis)
                ' IMMSDimensionDistance does not seem to have a property called DatumRef

                MMSPlannerUpdateObjectProperty(objDimensionObj, "IMMSDimensionDistance", "MMSDimensionDistanceRadiusType", pobjDimension.DISTANCE.RadiusType)
                MMSPlannerUpdateObjectProperty(objDimensionObj, "IMMSDimensionDistance", "MMSDimensionDistanceRel", pobjDimension.DISTANCE.Relationship)
                MMSPlannerUpdateObjectProperty(objDimensionObj, "IMMSDimensionDistance", "MMSDimensionDistanceType", pobjDimension.DISTANCE.type)

                If Not objDimensionObj.Interfaces.Contains("IMMSDimensionDistance") Then
                    Dim objDimensionDistance As IInterface = objDimensionObj.Interfaces.Item("IMMSDimensionDistance", True)
                End If

            End If

            ' IMMSDimensionLocation Object
            If pobjDimension.LOCATION IsNot Nothing Then
                MMSPlannerUpdateObjectProperty(objDimensionObj, "IMMSDimensionLocation", "MMSDimensionLocationAdditionalAxis", pobjDimension.LOCATION.AdditionalAxis)
                MMSPlannerUpdateObjectProperty(objDimensionObj, "IMMSDimensionLocation", "MMSDimensionLocationType", pobjDimension.LOCATION.location_type)
            End If

            ' save new dimension object to database
            objDimensionObj.GetClassDefinition().FinishCreate(objDimensionObj)
            MMSPlannerAddCreatedObjectToContainer(objDimensionObj, CreatedObjectType.Dimension, mobjCreatedObjectsContainer)

            Dim strRelDefUID As String = "MMSInspectionPlanTolerance"
            If pobjPlanOrRoutine.ClassDefinitionUID = "MMSProgram" Then strRelDefUID = "MMSRoutineTolerance"
            MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, pobjPlanOrRoutine, objDimensionObj, strRelDefUID, mobjCreatedObjectsContainer)
        End Sub

        ''' <summary>
        ''' Overload for .IP dimensions: one parsed entry yields up to two MMSDimension objects.
        ''' ToleranceType produces one named after the Label, and ToleranceType2 produces one named
        ''' Label, "-" and its type. An entry with neither produces nothing. PTol comes from
        ''' TOL.value and MTol from TOL.NEGTOL; without a TOL block only the dimension type is set.
        ''' </summary>
        Private Sub MMSPlannerCreateDimension(pobjSPFInspectionPlanContainer As ContainerDictionary, pobjPlanOrRoutine As IObject, pobjDimension As IMMS.InspectionPlan.MMSDimension_IP)

            If pobjDimension.ToleranceType IsNot Nothing Then
                Dim objDimObj As IObject = pobjSPFInspectionPlanContainer.CreateObject("MMSDimension", pobjDimension.Label, "", "", "")
                MMSPlannerUpdateObjectProperty(objDimObj, "IMMSDimension", "MMSDimensionDimensionType", pobjDimension.ToleranceType.type)
                If pobjDimension.ToleranceType.TOL IsNot Nothing Then
                    MMSPlannerUpdateObjectProperty(objDimObj, "IMMSDimension", "MMSDimensionPTol", pobjDimension.ToleranceType.TOL.value)
                    MMSPlannerUpdateObjectProperty(objDimObj, "IMMSDimension", "MMSDimensionMTol", pobjDimension.ToleranceType.TOL.NEGTOL)
                    MMSPlannerUpdateObjectProperty(objDimObj, "IMMSDimension", "MMSDimensionExtendLength", pobjDimension.ToleranceType.TOL.EXTENDLENGTH)
                    MMSPlannerUpdateObjectProperty(objDimObj, "IMMSDimension", "MMSDimensionDiameterSymbol", pobjDimension.ToleranceType.TOL.DiameterSymbol)
                    MMSPlannerUpdateObjectProperty(objDimObj, "IMMSDimension", "MMSDimensionMaterialModifier", pobjDimension.ToleranceType.TOL.MaterialModifier)
                End If
                Dim objDimensionArity As IInterface = objDimObj.Interfaces.Item("IMMSDimensionAlity", True)

                ' save new dimension object to database
                objDimObj.GetClassDefinition().FinishCreate(objDimObj)
                ' Both objects from one .IP entry are recorded as Dimension, so only their
                ' different names keep later lookups apart.
                MMSPlannerAddCreatedObjectToContainer(objDimObj, CreatedObjectType.Dimension, mobjCreatedObjectsContainer)

                Dim strRelDefUID As String = "MMSInspectionPlanTolerance"
                If pobjPlanOrRoutine.ClassDefinitionUID = "MMSProgram" Then strRelDefUID = "MMSRoutineTolerance"

                MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, pobjPlanOrRoutine, objDimObj, strRelDefUID, mobjCreatedObjectsContainer)
            End If

            If pobjDimension.ToleranceType2 IsNot Nothing Then
                ' Example: Label "D7" with ToleranceType2.type "FLAT" gives the name "D7-FLAT"; an
                ' empty type gives "D7-". MMSPlannerCreatePlannerRelationships rebuilds this exact
                ' string to find the object, so both places must change together.
                Dim objDimObj As IObject = pobjSPFInspectionPlanContainer.CreateObject("MMSDimension", pobjDimension.Label & "-" & pobjDimension.ToleranceType2.type, "", "", "")
                MMSPlannerUpdateObjectProperty(objDimObj, "IMMSDimension", "MMSDimensionDimensionType", pobjDimension.ToleranceType2.type)
                If pobjDimension.ToleranceType2.TOL IsNot Nothing Then
                    MMSPlannerUpdateObjectProperty(objDimObj, "IMMSDimension", "MMSDimensionPTol", pobjDimension.ToleranceType2.TOL.value)
                    MMSPlannerUpdateObjectProperty(objDimObj, "IMMSDimension", "MMSDimensionMTol", pobjDimension.ToleranceType2.TOL.NEGTOL)
                    MMSPlannerUpdateObjectProperty(objDimObj, "IMMSDimension", "MMSDimensionExtendLength", pobjDimension.ToleranceType2.TOL.EXTENDLENGTH)
                    MMSPlannerUpdateObjectProperty(objDimObj, "IMMSDimension", "MMSDimensionDiameterSymbol", pobjDimension.ToleranceType2.TOL.DiameterSymbol)
                    MMSPlannerUpdateObjectProperty(objDimObj, "IMMSDimension", "MMSDimensionMaterialModifier", pobjDimension.ToleranceType2.TOL.MaterialModifier)
                End If
                Dim objDimensionArity As IInterface = objDimObj.Interfaces.Item("IMMSDimensionAlity", True)

                ' save new dimension object to database
                objDimObj.GetClassDefinition().FinishCreate(objDimObj)
                MMSPlannerAddCreatedObjectToContainer(objDimObj, CreatedObjectType.Dimension, mobjCreatedObjectsContainer)

                Dim strRelDefUID As String = "MMSInspectionPlanTolerance"
                If pobjPlanOrRoutine.ClassDefinitionUID = "MMSProgram" Then strRelDefUID = "MMSRoutineTolerance"

                MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, pobjPlanOrRoutine, objDimObj, strRelDefUID, mobjCreatedObjectsContainer)
            End If

        End Sub

#End Region

        ''' <summary>
        ''' Second pass that links the objects created in the first pass. Every end is found by name
        ''' through MMSPlannerGetCreatedObjectByName: features by Label, datums by Name and
        ''' dimensions by Label. When an end is not found, the relationship is skipped without
        ''' error, so a reference in the file that matches no created name simply loses its link.
        ''' MMSPlannerCreateRel suppresses exact duplicates, so a reference repeated in the file
        ''' yields one relationship.
        ''' </summary>
        Private Sub MMSPlannerCreatePlannerRelationships(pobjSPFInspectionPlanContainer As ContainerDictionary,
            pobjPlannerContainer As IMMS.InspectionPlan.MMSPlannerContainer)

            ' Create relations between Feature
            If pobjPlannerContainer.Features IsNot Nothing AndAlso pobjPlannerContainer.Features.Count > 0 Then
                For Each lobjFeature As IMMS.InspectionPlan.MMSFeature In pobjPlannerContainer.Features

                    ' Create featureSet relationship
                    If lobjFeature.FEATURESET IsNot Nothing AndAlso lobjFeature.FEATURESET.Count > 0 Then
                        ' Logic
                        ' 1. Find and relate Feature and FeatureSet in the container
                        ' 2. Query Database
                        Dim lobjFeatureSet As IObject = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, lobjFeature.Label, CreatedObjectType.Feature)
                        ' The feature that carries the FEATURESET list is End1 and each listed
                        ' member is End2. Example: set "FS1" lists "L1" and "C2" but only "L1" was
                        ' created, so FS1 gets one MMSFeatureFeatureSetContains relationship, to
                        ' L1.
                        If lobjFeatureSet IsNot Nothing Then
                            For Each larrstrFeatureSetItem As String In lobjFeature.FEATURESET
                                Dim lobjFeatureSetItem As IObject = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, larrstrFeatureSetItem, CreatedObjectType.Feature)
                                If lobjFeatureSetItem IsNot Nothing Then
                                    MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, lobjFeatureSet, lobjFeatureSetItem, "MMSFeatureFeatureSetContains", mobjCreatedObjectsContainer)
                                End If
                            Next
                        End If
                    End If ' FeatureSet

                Next lobjFeature
            End If ' Features

            ' Create relations between Datum and Feature
            If pobjPlannerContainer.Datums IsNot Nothing AndAlso pobjPlannerContainer.Datums.Count > 0 Then
                For Each lobjDatum As IMMS.InspectionPlan.MMSDatum In pobjPlannerContainer.Datums
                    ' Only datums recorded by this instance can match, so a datum skipped in add
                    ' mode as already existing gets no new MMSDatumFeature link.
                    Dim lobjDatumObj As IObject = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, lobjDatum.Name, CreatedObjectType.Datum)
                    If lobjDatumObj IsNot Nothing Then
                        ' create Datum Feature Relationship
                        Dim lobjFeature As IObject = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, lobjDatum.FeatureLabel, CreatedObjectType.Feature)
                        If lobjFeature IsNot Nothing Then
                            MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, lobjDatumObj, lobjFeature, "MMSDatumFeature", mobjCreatedObjectsContainer)
                        End If
                    End If

                Next
            End If ' Datums

            ' Create relations between Dimension and Feature & Datum
            If pobjPlannerContainer.Dimensions IsNot Nothing AndAlso pobjPlannerContainer.Dimensions.Count > 0 Then
                For Each lobjDimension As IMMS.InspectionPlan.MMSDimension In pobjPlannerContainer.Dimensions
                    ' Feature relationships run from the feature to this dimension: each non-empty
                    ' FeatureId1 to FeatureId4 that names a created feature yields one
                    ' MMSFeatureTolerance.
                    Dim lobjDimObj As IObject = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, lobjDimension.Label, CreatedObjectType.Dimension)
                    If lobjDimObj IsNot Nothing Then

                        Dim lobjFeatureObj As IObject = Nothing

                        ' Find Feature and create relationship
                        If Not String.IsNullOrEmpty(lobjDimension.FeatureId1) Then
                            lobjFeatureObj = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, lobjDimension.FeatureId1, CreatedObjectType.Feature)
                            If lobjFeatureObj IsNot Nothing Then MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, lobjFeatureObj, lobjDimObj, "MMSFeatureTolerance", mobjCreatedObjectsContainer)
                        End If
                        ' If FeatureId2 names the same feature as FeatureId1, MMSPlannerCreateRel
                        ' finds the relationship it has just recorded and creates no second one.
                        If Not String.IsNullOrEmpty(lobjDimension.FeatureId2) Then
                            lobjFeatureObj = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, lobjDimension.FeatureId2, CreatedObjectType.Feature)
                            If lobjFeatureObj IsNot Nothing Then MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, lobjFeatureObj, lobjDimObj, "MMSFeatureTolerance", mobjCreatedObjectsContainer)
                        End If
                        If Not String.IsNullOrEmpty(lobjDimension.FeatureId3) Then
                            lobjFeatureObj = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, lobjDimension.FeatureId3, CreatedObjectType.Feature)
                            If lobjFeatureObj IsNot Nothing Then MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, lobjFeatureObj, lobjDimObj, "MMSFeatureTolerance", mobjCreatedObjectsContainer)
                        End If
                        If Not String.IsNullOrEmpty(lobjDimension.FeatureId4) Then
                            lobjFeatureObj = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, lobjDimension.FeatureId4, CreatedObjectType.Feature)
                            If lobjFeatureObj IsNot Nothing Then MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, lobjFeatureObj, lobjDimObj, "MMSFeatureTolerance", mobjCreatedObjectsContainer)
                        End If

                        ' Create datum to tolerance
                        If lobjDimension.ARITY IsNot Nothing Then
                            ' Datum references run from the datum to this dimension as
                            ' MMSDatumTolerance, and each reference's MaterialModifier is stored
                            ' on the relationship object itself.
                            Dim lobjDatumObj As IObject = Nothing
                            Dim lobjRel As IObject
                            Dim lobjRelAttributeObject As IObject

                            If lobjDimension.ARITY.DatumReference1 IsNot Nothing Then
                                lobjDatumObj = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, lobjDimension.ARITY.DatumReference1.DatumName, CreatedObjectType.Datum)
                                If lobjDatumObj IsNot Nothing Then
                                    ' MMSPlannerCreateRel returns Nothing when the same datum
                                    ' already links to this dimension, and the property helper
                                    ' ignores a Nothing target. Example: DatumReference1 and
                                    ' DatumReference2 both naming "A" give one relationship that
                                    ' carries only DatumReference1's modifier.
                                    lobjRel = MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, lobjDatumObj, lobjDimObj, "MMSDatumTolerance", mobjCreatedObjectsContainer)
                                    '  Set the MaterialModifier attribute that lives on the relationship
                                    lobjRelAttributeObject = lobjRel
                                    MMSPlannerUpdateObjectProperty(lobjRelAttributeObject, "IMMSDatumTolerance", "MMSDatumMaterialModifier", lobjDimension.ARITY.DatumReference1.MaterialModifier)
                                End If
                            End If
                            If lobjDimension.ARITY.DatumReference2 IsNot Nothing Then
                                lobjDatumObj = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, lobjDimension.ARITY.DatumReference2.DatumName, CreatedObjectType.Datum)
                                If lobjDatumObj IsNot Nothing Then
                                    lobjRel = MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, lobjDatumObj, lobjDimObj, "MMSDatumTolerance", mobjCreatedObjectsContainer)
                                    ' Set the MaterialModifier attribute that lives on the relationship
                                    lobjRelAttributeObject = lobjRel
                                    MMSPlannerUpdateObjectProperty(lobjRelAttributeObject, "IMMSDatumTolerance", "MMSDatumMaterialModifier", lobjDimension.ARITY.DatumReference2.MaterialModifier)
                                End If
                            End If
                            If lobjDimension.ARITY.DatumReference3 IsNot Nothing Then
                                lobjDatumObj = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, lobjDimension.ARITY.DatumReference3.DatumName, CreatedObjectType.Datum)
                                If lobjDatumObj IsNot Nothing Then
                                    lobjRel = MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, lobjDatumObj, lobjDimObj, "MMSDatumTolerance", mobjCreatedObjectsContainer)
                                    ' Set the MaterialModifier attribute that lives on the relationship
                                    lobjRelAttributeObject = lobjRel
                                    MMSPlannerUpdateObjectProperty(lobjRelAttributeObject, "IMMSDatumTolerance", "MMSDatumMaterialModifier", lobjDimension.ARITY.DatumReference3.MaterialModifier)
                                End If
                            End If
                        End If ' Tolerance data
                    End If ' lobjDimObj
                Next lobjDimension
            End If ' Dimensions
            ' .IP dimensions are looked up under the same names MMSPlannerCreateDimension gave
            ' them. The datum and FeatureLabels handling below applies to both the ToleranceType
            ' object and the ToleranceType2 object, so a feature listed once in FeatureLabels is
            ' linked to both.
            If pobjPlannerContainer.Dimensions_IP IsNot Nothing AndAlso pobjPlannerContainer.Dimensions_IP.Count > 0 Then
                For Each lobjDimension As IMMS.InspectionPlan.MMSDimension_IP In pobjPlannerContainer.Dimensions_IP

                    If lobjDimension.ToleranceType IsNot Nothing Then
                        ' Only entries with a ToleranceType produced an object under the bare
                        ' Label, so the lookup runs only in that case.
                        Dim lobjDimObj As IObject = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, lobjDimension.Label, CreatedObjectType.Dimension)
                        If lobjDimObj IsNot Nothing Then

                            Dim lobjDatumObj As IObject = Nothing

                            ' Datum-Tolerance relationship
                            Dim lobjRel As IObject
                            Dim lobjRelAttributeObject As IObject

                            ' DAT, DAT2 and DAT3 follow the same rule as the XML datum references:
                            ' one MMSDatumTolerance per distinct datum, and on a duplicate the
                            ' first reference's MaterialModifier is kept.
                            If lobjDimension.ToleranceType.DAT IsNot Nothing Then
                                lobjDatumObj = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, lobjDimension.ToleranceType.DAT.DatumName, CreatedObjectType.Datum)
                                If lobjDatumObj IsNot Nothing Then
                                    lobjRel = MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, lobjDatumObj, lobjDimObj, "MMSDatumTolerance", mobjCreatedObjectsContainer)
                                    '  Set the MaterialModifier attribute that lives on the relationship
                                    lobjRelAttributeObject = lobjRel
                                    MMSPlannerUpdateObjectProperty(lobjRelAttributeObject, "IMMSDatumTolerance", "MMSDatumMaterialModifier", lobjDimension.ToleranceType.DAT.MaterialModifier)
                                End If
                            End If
                            If lobjDimension.ToleranceType.DAT2 IsNot Nothing Then
                                lobjDatumObj = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, lobjDimension.ToleranceType.DAT2.DatumName, CreatedObjectType.Datum)
                                If lobjDatumObj IsNot Nothing Then
                                    lobjRel = MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, lobjDatumObj, lobjDimObj, "MMSDatumTolerance", mobjCreatedObjectsContainer)
                                    ' Set the MaterialModifier attribute that lives on the relationship
                                    lobjRelAttributeObject = lobjRel
                                    MMSPlannerUpdateObjectProperty(lobjRelAttributeObject, "IMMSDatumTolerance", "MMSDatumMaterialModifier", lobjDimension.ToleranceType.DAT2.MaterialModifier)
                                End If
                            End If
                            If lobjDimension.ToleranceType.DAT3 IsNot Nothing Then
                                lobjDatumObj = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, lobjDimension.ToleranceType.DAT3.DatumName, CreatedObjectType.Datum)
                                If lobjDatumObj IsNot Nothing Then
                                    lobjRel = MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, lobjDatumObj, lobjDimObj, "MMSDatumTolerance", mobjCreatedObjectsContainer)
                                    ' Set the MaterialModifier attribute that lives on the relationship
                                    lobjRelAttributeObject = lobjRel
                                    MMSPlannerUpdateObjectProperty(lobjRelAttributeObject, "IMMSDatumTolerance", "MMSDatumMaterialModifier", lobjDimension.ToleranceType.DAT3.MaterialModifier)
                                End If
                            End If

                            ' Feature-Tolerance relationship
                            If lobjDimension.FeatureLabels IsNot Nothing AndAlso lobjDimension.FeatureLabels.Count > 0 Then
                                ' Each label in FeatureLabels that names a created feature gets an
                                ' MMSFeatureTolerance to this dimension; the returned relationship
                                ' is not used further.
                                For Each larrstrFeatureID As String In lobjDimension.FeatureLabels
                                    Dim lobjFeatureObj As IObject = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, larrstrFeatureID, CreatedObjectType.Feature)
                                    If lobjFeatureObj IsNot Nothing Then
                                        lobjRel = MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, lobjFeatureObj, lobjDimObj, "MMSFeatureTolerance", mobjCreatedObjectsContainer)
                                    End If
                                Next
                            End If

                        End If ' lobjDimObj
                    End If ' ToleranceType

                    If lobjDimension.ToleranceType2 IsNot Nothing Then
                        ' The name must be built exactly as in the MMSDimension_IP overload of
                        ' MMSPlannerCreateDimension, so an empty ToleranceType2 type again gives
                        ' the Label with a trailing "-".
                        Dim lobjDimObj As IObject = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, lobjDimension.Label & "-" & lobjDimension.ToleranceType2.type, CreatedObjectType.Dimension)
                        If lobjDimObj IsNot Nothing Then

                            Dim lobjDatumObj As IObject = Nothing

                            ' Datum-Tolerance relationship
                            Dim lobjRel As IObject
                            Dim lobjRelAttributeObject As IObject

                            If lobjDimension.ToleranceType2.DAT IsNot Nothing Then
                                lobjDatumObj = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, lobjDimension.ToleranceType2.DAT.DatumName, CreatedObjectType.Datum)
                                If lobjDatumObj IsNot Nothing Then
                                    lobjRel = MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, lobjDatumObj, lobjDimObj, "MMSDatumTolerance", mobjCreatedObjectsContainer)
                                    '  Set the MaterialModifier attribute that lives on the relationship
                                    lobjRelAttributeObject = lobjRel
                                    MMSPlannerUpdateObjectProperty(lobjRelAttributeObject, "IMMSDatumTolerance", "MMSDatumMaterialModifier", lobjDimension.ToleranceType2.DAT.MaterialModifier)
                                End If
                            End If
                            If lobjDimension.ToleranceType2.DAT2 IsNot Nothing Then
                                lobjDatumObj = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, lobjDimension.ToleranceType2.DAT2.DatumName, CreatedObjectType.Datum)
                                If lobjDatumObj IsNot Nothing Then
                                    lobjRel = MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, lobjDatumObj, lobjDimObj, "MMSDatumTolerance", mobjCreatedObjectsContainer)
                                    ' Set the MaterialModifier attribute that lives on the relationship
                                    lobjRelAttributeObject = lobjRel
                                    MMSPlannerUpdateObjectProperty(lobjRelAttributeObject, "IMMSDatumTolerance", "MMSDatumMaterialModifier", lobjDimension.ToleranceType2.DAT2.MaterialModifier)
                                End If
                            End If
                            If lobjDimension.ToleranceType2.DAT3 IsNot Nothing Then
                                lobjDatumObj = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, lobjDimension.ToleranceType2.DAT3.DatumName, CreatedObjectType.Datum)
                                If lobjDatumObj IsNot Nothing Then
                                    lobjRel = MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, lobjDatumObj, lobjDimObj, "MMSDatumTolerance", mobjCreatedObjectsContainer)
                                    ' Set the MaterialModifier attribute that lives on the relationship
                                    lobjRelAttributeObject = lobjRel
                                    MMSPlannerUpdateObjectProperty(lobjRelAttributeObject, "IMMSDatumTolerance", "MMSDatumMaterialModifier", lobjDimension.ToleranceType2.DAT3.MaterialModifier)
                                End If
                            End If

                            ' Feature-Tolerance relationship
                            If lobjDimension.FeatureLabels IsNot Nothing AndAlso lobjDimension.FeatureLabels.Count > 0 Then
                                For Each larrstrFeatureID As String In lobjDimension.FeatureLabels
                                    Dim lobjFeatureObj As IObject = MMSPlannerGetCreatedObjectByName(mobjCreatedObjectsContainer, larrstrFeatureID, CreatedObjectType.Feature)
                                    If lobjFeatureObj IsNot Nothing Then
                                        lobjRel = MMSPlannerCreateRel(pobjSPFInspectionPlanContainer, lobjFeatureObj, lobjDimObj, "MMSFeatureTolerance", mobjCreatedObjectsContainer)
                                    End If
                                Next
                            End If

                        End If ' lobjDimObj
                    End If ' ToleranceType2

                Next lobjDimension
            End If ' Dimensions_IP

        End Sub

        ''' <summary>
        ''' Returns True when MMSFileLoadStatus exists and shows any non-empty value, "Successful"
        ''' and "Failed" alike. A missing property or an empty display value returns False, and
        ''' LoadInspectionPlanFile then loads the file.
        ''' </summary>
        Private Function MMSInspectionFileLoaded(pobjFile As IObject) As Boolean
            Return pobjFile.Interfaces("IMMSFile").Properties("MMSFileLoadStatus") IsNot Nothing AndAlso
                 Not String.IsNullOrEmpty((pobjFile.Interfaces("IMMSFile").Properties("MMSFileLoadStatus").ToDisplayValue))
        End Function

#Region "Queue created objects for updates"
        ''' <summary>
        ''' Selects which list of CreatedObjectsContainer a call stores into or searches. Rel
        ''' entries can be stored, but MMSPlannerGetCreatedObjectByName has no branch for Rel, so a
        ''' name search with Rel always returns Nothing.
        ''' </summary>
        Private Enum CreatedObjectType
            Datum
            Dimension
            Feature
            Rel
        End Enum
        ''' <summary>
        ''' Four lists, one per CreatedObjectType, each Nothing until its first object arrives;
        ''' readers must test for Nothing before use, as both helpers below do.
        ''' </summary>
        Private Class CreatedObjectsContainer
            Public Property Datums As List(Of IObject)
            Public Property Dimensions As List(Of IObject)
            Public Property Features As List(Of IObject)
            Public Property Rels As List(Of IObject)
        End Class

        ''' <summary>
        ''' Appends to the list for the given type, creating the container and the list on first
        ''' use. The container is ByRef so a newly built one reaches the caller's variable. Callers
        ''' pass mobjCreatedObjectsContainer directly or, in MMSPlannerCreateRel, a reference that
        ''' is already non-null, because an object is always recorded before a relationship is made.
        ''' </summary>
        Private Sub MMSPlannerAddCreatedObjectToContainer(pobjCreatedObject As IObject, peCreatedObjectType As CreatedObjectType, ByRef pobjContainer As CreatedObjectsContainer)
            If pobjContainer Is Nothing Then pobjContainer = New CreatedObjectsContainer
            If peCreatedObjectType = CreatedObjectType.Datum Then
                If pobjContainer.Datums Is Nothing Then pobjContainer.Datums = New List(Of IObject)
                pobjContainer.Datums.Add(pobjCreatedObject)
            ElseIf peCreatedObjectType = CreatedObjectType.Dimension Then
                If pobjContainer.Dimensions Is Nothing Then pobjContainer.Dimensions = New List(Of IObject)
                pobjContainer.Dimensions.Add(pobjCreatedObject)
            ElseIf peCreatedObjectType = CreatedObjectType.Feature Then
                If pobjContainer.Features Is Nothing Then pobjContainer.Features = New List(Of IObject)
                pobjContainer.Features.Add(pobjCreatedObject)
            ElseIf peCreatedObjectType = CreatedObjectType.Rel Then
                If pobjContainer.Rels Is Nothing Then pobjContainer.Rels = New List(Of IObject)
                pobjContainer.Rels.Add(pobjCreatedObject)
            End If
        End Sub
        ''' <summary>
        ''' Linear search of one list for the first object whose Name equals the given id, so its
        ''' cost grows with the number of objects of that kind already recorded. A null container,
        ''' an empty id or a list not yet built returns Nothing.
        ''' </summary>
        Private Function MMSPlannerGetCreatedObjectByName(pobjContainer As CreatedObjectsContainer, pstrObjectID As String, peCreatedObjectType As CreatedObjectType) As IObject
            If pobjContainer Is Nothing Then Return Nothing
            If String.IsNullOrEmpty(pstrObjectID) Then Return Nothing
            Dim objList As List(Of IObject) = Nothing
            Dim lobjReturnObject As IObject = Nothing
            If peCreatedObjectType = CreatedObjectType.Datum Then
                If pobjContainer.Datums Is Nothing Then Return Nothing
                objList = pobjContainer.Datums
            ElseIf peCreatedObjectType = CreatedObjectType.Dimension Then
                If pobjContainer.Dimensions Is Nothing Then Return Nothing
                objList = pobjContainer.Dimensions
            ElseIf peCreatedObjectType = CreatedObjectType.Feature Then
                If pobjContainer.Features Is Nothing Then Return Nothing
                objList = pobjContainer.Features
            End If
            If objList IsNot Nothing Then
                For Each lobjMatchObject As IObject In objList
                    If lobjMatchObject.Name = pstrObjectID Then
                        lobjReturnObject = lobjMatchObject
                        Exit For
                    End If
                Next

            End If
            Return lobjReturnObject
        End Function
        ''' <summary>
        ''' Creates a relationship through the batch container unless this instance has already
        ''' recorded one with the same End1 UID, End2 UID and definition. It returns the new
        ''' relationship, or Nothing when it finds a duplicate, and callers rely on that Nothing to
        ''' skip setting attributes. Relationships that exist in the database but are not recorded
        ''' here are not checked.
        ''' </summary>
        Private Function MMSPlannerCreateRel(pobjSPFInspectionPlanContainer As ContainerDictionary,
            pobjEnd1 As IObject, pobjEnd2 As IObject,
            pstrRelDef As String,
            pobjCreatedObjectsContainer As CreatedObjectsContainer) As IObject
            Dim objRelObj As IObject = Nothing
            Dim lobjExistingRel As IObject = Nothing


            If pobjCreatedObjectsContainer IsNot Nothing Then
                If pobjCreatedObjectsContainer.Rels IsNot Nothing AndAlso pobjCreatedObjectsContainer.Rels.Count > 0 Then
                    For Each lobjRelObject As IObject In pobjCreatedObjectsContainer.Rels
                        Dim lobjRelInterface As IRel = DirectCast(lobjRelObject.Interfaces("IRel"), IRel)
                        ' Example: a second MMSFeatureTolerance from feature F1 to dimension D1
                        ' matches the first on UID1, UID2 and DefUID and is not created; the same
                        ' two ends under a different definition would not match.
                        If lobjRelInterface.UID1 = pobjEnd1.UID AndAlso lobjRelInterface.UID2 = pobjEnd2.UID AndAlso lobjRelInterface.DefUID = pstrRelDef Then
                            lobjExistingRel = lobjRelObject
                            Exit For
                        End If
                    Next
                End If
            End If
            If lobjExistingRel Is Nothing Then
                objRelObj = pobjSPFInspectionPlanContainer.CreateRelation(pstrRelDef, pobjEnd1, pobjEnd2)

                ' save new relationship object to database
                objRelObj.GetClassDefinition().FinishCreate(objRelObj)
                ' Recording the new relationship is what lets the check above catch later
                ' duplicates made through this same instance.
                MMSPlannerAddCreatedObjectToContainer(objRelObj, CreatedObjectType.Rel, pobjCreatedObjectsContainer)
            End If
            Return objRelObj
        End Function
#End Region

#End Region

#End Region

    End Class


End Namespace
