' Stand-in for the engineering-data server: the start, a console program doing the server's part for
' the plug-ins of 002 and 003. It opens the store, loads the server's core schema, the plug-in
' assemblies and their schema files, makes their modules, loads objects from XML files (in the form
' the serializer writes), runs request files in order in this one process and prints each response,
' and runs one poll of a scheduler. Its settings come from SPFStart.exe.config (appSettings); a
' relative path there is taken from the start's folder, one in the arguments from the current folder.
'
'   SPFStart.exe [-user <login name>] [-data <objects.xml>]... [-poll <scheduler UID>] [<request.xml>]...
'
' A request file holds the request (the <Query> element the APIs read); its attribute API names the
' API class (its name, or its full name), found in the plug-ins (a class of no namespace too) and run
' as the server runs it: a new request context for the login user and the session of this run, the
' class made, its imports composed, then OnDeSerialize, OnHandlerBody and OnSerialize. The optional
' attribute Config names the configuration item the request creates and queries in (else the top
' configuration). A failed request prints <Error Type=".." [Number=".."]>message</Error>, rolls back
' its transaction, and the start goes on with the next; the exit code is the number of failures.
Imports System.Collections.Specialized
Imports System.ComponentModel.Composition
Imports System.ComponentModel.Composition.Hosting
Imports System.Configuration
Imports System.Reflection
Imports System.Security.Principal
Imports SPF.Server
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Email
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Default
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities

Public Module modStart

    Private Const Usage As String = "Usage: SPFStart.exe [-user <login name>] [-data <objects.xml>]... [-poll <scheduler UID>] [<request.xml>]..."

#Region "Variables of the run"
    Private mcolSettings As NameValueCollection
    Private mobjOut As TextWriter
    Private mcolPlugIns As List(Of Assembly)
    Private mstrSessionID As String
    ''' <summary>The current folder the start was started in, which the files of its arguments are taken from (the WorkingFolder setting changes it).</summary>
    Private mstrArgumentFolder As String
    Private mstrUserName As String
    Private mobjLoginUser As ISPFLoginUser
    Private mobjEmailServer As ISPFEmailServer
    Private mobjComposition As CompositionContainer
#End Region

    Public Function Main(ByVal parrArguments As String()) As Integer
        Return Run(parrArguments, ConfigurationManager.AppSettings, Console.Out)
    End Function

    ''' <summary>
    ''' Does what the arguments ask with the settings given, writing to pobjOut; returns the number
    ''' of requests (and poll) that failed, 1 when the store, schema, plug-ins or data can't be
    ''' loaded, 2 for wrong arguments or an unknown login user.
    ''' </summary>
    Public Function Run(ByVal parrArguments As String(), ByVal pcolSettings As NameValueCollection, ByVal pobjOut As TextWriter) As Integer
        mcolSettings = pcolSettings
        mobjOut = pobjOut
        Dim lstrUser As String = pcolSettings("LoginUser")
        Dim lstrPoll As String = Nothing
        Dim lcolDataFiles As New List(Of String)
        Dim lcolRequestFiles As New List(Of String)
        Dim lintIndex As Integer = 0
        While lintIndex < parrArguments.Length
            Dim lstrArgument As String = parrArguments(lintIndex)
            If lstrArgument = "-user" OrElse lstrArgument = "-data" OrElse lstrArgument = "-poll" Then
                If lintIndex + 1 >= parrArguments.Length Then
                    pobjOut.WriteLine(lstrArgument & " needs a value. " & Usage)
                    Return 2
                End If
                lintIndex += 1
                Select Case lstrArgument
                    Case "-user" : lstrUser = parrArguments(lintIndex)
                    Case "-data" : lcolDataFiles.Add(parrArguments(lintIndex))
                    Case "-poll" : lstrPoll = parrArguments(lintIndex)
                End Select
            ElseIf lstrArgument.StartsWith("-") Then
                pobjOut.WriteLine("Unknown option " & lstrArgument & ". " & Usage)
                Return 2
            Else
                lcolRequestFiles.Add(lstrArgument)
            End If
            lintIndex += 1
        End While

        ' The client's session (the SessionID setting), else a new one for this run.
        mstrSessionID = If(pcolSettings("SessionID"), Guid.NewGuid().ToString("N"))
        mstrUserName = lstrUser
        mobjLoginUser = Nothing
        Try
            mstrArgumentFolder = Environment.CurrentDirectory
            OpenServer()
            For Each lstrDataFile As String In lcolDataFiles
                LoadData(lstrDataFile)
            Next
            FindConfigurationTop()
        Catch ex As Exception
            SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.ServerConsole, ex)
            WriteError(ex)
            Return 1
        End Try

        If lcolRequestFiles.Count = 0 AndAlso lstrPoll Is Nothing Then Return 0
        BeginRequest(NewQuery(), Nothing)
        Dim lobjUser As IObject = If(String.IsNullOrEmpty(lstrUser), Nothing, SPFRequestContext.Instance.GetLoginUser(lstrUser))
        If lobjUser Is Nothing Then
            pobjOut.WriteLine("The store has no SPFLoginUser with the login name '" & lstrUser & "' (-user or the LoginUser setting).")
            Return 2
        End If
        mobjLoginUser = DirectCast(lobjUser.ToInterface("ISPFLoginUser"), ISPFLoginUser)

        Dim lintFailures As Integer = 0
        For Each lstrRequestFile As String In lcolRequestFiles
            If Not RunRequestFile(lstrRequestFile) Then lintFailures += 1
        Next
        If lstrPoll IsNot Nothing AndAlso Not RunPoll(lstrPoll) Then lintFailures += 1
        Return lintFailures
    End Function

#Region "Settings"

    ''' <summary>The setting as a full path (relative to the start's folder).</summary>
    Private Function SettingPath(ByVal pstrKey As String) As String
        Dim lstrValue As String = mcolSettings(pstrKey)
        If String.IsNullOrEmpty(lstrValue) Then Throw New ConfigurationErrorsException("The setting " & pstrKey & " is missing.")
        Return FullPath(lstrValue)
    End Function

    Private Function FullPath(ByVal pstrPath As String) As String
        Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, pstrPath))
    End Function

    ''' <summary>The entries of a list setting (separated by ';').</summary>
    Private Function ListSetting(ByVal pstrKey As String) As List(Of String)
        Return If(mcolSettings(pstrKey), String.Empty).Split(";"c).Select(Function(s) s.Trim()).Where(Function(s) s.Length > 0).ToList()
    End Function

#End Region

#Region "Opening"

    ''' <summary>Readies the process as the server's, opens the store with the schemas and plug-ins, makes the plug-ins' modules and the mail and composition services.</summary>
    Private Sub OpenServer()
        ' What the server's process has: TEMP (a Windows process always does) and the web site's folder (HttpRuntime.AppDomainAppPath).
        If String.IsNullOrEmpty(Environment.GetEnvironmentVariable("TEMP")) Then Environment.SetEnvironmentVariable("TEMP", Path.GetTempPath())
        ' Its working folder, the Windows folders its plug-ins name and the PATH of its programs (modEnvironment).
        modEnvironment.Ready(If(String.IsNullOrEmpty(mcolSettings("WorkingFolder")), Nothing, SettingPath("WorkingFolder")), ListSetting("WindowsFolders"), ListSetting("CaseBlindFolders").Select(Function(f) FullPath(f)), ListSetting("ProgramFolders").Select(Function(f) FullPath(f)))
        If Not String.IsNullOrEmpty(mcolSettings("AppPath")) Then OpenSite(SettingPath("AppPath"))
        If String.Equals(mcolSettings("MMSWebService"), "True", StringComparison.OrdinalIgnoreCase) Then mobjOut.WriteLine(MMSWebServiceStandIn.Start(mcolSettings("FileServiceDirectory")))
        Dim lstrStoreFile As String = SettingPath("StoreFile")
        Directory.CreateDirectory(Path.GetDirectoryName(lstrStoreFile))
        Dim lstrPlugInFolder As String = SettingPath("PlugInFolder")
        Dim lcolPlugInFiles As List(Of String) = ListSetting("PlugIns").Select(Function(f) Path.Combine(lstrPlugInFolder, f)).ToList()
        Dim lcolSchemaFiles As List(Of String) = ListSetting("SchemaFiles").Select(Function(f) FullPath(f)).ToList()
        If Not String.IsNullOrEmpty(mcolSettings("AppPath")) Then
            PutModels(lstrPlugInFolder, SettingPath("AppPath"))
            PutPlugIns(lcolPlugInFiles, SettingPath("AppPath"))
        End If
        SPFApplicationContext.Instance.Open(lstrStoreFile, lcolPlugInFiles, lcolSchemaFiles)
        SPF.Server.Components.FileService.SPFVaults.Settings = mcolSettings
        mcolPlugIns = lcolPlugInFiles.Select(Function(f) Assembly.LoadFrom(f)).ToList()

        For Each lobjAssembly As Assembly In mcolPlugIns
            For Each lobjType As Type In TypesOf(lobjAssembly)
                If GetType(SPF.Server.Modules.Model.ModuleBase).IsAssignableFrom(lobjType) AndAlso Not lobjType.IsAbstract Then
                    Activator.CreateInstance(lobjType)
                    mobjOut.WriteLine("Module " & lobjType.FullName & " of " & lobjAssembly.GetName().Name & " loaded.")
                End If
            Next
        Next

        mobjEmailServer = Nothing
        If Not String.IsNullOrEmpty(mcolSettings("SMTPServer")) OrElse Not String.IsNullOrEmpty(mcolSettings("SMTPPickupFolder")) Then
            mobjEmailServer = New SPFEmailServer(mcolSettings("SMTPServer"), CInt(If(mcolSettings("SMTPPort"), "25")), mcolSettings("SMTPFrom")) With {
                .PickupFolder = If(String.IsNullOrEmpty(mcolSettings("SMTPPickupFolder")), Nothing, SettingPath("SMTPPickupFolder"))}
        End If
        mobjComposition = New CompositionContainer(New AssemblyCatalog(GetType(ServerAPI).Assembly))
    End Sub

    ''' <summary>
    ''' Makes this process the server's web site of the folder, as its host does: the folder is
    ''' HttpRuntime.AppDomainAppPath, and its web.config, written anew from the start's settings, holds
    ''' the appSettings the plug-ins read (ConfigurationManager.AppSettings). Mono's System.Web puts its
    ''' own configuration in place of the process's the first time anything touches HttpRuntime, and
    ''' that one reads the site's web.config only in a hosted application: so the site is marked as
    ''' hosted and HttpRuntime touched here, before any request, and the settings never change
    ''' part-way through a run (in a test runner's AppDomain they were lost at that moment).
    ''' </summary>
    Private Sub OpenSite(ByVal pstrAppPath As String)
        Directory.CreateDirectory(pstrAppPath)
        Dim lobjConfig As New XElement("configuration", New XElement("appSettings",
            mcolSettings.AllKeys.Select(Function(k) New XElement("add", New XAttribute("key", k), New XAttribute("value", mcolSettings(k))))))
        lobjConfig.Save(Path.Combine(pstrAppPath, "web.config"))
        AppDomain.CurrentDomain.SetData(".appPath", pstrAppPath.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar)
        AppDomain.CurrentDomain.SetData(".appVPath", "/")
        AppDomain.CurrentDomain.SetData(".:!MonoAspNetHostedApp!:.", "yes")
        System.Web.HttpRuntime.AppDomainAppPath.ToString()
    End Sub

    ''' <summary>
    ''' Puts the files the plug-ins ship under Models (the component schema) into the server's SPFFiles
    ''' folder, three levels above the site's, where the plug-ins read them by their Windows paths
    ''' (Models\MMS\...). Elsewhere than on Windows such a path is one file name to File.Exists and a
    ''' path of folders to the XML readers, so each file is put under both.
    ''' </summary>
    Private Sub PutModels(ByVal pstrPlugInFolder As String, ByVal pstrAppPath As String)
        Dim lstrModels As String = Path.Combine(pstrPlugInFolder, "Models")
        If Not Directory.Exists(lstrModels) Then Return
        Dim lstrSPFFiles As String = New DirectoryInfo(pstrAppPath).Parent.Parent.Parent.FullName
        For Each lstrFile As String In Directory.GetFiles(lstrModels, "*", SearchOption.AllDirectories)
            Dim lstrRelative As String = lstrFile.Substring(pstrPlugInFolder.Length).TrimStart(Path.DirectorySeparatorChar)
            For Each lstrTarget As String In {lstrRelative, lstrRelative.Replace(Path.DirectorySeparatorChar, "\"c)}.Distinct()
                Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(lstrSPFFiles, lstrTarget)))
                File.Copy(lstrFile, Path.Combine(lstrSPFFiles, lstrTarget), True)
            Next
        Next
    End Sub

    ''' <summary>Puts the plug-ins into the site's bin folder, where the server's site holds them (MMSGetServerInfo reads them there).</summary>
    Private Sub PutPlugIns(ByVal pcolPlugInFiles As List(Of String), ByVal pstrAppPath As String)
        Dim lstrBin As String = Directory.CreateDirectory(Path.Combine(pstrAppPath, "bin")).FullName
        For Each lstrFile As String In pcolPlugInFiles
            File.Copy(lstrFile, Path.Combine(lstrBin, Path.GetFileName(lstrFile)), True)
        Next
    End Sub

    ''' <summary>The types of the assembly that load (a type whose references are missing is left out).</summary>
    Private Function TypesOf(ByVal pobjAssembly As Assembly) As IEnumerable(Of Type)
        Try
            Return pobjAssembly.GetTypes()
        Catch ex As ReflectionTypeLoadException
            Return ex.Types.Where(Function(t) t IsNot Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Loads the objects, then the relationships, of the XML file (the form the serializer writes) in
    ''' one transaction, then runs the instructions loaded (each from its first instruction layer).
    ''' </summary>
    Private Sub LoadData(ByVal pstrFile As String)
        Dim lobjDocument As New XmlDocument()
        lobjDocument.Load(Path.GetFullPath(Path.Combine(mstrArgumentFolder, pstrFile)))
        BeginRequest(NewQuery(), Nothing)
        Dim lcolElements As List(Of XmlElement) = lobjDocument.DocumentElement.ChildNodes.OfType(Of XmlElement)().Where(Function(e) e.Name <> "Structure").ToList()
        Dim lintObjects As Integer = 0
        Dim lintRels As Integer = 0
        Dim lcolInstructions As New List(Of IInstruction)
        SPFRequestContext.Instance.Transaction.Begin()
        Try
            For Each lobjElement As XmlElement In lcolElements.Where(Function(e) e.Name <> "Rel")
                Dim lobjObject As IObject = GeneralUtilities.InstantiateObject(lobjElement)
                lobjObject.GetClassDefinition().FinishCreate(lobjObject)
                If lobjObject.Interfaces.OfType(Of IInstruction)().Any() Then lcolInstructions.Add(lobjObject.Interfaces.OfType(Of IInstruction)().First())
                lintObjects += 1
            Next
            For Each lobjElement As XmlElement In lcolElements.Where(Function(e) e.Name = "Rel")
                Dim lobjRel As IObject = GeneralUtilities.InstantiateRelation(lobjElement)
                lobjRel.GetClassDefinition().FinishCreate(lobjRel)
                lintRels += 1
            Next
            lcolInstructions.ForEach(Sub(i) i.Execute())
            SPFRequestContext.Instance.Transaction.Commit()
        Catch
            SPFRequestContext.Instance.Transaction.Rollback()
            Throw
        End Try
        mobjOut.WriteLine("Loaded " & lintObjects & " objects and " & lintRels & " relationships from " & pstrFile & ".")
    End Sub

    ''' <summary>The top configuration is the stored CF_ConfigurationTop, when there is one.</summary>
    Private Sub FindConfigurationTop()
        BeginRequest(NewQuery(), Nothing)
        Dim lobjTop As IObject = SPFRequestContext.Instance.QueryRequest.GetObject(SPF.Server.DataAccess.GetObjType.ConfigurationTop, "CF_ConfigurationTop")
        SPFApplicationContext.Instance.ConfigurationTop = If(lobjTop Is Nothing, Nothing, TryCast(lobjTop.ToInterface("ISPFConfigurationItem"), ISPFConfigurationItem))
    End Sub

#End Region

#Region "Requests"

    Private Function NewQuery() As RequestDocument
        Dim lobjRequest As New RequestDocument()
        lobjRequest.LoadXml("<Query/>")
        Return lobjRequest
    End Function

    ''' <summary>A new request context of the run's user and session, in the configuration of the item named (else the top one), in the user's roles there.</summary>
    Private Sub BeginRequest(ByVal pobjRequest As RequestDocument, ByVal pstrConfigUID As String)
        Dim lobjContext As SPFRequestContext = SPFRequestContext.BeginRequest(pobjRequest)
        lobjContext.SessionID = mstrSessionID
        lobjContext.UserName = mstrUserName
        lobjContext.LoginUser = mobjLoginUser
        lobjContext.RequestUser = New GenericPrincipal(New GenericIdentity(String.Empty), New String() {})
        If Not String.IsNullOrEmpty(mcolSettings("ServerURL")) Then
            lobjContext.RequestUrl = New Uri(mcolSettings("ServerURL"))
            lobjContext.RawUrl = lobjContext.RequestUrl.AbsolutePath
        End If
        lobjContext.EmailServer = mobjEmailServer
        Dim lobjItem As ISPFConfigurationItem = SPFApplicationContext.Instance.ConfigurationTop
        If Not String.IsNullOrEmpty(pstrConfigUID) Then
            Dim lobjConfig As IObject = lobjContext.QueryRequest.GetObject(SPF.Server.DataAccess.GetObjType.SPFConfiguration, pstrConfigUID)
            If lobjConfig Is Nothing OrElse lobjConfig.ToInterface("ISPFConfigurationItem") Is Nothing Then Throw New ArgumentException("No configuration item " & pstrConfigUID & " in the store.")
            lobjItem = DirectCast(lobjConfig.ToInterface("ISPFConfigurationItem"), ISPFConfigurationItem)
        End If
        If lobjItem IsNot Nothing Then
            lobjContext.SetCreateConfiguration(ContainerDictionary.CreateConfiguration(lobjItem, SPFConfiguration.SPFConfigurationType.Create))
            lobjContext.SetQueryConfiguration(ContainerDictionary.CreateConfiguration(lobjItem, SPFConfiguration.SPFConfigurationType.Query))
        End If
        ' The request works in the roles the user holds in its configuration.
        lobjContext.RequestedRoles = lobjContext.ValidRoles()
    End Sub

    ''' <summary>Runs the request of the file and prints its response; False when it failed.</summary>
    Private Function RunRequestFile(ByVal pstrFile As String) As Boolean
        Dim lobjRequest As New RequestDocument()
        Try
            lobjRequest.Load(Path.GetFullPath(Path.Combine(mstrArgumentFolder, pstrFile)))
        Catch ex As Exception
            mobjOut.WriteLine("== " & pstrFile)
            WriteError(ex)
            Return False
        End Try
        Dim lblnSucceeded As Boolean = RunRequest(lobjRequest, pstrFile)
        ' Requests the API sent to this server to run after it (SimpleRequest.ExecuteAsync).
        While SPF.SimpleRequest.Sent.Count > 0
            Dim lobjSent As SPF.SimpleRequest = SPF.SimpleRequest.Sent.Dequeue()
            Dim lobjSentRequest As New RequestDocument()
            lobjSentRequest.LoadXml(lobjSent.Request.OuterXml)
            If Not RunRequest(lobjSentRequest, pstrFile & " (sent by the request)") Then lblnSucceeded = False
        End While
        Return lblnSucceeded
    End Function

    Private Function RunRequest(ByVal pobjRequest As RequestDocument, ByVal pstrName As String) As Boolean
        Dim lstrApi As String = pobjRequest.DocumentElement.GetAttribute("API")
        mobjOut.WriteLine("== " & pstrName & ": " & lstrApi)
        Try
            Dim lobjType As Type = FindApi(lstrApi)
            BeginRequest(pobjRequest, pobjRequest.DocumentElement.GetAttribute("Config"))
            Dim lobjApi As ServerAPI = DirectCast(Activator.CreateInstance(lobjType), ServerAPI)
            mobjComposition.SatisfyImportsOnce(AttributedModelServices.CreatePart(lobjApi))
            lobjApi.Execute()
        Catch ex As Exception
            If SPFRequestContext.Instance.Transaction.InTransaction Then SPFRequestContext.Instance.Transaction.Rollback()
            SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.ServerAPI, ex)
            WriteError(ex)
            Return False
        End Try
        WriteXml(SPFRequestContext.Instance.Response)
        Return True
    End Function

    ''' <summary>The API class of the name: a ServerAPI class of the plug-ins (else of the server) whose name or full name it is.</summary>
    Private Function FindApi(ByVal pstrName As String) As Type
        If String.IsNullOrEmpty(pstrName) Then Throw New ArgumentException("The request names no API (attribute API of its root element).")
        For Each lcolAssemblies As IEnumerable(Of Assembly) In {mcolPlugIns, New Assembly() {GetType(ServerAPI).Assembly}}
            Dim lcolFound As List(Of Type) = lcolAssemblies.SelectMany(Function(a) TypesOf(a)).Where(
                Function(t) GetType(ServerAPI).IsAssignableFrom(t) AndAlso Not t.IsAbstract AndAlso (t.Name = pstrName OrElse t.FullName = pstrName)).ToList()
            If lcolFound.Count = 1 Then Return lcolFound(0)
            If lcolFound.Count > 1 Then Throw New AmbiguousMatchException("The API name " & pstrName & " fits " & String.Join(", ", lcolFound.Select(Function(t) t.FullName)) & "; name it in full.")
        Next
        Throw New TypeLoadException("No API class " & pstrName & " in the plug-ins.")
    End Function

#End Region

#Region "Scheduler"

    ''' <summary>One poll of the scheduler: the tasks it finds due are processed, each in its own transaction.</summary>
    Private Function RunPoll(ByVal pstrSchedulerUID As String) As Boolean
        mobjOut.WriteLine("== poll: " & pstrSchedulerUID)
        Dim lobjReport As New XmlDocument()
        Dim lobjPoll As XmlElement = lobjReport.CreateElement("Poll")
        lobjPoll.SetAttribute("Scheduler", pstrSchedulerUID)
        lobjReport.AppendChild(lobjPoll)
        Try
            BeginRequest(NewQuery(), Nothing)
            Dim lobjScheduler As IObject = SPFRequestContext.Instance.ProcessCache(pstrSchedulerUID)
            If lobjScheduler Is Nothing OrElse lobjScheduler.ToInterface("ISPFScheduler") Is Nothing Then Throw New ArgumentException("No scheduler " & pstrSchedulerUID & " in the store.")
            Dim lobjLayer As ISPFSchedulerDefault = DirectCast(lobjScheduler.ToInterface("ISPFScheduler"), ISPFSchedulerDefault)
            For Each lobjTask As IObject In lobjLayer.GetScheduledTasks(lobjLayer.MaxTaskThreads())
                SPFRequestContext.Instance.Transaction.Begin()
                Try
                    DirectCast(lobjTask.ToInterface("ISPFSchedulerTask"), ISPFSchedulerTask).Process()
                    SPFRequestContext.Instance.Transaction.Commit()
                Catch
                    If SPFRequestContext.Instance.Transaction.InTransaction Then SPFRequestContext.Instance.Transaction.Rollback()
                    Throw
                End Try
                Dim lobjTaskElement As XmlElement = lobjReport.CreateElement("Task")
                lobjTaskElement.SetAttribute("UID", lobjTask.UID)
                lobjTaskElement.SetAttribute("Name", lobjTask.Name)
                lobjPoll.AppendChild(lobjTaskElement)
            Next
        Catch ex As Exception
            SPF.Diagnostics.Tracing.Error(SPF.Diagnostics.TracingTypes.Scheduler, ex)
            WriteError(ex)
            Return False
        End Try
        WriteXml(lobjReport)
        Return True
    End Function

#End Region

#Region "Output"

    Private Sub WriteXml(ByVal pobjDocument As XmlDocument)
        If pobjDocument.DocumentElement Is Nothing Then
            mobjOut.WriteLine("(no reply)")
            Return
        End If
        Dim lobjSettings As New XmlWriterSettings With {.Indent = True, .OmitXmlDeclaration = True}
        Using lobjText As New StringWriter()
            Using lobjWriter As XmlWriter = XmlWriter.Create(lobjText, lobjSettings)
                pobjDocument.DocumentElement.WriteTo(lobjWriter)
            End Using
            mobjOut.WriteLine(lobjText.ToString())
        End Using
    End Sub

    ''' <summary>Prints the error as &lt;Error Type=".." [Number=".."]&gt;message&lt;/Error&gt;.</summary>
    Private Sub WriteError(ByVal pobjException As Exception)
        Dim lobjDocument As New XmlDocument()
        Dim lobjError As XmlElement = lobjDocument.CreateElement("Error")
        lobjDocument.AppendChild(lobjError)
        lobjError.SetAttribute("Type", pobjException.GetType().Name)
        If TypeOf pobjException Is SPFException Then lobjError.SetAttribute("Number", DirectCast(pobjException, SPFException).Number.ToString())
        lobjError.InnerText = pobjException.Message
        WriteXml(lobjDocument)
    End Sub

#End Region

End Module
