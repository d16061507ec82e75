' Gathers the shared lookups and helpers of the MMS server. It finds machines, factories, users,
' execute, login, exception and in-service records, reports, utilization and linked-in objects; it
' also builds service and view-directory URLs, moves files between vaults and temporary folders,
' runs external tools, turns objects into XML and deletes or terminates a factory's data. Most
' lookups add criteria one call at a time to the request-scoped
' SPFRequestContext.Instance.QueryRequest and then execute it with a Run call, so each group of
' Add calls belongs to the Run that follows it. Records still open carry the end time
' 9999/12/31-23:59:59:999; the date-window queries keep them out with the upper bound
' 9999/01/01-00:00:00:001 and add them back from UtilizationCache. Some methods change request
' state, such as IgnoreConfiguration around a query or the create and query configurations, and
' the default-role dictionary is the only Shared field filled at run time.
Imports System.Diagnostics.CodeAnalysis
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.ServiceModel
Imports System.Web
Imports System.Xml
Imports MMSServerModule

Imports SPF.Diagnostics
Imports SPF.Server.Components.FileService
Imports SPF.Server.Context
Imports SPF.Server.DataAccess
Imports SPF.Server.QueryEngine
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.SPFDate
Imports SPF.Common.VBFramework 
Imports SPF.Utilities
Imports Microsoft.VisualBasic

Namespace Utilities
''' <summary>
''' Every member is Shared and the class keeps no instance state, so callers use it without creating
''' an object; apart from the constants, its only field is the lazily filled mcolDefaultRoles.
''' </summary>
Public Class MMSCommonUtilities


    ''' <summary>
    ''' Serves two roles: it is the appSettings key read by GetMMSViewDirFolder, and it is also the
    ''' literal path segment placed after the host in PrepareMMSViewDirURL, so renaming it changes
    ''' both the configuration key and the URL.
    ''' </summary>
    Private Const MMSVIEWDIR As String = "MMSViewDir"
    ''' <summary>
    ''' The appSettings key whose value is used as the last path segment of both built URLs and as
    ''' the subfolder under the MMSViewDir folder; wherever it is read, an absent key is treated as
    ''' an empty string.
    ''' </summary>
    Private Const FILESERVICEDIRECTORY As String = "FileServiceDirectory"
    ''' <summary>
    ''' The appSettings key for a host that, when set to a non-empty value, replaces the request or
    ''' DNS host in PrepareMMSViewDirURL only; GetMMSServiceURL does not read it.
    ''' </summary>
    Private Const MMSVIEWDIRHOSTIP As String = "MMSViewDirHostIP"
    ''' <summary>
    ''' Name of the subfolder that GetPictureFolder creates under the folder returned by
    ''' GetMMSViewDirFolder.
    ''' </summary>
    Private Const MMSPICTURESFOLDER As String = "Pictures"
    ''' <summary>
    ''' End-time display text that marks a record as still open. It is compared with ToDisplayValue
    ''' by exact string equality, so it must match the server's display format character for
    ''' character.
    ''' </summary>
    Private Const NoEndDateBigValue As String = "9999/12/31-23:59:59:999"
    ''' <summary>
    ''' Lies below NoEndDateBigValue, since 9999/01/01 sorts before 9999/12/31, so a BETWEEN range
    ''' that ends here stops short of the open-ended marker; the window queries below spell out this
    ''' same text in their criteria.
    ''' </summary>
    Private Const NoEndDateSmallValue As String = "9999/01/01-00:00:00:001"


    ''' <summary>
    ''' Filled on the first call to GetDefaultCreateRoles and returned as is to every later caller
    ''' from any request; nothing in this class clears it, so later changes to those role objects
    ''' are not reloaded.
    ''' </summary>
    Private Shared mcolDefaultRoles As IObjectDictionary = Nothing


    ''' <summary>
    ''' Reads the IP through the machine's IMMSMachine interface and returns its display text; when
    ''' the MMSMachineMachineIP property is absent the result is an empty string rather than
    ''' Nothing, so callers can concatenate it without a Nothing check.
    ''' </summary>
    Public Shared Function GetMachineIP(ByVal pobjMachine As IObject) As String
        Dim lstrMachineIP As String = ""
        If Not pobjMachine.Interfaces("IMMSMachine").Properties.Item("MMSMachineMachineIP") Is Nothing Then
            lstrMachineIP = pobjMachine.Interfaces("IMMSMachine").Properties("MMSMachineMachineIP").ToDisplayValue()
        End If
        Return lstrMachineIP
    End Function

    ''' <summary>
    ''' Retrieves machine object with the specified machine IP. Null if none found.
    ''' An exception is thrown if more than one object is found.
    ''' </summary>
    ''' <param name="pstrMachineIP"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMachineByIP(ByVal pstrMachineIP As String) As IObject
        ' Both criteria are added to the shared query request and take effect together when
        ' RunByAdvancedQuery executes it: the object must be of class MMSMachine and its
        ' MMSMachineMachineIP must equal pstrMachineIP. No factory criterion is added, so the
        ' uniqueness check below covers every machine the current query scope can see.
        Dim lobjMachine As IObject = Nothing

        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSMachine")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSMachine", "MMSMachineMachineIP", pstrMachineIP)
        Dim lcolMachine As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
        ' Duplicates are an error here: the exception is traced first and then thrown, so a caller
        ' that catches it still leaves a record in the trace. GetMachineByNameInFactory, by
        ' contrast, only traces duplicates and returns the first.
        If lcolMachine.Count > 1 Then
            Dim lexc As New Exception("There are more than one machines with the same IP in a factory " & "IP: " & pstrMachineIP & "; count: " & lcolMachine.Count)
            Tracing.Error(SPF.Diagnostics.TracingTypes.General, lexc)
            Throw lexc
        ElseIf lcolMachine.Count = 1 Then
            lobjMachine = lcolMachine(0)
        End If
        Return lobjMachine
    End Function

    ''' <summary>
    ''' Retrieves machine object with the specified machine IP within the specified factory. Null if none found.
    ''' An exception is thrown if more than one object is found.
    ''' </summary>
    ''' <param name="pstrMachineIP"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMachineByIPInFactory(ByVal pstrMachineIP As String, ByVal pstrFactoryName As String) As IObject
        ' The third criterion follows the MMSFactoryMachines relationship in direction Start2End1
        ' and keeps machines whose related object has the given Name; the comparison text uses the
        ' Interface~Property~Operator~Value form, so factory F1 gives IObject~Name~=~F1. With all
        ' three criteria, zero hits return Nothing, one hit returns the machine and more than one
        ' is traced and thrown.
        Dim lobjMachine As IObject = Nothing

        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSMachine")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSMachine", "MMSMachineMachineIP", pstrMachineIP)
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSFactoryMachines", ExpandRelationDirection.Start2End1, "IObject~Name~=~" & pstrFactoryName)
        Dim lcolMachine As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
        If lcolMachine.Count > 1 Then
            Dim lexc As New Exception("There are more than one machines with the same IP in a factory " & "IP: " & pstrMachineIP & "; count: " & lcolMachine.Count & "; Factory: " & pstrFactoryName)
            Tracing.Error(SPF.Diagnostics.TracingTypes.General, lexc)
            Throw lexc
        ElseIf lcolMachine.Count = 1 Then
            lobjMachine = lcolMachine(0)
        End If
        Return lobjMachine
    End Function

    ''' <summary>
    ''' Retrieves machine object with the specified machine name in the specified factory. Null if none found.
    ''' An error is logged if more than one object is found.
    ''' </summary>
    ''' <param name="pstrMachineName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMachineByNameInFactory(ByVal pstrMachineName As String, ByVal pstrFactoryName As String) As IObject
        ' Same query shape as GetMachineByIPInFactory, but matching IObject Name instead of the
        ' IP. Duplicates are traced without throwing, and the first entry of the result dictionary
        ' is returned in both the single and the duplicate case, so which duplicate is returned
        ' depends on the order the query engine gives back.
        Dim lobjMachine As IObject = Nothing

        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSMachine")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "Name", pstrMachineName)
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSFactoryMachines", ExpandRelationDirection.Start2End1, "IObject~Name~=~" & pstrFactoryName)
        Dim lcolMachine As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
        If lcolMachine.Count > 1 Then
            Dim lexc As New Exception("There are more than one machines with the same name in a factory, " & "Machine: " & pstrMachineName & "; count: " & lcolMachine.Count & "; Factory: " & pstrFactoryName)
            Tracing.[Error](SPF.Diagnostics.TracingTypes.General, lexc)
        End If
        If lcolMachine.Count > 0 Then
            lobjMachine = lcolMachine(0)
        End If
        Return lobjMachine
    End Function

    ''' <summary>
    ''' Retrieves collection of machine objects with the specified machine names within the specified factory.
    ''' </summary>
    ''' <param name="pstrMachineNames"></param>
    ''' <param name="pstrFactoryName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMachinesByNamesInFactory(ByVal pstrMachineNames As String, ByVal pstrFactoryName As String) As IObjectDictionary
        ' pstrMachineNames is placed inside IN ( ... ) unchanged, so the caller must supply
        ' already quoted, comma-separated names: 'M1','M2' yields IN ('M1','M2').
        ' ConvertListToSQLString builds the same list but adds its own surrounding parentheses,
        ' which would need removing before the text is passed here. The query result is returned
        ' as is, without a count check.
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSMachine")
        SPFRequestContext.Instance.QueryRequest.AddQueryPropertyComparisons("IObject", "Name", "IN (" & pstrMachineNames & ")")
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSFactoryMachines", ExpandRelationDirection.Start2End1, "IObject~Name~=~" & pstrFactoryName)
        Dim lcolMachines As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
        Return lcolMachines
    End Function

    ''' <summary>
    ''' Restriction defaults to off: when the login user lacks IMMSUser, lacks
    ''' MMSUserFactoryRestriction, or holds a value Boolean.TryParse rejects, any factory name
    ''' returns True, even one that does not exist. When the flag parses as True, pstrFactory must
    ''' equal the Name of one of the factories reached through the user's MMSUserFactory
    ''' relationships; a user linked to F1 and F2 gets True for F2 and False for F3.
    ''' </summary>
    Public Shared Function IsFactoryAccessible(ByVal pstrFactory As String) As Boolean
        Dim lblnReturn As Boolean = False
        Dim lblnFactoryRestriction As Boolean = False
        Dim lobjLoginUser As ISPFLoginUser = SPFRequestContext.Instance.LoginUser
        If lobjLoginUser.Interfaces.Contains("IMMSUser") Then
            If Not lobjLoginUser.Interfaces("IMMSUser").Properties("MMSUserFactoryRestriction") Is Nothing Then
                ' Boolean.TryParse accepts True or False in any letter case, with surrounding
                ' spaces, and sets the output to False for any other text, so a malformed value
                ' counts as unrestricted.
                Boolean.TryParse(lobjLoginUser.Interfaces("IMMSUser").Properties("MMSUserFactoryRestriction").ToDisplayValue(), lblnFactoryRestriction)
            End If
        End If
        If lblnFactoryRestriction Then
            ' The flag can only be True when the user carries IMMSUser, so GetMMSFactoriesForUser
            ' takes its relationship branch here and does not return Nothing.
            Dim lcolAccessibleFactories As IObjectDictionary = GetMMSFactoriesForUser(lobjLoginUser)
            Dim lobjFactoryEnum As IObjectEnumerator = lcolAccessibleFactories.GetEnumerator()
            While lobjFactoryEnum.MoveNext()
                If lobjFactoryEnum.Value.Name = pstrFactory Then
                    lblnReturn = True
                    Exit While
                End If
            End While
        Else
            lblnReturn = True
        End If
        Return lblnReturn
    End Function

    ''' <summary>
    ''' Applies the same flag rules as IsFactoryAccessible: an unrestricted user gets every factory
    ''' the IMMSFactory query returns, a restricted one only the factories linked through
    ''' MMSUserFactory, which may be an empty set when the user has no such links.
    ''' </summary>
    Public Shared Function GetAccessibleFactoriesForLoginUser() As IObjectDictionary
        Dim lblnFactoryRestriction As Boolean = False
        Dim lcolAccessibleFactories As IObjectDictionary = Nothing
        Dim lobjLoginUser As ISPFLoginUser = SPFRequestContext.Instance.LoginUser
        If lobjLoginUser.Interfaces.Contains("IMMSUser") Then
            If Not lobjLoginUser.Interfaces("IMMSUser").Properties("MMSUserFactoryRestriction") Is Nothing Then
                Boolean.TryParse(lobjLoginUser.Interfaces("IMMSUser").Properties("MMSUserFactoryRestriction").ToDisplayValue(), lblnFactoryRestriction)
            End If
        End If
        If Not lblnFactoryRestriction Then
            lcolAccessibleFactories = GetMMSFactories()
        Else
            lcolAccessibleFactories = GetMMSFactoriesForUser(lobjLoginUser)
        End If
        Return lcolAccessibleFactories
    End Function

    ''' <summary>
    ''' Returns Nothing, not an empty dictionary, when pobjUser is Nothing or lacks IMMSUser, so
    ''' callers must test the result before enumerating it. Otherwise the user is End1 of each
    ''' MMSUserFactory relationship and the factories are the End2 objects.
    ''' </summary>
    Public Shared Function GetMMSFactoriesForUser(ByVal pobjUser As IObject) As IObjectDictionary
        Dim lcolFactories As IObjectDictionary = Nothing
        If Not pobjUser Is Nothing AndAlso pobjUser.Interfaces.Contains("IMMSUser") Then
            lcolFactories = pobjUser.GetEnd1Relationships.GetRels("MMSUserFactory").GetEnd2s
        End If
        Return lcolFactories
    End Function

    ''' <summary>
    ''' The interface filter limits RunByName to objects carrying IMMSFactory, and the pattern *
    ''' places no restriction on their names, so the result is every factory the current query scope
    ''' allows.
    ''' </summary>
    Public Shared Function GetMMSFactories() As IObjectDictionary
        ' Complete retrieval of MMSFactory objects
        SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSFactory")
        Dim lcolFactories As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName("*")
        Return lcolFactories
    End Function

    ''' <summary>
    ''' Retrieves factory structured object for a given object.
    ''' </summary>
    ''' <param name="pobjObject"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFactoryForObject(ByVal pobjObject As IObject) As IObject
        ' An object's Config is passed as the UID to look up in the SPFREFERENCE domain, which
        ' yields the factory. Any exception from the lookup is swallowed and the method returns
        ' Nothing, so a failed lookup and an object without a factory look the same to callers.
        Dim lobjFactory As IObject = Nothing
        Try
            lobjFactory = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain(pobjObject.Config, "SPFREFERENCE")
        Catch ex As Exception
            'Exception. Most likely a machine is not assigned to a factory.
        End Try

        Return lobjFactory
    End Function

    ''' <summary>
    ''' Uses GetObject with GetObjType.SPFConfiguration on the machine's Config, a different lookup
    ''' path from GetFactoryForObject; any exception counts as no factory, and the result is then an
    ''' empty string rather than Nothing.
    ''' </summary>
    Public Shared Function GetMachineFactoryName(ByVal pobjMachine As IObject) As String
        Dim lstrFactoryName As String = ""
        Dim lobjFactory As IObject = Nothing
        Try
            lobjFactory = SPFRequestContext.Instance.QueryRequest.GetObject(GetObjType.SPFConfiguration, pobjMachine.Config)
        Catch ex As Exception
            'machine not assigned to a factory
            lobjFactory = Nothing
        End Try
        If Not lobjFactory Is Nothing Then
            lstrFactoryName = lobjFactory.Name
        End If
        Return lstrFactoryName
    End Function

    ''' <summary>
    ''' Builds &lt;scheme&gt;://&lt;host&gt;/&lt;FileServiceDirectory&gt;/ from three sources in
    ''' turn: scheme and host of the current request URL when it is absolute, otherwise http and the
    ''' local machine name resolved through DNS, and finally the FileServiceDirectory appSetting. A
    ''' failure while reading the request URL is traced and leaves the defaults in place, so it does
    ''' not stop the URL from being built.
    ''' </summary>
    Public Shared Function GetMMSServiceURL() As String
        Dim lstrURL As String = String.Empty
        Dim lstrURLHost As String = String.Empty
        Dim lstrURLScheme = "http"

        Try
            Dim lobjRequestURI As Uri = SPFRequestContext.Instance.RequestUrl
            ' A relative or missing request URL has no usable host, so the scheme stays http and
            ' the host stays empty for the fallback below.
            If lobjRequestURI IsNot Nothing AndAlso lobjRequestURI.IsAbsoluteUri Then
                lstrURLScheme = lobjRequestURI.Scheme
                lstrURLHost = lobjRequestURI.Host
                Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Identified server host from request url ~ " & lstrURLHost)
            End If
        Catch ex As Exception
            Tracing.[Error](SPF.Diagnostics.TracingTypes.General, "Exception thrown while trying to determine scheme and host from server request url", ex)
        End Try

        ' A blank host, or localhost in any letter case after trimming, is replaced by the local
        ' machine name, which DNS may then expand.
        If String.IsNullOrWhiteSpace(lstrURLHost) OrElse lstrURLHost.Trim.ToUpper.Equals("LOCALHOST") Then
            lstrURLHost = Environment.MachineName
            Dim hostEntry As Net.IPHostEntry = Nothing
            Try
                ' When resolution succeeds, the HostName from GetHostEntry replaces the short
                ' machine name; on failure the error is traced and the short name from
                ' Environment.MachineName stays in the URL.
                hostEntry = Net.Dns.GetHostEntry(lstrURLHost)
            Catch ex As Exception
                Tracing.Error(SPF.Diagnostics.TracingTypes.General, "Unable to retrieve host entry for " & lstrURLHost, ex)
            End Try

            If hostEntry IsNot Nothing Then
                lstrURLHost = hostEntry.HostName
                Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Retrieved host entry ~ " & lstrURLHost)
            End If
        End If


        Dim lstrFSDirectory As String = ""
        ' An absent FileServiceDirectory key leaves an empty segment between the two slashes that
        ' follow the host.
        If Not System.Configuration.ConfigurationManager.AppSettings(FILESERVICEDIRECTORY) Is Nothing Then
            lstrFSDirectory = System.Configuration.ConfigurationManager.AppSettings(FILESERVICEDIRECTORY)
        End If
        ' Uri.SchemeDelimiter supplies the :// between scheme and host, and the trailing slash
        ' lets callers append a file name directly to the result.
        lstrURL = lstrURLScheme & Uri.SchemeDelimiter & lstrURLHost & "/" & lstrFSDirectory & "/"
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Built MMS service directory url as ~ " & lstrURL)
        Return lstrURL
    End Function

    ''' <summary>
    ''' Repeats the scheme and host resolution of GetMMSServiceURL and then builds
    ''' &lt;scheme&gt;://&lt;host&gt;/MMSViewDir/&lt;FileServiceDirectory&gt;/. The MMSViewDir
    ''' segment is the constant's own text, not the folder path that the MMSViewDir appSetting holds
    ''' for GetMMSViewDirFolder.
    ''' </summary>
    Public Shared Function PrepareMMSViewDirURL() As String
        Dim lstrFactoryURL As String = String.Empty
        Dim lstrFactoryURLHost As String = String.Empty
        Dim lstrURLScheme = "http"

        Try
            Dim lobjRequestURI As Uri = SPFRequestContext.Instance.RequestUrl
            If lobjRequestURI IsNot Nothing AndAlso lobjRequestURI.IsAbsoluteUri Then
                lstrURLScheme = lobjRequestURI.Scheme
                lstrFactoryURLHost = lobjRequestURI.Host
                Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Identified server host from request url ~ " & lstrFactoryURLHost)
            End If
        Catch ex As Exception
            Tracing.[Error](SPF.Diagnostics.TracingTypes.General, "Exception thrown while trying to determine scheme and host from server request url", ex)
        End Try

        If String.IsNullOrWhiteSpace(lstrFactoryURLHost) OrElse lstrFactoryURLHost.Trim.ToUpper.Equals("LOCALHOST") Then
            lstrFactoryURLHost = Environment.MachineName
            Dim hostEntry As Net.IPHostEntry = Nothing
            Try
                hostEntry = Net.Dns.GetHostEntry(lstrFactoryURLHost)
            Catch ex As Exception
                Tracing.Error(SPF.Diagnostics.TracingTypes.General, "Unable to retrieve host entry for " & lstrFactoryURLHost, ex)
            End Try

            If hostEntry IsNot Nothing Then
                lstrFactoryURLHost = hostEntry.HostName
                Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Retrieved host entry ~ " & lstrFactoryURLHost)
            End If
        End If


        Dim lstrFSDirectory As String = ""
        If Not System.Configuration.ConfigurationManager.AppSettings(FILESERVICEDIRECTORY) Is Nothing Then
            lstrFSDirectory = System.Configuration.ConfigurationManager.AppSettings(FILESERVICEDIRECTORY)
        End If

        ' MMSViewDirHostIP is read after the request and DNS steps, so a non-empty setting
        ' replaces whatever host they produced, including the request's own host; an empty or
        ' absent setting leaves that host unchanged.
        Dim lstrMMSViewDirHostIP As String = ""
        If Not System.Configuration.ConfigurationManager.AppSettings(MMSVIEWDIRHOSTIP) Is Nothing Then
            lstrMMSViewDirHostIP = System.Configuration.ConfigurationManager.AppSettings(MMSVIEWDIRHOSTIP)
        End If
        If lstrMMSViewDirHostIP <> "" Then
            lstrFactoryURLHost = lstrMMSViewDirHostIP
        End If

        lstrFactoryURL = lstrURLScheme & Uri.SchemeDelimiter & lstrFactoryURLHost & "/" & MMSVIEWDIR & "/" & lstrFSDirectory & "/"
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Built MMS view directory url as ~ " & lstrFactoryURL)
        Return lstrFactoryURL
    End Function

#Region "Execute Record"

    ''' <summary>
    ''' resolve the execute record with UID or starttime and program, used when creating the execute record object
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function ResolveExecuteRecord(ByVal pstrUID As String, ByVal pstrStartExecuteTime As String, ByVal pstrMachineName As String, ByVal pstrProgramName As String) As IObject
        ' The UID path wins when it finds anything: the first object RunByUID returns is used as
        ' is. Only when pstrUID is empty or matches nothing does the lookup fall back to matching
        ' start time, machine name and program name through
        ' FindExecuteRecordWithStartTimeAndProgram, which may also return Nothing.
        Dim lobjExecuteRecord As IObject = Nothing
        Dim lobjResult As IObjectDictionary = Nothing
        If Not String.IsNullOrEmpty(pstrUID) Then
            lobjResult = SPFRequestContext.Instance.QueryRequest.RunByUID(pstrUID)
            If lobjResult.Count > 0 Then lobjExecuteRecord = lobjResult(0)
        End If
        If lobjExecuteRecord Is Nothing Then
            lobjExecuteRecord = FindExecuteRecordWithStartTimeAndProgram(pstrStartExecuteTime, pstrMachineName, pstrProgramName)
        End If
        Return lobjExecuteRecord
    End Function

    ''' <summary>
    ''' Execute records are End1 of both MMSExecuteProgram and MMSExecuteMachine, hence Start1End2,
    ''' and each relationship criterion filters the End2 object by Name. Every record linking both
    ''' the named program and the named machine is returned, with no date filter.
    ''' </summary>
    Public Shared Function FindExecuteRecordsWithMachineAndProgram(ByVal pstrMachineName As String, ByVal pstrPartProgramName As String) As IObjectDictionary
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSExecuteRecord")
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteProgram", ExpandRelationDirection.Start1End2, "IObject~Name~=~" & pstrPartProgramName)
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteMachine", ExpandRelationDirection.Start1End2, "IObject~Name~=~" & pstrMachineName)
        Dim lcolExecuteRecord As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Find Execute Record, Machine Name: " & pstrMachineName & "; Program Name: " & pstrPartProgramName & ", Result count: " & lcolExecuteRecord.Count)
        Return lcolExecuteRecord
    End Function

    ''' <summary>
    ''' Looks up one execute record by its exact start time for a given program on a given machine;
    ''' the time is normalized first so the query and the check below use the same text, and the
    ''' first exact match is returned.
    ''' </summary>
    Public Shared Function FindExecuteRecordWithStartTimeAndProgram(ByVal pstrStartExecuteTime As String, ByVal pstrMachineName As String, ByVal pstrPartProgramName As String) As IObject
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Attempting to find Execute Record, Start Time: " & pstrStartExecuteTime & "; Machine Name: " & pstrMachineName & "; Program Name: " & pstrPartProgramName)

        Dim lobjMMSExecuteRecord As IObject = Nothing
        ' CreateServer followed by ToServerString turns the caller's time text into the server's
        ' string form, so the = criterion below and the later ToDisplayValue comparison both use
        ' that one text.
        Dim lstrStartExecuteTime As String = SPFDate.CreateServer(pstrStartExecuteTime).ToServerString()
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSExecuteRecord")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordStartTime", "=" & lstrStartExecuteTime)
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteProgram", ExpandRelationDirection.Start1End2, "IObject~Name~=~" & pstrPartProgramName)
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteMachine", ExpandRelationDirection.Start1End2, "IObject~Name~=~" & pstrMachineName)
        Dim lcolExecuteRecord As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
        If lcolExecuteRecord.Count > 0 Then
            Dim lobjEnumExecuteRecords As IObjectEnumerator = lcolExecuteRecord.GetEnumerator()
            While lobjEnumExecuteRecords.MoveNext()
                Dim lobjExecute As IObject = lobjEnumExecuteRecords.Value
                ' The query result is re-checked against the display value, and the loop stops at
                ' the first record whose start-time text equals the normalized value exactly; if
                ' none does, Nothing is returned even though the query had hits.
                If lobjExecute.Interfaces("IMMSExecuteRecord").Properties("MMSExecuteRecordStartTime").ToDisplayValue() = lstrStartExecuteTime Then
                    lobjMMSExecuteRecord = lobjEnumExecuteRecords.Value
                    Exit While
                End If
            End While
        End If
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "lobjMMSExecuteRecord is nothing: " + (lobjMMSExecuteRecord Is Nothing).ToString())
        Return lobjMMSExecuteRecord
    End Function

    ''' <summary>
    ''' Returns a new dictionary that is empty, rather than Nothing, when the machine has no open
    ''' execute record. The query narrows to end times at or above the open marker, and the loop
    ''' keeps only records whose end-time text equals NoEndDateBigValue exactly; the machine is
    ''' matched by Name through MMSExecuteMachine.
    ''' </summary>
    Public Shared Function GetNoEndingExecuteRecordsForMachine(ByVal pobjMachine As IObject) As IObjectDictionary
        Dim lcolExecuteRecords As IObjectDictionary = New ObjectDictionary()
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSExecuteRecord")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordEndTime", " >= 9999/12/31-23:59:59:999")
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteMachine", ExpandRelationDirection.Start1End2, "IObject~Name~=~" & pobjMachine.Name)
        Dim lobjExecuteRecords As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "lobjExecuteRecords count: " & lobjExecuteRecords.Count & " for Machine: " & pobjMachine.Name)
        If lobjExecuteRecords.Count > 0 Then
            Dim lobjExecuteRecordEnum As IObjectEnumerator = lobjExecuteRecords.GetEnumerator()
            While lobjExecuteRecordEnum.MoveNext()
                Dim lobjExecuteRecord As IObject = lobjExecuteRecordEnum.Value()
                If lobjExecuteRecord.Interfaces("IMMSExecuteRecord").Properties("MMSExecuteRecordEndTime").ToDisplayValue() = NoEndDateBigValue Then
                    lcolExecuteRecords.Add(lobjExecuteRecord)
                End If
            End While
        End If
        Return lcolExecuteRecords
    End Function

    ''' <summary>
    ''' Matches both relationships by UID instead of by name, so machines and programs are found
    ''' even after they are renamed; no date or end-time filter is applied.
    ''' </summary>
    Public Shared Function GetProgramExecuteRecordsForMachine(ByVal pstrProgramUID As String, ByVal pstrMachineUID As String) As IObjectDictionary
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Attempting to find Execute Records for program : " & pstrProgramUID & ", machine: " & pstrMachineUID)

        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSExecuteRecord")
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteMachine", ExpandRelationDirection.Start1End2, "IObject~UID~=~" & pstrMachineUID)
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteProgram", ExpandRelationDirection.Start1End2, "IObject~UID~=~" & pstrProgramUID)
        Dim lcolExecuteRecord As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetProgramExecuteRecordsForMachine count: " & lcolExecuteRecord.Count & " for program : " & pstrProgramUID & ", machine: " & pstrMachineUID)
        Return lcolExecuteRecord
    End Function

    ''' <summary>
    ''' The date criteria are added only when both bounds are non-empty; with either bound missing,
    ''' every record linking the machine and program is returned. With both, a record must start at
    ''' or after pstrStartDate and end at or before pstrEndDate, so a run crossing either bound is
    ''' left out. Failures are traced with all four arguments and rethrown.
    ''' </summary>
    Public Shared Function GetProgramExecuteRecordsForMachine(ByVal pstrProgramUID As String, ByVal pstrMachineUID As String, ByVal pstrStartDate As String, ByVal pstrEndDate As String) As IObjectDictionary
        Dim lcolExecuteRecord As IObjectDictionary = Nothing
        Try
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Attempting to find Execute Records for program : " & pstrProgramUID & ", machine: " & pstrMachineUID)
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSExecuteRecord")
            If (Not String.IsNullOrEmpty(pstrStartDate) AndAlso Not String.IsNullOrEmpty(pstrEndDate)) Then
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordStartTime", ">=" & pstrStartDate)
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordEndTime", "<=" & pstrEndDate)
            End If
            SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteMachine", ExpandRelationDirection.Start1End2, "IObject~UID~=~" & pstrMachineUID)
            SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteProgram", ExpandRelationDirection.Start1End2, "IObject~UID~=~" & pstrProgramUID)
            lcolExecuteRecord = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetProgramExecuteRecordsForMachine count: " & lcolExecuteRecord.Count & " for program : " & pstrProgramUID & ", machine: " & pstrMachineUID)
        Catch ex As Exception
            Tracing.[Error](SPF.Diagnostics.TracingTypes.General, "Program UID:" & pstrProgramUID & ",Machine UID:" & pstrMachineUID & ",Start Date: " & pstrStartDate & ",End Date:" & pstrEndDate, ex)
            Throw ex
        End Try
        Return lcolExecuteRecord
    End Function

    ''' <summary>
    ''' Returns only records lying wholly inside the window, starting at or after pstrStartDate and
    ''' ending at or before pstrEndDate; GetALLExecuteRecordsBetweenDatesForMachine also returns
    ''' records that overlap a bound or are still open. The bounds go into the criteria unchanged,
    ''' so they must already be in the server date format.
    ''' </summary>
    Public Shared Function GetExecuteRecordsBetweenDatesForMachine(ByVal pstrMachineName As String, ByVal pstrStartDate As String, ByVal pstrEndDate As String) As IObjectDictionary
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Attempting to find Execute Records between : " & pstrStartDate & ", and: " & pstrEndDate)
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSExecuteRecord")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordStartTime", ">=" & pstrStartDate)
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordEndTime", "<=" & pstrEndDate)
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteMachine", ExpandRelationDirection.Start1End2, "IObject~Name~=~" & pstrMachineName)
        Dim lcolExecuteRecords As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetExecuteRecordsBetweenDatesForMachine count: " & lcolExecuteRecords.Count & " for machine: " & pstrMachineName)
        Return lcolExecuteRecords
    End Function

    ''' <summary>
    ''' Returns Nothing for an empty machine dictionary. Otherwise it builds a one-off EdgeDef whose
    ''' name and UID are both EDG_MMSExecuteMachine_ plus a new GUID, starting at IMMSExecuteRecord,
    ''' following MMSExecuteMachine with the - prefix, and carrying the date filter as property
    ''' comparisons; expanding all machines through that edge at once yields the execute records
    ''' lying wholly inside the window.
    ''' </summary>
    Public Shared Function GetExecuteRecordsBetweenDatesForMachines(ByVal pobjMachines As IObjectDictionary, ByVal pstrStartDate As String, ByVal pstrEndDate As String) As IObjectDictionary
        Dim lcolExecuteRecords As IObjectDictionary = Nothing
        If (pobjMachines.Count > 0) Then
            ' Two Interface~Property~Operator~Value groups joined by ~ in one string: with bounds
            ' S and E it reads
            ' IMMSExecuteRecord~MMSExecuteRecordStartTime~>=~S~IMMSExecuteRecord~MMSExecuteRecordEndTime~<=~E.
            Dim lstrQueryPropertyComparisons As String = "IMMSExecuteRecord~MMSExecuteRecordStartTime~>=~" & pstrStartDate & "~IMMSExecuteRecord~MMSExecuteRecordEndTime~<=~" & pstrEndDate
            ' A fresh GUID makes the UID unique per call, so each call builds and uses its own
            ' edge definition.
            Dim lstrEdgeDefUID As String = "EDG_MMSExecuteMachine_" & System.Guid.NewGuid().ToString()
            Dim lobjEdgeDefObject As IObject = GeneralUtilities.InstantiateObject("EdgeDef", lstrEdgeDefUID, "", "", lstrEdgeDefUID, True)
            Dim lobjEdgeDef As IEdgeDef = CType(lobjEdgeDefObject.Interfaces("IEdgeDef"), IEdgeDef)
            With lobjEdgeDef
                .StartInterfaceName = "IMMSExecuteRecord"
                .PathDefn = "-MMSExecuteMachine"
                .DomainUID = "SCHEMA"
                .PropComparisons = lstrQueryPropertyComparisons
            End With
            ' The EdgeDef's UID is passed to GetRels where other methods pass a relationship name,
            ' and the End2 objects of the resulting relationships, reached from any of the
            ' machines, are returned.
            lcolExecuteRecords = pobjMachines.GetEnd1Relationships.GetRels(lobjEdgeDef.UID, False).GetEnd2s
        End If
        Return lcolExecuteRecords
    End Function

    ''' <summary>
    ''' True exactly when the machine has at least one MMSLinkedInMachine relationship, because
    ''' GetLinkedInForMachine returns Nothing only when that count is zero.
    ''' </summary>
    Public Shared Function MachineHasLinkedIn(ByVal pobjMachine As IObject) As Boolean
        Return GetLinkedInForMachine(pobjMachine) IsNot Nothing
    End Function

    ''' <summary>
    ''' Collects every execute record of one machine that overlaps the window by running four
    ''' queries and then adding the open record from the cache. Example with a window from day 10 to
    ''' day 20: a run from day 12 to 15 comes from the first query, day 8 to 12 from the second, day
    ''' 18 to 25 from the third, day 5 to 25 from the fourth, and a run whose end is still the open
    ''' marker from the cache.
    ''' </summary>
    Public Shared Function GetALLExecuteRecordsBetweenDatesForMachine(ByVal pobjMachine As IObject, ByVal pstrStartDate As String, ByVal pstrEndDate As String) As IObjectDictionary
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Attempting to find ALL Execute Records between : " & pstrStartDate & ", and: " & pstrEndDate)
        Dim lcolExecuteRecords As IObjectDictionary
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSExecuteRecord")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordStartTime", ">=" & pstrStartDate)
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordEndTime", "<=" & pstrEndDate)
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteMachine", ExpandRelationDirection.Start1End2, "IObject~Name~=~" & pobjMachine.Name)
        ' The first query's dictionary becomes the result and the later ones are appended to it
        ' with AddRange, so this is the collection the caller receives.
        lcolExecuteRecords = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetALLExecuteRecordsBetweenDatesForMachine between dates count: " & lcolExecuteRecords.Count & " for machine: " & pobjMachine.Name & " between : " & pstrStartDate & ", and: " & pstrEndDate)
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSExecuteRecord")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordStartTime", "<" & pstrStartDate)
        ' Start before the window and end inside it: BETWEEN is applied to the end time using the
        ' window's own two bounds.
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordEndTime", "BETWEEN(" & pstrStartDate & " AND " & pstrEndDate & ")")
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteMachine", ExpandRelationDirection.Start1End2, "IObject~Name~=~" & pobjMachine.Name)
        Dim lcolStartBeforeList As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
        If lcolStartBeforeList.Count > 0 Then lcolExecuteRecords.AddRange(lcolStartBeforeList)
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetALLExecuteRecordsBetweenDatesForMachine before start date count: " & lcolStartBeforeList.Count & " for machine: " & pobjMachine.Name & " start date : " & pstrStartDate & ", end date: " & pstrEndDate)
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSExecuteRecord")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordStartTime", "BETWEEN(" & pstrStartDate & " AND " & pstrEndDate & ")")
        ' The upper bound 9999/01/01-00:00:00:001 sits below the open marker
        ' 9999/12/31-23:59:59:999, so records still running are not returned here and come only
        ' from the cache step below.
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordEndTime", "BETWEEN(" & pstrEndDate & " AND 9999/01/01-00:00:00:001)")
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteMachine", ExpandRelationDirection.Start1End2, "IObject~Name~=~" & pobjMachine.Name)
        Dim lcolEndAfterList As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
        If lcolEndAfterList.Count > 0 Then lcolExecuteRecords.AddRange(lcolEndAfterList)
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetALLExecuteRecordsBetweenDatesForMachine after end date count: " & lcolEndAfterList.Count & " for machine: " & pobjMachine.Name & " start date : " & pstrStartDate & ", end date: " & pstrEndDate)
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSExecuteRecord")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordStartTime", "<" & pstrStartDate)
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordEndTime", "BETWEEN(" & pstrEndDate & " AND 9999/01/01-00:00:00:001)")
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteMachine", ExpandRelationDirection.Start1End2, "IObject~Name~=~" & pobjMachine.Name)
        Dim lcolEndAfterBigList As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
        If lcolEndAfterBigList.Count > 0 Then lcolExecuteRecords.AddRange(lcolEndAfterBigList)
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetALLExecuteRecordsBetweenDatesForMachine include start and end date count: " & lcolEndAfterBigList.Count & " for machine: " & pobjMachine.Name & " start date : " & pstrStartDate & ", end date: " & pstrEndDate)
        ' Only a cached record whose end time is still the open marker is added, so a cached
        ' record that already has a real end time is left to the date queries above.
        Dim lobjExecuteRecord As IObject = GetCurrentlyExecutingExecuteRecord(pobjMachine)
        If Not lobjExecuteRecord Is Nothing Then
            lcolExecuteRecords.Add(lobjExecuteRecord)
        End If
        Return lcolExecuteRecords
    End Function

    ''' <summary>
    ''' Multi-machine form of GetALLExecuteRecordsBetweenDatesForMachine: the same four window
    ''' queries run once against all machines, and the open records are added from the cache machine
    ''' by machine. Returns Nothing when pobjMachines is empty, so callers must check before using
    ''' the result.
    ''' </summary>
    Public Shared Function GetALLExecuteRecordsBetweenDatesForMachines(ByVal pobjMachines As IObjectDictionary, ByVal pstrStartDate As String, ByVal pstrEndDate As String) As IObjectDictionary
        Dim lcolExecuteRecords As IObjectDictionary = Nothing
        If (pobjMachines.Count > 0) Then
            ' Builds an unquoted, parenthesized name list for the IN operator: machines M1 and M2
            ' give (M1,M2), which each relationship criterion uses as IObject~Name~IN~(M1,M2).
            Dim lobjMachineListStr As String = ""
            Dim lobjMachineEnum As IObjectEnumerator = pobjMachines.GetEnumerator
            While lobjMachineEnum.MoveNext
                If lobjMachineListStr <> "" Then
                    lobjMachineListStr = lobjMachineListStr & "," & lobjMachineEnum.Value.Name
                Else
                    lobjMachineListStr = "(" & lobjMachineEnum.Value.Name
                End If
            End While
            lobjMachineListStr = lobjMachineListStr & ")"
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSExecuteRecord")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordStartTime", ">=" & pstrStartDate)
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordEndTime", "<=" & pstrEndDate)
            SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteMachine", ExpandRelationDirection.Start1End2, "IObject~Name~IN~" & lobjMachineListStr)
            lcolExecuteRecords = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetALLExecuteRecordsBetweenDatesForMachines between dates count: " & lcolExecuteRecords.Count & " between : " & pstrStartDate & ", and: " & pstrEndDate)
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSExecuteRecord")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordStartTime", "<" & pstrStartDate)
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordEndTime", "BETWEEN(" & pstrStartDate & " AND " & pstrEndDate & ")")
            SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteMachine", ExpandRelationDirection.Start1End2, "IObject~Name~IN~" & lobjMachineListStr)
            Dim lcolStartBeforeList As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
            If lcolStartBeforeList.Count > 0 Then lcolExecuteRecords.AddRange(lcolStartBeforeList)
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetALLExecuteRecordsBetweenDatesForMachines before start date count: " & lcolStartBeforeList.Count & " start date : " & pstrStartDate & ", end date: " & pstrEndDate)
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSExecuteRecord")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordStartTime", "BETWEEN(" & pstrStartDate & " AND " & pstrEndDate & ")")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordEndTime", "BETWEEN(" & pstrEndDate & " AND 9999/01/01-00:00:00:001)")
            SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteMachine", ExpandRelationDirection.Start1End2, "IObject~Name~IN~" & lobjMachineListStr)
            Dim lcolEndAfterList As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
            If lcolEndAfterList.Count > 0 Then lcolExecuteRecords.AddRange(lcolEndAfterList)
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetALLExecuteRecordsBetweenDatesForMachines after end date count: " & lcolExecuteRecords.Count & " start date : " & pstrStartDate & ", end date: " & pstrEndDate)
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSExecuteRecord")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordStartTime", "<" & pstrStartDate)
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSExecuteRecord", "MMSExecuteRecordEndTime", "BETWEEN(" & pstrEndDate & " AND 9999/01/01-00:00:00:001)")
            SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSExecuteMachine", ExpandRelationDirection.Start1End2, "IObject~Name~IN~" & lobjMachineListStr)
            Dim lcolEndAfterBigList As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
            If lcolEndAfterBigList.Count > 0 Then lcolExecuteRecords.AddRange(lcolEndAfterBigList)
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetALLExecuteRecordsBetweenDatesForMachines include start and end date count: " & lcolEndAfterBigList.Count & " start date : " & pstrStartDate & ", end date: " & pstrEndDate)
            ' GetCurrentlyExecutingExecuteRecords returns an empty dictionary, not Nothing, when
            ' no machine has an open cached record, so the Count test is the only check needed.
            Dim lcolExecuteRecordsNoEndTime As IObjectDictionary = GetCurrentlyExecutingExecuteRecords(pobjMachines)
            If lcolExecuteRecordsNoEndTime.Count > 0 Then lcolExecuteRecords.AddRange(lcolExecuteRecordsNoEndTime)
        End If
        Return lcolExecuteRecords
    End Function

#End Region

#Region "Login record"

    ''' <summary>
    ''' The machine is matched by UID here, unlike the name match of
    ''' GetNoEndingLoginKindRecordForMachine. A record is kept when its end property is missing or
    ''' its text equals NoEndDateBigValue, so a record that never had an end value counts as open;
    ''' the result is a new dictionary, empty when nothing qualifies.
    ''' </summary>
    Public Shared Function GetNoEndingLoginKindRecordsForMachine(ByVal pobjMachine As IObject) As IObjectDictionary
        Dim lcolLoginRecords As IObjectDictionary = New ObjectDictionary()
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSLoginKindRecord")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordEndTime", " >= 9999/12/31-23:59:59:999")
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSLoginRecordMachine", ExpandRelationDirection.Start1End2, "IObject~UID~=~" & pobjMachine.UID)
        Dim lobjLogInRecords As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "lobjLogInRecords count: " & lobjLogInRecords.Count & " for Machine: " & pobjMachine.Name)
        If lobjLogInRecords.Count > 0 Then
            Dim lobjLogInRecordEnum As IObjectEnumerator = lobjLogInRecords.GetEnumerator()
            While lobjLogInRecordEnum.MoveNext()
                Dim lobjLogInRecord As IObject = lobjLogInRecordEnum.Value
                If lobjLogInRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime") Is Nothing _
                        OrElse lobjLogInRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").ToDisplayValue() = NoEndDateBigValue Then
                    lcolLoginRecords.Add(lobjLogInRecord)
                End If
            End While
        End If
        Return lcolLoginRecords
    End Function

    ''' <summary>
    ''' The UID wins when it resolves to anything; otherwise the open login record found by machine
    ''' name is used, so an empty or unknown UID falls back to the login currently open on that
    ''' machine.
    ''' </summary>
    Public Shared Function ResolveLoginRecordForMachine(ByVal pstrUID As String, ByVal pstrMachineName As String) As IObject
        Dim lobjLoginRecord As IObject = Nothing
        If Not String.IsNullOrEmpty(pstrUID) Then
            Dim lobjResult As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(pstrUID)
            If lobjResult.Count > 0 Then lobjLoginRecord = lobjResult(0)
        End If
        If lobjLoginRecord Is Nothing Then lobjLoginRecord = GetNoEndingLoginKindRecordForMachine(pstrMachineName)
        Return lobjLoginRecord
    End Function

    ''' <summary>
    ''' Returns one open login record for the named machine, or Nothing. The hits are sorted by
    ''' IObject CreationDate and the loop runs to the end without stopping, so when several records
    ''' are still open the last one in that sort order is returned.
    ''' </summary>
    Public Shared Function GetNoEndingLoginKindRecordForMachine(ByVal pstrMachineName As String) As IObject
        Dim lobjLoginRecord As IObject = Nothing
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSLoginKindRecord")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordEndTime", " >= 9999/12/31-23:59:59:999")
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSLoginRecordMachine", ExpandRelationDirection.Start1End2, "IObject~Name~=~" & pstrMachineName)
        Dim lobjLogInRecords As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "No ending Login Record count: " & lobjLogInRecords.Count & " for Machine: " & pstrMachineName)
        If lobjLogInRecords.Count > 0 Then
            'Check one more time Bug CAD00008103
            lobjLogInRecords.Sorted = False
            lobjLogInRecords.Sort("IObject", "CreationDate")

            Dim lobjLogInRecordEnum As IObjectEnumerator = lobjLogInRecords.GetEnumerator()
            While lobjLogInRecordEnum.MoveNext()
                Dim lobjLogInRecord2 As IObject = lobjLogInRecordEnum.Value
                If lobjLogInRecord2.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").ToDisplayValue() = NoEndDateBigValue Then
                    lobjLoginRecord = lobjLogInRecordEnum.Value
                End If
            End While
        End If
        Return lobjLoginRecord
    End Function

    ''' <summary>
    ''' The execute record is End2 of MMSLoginRecordExecuteRecord, so the End1 objects are login
    ''' records; the first is returned, and Nothing comes back for a Nothing argument or when there
    ''' is no relationship.
    ''' </summary>
    Public Shared Function GetLoginKindRecordFromExecuteRecord(ByVal pobjExecuteRecord As IObject) As IObject
        Dim lobjLoginRecord As IObject = Nothing
        If Not pobjExecuteRecord Is Nothing Then
            Dim lcolLoginRecords As IObjectDictionary = pobjExecuteRecord.GetEnd2Relationships.GetRels("MMSLoginRecordExecuteRecord").GetEnd1s
            If lcolLoginRecords.Count > 0 Then
                lobjLoginRecord = lcolLoginRecords(0)
            End If
        End If
        Return lobjLoginRecord
    End Function

    ''' <summary>
    ''' Same pattern for idle records through MMSLoginExecuteIdleRecord, returning from inside the
    ''' branch instead of through a variable.
    ''' </summary>
    Public Shared Function GetLoginKindRecordFromExecuteIdleRecord(ByVal pobjExecuteIdleRecord As IObject) As IObject
        If Not pobjExecuteIdleRecord Is Nothing Then
            Dim lcolLoginRecords As IObjectDictionary = pobjExecuteIdleRecord.GetEnd2Relationships.GetRels("MMSLoginExecuteIdleRecord").GetEnd1s
            If lcolLoginRecords.Count > 0 Then
                Return lcolLoginRecords(0)
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' pobjInService is dereferenced without a Nothing check, so callers must pass a real object;
    ''' the login record is the first End1 of MMSLoginRecordService.
    ''' </summary>
    Public Shared Function GetLoginKindRecordFromService(ByVal pobjInService As IObject) As IObject
        Dim lobjLoginRecord As IObject = Nothing
        Dim lcolLoginRecords As IObjectDictionary = pobjInService.GetEnd2Relationships.GetRels("MMSLoginRecordService").GetEnd1s
        If lcolLoginRecords.Count > 0 Then
            lobjLoginRecord = lcolLoginRecords(0)
        End If
        Return lobjLoginRecord
    End Function

    ''' <summary>
    ''' A Nothing exception gives Nothing; otherwise the result is the first End1 of the exception's
    ''' MMSLoginRecordException relationships.
    ''' </summary>
    Public Shared Function GetLoginKindRecordFromException(ByVal pobjException As IObject) As IObject
        Dim lobjLoginRecord As IObject = Nothing
        If Not pobjException Is Nothing Then
            Dim lcolLoginRecords As IObjectDictionary = pobjException.GetEnd2Relationships.GetRels("MMSLoginRecordException").GetEnd1s
            If lcolLoginRecords.Count > 0 Then
                lobjLoginRecord = lcolLoginRecords(0)
            End If
        End If
        Return lobjLoginRecord
    End Function

    ''' <summary>
    ''' Normalizes the login time with SPFDate as FindExecuteRecordWithStartTimeAndProgram does,
    ''' queries by that exact start time and machine name, and returns the first hit whose
    ''' start-time display text equals the normalized value.
    ''' </summary>
    Public Shared Function GetLoginRecordWithStartTimeForMachine(ByVal pstrLogInTime As String, ByVal pstrMachineName As String) As IObject
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Attempting to find LogIn Object, Login Time: " & pstrLogInTime & ", Machine: " & pstrMachineName)

        Dim lobjLoginRecord As IObject = Nothing
        Dim lstrLogInStartTime As String = SPFDate.CreateServer(pstrLogInTime).ToServerString()
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSLoginKindRecord")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordStartTime", "=" & lstrLogInStartTime)
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSLoginRecordMachine", ExpandRelationDirection.Start1End2, "IObject~Name~=~" & pstrMachineName)
        Dim lobjLogInRecords As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "lobjLogInRecords count: " & lobjLogInRecords.Count & " for machine: " & pstrMachineName)
        If lobjLogInRecords.Count > 0 Then
            Dim lobjLogInRecordEnum As IObjectEnumerator = lobjLogInRecords.GetEnumerator()
            While lobjLogInRecordEnum.MoveNext()
                Dim lobjLogInRecord2 As IObject = lobjLogInRecordEnum.Value
                If lobjLogInRecord2.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordStartTime").ToDisplayValue() = lstrLogInStartTime Then
                    lobjLoginRecord = lobjLogInRecord2
                    Exit While
                End If
            End While
        End If
        Return lobjLoginRecord
    End Function

    ''' <summary>
    ''' Login-record counterpart of GetALLExecuteRecordsBetweenDatesForMachine: the same four window
    ''' shapes, start and end both inside, start before and end inside, start inside and end after,
    ''' start before and end after, followed by the open record from GetCurrentlyLoginRecord. The
    ''' machine is matched by Name through MMSLoginRecordMachine.
    ''' </summary>
    Public Shared Function GetAllLoginRecordsBetweenDatesForMachine(ByVal pobjMachine As IObject, ByVal pstrStartDate As String, ByVal pstrEndDate As String) As IObjectDictionary
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Attempting to find ALL LogIn Objects between : " & pstrStartDate & ", and: " & pstrEndDate)
        Dim lcolLoginRecords As IObjectDictionary
        'Get all records that startdate between pstrStartDate and pstrEndDate
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSLoginKindRecord")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordStartTime", ">=" & pstrStartDate)
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordEndTime", "<=" & pstrEndDate)
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSLoginRecordMachine", ExpandRelationDirection.Start1End2, "IObject~Name~=~" & pobjMachine.Name)
        lcolLoginRecords = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetAllLoginRecordsBetweenDatesForMachine between dates count: " & lcolLoginRecords.Count & " for machine: " & pobjMachine.Name & " between : " & pstrStartDate & ", and: " & pstrEndDate)
        '1. StartDate between pstrStartDate Or pstrEndDate (Inlcude pstrStartDate And pstrEndDate) 
        '2. StartDate less than pstrStartDate , EndDate between pstrStartDate And pstrEndDate (Exclude pstrStartDate)
        'Union 1 And 2. StartDate in (pstrStartDate ,pstrEndDate] 
        SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSLoginKindRecord")
        ' Start before the window and end inside it: BETWEEN is applied to the end time using the
        ' window's own two bounds.
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordStartTime", "<" & pstrStartDate, "")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordEndTime", "BETWEEN(" & pstrStartDate & " AND " & pstrEndDate & ")")
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSLoginRecordMachine", ExpandRelationDirection.Start1End2, "IObject~Name~=~" & pobjMachine.Name)
        Dim lcolStartBeforeList As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
        If lcolStartBeforeList.Count > 0 Then lcolLoginRecords.AddRange(lcolStartBeforeList)
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetAllLoginRecordsBetweenDatesForMachine before start date count: " & lcolStartBeforeList.Count & " for machine: " & pobjMachine.Name & " start date : " & pstrStartDate & ", end date: " & pstrEndDate)
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSLoginKindRecord")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordStartTime", "BETWEEN(" & pstrStartDate & " AND " & pstrEndDate & ")")
        ' The 9999/01/01-00:00:00:001 upper bound keeps records with the open end marker out of
        ' the third and fourth queries; those come back only through GetCurrentlyLoginRecord
        ' below.
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordEndTime", "BETWEEN(" & pstrEndDate & " AND 9999/01/01-00:00:00:001)")
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSLoginRecordMachine", ExpandRelationDirection.Start1End2, "IObject~Name~=~" & pobjMachine.Name)
        Dim lcolEndAfterList As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
        If lcolEndAfterList.Count > 0 Then lcolLoginRecords.AddRange(lcolEndAfterList)
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetAllLoginRecordsBetweenDatesForMachine after end date count: " & lcolEndAfterList.Count & " for machine: " & pobjMachine.Name & " start date : " & pstrStartDate & ", end date: " & pstrEndDate)
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSLoginKindRecord")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordStartTime", "<" & pstrStartDate)
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordEndTime", "BETWEEN(" & pstrEndDate & " AND 9999/01/01-00:00:00:001)")
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSLoginRecordMachine", ExpandRelationDirection.Start1End2, "IObject~Name~=~" & pobjMachine.Name)
        Dim lcolEndAfterBigList As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
        If lcolEndAfterBigList.Count > 0 Then lcolLoginRecords.AddRange(lcolEndAfterBigList)
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetAllLoginRecordsBetweenDatesForMachine include start and end date count: " & lcolEndAfterBigList.Count & " for machine: " & pobjMachine.Name & " start date : " & pstrStartDate & ", end date: " & pstrEndDate)
        ' GetCurrentlyLoginRecord reads the cache by machine UID and returns a record only while
        ' its end time is still the open marker.
        Dim lobjLoginRecord As IObject = GetCurrentlyLoginRecord(pobjMachine)
        If Not lobjLoginRecord Is Nothing Then
            lcolLoginRecords.Add(lobjLoginRecord)
        End If
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetAllLoginRecordsBetweenDatesForMachine all count: " & lcolLoginRecords.Count & " for machine: " + pobjMachine.Name)
        Return lcolLoginRecords
    End Function

    ''' <summary>
    ''' The first query takes records whose end time falls inside the window, whatever their start.
    ''' The second takes records that start inside the window and end after it, the third those that
    ''' started before the window and end after it. Records still open are then added from the
    ''' cache. Returns Nothing when pobjMachines is empty.
    ''' </summary>
    Public Shared Function GetAllLoginRecordsBetweenDatesForMachines(ByVal pobjMachines As IObjectDictionary, ByVal pstrStartDate As String, ByVal pstrEndDate As String) As IObjectDictionary
        Dim lcolLoginRecords As IObjectDictionary = Nothing
        If (pobjMachines.Count > 0) Then
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Attempting to find ALL LogIn Objects between : " & pstrStartDate & ", and: " & pstrEndDate)
            ' Builds (uid1,uid2,...) from machine UIDs, not names, for IObject~UID~IN~ on
            ' MMSLoginRecordMachine, so this version matches machines by UID while the
            ' single-machine version matches by Name.
            Dim lobjMachineListStr As String = ""
            Dim lobjMachineEnum As IObjectEnumerator = pobjMachines.GetEnumerator
            While lobjMachineEnum.MoveNext
                If lobjMachineListStr <> "" Then
                    lobjMachineListStr = lobjMachineListStr & "," & lobjMachineEnum.Value.UID
                Else
                    lobjMachineListStr = "(" & lobjMachineEnum.Value.UID
                End If
            End While
            lobjMachineListStr = lobjMachineListStr & ")"
            'Get all records that enddate between pstrStartDate And pstrEndDate
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSLoginKindRecord")
            ' This first query ignores the start time: any record whose end falls in the window is
            ' taken, which covers both the start-inside and the start-before cases that the
            ' single-machine version splits into two queries.
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordEndTime", "BETWEEN(" & pstrStartDate & " AND " & pstrEndDate & ")")
            SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSLoginRecordMachine", ExpandRelationDirection.Start1End2, "IObject~UID~IN~" & lobjMachineListStr)
            lcolLoginRecords = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetAllLoginRecordsBetweenDatesForMachines between dates count: " & lcolLoginRecords.Count & " for machines between : " & pstrStartDate & ", and: " & pstrEndDate)
            '1. StartDate between pstrStartDate Or pstrEndDate (Inlcude pstrStartDate And pstrEndDate) 
            '2. StartDate less than pstrStartDate , EndDate between pstrStartDate And pstrEndDate (Exclude pstrStartDate)
            'Union 1 And 2. StartDate in (pstrStartDate ,pstrEndDate] 
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSLoginKindRecord")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordStartTime", "BETWEEN(" & pstrStartDate & " AND " & pstrEndDate & ")")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordEndTime", "BETWEEN(" & pstrEndDate & " AND 9999/01/01-00:00:00:001)")
            SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSLoginRecordMachine", ExpandRelationDirection.Start1End2, "IObject~UID~IN~" & lobjMachineListStr)
            Dim lcolStartInsideList As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
            If lcolStartInsideList.Count > 0 Then lcolLoginRecords.AddRange(lcolStartInsideList)
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetAllLoginRecordsBetweenDatesForMachines after end date count: " & lcolStartInsideList.Count & " for machines, start date : " & pstrStartDate & ", end date: " & pstrEndDate)
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSLoginKindRecord")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordStartTime", "<" & pstrStartDate)
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordEndTime", "BETWEEN(" & pstrEndDate & " AND 9999/01/01-00:00:00:001)")
            SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSLoginRecordMachine", ExpandRelationDirection.Start1End2, "IObject~UID~IN~" & lobjMachineListStr)
            Dim lcolEndAfterList As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
            If lcolEndAfterList.Count > 0 Then lcolLoginRecords.AddRange(lcolEndAfterList)
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetAllLoginRecordsBetweenDatesForMachines include start and end date count: " & lcolEndAfterList.Count & " for machines, start date : " & pstrStartDate & ", end date: " & pstrEndDate)
            ' The open records come from the cache rather than from the store, because the window
            ' queries above stop at the 9999/01/01 bound and so cannot return them.
            Dim lcolLoginRecordsNoEndTime As IObjectDictionary = GetCurrentlyLoginRecords(pobjMachines)
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetAllLoginRecordsBetweenDatesForMachines currently login count: " + lcolLoginRecordsNoEndTime.Count.ToString)
            If lcolLoginRecordsNoEndTime.Count > 0 Then lcolLoginRecords.AddRange(lcolLoginRecordsNoEndTime)
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetAllLoginRecordsBetweenDatesForMachines all count: " & lcolLoginRecords.Count)
            Return lcolLoginRecords
        Else
            Return lcolLoginRecords
        End If
    End Function

    ''' <summary>
    ''' Finds a login record that links both the named machine and the given exception, each matched
    ''' by name, through MMSLoginRecordMachine and MMSLoginRecordException; the first hit is
    ''' returned, and SortoutMultipleExceptionsForMachine uses a non-Nothing result to tell which
    ''' exception belongs to the machine.
    ''' </summary>
    Public Shared Function GetLoginRecordForMachineWithException(ByVal pstrMachineName As String, ByVal pobjExeption As IObject) As IObject
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Attempting to find LogIn Object, Exception: " & pobjExeption.Name & ", Machine: " & pstrMachineName)
        Dim lobjLoginRecord As IObject = Nothing
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSLoginKindRecord")
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSLoginRecordMachine", ExpandRelationDirection.Start1End2, "IObject~Name~=~" & pstrMachineName)
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSLoginRecordException", ExpandRelationDirection.Start1End2, "IObject~Name~=~" & pobjExeption.Name)
        Dim lobjLogInRecords As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "lobjLogInRecords count: " & lobjLogInRecords.Count & " for machine: " & pstrMachineName)
        If lobjLogInRecords.Count > 0 Then 'should have one record
            lobjLoginRecord = lobjLogInRecords(0)
        End If
        Return lobjLoginRecord
    End Function

    ''' <summary>
    ''' Users counterpart of the machine window queries: users are matched by Name with an unquoted
    ''' IN list such as (U1,U2) through MMSLoginRecordUser, and open records are added from the
    ''' cache per user UID. Returns Nothing when pobjUsers is empty.
    ''' </summary>
    Public Shared Function GetAllLoginRecordsBetweenDatesForUsers(ByVal pobjUsers As IObjectDictionary, ByVal pstrStartDate As String, ByVal pstrEndDate As String) As IObjectDictionary
        Dim lcolLogonRecords As IObjectDictionary = Nothing
        If (pobjUsers.Count > 0) Then
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Attempting to find ALL LogIn Objects between : " & pstrStartDate & ", and: " & pstrEndDate)
            Dim lobjUserListStr As String = ""
            Dim lobjUserEnum As IObjectEnumerator = pobjUsers.GetEnumerator
            While lobjUserEnum.MoveNext
                If lobjUserListStr <> "" Then
                    lobjUserListStr = lobjUserListStr & "," & lobjUserEnum.Value.Name
                Else
                    lobjUserListStr = "(" & lobjUserEnum.Value.Name
                End If
            End While
            lobjUserListStr = lobjUserListStr & ")"
            'StartDate between pstrStartDate and pstrEndDate
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSLoginKindRecord")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordStartTime", ">=" & pstrStartDate)
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordEndTime", "<=" & pstrEndDate)
            SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSLoginRecordUser", ExpandRelationDirection.Start1End2, "IObject~Name~IN~" & lobjUserListStr)
            lcolLogonRecords = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetAllLoginRecordsBetweenDatesForUsers between dates count: " & lcolLogonRecords.Count & " for users between : " & pstrStartDate & ", and: " & pstrEndDate)
            '1. StartDate between pstrStartDate Or pstrEndDate (Inlcude pstrStartDate And pstrEndDate) 
            '2. StartDate less than pstrStartDate , EndDate between pstrStartDate And pstrEndDate (Exclude pstrStartDate)
            'Union 1 And 2. StartDate in (pstrStartDate ,pstrEndDate] 
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSLoginKindRecord")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordStartTime", "<" & pstrStartDate, "")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordEndTime", "BETWEEN(" & pstrStartDate & " AND " & pstrEndDate & ")")
            SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSLoginRecordUser", ExpandRelationDirection.Start1End2, "IObject~Name~IN~" & lobjUserListStr)
            Dim lcolStartBeforeList As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
            If lcolStartBeforeList.Count > 0 Then lcolLogonRecords.AddRange(lcolStartBeforeList)
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetAllLoginRecordsBetweenDatesForUsers before start date count: " & lcolStartBeforeList.Count & " for users, start date : " & pstrStartDate & ", end date: " & pstrEndDate)
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSLoginKindRecord")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordStartTime", "BETWEEN(" & pstrStartDate & " AND " & pstrEndDate & ")")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordEndTime", "BETWEEN(" & pstrEndDate & " AND 9999/01/01-00:00:00:001)")
            SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSLoginRecordUser", ExpandRelationDirection.Start1End2, "IObject~Name~IN~" & lobjUserListStr)
            Dim lcolEndAfterList As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
            If lcolEndAfterList.Count > 0 Then lcolLogonRecords.AddRange(lcolEndAfterList)
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetAllLoginRecordsBetweenDatesForUsers after end date count: " & lcolEndAfterList.Count & " for users, start date : " & pstrStartDate & ", end date: " & pstrEndDate)
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSLoginKindRecord")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordStartTime", "<" & pstrStartDate)
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLoginKindRecord", "MMSLoginKindRecordEndTime", "BETWEEN(" & pstrEndDate & " AND 9999/01/01-00:00:00:001)")
            SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSLoginRecordUser", ExpandRelationDirection.Start1End2, "IObject~Name~IN~" & lobjUserListStr)
            Dim lcolEndAfterBigList As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
            If lcolEndAfterBigList.Count > 0 Then lcolLogonRecords.AddRange(lcolEndAfterBigList)
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetAllLoginRecordsBetweenDatesForUsers include start and end date count: " & lcolEndAfterBigList.Count & " for users, start date : " & pstrStartDate & ", end date: " & pstrEndDate)
            Dim lcolLoginRecordsNoEndTime As IObjectDictionary = GetCurrentlyLoginRecordsForUsers(pobjUsers)
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetAllLoginRecordsBetweenDatesForUsers currently login count: " + lcolLoginRecordsNoEndTime.Count.ToString)
            If lcolLoginRecordsNoEndTime.Count > 0 Then lcolLogonRecords.AddRange(lcolLoginRecordsNoEndTime)
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetAllLoginRecordsBetweenDatesForUsers all count: " & lcolLogonRecords.Count)
            Return lcolLogonRecords
        Else
            Return lcolLogonRecords
        End If
    End Function

    ''' <summary>
    ''' The cache gives at most one execute record per machine UID; it is returned only when its
    ''' MMSExecuteRecordEndTime exists and still shows the open marker, otherwise Nothing.
    ''' </summary>
    Private Shared Function GetCurrentlyExecutingExecuteRecord(ByVal pobjMachine As IObject) As IObject

        Dim lobjExecuteRecord As IObject = UtilizationCache.GetExecuteRecord(pobjMachine.UID)

        If Not lobjExecuteRecord Is Nothing Then
            If Not lobjExecuteRecord.Interfaces("IMMSExecuteRecord").Properties("MMSExecuteRecordEndTime") Is Nothing _
                    AndAlso lobjExecuteRecord.Interfaces("IMMSExecuteRecord").Properties("MMSExecuteRecordEndTime").ToDisplayValue() = NoEndDateBigValue Then
                Return lobjExecuteRecord
            End If
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' Calls GetCurrentlyExecutingExecuteRecord for each machine and collects the non-Nothing
    ''' results into a new dictionary, which is empty when no machine has an open record.
    ''' </summary>
    Private Shared Function GetCurrentlyExecutingExecuteRecords(ByVal pobjMachines As IObjectDictionary) As IObjectDictionary
        Dim lcolExecuteRecords As New ObjectDictionary
        Dim lobjMachineEnum As IObjectEnumerator = pobjMachines.GetEnumerator
        While lobjMachineEnum.MoveNext
            Dim lobjExecuteRecord As IObject = GetCurrentlyExecutingExecuteRecord(lobjMachineEnum.Value)

            If Not lobjExecuteRecord Is Nothing Then
                lcolExecuteRecords.Add(lobjExecuteRecord)
            End If
        End While
        Return lcolExecuteRecords
    End Function

    ''' <summary>
    ''' 'gets the login that has no logout time
    ''' </summary>
    ''' <param name="pobjMachine"></param>
    ''' <returns></returns>
    Public Shared Function GetCurrentlyLoginRecord(ByVal pobjMachine As IObject) As IObject

        ' Reads the machine's cached login record by UID and applies the same open-marker test as
        ' GetCurrentlyExecutingExecuteRecord, so a cached login that has been closed yields
        ' Nothing.
        Dim lobjLoginRecord As IObject = UtilizationCache.GetLoginRecordForMachine(pobjMachine.UID)


        If Not lobjLoginRecord Is Nothing Then
            If Not lobjLoginRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime") Is Nothing AndAlso lobjLoginRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").ToDisplayValue() = NoEndDateBigValue Then
                Return lobjLoginRecord
            End If
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' Unlike GetCurrentlyLoginRecord, each cached record found for a machine is added without
    ''' checking its end time, so the result holds whatever the cache returns for each machine UID.
    ''' </summary>
    Private Shared Function GetCurrentlyLoginRecords(ByVal pobjMachines As IObjectDictionary) As IObjectDictionary
        Dim lcolLoginRecords As New ObjectDictionary
        Dim lobjMachineEnum As IObjectEnumerator = pobjMachines.GetEnumerator
        While lobjMachineEnum.MoveNext
            Dim lobjLoginRecord As IObject = UtilizationCache.GetLoginRecordForMachine(lobjMachineEnum.Value.UID)

            If Not lobjLoginRecord Is Nothing Then
                lcolLoginRecords.Add(lobjLoginRecord)
            End If
        End While
        Return lcolLoginRecords
    End Function
    ''' <summary>
    ''' Per user UID, the cached login record is added only while its end-time property exists and
    ''' equals NoEndDateBigValue.
    ''' </summary>
    Private Shared Function GetCurrentlyLoginRecordsForUsers(ByVal pobjUsers As IObjectDictionary) As IObjectDictionary
        Dim lcolLoginRecords As New ObjectDictionary
        Dim lobjUserEnum As IObjectEnumerator = pobjUsers.GetEnumerator
        While lobjUserEnum.MoveNext
            Dim lobjLoginRecord As IObject = UtilizationCache.GetLoginRecordForUser(lobjUserEnum.Value.UID)

            If Not lobjLoginRecord Is Nothing Then
                If Not lobjLoginRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime") Is Nothing AndAlso lobjLoginRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime").ToDisplayValue() = NoEndDateBigValue Then
                    lcolLoginRecords.Add(lobjLoginRecord)
                End If
            End If
        End While
        Return lcolLoginRecords
    End Function

#End Region

#Region "LinkedIn"

    ''' <summary>
    ''' Determines LinkedIn object based on either a login record, or a machine, or a user
    ''' </summary>
    ''' <param name="pobjMachine"></param>
    ''' <param name="pobjLoginRecord"></param>
    ''' <param name="pobjUser"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DetermineLinkedIn(ByVal pobjMachine As IObject, ByVal pobjLoginRecord As IObject, ByVal pobjUser As IObject) As IObject
        'determine if the current SPF session is linked to a machine.
        'based on either a login record, or a machine, or a user
        Dim lobjLinkedIn As IObject = Nothing
        ' The sources are tried in a fixed order, login record, then machine, then user, and a
        ' later source is consulted only when the earlier ones gave nothing. Within a source, a
        ' LinkedIn counts only when its MMSLinkedInSessionID equals the current request's
        ' SessionID, and the loop keeps going after a match, so the last matching one in
        ' enumeration order is kept.
        If Not pobjLoginRecord Is Nothing Then
            'Found a login record
            Dim lcolLinkedIns As IObjectDictionary = pobjLoginRecord.GetEnd2Relationships.GetRels("MMSLinkedInLoginRecord").GetEnd1s
            ' Only the login-record branch sorts before enumerating, which fixes the order from
            ' which the last match is taken there; the machine and user branches use the order the
            ' relationships come back in.
            lcolLinkedIns.Sort()
            Dim lobjEnumLinkedIn As IObjectEnumerator = lcolLinkedIns.GetEnumerator
            While lobjEnumLinkedIn.MoveNext
                ' A LinkedIn owned by another session is skipped, so a login record linked only to
                ' a different session still yields nothing here and the search moves on to the
                ' machine.
                If Not lobjEnumLinkedIn.Value.Interfaces("IMMSLinkedIn").Properties.Item("MMSLinkedInSessionID").ToDisplayValue() = SPFRequestContext.Instance.SessionID Then Continue While
                lobjLinkedIn = lobjEnumLinkedIn.Value
            End While
        End If
        If lobjLinkedIn Is Nothing AndAlso Not pobjMachine Is Nothing Then
            Dim lcolLinkedIns As IObjectDictionary = pobjMachine.GetEnd2Relationships.GetRels("MMSLinkedInMachine").GetEnd1s
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Number of LinkedIn objects found for machine: " & pobjMachine.Name & " is: " & lcolLinkedIns.Count())
            Dim lobjEnumLinkedIn As IObjectEnumerator = lcolLinkedIns.GetEnumerator()
            While lobjEnumLinkedIn.MoveNext()
                If Not lobjEnumLinkedIn.Value.Interfaces("IMMSLinkedIn").Properties.Item("MMSLinkedInSessionID").ToDisplayValue() = SPFRequestContext.Instance.SessionID Then Continue While
                lobjLinkedIn = lobjEnumLinkedIn.Value
            End While
        End If
        If lobjLinkedIn Is Nothing AndAlso Not pobjUser Is Nothing Then
            Dim lcolLinkedIns As IObjectDictionary = pobjUser.GetEnd2Relationships.GetRels("MMSLinkedInUser").GetEnd1s
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Number of LinkedIn objects found for user: " & pobjUser.Name & " is: " & lcolLinkedIns.Count())
            Dim lobjEnumLinkedIn As IObjectEnumerator = lcolLinkedIns.GetEnumerator()
            While lobjEnumLinkedIn.MoveNext()
                If Not lobjEnumLinkedIn.Value.Interfaces("IMMSLinkedIn").Properties.Item("MMSLinkedInSessionID").ToDisplayValue() = SPFRequestContext.Instance.SessionID Then Continue While
                lobjLinkedIn = lobjEnumLinkedIn.Value
            End While
        End If
        ' Reaching here with Nothing means no source had a LinkedIn for this session; a warning is
        ' traced and Nothing goes back to the caller.
        If lobjLinkedIn Is Nothing Then
            Tracing.Warning(SPF.Diagnostics.TracingTypes.General, "No LinkedIn Object is found in DetermineLinkedIn.")
        End If
        Return lobjLinkedIn
    End Function

    ''' <summary>
    ''' An in-memory session from MMSSessionManager takes precedence and its LinkedIns list is
    ''' returned. Without a session, the store is queried for MMSLinkedIn objects carrying this
    ''' session ID, and the dictionary is copied into a new List so both paths return the same type.
    ''' </summary>
    Public Shared Function GetLinkedInsBySessionID(ByVal pstrSessionID As String) As List(Of IObject)
        Dim sessionObject As MMSSession = MMSSessionManager.FindSessionBySessionID(pstrSessionID)
        If sessionObject IsNot Nothing Then
            Return sessionObject.LinkedIns
        Else
            ' IgnoreConfiguration is switched on around this one query so LinkedIns from any
            ' configuration are found, and set to False once the query has run.
            SPFRequestContext.Instance.IgnoreConfiguration = True
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSLinkedIn")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSLinkedIn", "MMSLinkedInSessionID", pstrSessionID)
            Dim lcolLinkedInObjs As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
            SPFRequestContext.Instance.IgnoreConfiguration = False
            Dim lstLinkedInObjs As New List(Of IObject)
            Dim lobjLinkedInEnum As IObjectEnumerator = lcolLinkedInObjs.GetEnumerator()
            While lobjLinkedInEnum.MoveNext()
                lstLinkedInObjs.Add(lobjLinkedInEnum.Value)
            End While
            Return lstLinkedInObjs
        End If
    End Function

    ''' <summary>
    ''' Returns the only LinkedIn when there is one and Nothing when there is none; with several, it
    ''' traces a warning and takes the last one after sorting by IObject CreationDate.
    ''' </summary>
    Public Shared Function GetLinkedInForMachine(ByVal pobjMachine As IObject) As IObject
        Dim lobjLinkedIn As IObject = Nothing
        Dim lcolLinkedIns As IObjectDictionary = pobjMachine.GetEnd2Relationships.GetRels("MMSLinkedInMachine").GetEnd1s
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Number of LinkedIn objects found for machine: " & pobjMachine.Name & " is: " & lcolLinkedIns.Count())
        If lcolLinkedIns.Count() > 1 Then
            Tracing.Warning(SPF.Diagnostics.TracingTypes.General, "More than one LinkedIn objects were found for machine: " & pobjMachine.Name)
            lcolLinkedIns.Sort("IObject", "CreationDate")
            Dim lobjEnumLinkedIn As IObjectEnumerator = lcolLinkedIns.GetEnumerator()
            While lobjEnumLinkedIn.MoveNext()
                'always get the latest created one
                lobjLinkedIn = lobjEnumLinkedIn.Value
            End While
        ElseIf lcolLinkedIns.Count > 0 Then
            lobjLinkedIn = lcolLinkedIns(0)
        End If
        Return lobjLinkedIn
    End Function

    ''' <summary>
    ''' Same selection as GetLinkedInForMachine, through the user's MMSLinkedInUser relationships:
    ''' none gives Nothing, one gives that object, several give the last after a CreationDate sort.
    ''' </summary>
    Public Shared Function GetLinkedInForUser(ByVal pobjUser As IObject) As IObject
        Dim lobjLinkedIn As IObject = Nothing
        Dim lcolLinkedIns As IObjectDictionary = pobjUser.GetEnd2Relationships.GetRels("MMSLinkedInUser").GetEnd1s
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Number of LinkedIn objects found for User: " & pobjUser.Name & " is: " & lcolLinkedIns.Count())
        If lcolLinkedIns.Count() > 1 Then
            Tracing.Warning(SPF.Diagnostics.TracingTypes.General, "More than one LinkedIn objects were found for User: " & pobjUser.Name)
            lcolLinkedIns.Sort("IObject", "CreationDate")
            Dim lobjEnumLinkedIn As IObjectEnumerator = lcolLinkedIns.GetEnumerator()
            While lobjEnumLinkedIn.MoveNext()
                'always get the latest created one
                lobjLinkedIn = lobjEnumLinkedIn.Value
            End While
        ElseIf lcolLinkedIns.Count > 0 Then
            lobjLinkedIn = lcolLinkedIns(0)
        End If
        Return lobjLinkedIn
    End Function

    ''' <summary>
    ''' Nothing for a Nothing record; otherwise the first End1 of MMSLinkedInLoginRecord, without
    ''' the session filter that DetermineLinkedIn applies.
    ''' </summary>
    Public Shared Function GetLinkedInForLogin(ByVal pobjLoginRecord As IObject) As IObject
        Dim lobjLinkedIn As IObject = Nothing
        If Not pobjLoginRecord Is Nothing Then
            Dim lcolLinkedIns As IObjectDictionary = pobjLoginRecord.GetEnd2Relationships.GetRels("MMSLinkedInLoginRecord").GetEnd1s
            If lcolLinkedIns.Count > 0 Then
                lobjLinkedIn = lcolLinkedIns(0)
            End If
        End If
        Return lobjLinkedIn
    End Function

#End Region

#Region "Exceptions"

    ''' <summary>
    ''' The query matches exceptions by normalized start time and by content, with no machine
    ''' criterion; the loop then re-checks only the start-time text. A single survivor is returned
    ''' directly, several are narrowed down using the machine, and none gives Nothing.
    ''' </summary>
    Public Shared Function FindExceptionWithStartTimeAndDescription(ByVal pstrStartTime As String, ByVal pobjMachine As IObject, ByVal pstrFaultDescription As String) As IObject
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Attempting to find Exception Object, Start Time: " & pstrStartTime & "; Fault: " & pstrFaultDescription)
        Dim lcolExceptions As IObjectDictionary = New ObjectDictionary()
        Dim lobjException As IObject = Nothing
        Dim lstrStartTime As String = SPFDate.CreateServer(pstrStartTime).ToServerString()
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSException")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSException", "MMSExceptionStartTime", "=" & lstrStartTime)
        ' The fault description is passed as a plain value with no operator prefix, whereas the
        ' start time above carries an explicit =.
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSException", "MMSExceptionContent", pstrFaultDescription)
        Dim lobjExceptions As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
        If lobjExceptions.Count > 0 Then
            Dim lobjExceptionEnum As IObjectEnumerator = lobjExceptions.GetEnumerator()
            While lobjExceptionEnum.MoveNext()
                Dim lobjException2 As IObject = lobjExceptionEnum.Value
                If lobjException2.Interfaces("IMMSException").Properties("MMSExceptionStartTime").ToDisplayValue() = lstrStartTime Then
                    lcolExceptions.Add(lobjException2)
                End If
            End While
        End If
        ' Several exceptions with the same start time and content can belong to different
        ' machines, so SortoutMultipleExceptionsForMachine keeps the one linked to this machine
        ' through a login record; if none is linked, Nothing is returned even though matches
        ' exist.
        If lcolExceptions.Count > 1 Then
            lobjException = SortoutMultipleExceptionsForMachine(lcolExceptions, pobjMachine)
        ElseIf lcolExceptions.Count = 1 Then
            lobjException = lcolExceptions(0)
        End If
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "lobjException is nothing: " + (lobjException Is Nothing).ToString())
        Return lobjException
    End Function

    ''' <summary>
    ''' For each candidate, asks GetLoginRecordForMachineWithException for a login record linking
    ''' the machine and that exception by name; the loop does not stop early, so the last candidate
    ''' with such a record wins. Each call runs its own query, one per candidate.
    ''' </summary>
    Private Shared Function SortoutMultipleExceptionsForMachine(ByVal pobjExceptions As IObjectDictionary, ByVal pobjMachine As IObject) As IObject
        Dim lobjException As IObject = Nothing
        Dim lobjExceptionEnum As IObjectEnumerator = pobjExceptions.GetEnumerator()
        While lobjExceptionEnum.MoveNext()
            Dim lobjTempLog As IObject = GetLoginRecordForMachineWithException(pobjMachine.Name, lobjExceptionEnum.Value)
            If Not lobjTempLog Is Nothing Then
                lobjException = lobjExceptionEnum.Value
            End If
        End While
        Return lobjException
    End Function

    ''' <summary>
    ''' UID first, as in ResolveExecuteRecord; otherwise FindExceptionForExecuteRecord searches only
    ''' the exceptions already related to pobjExecute.
    ''' </summary>
    Public Shared Function ResolveExceptionForExecuteRecord(ByVal pstrUID As String, ByVal pobjExecute As IObject, ByVal pstrStartTime As String, ByVal pstrContent As String) As IObject
        Dim lobjException As IObject = Nothing
        If Not String.IsNullOrEmpty(pstrUID) Then
            Dim lcolItems As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(pstrUID)
            If lcolItems.Count > 0 Then
                lobjException = lcolItems(0)

            End If
        End If
        If lobjException Is Nothing Then
            lobjException = FindExceptionForExecuteRecord(pobjExecute, pstrStartTime, pstrContent)

        End If
        Return lobjException
    End Function

    ''' <summary>
    ''' No store query is run: the execute record is End1 of MMSExecuteException, its End2 objects
    ''' are the exceptions, and the first whose start-time text equals the normalized time and whose
    ''' content text equals pstrContent exactly is returned. pobjExecute must not be Nothing, since
    ''' its Name is traced before anything is checked.
    ''' </summary>
    Public Shared Function FindExceptionForExecuteRecord(ByVal pobjExecute As IObject, ByVal pstrStartTime As String, ByVal pstrContent As String) As IObject
        Dim lobjException As IObject = Nothing
        Dim lstrStartTime As String = SPFDate.CreateServer(pstrStartTime).ToServerString()
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Execution Record Name: " + pobjExecute.Name + ", Fault Start Time: " & pstrStartTime & ", Fault Content: " + pstrContent + ", lstrStartTime: " + lstrStartTime)
        Dim lcolExceptions As IObjectDictionary = pobjExecute.GetEnd1Relationships().GetRels("MMSExecuteException").GetEnd2s
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "FindExceptionForExecuteRecord, lobjExceptions count from expansion via MMSExecuteException: " + lcolExceptions.Count.ToString())
        If lcolExceptions.Count > 0 Then
            Dim lobjExecptionsResultEnum As IObjectEnumerator = lcolExceptions.GetEnumerator()
            While lobjExecptionsResultEnum.MoveNext()
                Dim lobjException2 As IObject = lobjExecptionsResultEnum.Value
                If lobjException2.Interfaces("IMMSException").Properties("MMSExceptionStartTime").ToDisplayValue() = lstrStartTime AndAlso lobjException2.Interfaces("IMMSException").Properties("MMSExceptionContent").ToDisplayValue() = pstrContent Then
                    lobjException = lobjExecptionsResultEnum.Value
                    Exit While
                End If
            End While
        End If
        Return lobjException
    End Function

    ''' <summary>
    ''' Queries all exceptions by normalized start time and content, then returns the first hit
    ''' whose start-time display text equals the normalized value exactly, or Nothing.
    ''' </summary>
    Public Shared Function FindExceptionForMachine(ByVal pobjMachine As IObject, ByVal pstrStartTime As String, ByVal pstrContent As String) As IObject
        Dim lobjException As IObject = Nothing
        Dim lstrStartTime As String = SPFDate.CreateServer(pstrStartTime).ToServerString()
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSException")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSException", "MMSExceptionStartTime", "=" & lstrStartTime)
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSException", "MMSExceptionContent", pstrContent)
        Dim lobjMMSExceptions As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
        If lobjMMSExceptions.Count > 0 Then
            Dim lobjException2Enum As IObjectEnumerator = lobjMMSExceptions.GetEnumerator()
            While lobjException2Enum.MoveNext()
                Dim lobjException2 As IObject = lobjException2Enum.Value
                If lobjException2.Interfaces("IMMSException").Properties("MMSExceptionStartTime").ToDisplayValue() = lstrStartTime Then
                    lobjException = lobjException2Enum.Value
                    Exit While
                End If
            End While
        End If
        Return lobjException
    End Function

#End Region

#Region "In Services"

    ''' <summary>
    ''' UID first; otherwise FindInServiceWithStartTimeAndDescription matches on start time, machine
    ''' name and description.
    ''' </summary>
    Public Shared Function ResolveServiceForMachine(ByVal pstrUID As String, ByVal pstrStartTime As String, ByVal pstrMachineName As String, ByVal pstrServiceDescription As String) As IObject
        Dim lobjService As IObject = Nothing
        If Not String.IsNullOrEmpty(pstrUID) Then
            Dim lcolItems As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(pstrUID)
            If lcolItems.Count > 0 Then
                lobjService = lcolItems(0)

            End If
        End If
        If lobjService Is Nothing Then
            lobjService = FindInServiceWithStartTimeAndDescription(pstrStartTime, pstrMachineName, pstrServiceDescription)
        End If
        Return lobjService
    End Function

    ''' <summary>
    ''' The machine is End1 of MMSMachineInService, so the relationship criterion uses Start2End1 to
    ''' reach it from the in-service record; content is matched as a plain value, and the first hit
    ''' whose start-time text equals the normalized time is returned.
    ''' </summary>
    Public Shared Function FindInServiceWithStartTimeAndDescription(ByVal pstrStartTime As String, ByVal pstrMachineName As String, ByVal pstrServiceDescription As String) As IObject
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Attempting to find In-service Object, Start Time: " & pstrStartTime & "; Service: " & pstrServiceDescription)

        Dim lobjInService As IObject = Nothing
        Dim lstrStartTime As String = SPFDate.CreateServer(pstrStartTime).ToServerString()
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSInService")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSInService", "MMSInServiceStartTime", "=" & lstrStartTime)
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSInService", "MMSInServiceContent", pstrServiceDescription)
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSMachineInService", ExpandRelationDirection.Start2End1, "IObject~Name~=~" & pstrMachineName)
        Dim lobjInServices As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
        If lobjInServices.Count > 0 Then
            Dim lobjInServiceEnum As IObjectEnumerator = lobjInServices.GetEnumerator()
            While lobjInServiceEnum.MoveNext()
                Dim lobjInService2 As IObject = lobjInServiceEnum.Value
                If lobjInService2.Interfaces("IMMSInService").Properties("MMSInServiceStartTime").ToDisplayValue() = lstrStartTime Then
                    lobjInService = lobjInServiceEnum.Value
                    Exit While
                End If
            End While
        End If
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "lobjInService is nothing: " + (lobjInService Is Nothing).ToString())
        Return lobjInService
    End Function

#End Region

    ''' <summary>
    ''' Picks the end-time property by the record's class definition UID; a class not listed, or a
    ''' record lacking that property, gives Nothing, which RecordHasEndingTime treats as having no
    ''' end time.
    ''' </summary>
    Public Shared Function GetRecordEndingTime(ByVal pobjRecord As IObject) As DateTimeType
        Dim lobjEndingTimeProp As IProperty = Nothing
        Select Case pobjRecord.ClassDefinitionUID()
            Case "MMSExecuteRecord"
                lobjEndingTimeProp = pobjRecord.Interfaces("IMMSExecuteRecord").Properties("MMSExecuteRecordEndTime")
            Case "MMSException"
                lobjEndingTimeProp = pobjRecord.Interfaces("IMMSException").Properties("MMSExceptionEndTime")
            Case "MMSLoginKindRecord"
                lobjEndingTimeProp = pobjRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordEndTime")
            Case "MMSExecuteIdleRecord"
                lobjEndingTimeProp = pobjRecord.Interfaces("IMMSExecuteIdleRecord").Properties("MMSExecuteIdleEndTime")
            Case "MMSUsingRecord"
                lobjEndingTimeProp = pobjRecord.Interfaces("IMMSUsingRecord").Properties("MMSUsingEndTime")
            Case "MMSInService"
                lobjEndingTimeProp = pobjRecord.Interfaces("IMMSInService").Properties("MMSInServiceEndTime")
        End Select
        If Not lobjEndingTimeProp Is Nothing Then
            Return lobjEndingTimeProp.Value
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' A record counts as ended only when its end year lies from 2010 to 2110 inclusive: the open
    ''' marker has year 9999 and gives False, Nothing gives False, and so does any year below 2010.
    ''' </summary>
    Public Shared Function RecordHasEndingTime(ByVal pobjRecord As IObject) As Boolean
        Dim lobjEndingTime As DateTimeType = GetRecordEndingTime(pobjRecord)
        If (Not lobjEndingTime Is Nothing AndAlso lobjEndingTime.Date.Year >= 2010 AndAlso lobjEndingTime.Date.Year <= 2110) Then
            Return True
        End If
        Return False
    End Function

#Region "Report"

    ''' <summary>
    ''' When pbAllFactories is True, IgnoreConfiguration is set for the query so reports from every
    ''' configuration are returned, and the saved value is put back in Finally on success and
    ''' failure alike. Reports are matched only by class and by IObject CreationDate BETWEEN the two
    ''' bounds; errors are traced and rethrown.
    ''' </summary>
    Public Shared Function GetReportsBetweenDates(ByVal pstrStartDate As String, ByVal pstrEndDate As String, ByVal pbAllFactories As Boolean) As IObjectDictionary
        Dim lobjReports As IObjectDictionary = Nothing
        Dim blnIgnoreConfination As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
        Try
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Attempting to find reports between: " & pstrStartDate & " and: " & pstrEndDate)
            If pbAllFactories Then
                SPFRequestContext.Instance.IgnoreConfiguration = True
            End If

            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSReport")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "CreationDate", "BETWEEN(" & pstrStartDate & " AND " & pstrEndDate & ")")
            lobjReports = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetReportsBetweenDates count: " & lobjReports.Count & " between: " & pstrStartDate & " and: " & pstrEndDate)
        Catch ex As Exception
            Tracing.Error(SPF.Diagnostics.TracingTypes.General, ex)
            Throw ex
        Finally
            If pbAllFactories Then
                SPFRequestContext.Instance.IgnoreConfiguration = blnIgnoreConfination
            End If
        End Try
        Return lobjReports
    End Function

    ''' <summary>
    ''' Shortcut that keeps the current configuration scope by passing False for all factories.
    ''' </summary>
    Public Shared Function GetReportsBetweenDates(ByVal pstrStartDate As String, ByVal pstrEndDate As String) As IObjectDictionary
        Return GetReportsBetweenDates(pstrStartDate, pstrEndDate, False)
    End Function

    ''' <summary>
    ''' Filters report file names with LIKE patterns in which each machine name is fenced by --:
    ''' machines M1 and M2 give %--M1--% and %--M2--%, the first added as a property comparison and
    ''' the others joined with CriteriaJoinType.OR_. The results are not filtered further, unlike
    ''' GetReportsBetweenDatesForMachines.
    ''' </summary>
    Public Shared Function GetReportsBetweenDatesForMachinesNew(ByVal pstrStartDate As String, ByVal pstrEndDate As String, ByVal pobjMachines As IObjectDictionary) As IObjectDictionary
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSReport")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "CreationDate", "BETWEEN(" & pstrStartDate & " AND " & pstrEndDate & ")")

        If pobjMachines IsNot Nothing AndAlso pobjMachines.Count > 0 Then
            SPFRequestContext.Instance.QueryRequest.AddQueryPropertyComparisons("IMMSReport", "MMSReportReportFile", "%--" & pobjMachines(0).Name & "--%")
        End If

        If pobjMachines IsNot Nothing AndAlso pobjMachines.Count > 1 Then
            For i As Integer = 1 To pobjMachines.Count - 1
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSReport", "MMSReportReportFile", "%--" & pobjMachines(i).Name & "--%", "", CriteriaJoinType.OR_)
            Next
        End If

        Dim lcolAllReports As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery

        Return lcolAllReports
    End Function

    ''' <summary>
    ''' The LIKE patterns here are %name% without fences, so machine M1 would also match a file
    ''' naming M10; the query result is therefore filtered again with IsReportForMachines, which
    ''' splits the machine part of the file name and compares whole names.
    ''' </summary>
    Public Shared Function GetReportsBetweenDatesForMachines(ByVal pstrStartDate As String, ByVal pstrEndDate As String, ByVal pobjMachines As IObjectDictionary, Optional ByVal pobjRoutines As IObjectDictionary = Nothing) As IObjectDictionary
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Attempting to find reports for machines between dates: " & pstrStartDate & " and: " & pstrEndDate)

        'Note CreationDate is a property of the Object - not the interface
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSReport")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "CreationDate", "BETWEEN(" & pstrStartDate & " AND " & pstrEndDate & ")")
        If pobjMachines IsNot Nothing AndAlso pobjMachines.Count > 0 Then SPFRequestContext.Instance.QueryRequest.AddQueryPropertyComparisons("IMMSReport", "MMSReportReportFile", "%" & pobjMachines(0).Name & "%")
        If pobjMachines IsNot Nothing AndAlso pobjMachines.Count > 1 Then
            For i As Integer = 1 To pobjMachines.Count - 1
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSReport", "MMSReportReportFile", "%" & pobjMachines(i).Name & "%", "", CriteriaJoinType.OR_)
            Next
        End If
        ' Without machines, the routine names become the patterns themselves, the first as a
        ' comparison and the rest OR-joined; with machines, every routine pattern is OR-joined
        ' onto the machine patterns.
        If pobjMachines Is Nothing OrElse pobjMachines.Count = 0 Then
            If pobjRoutines IsNot Nothing AndAlso pobjRoutines.Count > 0 Then SPFRequestContext.Instance.QueryRequest.AddQueryPropertyComparisons("IMMSReport", "MMSReportReportFile", "%" & pobjRoutines(0).Name & "%")
            If pobjRoutines IsNot Nothing AndAlso pobjRoutines.Count > 1 Then
                For i As Integer = 1 To pobjRoutines.Count - 1
                    SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSReport", "MMSReportReportFile", "%" & pobjRoutines(i).Name & "%", "", CriteriaJoinType.OR_)
                Next
            End If
        Else
            If pobjRoutines IsNot Nothing AndAlso pobjRoutines.Count > 0 Then
                For i As Integer = 0 To pobjRoutines.Count - 1
                    SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSReport", "MMSReportReportFile", "%" & pobjRoutines(i).Name & "%", "", CriteriaJoinType.OR_)
                Next
            End If
        End If
        Dim lcolAllReports As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
        Dim lcolReportsForMachine As IObjectDictionary = Nothing
        ' Filtering happens only when machines were given; without machines the query result is
        ' returned unfiltered. The traced count is always that of the unfiltered query.
        If Not pobjMachines Is Nothing AndAlso pobjMachines.Count > 0 Then
            lcolReportsForMachine = New ObjectDictionary()
            Dim lcolEnumReports As IObjectEnumerator = lcolAllReports.GetEnumerator()

            While lcolEnumReports.MoveNext()
                If IsReportForMachines(lcolEnumReports.Value, pobjMachines, pobjRoutines) Then lcolReportsForMachine.Add(lcolEnumReports.Value)
            End While
        Else
            lcolReportsForMachine = lcolAllReports
        End If
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetReportsBetweenDatesForMachines count: " & lcolAllReports.Count & " between: " & pstrStartDate & " and: " & pstrEndDate)
        Return lcolReportsForMachine
    End Function

    ''' <summary>
    ''' IgnoreConfiguration is switched on for both the machine lookup and the report query, so
    ''' neither is limited to the current configuration, and the saved value is put back after the
    ''' query. Reports are matched by MMSReportRoutineUID and, when the machine resolves, by a
    ''' %name% pattern that is then checked exactly against the machine name parsed from the file
    ''' name.
    ''' </summary>
    Public Shared Function GetReportsForRoutineAndMachine(ByVal pstrRoutineUID As String, ByVal pstrMachineUID As String) As IObjectDictionary
        Dim lblnIgnoreConfiguration As Boolean = SPFRequestContext.Instance.IgnoreConfiguration
        SPFRequestContext.Instance.IgnoreConfiguration = True
        'get machine object
        Dim lobjMachine As IObject = Nothing
        If Not String.IsNullOrEmpty(pstrMachineUID) Then
            ' GetObjectByUID returns Nothing for an unknown UID or one of another class, and in
            ' that case the routine's reports for every machine are returned.
            lobjMachine = GetObjectByUID(pstrMachineUID, "MMSMachine", "")
        End If
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSReport")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSReport", "MMSReportRoutineUID", pstrRoutineUID)
        If Not lobjMachine Is Nothing Then
            SPFRequestContext.Instance.QueryRequest.AddQueryPropertyComparisons("IMMSReport", "MMSReportReportFile", "%" & lobjMachine.Name & "%")
        End If
        Dim lcolReports As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery

        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetReportsForRoutineUID count: " & lcolReports.Count & " for Routine UID = " + pstrRoutineUID + ", for Machine UID = " + pstrMachineUID)
        SPFRequestContext.Instance.IgnoreConfiguration = lblnIgnoreConfiguration

        If Not lobjMachine Is Nothing Then
            Dim lcolReportsForMachine As IObjectDictionary = New ObjectDictionary()
            Dim lobjReportEnum As IObjectEnumerator = lcolReports.GetEnumerator()
            While lobjReportEnum.MoveNext()
                ' MMSReportFileUtils parses the report's file name, and the whole machine part
                ' must equal the machine's name, which drops reports whose names only contain it,
                ' such as M10 for M1.
                Dim lobjFileName As New MMSReportFileUtils(lobjReportEnum.Value)
                If lobjFileName.MachineName = lobjMachine.Name Then
                    lcolReportsForMachine.Add(lobjReportEnum.Value)
                End If
            End While
            Return lcolReportsForMachine
        Else
            Return lcolReports
        End If
    End Function

    ''' <summary>
    ''' The date criterion depends on which bounds are given: both give BETWEEN, only a start gives
    ''' &gt;=, only an end gives &lt;=, and neither adds no date filter. The serial number is first
    ''' matched as %serial% and then checked exactly, ignoring case, through
    ''' IsReportForSerialNumber, so a serial that merely contains pstrSerialNo is dropped.
    ''' </summary>
    Public Shared Function GetReportsBetweenDatesForSerialNumber(ByVal pstrStartDate As String, ByVal pstrEndDate As String, ByVal pstrSerialNo As String) As IObjectDictionary
        'Note CreationDate is a property of the Object - not the interface
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSReport")
        If Not String.IsNullOrEmpty(pstrStartDate) AndAlso Not String.IsNullOrEmpty(pstrEndDate) Then
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "CreationDate", "BETWEEN(" & pstrStartDate & " AND " & pstrEndDate & ")")
        ElseIf Not String.IsNullOrEmpty(pstrStartDate) AndAlso String.IsNullOrEmpty(pstrEndDate) Then
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "CreationDate", ">=" & pstrStartDate)
        ElseIf String.IsNullOrEmpty(pstrStartDate) AndAlso Not String.IsNullOrEmpty(pstrEndDate) Then
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "CreationDate", "<=" & pstrEndDate)
        End If
        SPFRequestContext.Instance.QueryRequest.AddQueryPropertyComparisons("IMMSReport", "MMSReportReportFile", "%" & pstrSerialNo & "%")
        Dim lcolAllReports As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery

        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GetReportsBetweenDatesForSerialNumber count: " & lcolAllReports.Count & ", serial number: " + pstrSerialNo)

        Dim lcolReportsForSerialNo As IObjectDictionary = New ObjectDictionary()
        Dim lcolEnumReports As IObjectEnumerator = lcolAllReports.GetEnumerator()

        While lcolEnumReports.MoveNext()
            If IsReportForSerialNumber(lcolEnumReports.Value, pstrSerialNo) Then lcolReportsForSerialNo.Add(lcolEnumReports.Value)
        End While

        Return lcolReportsForSerialNo
    End Function
    ''' <summary>
    ''' Compares the serial number parsed from the report's file name with pstrSerialNo after
    ''' upper-casing both; a Nothing report or an empty serial gives False.
    ''' </summary>
    Private Shared Function IsReportForSerialNumber(ByVal pobjReport As IObject, ByVal pstrSerialNo As String) As Boolean
        If Not pobjReport Is Nothing AndAlso Not String.IsNullOrEmpty(pstrSerialNo) Then
            Dim lobjFileName As New MMSReportFileUtils(pobjReport)
            If lobjFileName.SerialNo.ToUpper = pstrSerialNo.ToUpper Then Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The machine part of the file name may list several machines separated by commas; the report
    ''' matches when any trimmed entry equals the Name of one of pobjMachines, so a part reading M1,
    ''' M2 matches a dictionary holding M2. When routines are given, the report must also name one
    ''' of them exactly; pobjMachines is enumerated without a Nothing check, so it must be set.
    ''' </summary>
    Public Shared Function IsReportForMachines(ByVal pobjReport As IObject, ByVal pobjMachines As IObjectDictionary, Optional ByVal pobjRoutines As IObjectDictionary = Nothing) As Boolean
        Dim lblnReportForMachines As Boolean = False
        Dim lstrFileName As String = String.Empty
        If Not pobjReport Is Nothing Then
            Dim lobjFileName As New MMSReportFileUtils(pobjReport)
            Dim lstrMachine As String = lobjFileName.MachineName
            Dim lstrRoutine As String = lobjFileName.RoutineName

            lblnReportForMachines = False
            Dim lstrMachineNames As String() = lstrMachine.Split(","c)
            For Each lstrMachineName As String In lstrMachineNames
                Dim lobjMachineEnum As IObjectEnumerator = pobjMachines.GetEnumerator()
                While lobjMachineEnum.MoveNext()
                    If lobjMachineEnum.Value.Name = lstrMachineName.Trim Then
                        lblnReportForMachines = True
                        Exit While
                    End If
                End While
                If lblnReportForMachines Then Exit For
            Next
            If lblnReportForMachines AndAlso Not pobjRoutines Is Nothing AndAlso pobjRoutines.Count > 0 Then
                lblnReportForMachines = False
                Dim lobjRoutineEnum As IObjectEnumerator = pobjRoutines.GetEnumerator()
                While lobjRoutineEnum.MoveNext()
                    If lobjRoutineEnum.Value.Name = lstrRoutine Then
                        lblnReportForMachines = True
                        Exit While
                    End If
                End While
            End If
        End If
        Return lblnReportForMachines
    End Function

    ''' <summary>
    ''' Returns the MMSReportReportFile text when it is set; when that is missing or empty, it takes
    ''' SPFLocalFileName from the first file related through SPFFileComposition, and returns an
    ''' empty string when that is absent too.
    ''' </summary>
    Public Shared Function GetReportFileName(ByVal pobjReport As IObject) As String
        Dim lstrReportFileName As String = String.Empty


        If Not pobjReport.Interfaces("IMMSReport").Properties("MMSReportReportFile") Is Nothing Then
            lstrReportFileName = pobjReport.Interfaces("IMMSReport").Properties("MMSReportReportFile").ToDisplayValue()
        End If
        'Use case for old legacy report data didn't set MMSReportReportFile, retrieve report file name from ISPFFIle interface.
        If String.IsNullOrEmpty(lstrReportFileName) Then
            Dim lobjFileRels As IObjectDictionary = pobjReport.GetEnd2Relationships.GetRels("SPFFileComposition").GetEnd1s
            If lobjFileRels.Count > 0 Then
                Dim lstrFileObject As IObject = lobjFileRels(0)
                lstrReportFileName = lstrFileObject.Interfaces("ISPFFile").Properties("SPFLocalFileName").ToDisplayValue()
            End If
        End If
        Return lstrReportFileName
    End Function

#End Region


    ''' <summary>
    ''' Resolves the login record by UID or, failing that, the machine's open login, and returns
    ''' that record's user login name, which is an empty string when either step finds nothing.
    ''' </summary>
    Public Shared Function GetLoginUserForMachine(ByVal pstrLoginUID As String, ByVal pstrMachineName As String) As String
        Dim lobjLoginRecord As IObject = ResolveLoginRecordForMachine(pstrLoginUID, pstrMachineName)
        Return GetUserNameFromLoginRecord(lobjLoginRecord)
    End Function

    ''' <summary>
    ''' The login record is End1 of MMSLoginRecordUser, so the End2 objects are users; the first
    ''' user's SPFLoginName display value is returned.
    ''' </summary>
    Public Shared Function GetUserNameFromLoginRecord(ByVal pobjLoginRecord As IObject) As String
        Dim lstrUserName As String = ""
        If Not pobjLoginRecord Is Nothing Then
            Dim lcolLoginUsers As IObjectDictionary = pobjLoginRecord.GetEnd1Relationships.GetRels("MMSLoginRecordUser").GetEnd2s
            If Not lcolLoginUsers Is Nothing AndAlso lcolLoginUsers.Count > 0 Then
                lstrUserName = lcolLoginUsers(0).Interfaces("ISPFLoginUser").Properties("SPFLoginName").ToDisplayValue()
            End If
        End If
        Return lstrUserName
    End Function

    ''' <summary>
    ''' Queries IMMSUser objects by SPFLoginName with =, then returns the first whose login-name
    ''' display text equals the argument exactly; Nothing when none does.
    ''' </summary>
    Public Shared Function GetMMSUser(ByVal pstrMMSUserLoginName As String) As IObject
        Dim lobjMMSUser As IObject = Nothing
        SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSUser")
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("ISPFLoginUser", "SPFLoginName", "=" & pstrMMSUserLoginName)
        Dim lcolMMSUsers As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery
        If lcolMMSUsers.Count > 0 Then
            Dim lstrMMSUserLoginName As String
            Dim lobjMMSUserEnum As IObjectEnumerator = lcolMMSUsers.GetEnumerator()
            While lobjMMSUserEnum.MoveNext()
                lstrMMSUserLoginName = lobjMMSUserEnum.Value.Interfaces("ISPFLoginUser").Properties("SPFLoginName").ToDisplayValue()
                If lstrMMSUserLoginName = pstrMMSUserLoginName Then
                    lobjMMSUser = lobjMMSUserEnum.Value
                    Exit While
                End If
            End While
        End If
        Return lobjMMSUser
    End Function


    ''' <summary>
    ''' Retrieves machine key to use with the cache provider.
    ''' </summary>
    ''' <param name="pstrMachineIPorName"></param>
    ''' <param name="pstrMachineFactoryName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMachineCacheKey(ByVal pstrMachineIPorName As String, ByVal pstrMachineFactoryName As String) As String
        ' Joins a fixed MMS prefix, the factory and the machine IP or name with underscores:
        ' factory F1 and machine M1 give MMS_F1_M1, and an empty factory name gives MMS__M1.
        Dim lstrMachineKey As String = "MMS" & "_" & pstrMachineFactoryName & "_" & pstrMachineIPorName
        Return lstrMachineKey
    End Function

    ''' <summary>
    ''' Retrieves machine unique key specified in the SPFUniqueKeyDef property of ISPFClassDefExt interface.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMachineUniqueKey() As String
        ' Reads the MMSMachine class definition from the process cache and returns its
        ' ISPFClassDefExt SPFUniqueKeyDef display text, or an empty string when that property is
        ' missing.
        Dim lstrKeyDef As String = ""
        Dim lobjClassDef As IObject = CType(SPFRequestContext.Instance.ProcessCache(QueryTypes.ClassDefinition, "MMSMachine"), IObject)
        Dim lobjISPFClassDefExt As IClassDef = DirectCast(lobjClassDef.ToInterface("IClassDef"), IClassDef)
        If Not lobjISPFClassDefExt.Interfaces("ISPFClassDefExt").Properties("SPFUniqueKeyDef") Is Nothing Then
            lstrKeyDef = lobjISPFClassDefExt.Interfaces("ISPFClassDefExt").Properties("SPFUniqueKeyDef").ToDisplayValue()
        End If
        Return lstrKeyDef
    End Function

    ''' <summary>
    ''' Write the factories to a xml file under MMSViewDir folder.
    ''' </summary>
    Public Shared Sub WriteFactoriesToMMSViewDir()
        ' Every failure, including the exception GetMMSViewDirFolder throws for a missing
        ' MMSViewDir setting, is traced and swallowed, so callers cannot tell whether the file was
        ' written. The file is Factories.xml in the view folder: a Factories root holding one
        ' Factory element per factory with Name and WebReporterDbName attributes, the latter empty
        ' when unset; XmlDocument.Save replaces any earlier file.
        Dim lstrXMLFile As String = ""
        Try
            lstrXMLFile = Path.Combine(GetMMSViewDirFolder, "Factories.xml")
            Dim lXMLDoc As New XmlDocument
            Dim lXMLElementFactories As XmlElement = lXMLDoc.CreateElement("Factories")

            SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSFactory")
            Dim lcolFactories As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName("*")
            Dim lenumFactories As IObjectEnumerator = lcolFactories.GetEnumerator
            While lenumFactories.MoveNext
                Dim lobjFactory As IObject = lenumFactories.Value
                Dim lXMLElementFactory As XmlElement = lXMLDoc.CreateElement("Factory")
                lXMLElementFactory.SetAttribute("Name", lobjFactory.Name)
                Dim lstrWebReporterDbName As String = String.Empty
                If Not lobjFactory.Interfaces("IMMSFactory").Properties("MMSFactoryWebReporterDbName") Is Nothing Then
                    lstrWebReporterDbName = lobjFactory.Interfaces("IMMSFactory").Properties("MMSFactoryWebReporterDbName").ToDisplayValue()
                End If
                lXMLElementFactory.SetAttribute("WebReporterDbName", lstrWebReporterDbName)
                lXMLElementFactories.AppendChild(lXMLElementFactory)
            End While
            lXMLDoc.AppendChild(lXMLElementFactories)
            lXMLDoc.Save(lstrXMLFile)
        Catch ex As Exception
            Tracing.Error(SPF.Diagnostics.TracingTypes.General, "Failed to write factories to file: " + lstrXMLFile, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Retrieves folder path and ensure it exists
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPictureFolder() As String
        ' Builds on GetMMSViewDirFolder, so it throws when the MMSViewDir setting is missing, and
        ' it creates the Pictures subfolder when absent.
        Dim lstrPictureFolder As String = Path.Combine(GetMMSViewDirFolder, MMSPICTURESFOLDER)
        If Not Directory.Exists(lstrPictureFolder) Then
            Directory.CreateDirectory(lstrPictureFolder)
        End If
        Return lstrPictureFolder
    End Function

    ''' <summary>
    ''' Retrieves folder path and ensure it exists
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMMSViewDirFolder() As String
        ' The folder is the MMSViewDir setting combined with the FileServiceDirectory setting and
        ' is created when missing; an absent or blank MMSViewDir throws, while an absent
        ' FileServiceDirectory leaves MMSViewDir itself. Path.Combine returns the second part
        ' alone when it is rooted, so a rooted FileServiceDirectory takes the place of MMSViewDir.
        Dim lstrMMSViewDir As String = ""
        If Not System.Configuration.ConfigurationManager.AppSettings(MMSVIEWDIR) Is Nothing Then
            lstrMMSViewDir = System.Configuration.ConfigurationManager.AppSettings(MMSVIEWDIR)
        End If
        If String.IsNullOrWhiteSpace(lstrMMSViewDir) Then
            Throw New Exception("Unable to retrieve MMSViewDir value from configuration file.")
        End If
        Dim lstrFSDirectory As String = ""
        If Not System.Configuration.ConfigurationManager.AppSettings(FILESERVICEDIRECTORY) Is Nothing Then
            lstrFSDirectory = System.Configuration.ConfigurationManager.AppSettings(FILESERVICEDIRECTORY)
        End If
        Dim lstrFolderPath As String = Path.Combine(lstrMMSViewDir, lstrFSDirectory)
        If Not Directory.Exists(lstrFolderPath) Then
            Directory.CreateDirectory(lstrFolderPath)
        End If
        Return lstrFolderPath
    End Function

    ''' <summary>
    ''' Retrieves option value from MMSOptions. If set to TRUE, return TRUE. Otherwise return FALSE.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function MMSOptionsForAutoPush() As Boolean
        ' Only the first IMMSOptions object found is consulted; the result is True just when its
        ' MMSOptionsPushRoutineAuto text is TRUE in any letter case, and False when there are no
        ' options, no such property or any other text.
        SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSOptions")
        Dim lcolMMSOptions As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName("*")
        If lcolMMSOptions.Count > 0 Then
            If Not lcolMMSOptions(0).Interfaces("IMMSOptions").Properties.Item("MMSOptionsPushRoutineAuto") Is Nothing Then
                'Set to false will disable the Auto push from routine to machine
                If lcolMMSOptions(0).Interfaces("IMMSOptions").Properties.Item("MMSOptionsPushRoutineAuto").ToDisplayValue.ToUpper = "TRUE" Then Return True
            End If

        End If
        Return False
    End Function

    ''' <summary>
    ''' Outcomes: Nothing is inaccessible; the creator, found by comparing the request's UserName
    ''' with CreationUser, always has access; for anyone else, an item without IMMSAccessControl,
    ''' without MMSPublicAccessRestricted, or with that property not true in lower case, is
    ''' accessible, and a restricted item is accessible only when one of its MMSAccessControlOwner
    ''' End2 objects has a Name equal to the user name. A restricted item with no owners is thus
    ''' visible only to its creator.
    ''' </summary>
    Public Shared Function IsAccessibleItem(ByVal pobjItem As IObject) As Boolean
        Dim lblnAccessible As Boolean = False
        'It is assumed that only items that have the IMMSAccessControl interface are 
        ' candidates for Access Control.  If an item doesn’t have this interface
        ' (such as the MMSForm), it is assumed that it is accessible by all logged-in
        ' users, as there is no mechanism to hide the item.  If a user is the
        ' record’s creator, the user can access the record.
        ' Otherwise, the user is failed if the record doesn’t have the
        ' MMSPublicAccessRestricted property set to true.  If an MMSAccessControlOwner
        ' relationship is present, the user is allowed access only if that relationship
        ' points to a LoginUser that the user is logged on as.

        lblnAccessible = Not pobjItem Is Nothing AndAlso SPFRequestContext.Instance.UserName = pobjItem.CreationUser

        If Not pobjItem Is Nothing AndAlso Not lblnAccessible Then
            If pobjItem.Interfaces.Contains("IMMSAccessControl") Then
                If Not pobjItem.Interfaces("IMMSAccessControl").Properties.Item("MMSPublicAccessRestricted") Is Nothing Then
                    If pobjItem.Interfaces("IMMSAccessControl").Properties.Item("MMSPublicAccessRestricted").ToDisplayValue.ToLower = "true" Then
                        ' The item is End1 of MMSAccessControlOwner, so the End2 objects are its
                        ' owners; the loop stops at the first owner whose Name equals the
                        ' request's UserName.
                        Dim lcolOwners As IObjectDictionary = pobjItem.GetEnd1Relationships.GetRels("MMSAccessControlOwner").GetEnd2s
                        Dim lobjOwnerEnum As IObjectEnumerator = lcolOwners.GetEnumerator
                        While lobjOwnerEnum.MoveNext
                            If lobjOwnerEnum.Value.Name = SPFRequestContext.Instance.UserName Then
                                lblnAccessible = True
                                Exit While
                            End If
                        End While
                    Else
                        lblnAccessible = True
                    End If
                Else
                    lblnAccessible = True
                End If
            Else
                lblnAccessible = True
            End If
        End If
        Return lblnAccessible
    End Function

    ''' <summary>
    ''' Filters with IsAccessibleItem one object at a time; a Nothing input gives an empty
    ''' dictionary, not Nothing.
    ''' </summary>
    Public Shared Function GetAccessibleItems(ByVal pobjAllItems As IObjectDictionary) As IObjectDictionary
        Dim lobjAccessibleItems As IObjectDictionary = New ObjectDictionary()
        'Even though Both MMSReportList and MMSMachineDashBoard use querycontext with Login User defaults,
        'It is user accessible setting and query Login User defaults remains different.
        'So we need remove UserAccessControl in addition to the filed based control, 
        'unless MMSReportList and MMSMachineDashBoard using the same query condition.
        'Don't apply User Access control on group dashboard. Not like Report List and Machine Dashboard which 
        'is a generic list of all reports or machines while group dashboard is a single object with a list of 
        'machines and routines inside. If we hide any of the machines or routines in the object, we cannot pass
        'the data validation.
        If Not pobjAllItems Is Nothing Then
            Dim lenumAllItems As IObjectEnumerator = pobjAllItems.GetEnumerator()
            While lenumAllItems.MoveNext()
                If IsAccessibleItem(lenumAllItems.Value()) Then lobjAccessibleItems.Add(lenumAllItems.Value)
            End While
        End If
        Return lobjAccessibleItems
    End Function

    ''' <summary>
    ''' With no end date, the utilization's MMSUtilizationDateID must equal pstrStartDate; with one,
    ''' DateID is bounded by &gt;= start and &lt;= end, joined with CriteriaJoinType.AND_. The
    ''' machine is End1 of MMSMachineUtilization and is matched by UID.
    ''' </summary>
    Public Shared Function GetUtilizationForMachine(ByVal pobjMachine As IObject, ByVal pstrStartDate As String, ByVal pstrEndDate As String) As IObjectDictionary
        Dim lcolUtilizationList As IObjectDictionary = Nothing
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSUtilization")
        If String.IsNullOrEmpty(pstrEndDate) Then
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSUtilization", "MMSUtilizationDateID", "=" & pstrStartDate)
        Else
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSUtilization", "MMSUtilizationDateID", ">=" & pstrStartDate)
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSUtilization", "MMSUtilizationDateID", "<=" & pstrEndDate, "", CriteriaJoinType.AND_)
        End If
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSMachineUtilization", ExpandRelationDirection.Start2End1, "IObject~UID~=~" & pobjMachine.UID)
        lcolUtilizationList = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
        Return lcolUtilizationList
    End Function

    ''' <summary>
    ''' Same date rules applied to MMSUserUtilizationDateID; the user is reached through
    ''' MMSUserUserUtilization and matched by Name rather than by UID.
    ''' </summary>
    Public Shared Function GetUtilizationForUser(ByVal pobjUser As IObject, ByVal pstrStartDate As String, ByVal pstrEndDate As String) As IObjectDictionary
        Dim lcolUserUtilizationList As IObjectDictionary = Nothing
        SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSUserUtilization")
        If String.IsNullOrEmpty(pstrEndDate) Then
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSUserUtilization", "MMSUserUtilizationDateID", "=" & pstrStartDate)
        Else
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSUserUtilization", "MMSUserUtilizationDateID", ">=" & pstrStartDate)
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSUserUtilization", "MMSUserUtilizationDateID", "<=" & pstrEndDate, "", CriteriaJoinType.AND_)
        End If
        SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSUserUserUtilization", ExpandRelationDirection.Start2End1, "IObject~Name~=~" & pobjUser.Name)
        lcolUserUtilizationList = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
        Return lcolUserUtilizationList
    End Function

    ''' <summary>
    ''' Linear scan comparing each object's UID; a Nothing dictionary gives False.
    ''' </summary>
    Public Shared Function DictionaryContainsUID(ByVal pobjDictionary As IObjectDictionary, ByVal pstrUID As String) As Boolean
        If Not pobjDictionary Is Nothing Then
            Dim lobjEnumDict As IObjectEnumerator = pobjDictionary.GetEnumerator()
            While lobjEnumDict.MoveNext()
                If lobjEnumDict.Value.UID = pstrUID Then Return True
            End While
        End If
        Return False
    End Function
    ''' <summary>
    ''' Linear scan comparing display text; every object enumerated must carry pstrInterface and
    ''' pstrProperty, since the value is read without a Nothing check, and a Nothing dictionary
    ''' gives False.
    ''' </summary>
    Public Shared Function DictionaryContainsObjectWithProperty(ByVal pobjDictionary As IObjectDictionary, ByVal pstrInterface As String, ByVal pstrProperty As String, ByVal pstrValue As String) As Boolean
        If Not pobjDictionary Is Nothing Then
            Dim lobjEnumDict As IObjectEnumerator = pobjDictionary.GetEnumerator()
            While lobjEnumDict.MoveNext()
                If lobjEnumDict.Value.Interfaces(pstrInterface).Properties(pstrProperty).ToDisplayValue() = pstrValue Then Return True
            End While
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the first object for the UID whose class definition UID equals pstrObjDefUID or
    ''' pstrObjectDefUID2, tracing a warning for each object of another class met before it. An
    ''' empty UID returns Nothing without a trace; a UID with no hits traces a warning and returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetObjectByUID(ByVal pstrUID As String, ByVal pstrObjDefUID As String, Optional ByVal pstrObjectDefUID2 As String = "") As IObject
        If Not String.IsNullOrEmpty(pstrUID) Then
            Dim lcolResult As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(pstrUID)
            If lcolResult.Count > 0 Then
                Dim lobjResultEnum As IObjectEnumerator = lcolResult.GetEnumerator
                While lobjResultEnum.MoveNext
                    If lobjResultEnum.Value.ClassDefinitionUID = pstrObjDefUID OrElse lobjResultEnum.Value.ClassDefinitionUID = pstrObjectDefUID2 Then
                        Return lobjResultEnum.Value
                    Else
                        Tracing.Warning(SPF.Diagnostics.TracingTypes.General, "Found UID='" & pstrUID & "' but actual DefUID='" & lobjResultEnum.Value.ClassDefinitionUID & "' while expected DefUID='" & pstrObjDefUID & "'")
                    End If
                End While
            Else
                Tracing.Warning(SPF.Diagnostics.TracingTypes.General, "Can't find UID = '" & pstrUID & "' in function GetObjectByUID for ObjDefUID = '" & pstrObjDefUID & "'")
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Determine user default scope based on user's default config/query linked to factory
    ''' </summary>
    ''' <param name="pobjLoginUser"></param>
    ''' <param name="pobjDefaultFactory"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ResolveUserDefaultScope(ByVal pobjLoginUser As IObject, ByVal pobjDefaultFactory As IObject) As IObject

        'Resolve DefaultFactory
        Dim lobjFactory As IObject = pobjDefaultFactory
        ' The main branch runs when a factory is passed, or when the user's only default create
        ' configuration is CF_ConfigurationTop; if the user has other default create
        ' configurations, the first one's End2 becomes the factory; with neither, Nothing is
        ' returned. The main branch writes to the store, making the user's default create and
        ' query configuration relationships point at the chosen factory.
        Dim lcolUserConfigs As IRelDictionary = pobjLoginUser.GetEnd1Relationships().GetRels("SPFLoginUserDefaultCreateConfig")

        If lobjFactory IsNot Nothing OrElse (lcolUserConfigs.Count = 1 AndAlso lcolUserConfigs(0).GetEnd2().UID = "CF_ConfigurationTop") Then
            ' No factory was passed: the candidates are the user's MMSUserFactory factories when
            ' MMSUserFactoryRestriction parses as True, otherwise every IMMSFactory. They are
            ' sorted and the loop leaves the last one in lobjFactory, so with F1, F2 and F3 in
            ' that order F3 becomes the default.
            If lobjFactory Is Nothing Then
                'try to set factory based on configuration of user
                Dim lcolPossibleFactories As IObjectDictionary = Nothing
                If Not pobjLoginUser.Interfaces("IMMSUser") Is Nothing AndAlso Not pobjLoginUser.Interfaces("IMMSUser").Properties("MMSUserFactoryRestriction") Is Nothing Then
                    Dim lblnFactoryRestriction As Boolean = False
                    If Boolean.TryParse(pobjLoginUser.Interfaces("IMMSUser").Properties("MMSUserFactoryRestriction").ToDisplayValue(), lblnFactoryRestriction) Then
                        If lblnFactoryRestriction Then
                            lcolPossibleFactories = pobjLoginUser.GetEnd1Relationships().GetRels("MMSUserFactory").GetEnd2s()
                        End If
                    End If
                End If

                ' When the restriction is off, absent or unparsable, the candidate list is still
                ' Nothing here, and every IMMSFactory is queried instead.
                If lcolPossibleFactories Is Nothing Then
                    SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSFactory")
                    lcolPossibleFactories = SPFRequestContext.Instance.QueryRequest.RunByName("*")
                End If

                If lcolPossibleFactories IsNot Nothing Then
                    lcolPossibleFactories.Sort()
                    Dim lenumCollFactories As IObjectEnumerator = lcolPossibleFactories.GetEnumerator
                    While lenumCollFactories.MoveNext
                        lobjFactory = lenumCollFactories.Value
                    End While
                End If
            End If

            If lobjFactory IsNot Nothing Then


                ' Each existing SPFLoginUserDefaultCreateConfig relationship whose UID differs
                ' from the factory's UID is deleted, and when none matched, a new relationship
                ' from the user to the factory is instantiated and finished.
                Dim blnFoundCreate As Boolean = False
                ' The relationship dictionary is cast to IObjectDictionary so the relationship
                ' objects themselves can be enumerated, updated and deleted.
                Dim lenumCreateConfigs As IObjectEnumerator = CType(lcolUserConfigs, IObjectDictionary).GetEnumerator()
                While lenumCreateConfigs.MoveNext()
                    If lenumCreateConfigs.Value.UID <> lobjFactory.UID Then
                        lenumCreateConfigs.Value.BeginUpdate()
                        lenumCreateConfigs.Value.Delete()
                        lenumCreateConfigs.Value.FinishUpdate()
                    Else
                        blnFoundCreate = True
                    End If
                End While
                'if not found, create the default rel
                If Not blnFoundCreate Then
                    Dim lobjDefaultCreateConfig As IObject = GeneralUtilities.InstantiateRelation("SPFLoginUserDefaultCreateConfig", pobjLoginUser, lobjFactory, False)
                    lobjDefaultCreateConfig.GetClassDefinition.FinishCreate(lobjDefaultCreateConfig)
                End If


                'not create if already exists.
                Dim lcolQueryConfigs As IRelDictionary = pobjLoginUser.GetEnd1Relationships().GetRels("SPFLoginUserDefaultQueryConfig")
                ' The default query configuration relationships get the same treatment as the
                ' create ones above: matches are kept, the rest deleted, and a link to the factory
                ' is added when none matched.
                Dim blnFoundQuery As Boolean = False
                Dim lenumQueryConfigs As IObjectEnumerator = CType(lcolQueryConfigs, IObjectDictionary).GetEnumerator()
                While lenumQueryConfigs.MoveNext()
                    If lenumQueryConfigs.Value.UID <> lobjFactory.UID Then
                        lenumQueryConfigs.Value.BeginUpdate()
                        lenumQueryConfigs.Value.Delete()
                        lenumQueryConfigs.Value.FinishUpdate()
                    Else
                        blnFoundQuery = True
                    End If
                End While
                If Not blnFoundQuery Then
                    Dim lobjDefaultQueryConfig As IObject = GeneralUtilities.InstantiateRelation("SPFLoginUserDefaultQueryConfig", pobjLoginUser, lobjFactory, False)
                    lobjDefaultQueryConfig.GetClassDefinition.FinishCreate(lobjDefaultQueryConfig)
                End If
            End If

        ElseIf lcolUserConfigs.Count > 0 Then
            ' Outside the main branch, the user's existing default create configuration, being
            ' something other than CF_ConfigurationTop alone, supplies the factory unchanged and
            ' nothing is written.
            lobjFactory = lcolUserConfigs(0).GetEnd2()
        End If
        Return lobjFactory
    End Function

    ''' <summary>
    ''' Loads RL_MMSViewerRole and RL_Viewer from the ADMIN domain once and keeps them in
    ''' mcolDefaultRoles; later calls, from any request, get that same dictionary without querying
    ''' again.
    ''' </summary>
    Public Shared Function GetDefaultCreateRoles() As IObjectDictionary
        'Spotfire bug CAD00002451
        If mcolDefaultRoles Is Nothing Then
            Dim lstrUIDList As New SortedList
            Dim lstrDomainList As New SortedList
            ' The first list maps each role UID to its domain and the second holds the domains to
            ' search; both are handed to GetObjectsByUIDsAndDomain together.
            lstrUIDList.Add("RL_MMSViewerRole", "ADMIN")
            lstrUIDList.Add("RL_Viewer", "ADMIN")
            lstrDomainList.Add("ADMIN", "ADMIN")
            mcolDefaultRoles = SPFRequestContext.Instance.QueryRequest.GetObjectsByUIDsAndDomain(lstrUIDList, lstrDomainList)
        End If
        Return mcolDefaultRoles
    End Function

    ''' <summary>
    ''' Uses a new local QueryRequest rather than the shared one, so criteria being built on
    ''' SPFRequestContext.Instance.QueryRequest are not mixed into this lookup. The graph is looked
    ''' up by name first; failing that, the name, with DGD_ added unless it already starts that way,
    ''' is tried as a UID in the process cache, so X becomes DGD_X. Any failure, including the
    ''' not-found SPFException 1483 raised inside, reaches the caller as SPFException 1484 with the
    ''' original as inner exception.
    ''' </summary>
    Public Shared Function GetGraphDefObjByName(ByVal pstrGraphDefName As String) As IDirectedGraphDef
        'new code for locating directed graph in SPF 4.1

        Try
            Dim lobjGraphDef As IDirectedGraphDef = Nothing

            Dim lobjQueryRequest As New QueryEngine.QueryRequest
            lobjQueryRequest.AddQueryInterface("IDirectedGraphDef")
            Dim lobjResult As IObjectDictionary = lobjQueryRequest.RunByName(pstrGraphDefName)
            If lobjResult.Count > 0 Then
                lobjGraphDef = lobjResult(0).ToInterface("IDirectedGraphDef")
            Else
                Dim lstrGraphDefUID As String
                If pstrGraphDefName.StartsWith("DGD_") Then
                    lstrGraphDefUID = pstrGraphDefName
                Else
                    lstrGraphDefUID = "DGD_" & pstrGraphDefName
                End If
                Tracing.Info(SPF.Diagnostics.TracingTypes.General, "GraphDef UID is  : " & lstrGraphDefUID)
                lobjGraphDef = SPFRequestContext.Instance.ProcessCache(lstrGraphDefUID).ToInterface("IDirectedGraphDef")
            End If


            If lobjGraphDef Is Nothing Then
                Tracing.Warning(SPF.Diagnostics.TracingTypes.General, "GraphDef < " & pstrGraphDefName & " > not found")
                Throw New SPF.Server.SPFException(1483, "GraphDef '" & pstrGraphDefName & "' not found", pstrGraphDefName)
            End If

            Return lobjGraphDef
        Catch ex As Exception
            Throw New SPF.Server.SPFException(1484, "Unable to expand Graph Definition $1", pstrGraphDefName, ex)
        End Try

    End Function
    ''' <summary>
    ''' Compares each file type's SPFFileExtension, upper-cased with a leading dot, against the
    ''' file's Extension, also upper-cased, so CAD matches .cad; the loop does not stop early, so
    ''' when two types share an extension the last one enumerated wins.
    ''' </summary>
    Public Shared Function GetFileTypeFromFileExtension(ByVal pobjFileInfo As System.IO.FileInfo) As ISPFFileType
        'Return File Type based on File extension.
        'If can't found one "FT_Default" ISPFFileType will return
        Dim lobjFileType As ISPFFileType = Nothing
        SPFRequestContext.Instance.QueryRequest.AddQueryInterface("ISPFFileType")
        Dim lcolFileTypes As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName("*")
        Dim lobjFileTypeEnum As IObjectEnumerator = lcolFileTypes.GetEnumerator()
        While lobjFileTypeEnum.MoveNext()
            Dim lobjTempFileType As ISPFFileType = CType(lobjFileTypeEnum.Value.ToInterface("ISPFFileType"), ISPFFileType)
            If "." & lobjTempFileType.SPFFileExtension.ToUpper = pobjFileInfo.Extension.ToUpper Then
                lobjFileType = lobjTempFileType
            End If
        End While
        If lobjFileType Is Nothing Then
            lobjFileType = CType(SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain("FT_Default", "ADMIN").ToInterface("ISPFFileType"), ISPFFileType)
        End If
        Return lobjFileType
    End Function

    ''' <summary>
    ''' The temp copy goes into a folder named after the session ID under the system temp path,
    ''' keeping each session's files apart; an existing file of the same name is deleted first,
    ''' which also lets File.Copy, which does not overwrite, succeed. The vault copy is read from
    ''' the vault's SPFLocalPath plus SPFRemoteFileName, and a missing vault or vault file throws.
    ''' </summary>
    Public Shared Function CopyFileInVaultToTempFolder(ByVal pobjFile As IObject, Optional ByVal pbDecompressFile As Boolean = True) As String
        ' Copy a file from vault to temp folder, return the temp file path + file name
        Dim lobjFile As ISPFFile
        lobjFile = CType(pobjFile.Interfaces("ISPFFile"), ISPFFile)
        Dim lstrFileName, lstrTempFileName As String
        lstrFileName = lobjFile.SPFLocalFileName
        lstrTempFileName = ""
        Dim lstrTempPath As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), SPFRequestContext.Instance.SessionID)
        If Not System.IO.Directory.Exists(lstrTempPath) Then System.IO.Directory.CreateDirectory(lstrTempPath)
        lstrTempFileName = System.IO.Path.Combine(lstrTempPath, lstrFileName)
        If System.IO.File.Exists(lstrTempFileName) Then
            System.IO.File.Delete(lstrTempFileName)
        End If

        Dim lobjISPFVault As ISPFVault

        lobjISPFVault = lobjFile.GetVault

        If lobjISPFVault Is Nothing Then
            Throw New Exception("Failed to get vault for file: " + lobjFile.SPFLocalFileName + " File UID=" + lobjFile.UID)
        End If

        Dim lstrZipFileName = System.IO.Path.Combine(lobjISPFVault.SPFLocalPath, lobjFile.SPFRemoteFileName)

        If Not System.IO.File.Exists(lstrZipFileName) Then
            Throw New Exception("Failed to find file in vault, file UID = " + lobjFile.UID)
        End If

        ' With decompression the vault file is expanded to the temp name and its absence
        ' afterwards throws; without it, the stored file is copied unchanged under the local file
        ' name.
        If pbDecompressFile Then
            ' Decompress the zip file into the temp folder
            SPF.Utilities.FileUtilities.DeCompressFile(lstrZipFileName, lstrTempFileName, False)
            If Not System.IO.File.Exists(lstrTempFileName) Then
                Throw New Exception("Failed to decompress file: " + lstrZipFileName)
            End If
            Tracing.Info(SPF.Diagnostics.TracingTypes.General, "File decompressed to: " + lstrTempFileName)
        Else
            System.IO.File.Copy(lstrZipFileName, lstrTempFileName)
        End If

        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "File copied to: " + lstrTempFileName)

        Return lstrTempFileName
    End Function

    Public Shared Function GetFileVaultPath(ByVal pobjFile As IObject) As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' Recursive delete: files first, with attributes reset to Normal so read-only files can be
    ''' removed, then each subfolder through this same method, and finally the folder itself, which
    ''' is empty by then so the non-recursive Directory.Delete succeeds. A missing folder throws
    ''' from GetFiles.
    ''' </summary>
    Public Shared Sub DeleteDirectory(ByVal pstrTargetDir As String)
        Dim files As String() = Directory.GetFiles(pstrTargetDir)
        Dim dirs As String() = Directory.GetDirectories(pstrTargetDir)

        For Each lstrFile As String In files
            File.SetAttributes(lstrFile, FileAttributes.Normal)
            File.Delete(lstrFile)
        Next

        For Each dir As String In dirs
            DeleteDirectory(dir)
        Next

        Directory.Delete(pstrTargetDir, False)
    End Sub

    ''' <summary>
    ''' Copies a directory and its contents to a new location.
    ''' </summary>
    ''' <param name="sourceDirName">The path of the files and directories to copy.
    ''' </param>
    ''' <param name="destDirName">The path to the new location for the files and directories.
    ''' </param>
    ''' <param name="copySubDirs">Any subdirectories below the <paramref name="sourceDirName"/> directory.
    ''' </param>
    Public Shared Sub DirectoryCopy(ByVal sourceDirName As String,
                                    ByVal destDirName As String,
                                    ByVal copySubDirs As Boolean)

        ' Get the subdirectories for the specified directory.
        Dim dir = New DirectoryInfo(sourceDirName)
        Dim dirs = dir.GetDirectories()

        ' If the destination directory doesn't exist, create it.
        If Not Directory.Exists(destDirName) Then
            Directory.CreateDirectory(destDirName)
        End If

        ' Get the files in the directory and copy them to the new location.
        Dim files = dir.GetFiles()

        For Each subFile As FileInfo In files
            Dim targetFilePath = Path.Combine(destDirName, subFile.Name)
            ' CopyTo with overwrite False throws when the target file already exists, so copying
            ' into a folder that already holds a file of the same name stops with an exception,
            ' leaving the files copied before it in place.
            subFile.CopyTo(targetFilePath, False)
        Next
        ' If copying subdirectories, copy them and their contents to new location.
        If copySubDirs Then
            For Each subdir In dirs
                Dim targetSubDirPath = Path.Combine(destDirName, subdir.Name)
                DirectoryCopy(subdir.FullName, targetSubDirPath, copySubDirs)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Picks the subfolder that new files should go to once pstrMainFolder holds pintMaxFileCount
    ''' files or more, returning only its name, or an empty string while the main folder is below
    ''' the limit, meaning files go into the main folder itself. The search starts at the number of
    ''' existing subfolders, at least 1, formatted with pstrFolderFormat, and moves up while that
    ''' subfolder exists and is full; the one chosen is created when missing. Only files directly
    ''' inside each folder are counted.
    ''' </summary>
    Public Shared Function DetermineSubFolder(ByVal pstrMainFolder As String, Optional ByVal pstrFolderFormat As String = "D4", Optional ByVal pintMaxFileCount As Integer = 300) As String
        Dim lstrSubFolder As String = String.Empty
        Dim lobjMainFolderInfo As New DirectoryInfo(pstrMainFolder)
        Dim lintFolderCount = lobjMainFolderInfo.GetDirectories.Length
        If lobjMainFolderInfo.Exists AndAlso lobjMainFolderInfo.GetFiles.Length >= pintMaxFileCount Then
            If lintFolderCount = 0 Then lintFolderCount = 1
            ' Example with the defaults: a main folder with 300 files and subfolders 0001 (300
            ' files) and 0002 (120 files) starts at 2, finds 0002 below the limit and returns
            ' 0002; had 0002 also held 300 files, 0003 would be created and returned.
            lstrSubFolder = lintFolderCount.ToString(pstrFolderFormat)
            Dim lstrSubFolderPath = Path.Combine(pstrMainFolder, lstrSubFolder)
            lobjMainFolderInfo = New DirectoryInfo(lstrSubFolderPath)
            While lobjMainFolderInfo.Exists AndAlso lobjMainFolderInfo.GetFiles.Length >= pintMaxFileCount
                If lintFolderCount = 0 Then
                    lintFolderCount = 1
                Else
                    lintFolderCount += 1
                End If
                lstrSubFolder = lintFolderCount.ToString(pstrFolderFormat)
                lstrSubFolderPath = Path.Combine(pstrMainFolder, lstrSubFolder)
                lobjMainFolderInfo = New DirectoryInfo(lstrSubFolderPath)
            End While
            If Not lobjMainFolderInfo.Exists Then
                lobjMainFolderInfo.Create()
            End If
        End If
        Return lstrSubFolder
    End Function

    ''' <summary>
    ''' Retrieves full path to temporary file with specific extension.
    ''' </summary>
    ''' <param name="pstrExtension">Must be formatted as .<extension></extension></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTempPathFile(ByVal pstrExtension As String) As String
        ' GetTempFileName already returns a full path, so Combine returns it unchanged, and
        ' GetTempFileName also creates that .tmp file on disk; the .tmp extension text is then
        ' replaced with pstrExtension, so a name like tmpA1.tmp becomes tmpA1.pdf for .pdf.
        Dim lstrPathFile As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetTempFileName())
        Return lstrPathFile.Replace(IO.Path.GetExtension(lstrPathFile), pstrExtension)
    End Function

    Public Shared Function GetCADConversionTool() As String
        ' Both tool paths are fixed relative to the web application's root folder, as reported by
        ' HttpRuntime.AppDomainAppPath.
        Return System.IO.Path.Combine(System.Web.HttpRuntime.AppDomainAppPath, "CADConverter", "CADConverter.exe")

    End Function

    Public Shared Function GetCADCompressTool() As String
        Return IO.Path.Combine(System.Web.HttpRuntime.AppDomainAppPath, "7-Zip", "7za.exe")
    End Function

    '''<summary>
    ''' Executes an external application.
    ''' </summary>
    ''' <param name="pstrExecutableName">File to execute.</param>
    ''' <param name="pstrWorkingDir">Working directory when executing file.</param>
    ''' <param name="pstrArguments">Command line arguments to add.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteCommand(ByVal pstrExecutableName As String, ByVal pstrWorkingDir As String, ByVal pstrArguments As String) As Integer
        ' Waits up to 120000 ms, which is 2 minutes, for the process. On timeout, the process is
        ' asked to close its window when it still responds, or killed when it does not or has no
        ' window, and standard error is traced once it has ended.
        Dim lintTimeout As Integer = 2 * 60 * 1000  '2 mins waiting
        Dim lobjStartInfo As New System.Diagnostics.ProcessStartInfo(pstrExecutableName, pstrArguments)
        lobjStartInfo.WindowStyle = ProcessWindowStyle.Hidden
        lobjStartInfo.CreateNoWindow = True
        ' UseShellExecute must be False for standard output and error to be redirected, and
        ' together with CreateNoWindow it starts the tool without a visible window.
        lobjStartInfo.UseShellExecute = False

        lobjStartInfo.RedirectStandardOutput = True
        lobjStartInfo.RedirectStandardError = True
        lobjStartInfo.WorkingDirectory = pstrWorkingDir

        Dim lobjProcess As System.Diagnostics.Process = System.Diagnostics.Process.Start(lobjStartInfo)
        ' Both streams are read while the process runs, so a tool that writes much output does not
        ' stop on a full pipe.
        Dim lobjOutputTask As System.Threading.Tasks.Task(Of String) = lobjProcess.StandardOutput.ReadToEndAsync
        Dim lobjErrorTask As System.Threading.Tasks.Task(Of String) = lobjProcess.StandardError.ReadToEndAsync
        lobjProcess.WaitForExit(lintTimeout)
        Dim lstrOutput As String
        If Not lobjProcess.HasExited Then
            Tracing.Warning(SPF.Diagnostics.TracingTypes.General, "Timeout for command: " + pstrExecutableName)
            If lobjProcess.Responding Then
                ' A hidden process has no window to close; it is killed then.
                If Not lobjProcess.CloseMainWindow() Then lobjProcess.Kill()
            Else
                lobjProcess.Kill()
                Tracing.Warning(SPF.Diagnostics.TracingTypes.General, "Process is not responding; forced the process to close: " + pstrExecutableName)
            End If
            lobjProcess.WaitForExit()
            ' Standard error is traced only on this timeout path; after a normal exit only
            ' standard output is traced, and the exit code is returned for the caller to judge.
            lstrOutput = lobjErrorTask.Result
            Tracing.Warning(SPF.Diagnostics.TracingTypes.General, "Standard error from executing command: " + lstrOutput)
        End If
        ' Result blocks until the output stream closes, which happens once the process has ended;
        ' its text is traced and ExitCode is read only after that.
        lstrOutput = lobjOutputTask.Result
        Tracing.Info(SPF.Diagnostics.TracingTypes.General, "Standard output from executing command: " + lstrOutput)
        Return lobjProcess.ExitCode
    End Function

    Public Shared Function GetSPFFilesFolder() As String
        ' Walks three levels up from the application root, so a root of <base>\A\B\C\Site gives
        ' <base>\A; the root needs at least three parent folders above it.
        Dim folder As DirectoryInfo = New DirectoryInfo(System.Web.HttpRuntime.AppDomainAppPath)

        Return folder.Parent.Parent.Parent.FullName
    End Function

#Region "Structure"

    ''' <summary>
    ''' Groups objects under one StructuredObject per factory, keyed by each object's Config, with
    ''' objects whose Config is empty going under CF_ConfigurationTop; a Nothing input gives an
    ''' empty collection.
    ''' </summary>
    Public Shared Function SplitObjectsIntoFactories(ByVal pobjObjects As IObjectDictionary) As StructuredObjectCollection
        Dim lcolFactories As New StructuredObjectCollection
        If Not pobjObjects Is Nothing Then
            Dim lobjObjectEnum As IObjectEnumerator = pobjObjects.GetEnumerator()
            While lobjObjectEnum.MoveNext()
                AddObjectToFactoriesStructure(lcolFactories, lobjObjectEnum.Value)
            End While
        End If
        Return lcolFactories
    End Function

    Private Shared Sub AddObjectToFactoriesStructure(ByVal pobjFactoriesStructure As StructuredObjectCollection, ByVal pobjObject As IObject)
        If pobjObject Is Nothing Then Return
        Dim lstrConfig As String = pobjObject.Config
        Dim lobjFactory As IObject = Nothing
        Dim lobjFactoryStructureCreate As StructuredObject = Nothing

        ' An existing group is reused when its object's UID equals the Config, or when it is the
        ' CF_ConfigurationTop group and the Config is empty; the scan is linear over the groups,
        ' so its cost grows with the number of factories.
        For Each lobFact As StructuredObject In pobjFactoriesStructure
            If lobFact.IObject.UID = lstrConfig Then
                lobFact.Children.Add(pobjObject)
                Exit Sub
            ElseIf lobFact.IObject.UID = "CF_ConfigurationTop" AndAlso String.IsNullOrEmpty(lstrConfig) Then
                lobFact.Children.Add(pobjObject)
                Exit Sub
            End If
        Next
        'Not found factory structured object in structured object collections. 
        'Retrieve the factory object.
        If String.IsNullOrEmpty(lstrConfig) Then
            ' No group yet: the factory object is fetched and becomes a new group holding this
            ' object. When GetFactoryForObject returns Nothing, the object is left out of every
            ' group.
            lobjFactory = SPFRequestContext.Instance.QueryRequest.GetObject(GetObjType.SPFConfiguration, "CF_ConfigurationTop")
        Else
            lobjFactory = GetFactoryForObject(pobjObject)
        End If

        If Not lobjFactory Is Nothing Then
            lobjFactoryStructureCreate = pobjFactoriesStructure.Add(lobjFactory)
            lobjFactoryStructureCreate.Children.Add(pobjObject)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Creates a file object named after the file and attaches it to pobjAttachedObject in this
    ''' order: finish the file object, relate it by SPFFileComposition, pick the vault, upload the
    ''' physical file unless pbFileHasBeenUploaded, move it into the vault, relate it by
    ''' SPFFileVault, and relate it to a file type by SPFFileFileType. A failure at any step is
    ''' rethrown, leaving the steps already done in place; no transaction is opened or rolled back
    ''' here.
    ''' </summary>
    Public Shared Function CreateNewFileAndAttach(pobjAttachedObject As IObject, pstrFileClass As String, pstrFilePath As String, pobjFileVault As ISPFVault, pbFileHasBeenUploaded As Boolean) As IObject
        Dim lobjFileInfo As IO.FileInfo = Nothing
        Dim lobjNewFileObject As IObject = Nothing

        Try
            lobjFileInfo = New IO.FileInfo(pstrFilePath)
            lobjNewFileObject = GeneralUtilities.InstantiateObject(pstrFileClass, lobjFileInfo.Name, "", "", False)

            'fill in properties
            Dim lobjISPFFIle As ISPFFile = CType(lobjNewFileObject.Interfaces("ISPFFile"), ISPFFile)

            lobjISPFFIle.SPFLocalDirectory = lobjFileInfo.DirectoryName
            lobjISPFFIle.SPFLocalFileName = lobjFileInfo.Name
            CType(lobjNewFileObject.Interfaces("ISPFBusinessFile"), ISPFBusinessFile).SPFViewInd = True
            Dim lobjProgram As IInterface
            ' A .CAD file also gets the IMMSCADFile interface, requested with the True argument
            ' before FinishCreate completes the object.
            If lobjFileInfo.Extension.ToUpper = ".CAD" Then
                lobjProgram = lobjNewFileObject.Interfaces("IMMSCADFile", True)
            End If

            lobjNewFileObject.GetClassDefinition.FinishCreate(lobjNewFileObject)

            'create file composition
            Dim lobjFileComp As IObject = GeneralUtilities.InstantiateRelation("SPFFileComposition", lobjNewFileObject, pobjAttachedObject, False)
            lobjFileComp.GetClassDefinition.FinishCreate(lobjFileComp)

            'add to the proper vault and create relationship
            Dim lobjISPFVault As ISPFVault = pobjFileVault
            ' With no vault passed in, the file's GetNewVault picks one for the attached object,
            ' and SPFException 1570 is thrown when it finds none.
            If lobjISPFVault Is Nothing Then
                lobjISPFVault = CType(lobjNewFileObject.ToInterface("ISPFFile"), ISPFFile).GetNewVault(pobjAttachedObject)
                If lobjISPFVault Is Nothing Then
                    Throw New SPFException(1570, "No vault found for object " & pobjAttachedObject.Name, pobjAttachedObject.Name)
                End If
            End If

            ' The upload to the vault's host through SPFFileService runs only for files not yet
            ' uploaded; the vault must then have a host, else SPFException 1506 is thrown.
            If Not pbFileHasBeenUploaded Then
                Dim lobjISPFHost As ISPFHost = CType(lobjISPFVault.ToInterface("ISPFVault"), ISPFVault).GetHost
                If lobjISPFHost Is Nothing Then
                    Throw New SPFException(1506, "There is no host object associated with vault ‘" & lobjISPFVault.Name & "’", lobjISPFVault.Name)
                End If
                Dim lobjService As SPFFileService = New SPFFileService
                lobjService.UploadFileFromURL(lobjFileInfo, lobjISPFHost.Name)
            End If

            CType(lobjNewFileObject.ToInterface("ISPFFile"), ISPFFile).MoveFileToVault(lobjISPFVault)
            Tracing.Info(SPF.Diagnostics.TracingTypes.ObjectManipulation, "File " & lobjNewFileObject.Name & " is moved to vault")
            Dim lobjFileVaultRel As IObject = GeneralUtilities.InstantiateRelation("SPFFileVault", lobjNewFileObject, lobjISPFVault, False)
            lobjFileVaultRel.GetClassDefinition.FinishCreate(lobjFileVaultRel)

            Dim lstrFileTypeObjID As String = "FT_Default"
            Dim lobjISPFFileType As ISPFFileType = Nothing
            ' Maps the extension to a file type UID: .CAD, .PRG, .DMO, .PRB and .PDF have their
            ' own types, while .XML and all others keep FT_Default; if the type object is not
            ' found, SPFException 960 is thrown.
            Select Case lobjFileInfo.Extension.ToUpper
                Case ".CAD"
                    lstrFileTypeObjID = "FT_CAD"
                Case ".PRG"
                    lstrFileTypeObjID = "FT_PRG"
                Case ".XML"

                Case ".DMO"
                    lstrFileTypeObjID = "FT_Dmo"
                Case ".PRB"
                    lstrFileTypeObjID = "FT_PRB"
                Case ".PDF"
                    lstrFileTypeObjID = "FT_pdf"
                Case Else
                    lstrFileTypeObjID = "FT_Default"
            End Select

            Dim lcolFiletypes As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(lstrFileTypeObjID)
            If lcolFiletypes.Count > 0 Then
                lobjISPFFileType = CType(lcolFiletypes(0).Interfaces("ISPFFileType"), ISPFFileType)
            Else
                Throw New SPFException(960, "Object not found", "ISPFFileType")
            End If

            'create file type rel
            Dim lobjFileTypeRel As IObject = GeneralUtilities.InstantiateRelation("SPFFileFileType", lobjNewFileObject, lobjISPFFileType, False)
            lobjFileTypeRel.GetClassDefinition.FinishCreate(lobjFileTypeRel)

        Catch ex As Exception
            Throw ex
        End Try


        Return lobjNewFileObject
    End Function


#Region "Delete factory data with a graph."

    ''' <summary>
    ''' Delete object by using graph
    ''' </summary>
    ''' <param name="pobjFactories"></param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteFactoriesWithData(ByVal pobjFactories As IObjectDictionary, ByVal pstrDeleteTransition As String)
        ' Expands the factories through the graph DGD_MMSFactoryDataDeleteGraph and handles each
        ' top-level object except ConfigurationTop in two transactions: the first removes that
        ' factory's machines, reports and info-notify objects, the second its programs, login
        ' users and same-named vault, then the factory itself. pstrDeleteTransition Delete
        ' deletes; any other value terminates. On failure an open transaction is rolled back and
        ' the error rethrown, while factories already committed stay removed.
        Try
            Dim lstrGraph As String = "DGD_MMSFactoryDataDeleteGraph"
            ''Add Collection to request context's objects to expand pool and call run by expand graph
            Dim lobjStrutureObject As StructuredObjectCollection = Nothing
            Dim lobjExpandObjects As New StructuredObjectCollection
            lobjExpandObjects.AddRange(pobjFactories)
            SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(lobjExpandObjects)
            lobjStrutureObject = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew(lstrGraph, False)

            For Each lobjLevel1 As StructuredObject In lobjStrutureObject
                ' The configuration top can appear among the expanded objects and is skipped as a
                ' top-level entry, so it is not deleted or terminated here.
                If lobjLevel1.IObject.UID <> SPFApplicationContext.Instance.ConfigurationTop.UID Then
                    SPFRequestContext.Instance.Transaction.Begin()
                    ' The factory-controlled objects are removed and committed in their own
                    ' transaction, so they stay removed even if the second transaction for this
                    ' factory later rolls back.
                    OnDeleteFactoryControlledObjects(lobjLevel1.IObject, pstrDeleteTransition)
                    SPFRequestContext.Instance.Transaction.Commit()

                    SPFRequestContext.Instance.Transaction.Begin()
                    'Delete scheme then Terminate the container level
                    For Each lobjLevel2 As StructuredObject In lobjLevel1.Children
                        If lobjLevel2.IObject.ClassDefinitionUID = "MMSProgram" Then
                            OnDeleteMMSProgram(lobjLevel2, lobjLevel1.IObject.UID, pstrDeleteTransition)
                        ElseIf lobjLevel2.IObject.ClassDefinitionUID = "SPFLoginUser" Then
                            OnDeleteSPFLoginUser(lobjLevel2, lobjLevel1.IObject.UID, pstrDeleteTransition)
                        ElseIf lobjLevel2.IObject.ClassDefinitionUID = "SPFVault" AndAlso lobjLevel2.IObject.Name.ToUpper = lobjLevel1.IObject.Name.ToUpper Then
                            OnDeleteSPFVault(lobjLevel2, pstrDeleteTransition)
                        End If
                    Next
                    Dim lobjCurrentCreateContainer As ContainerDictionary = GetCreateContainerForConfig(SPFApplicationContext.Instance.ConfigurationTop, False)
                    lobjLevel1.IObject.BeginUpdate()
                    If pstrDeleteTransition = "Delete" Then
                        lobjLevel1.IObject.Delete()
                    Else
                        lobjLevel1.IObject.Terminate()
                    End If

                    lobjLevel1.IObject.FinishUpdate()

                    SPFRequestContext.Instance.Transaction.Commit()
                End If
            Next

        Catch ex As Exception
            If SPFRequestContext.Instance.Transaction.InTransaction Then
                SPFRequestContext.Instance.Transaction.Rollback()
            End If
            Throw ex

        End Try

    End Sub

    ''' <summary>
    ''' Sets the request's create and query configurations from this factory through
    ''' GetCreateContainerForConfig before the queries below run. Each of the three queries lists
    ''' all objects of its interface and acts only on those whose Config equals this factory's UID,
    ''' deleting or terminating each inside its own BeginUpdate and FinishUpdate.
    ''' </summary>
    Private Shared Sub OnDeleteFactoryControlledObjects(ByVal pobjFactory As IObject, ByVal pstrDeleteTransition As String)
        Dim lobjCreateContainer As ContainerDictionary = GetCreateContainerForConfig(pobjFactory, True)

        'Begin Delete MMSMachine 
        SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSMachine")
        Dim lcolAllMachines As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName("*")

        Dim lenumMachines As IObjectEnumerator = lcolAllMachines.GetEnumerator()
        While lenumMachines.MoveNext()
            If lenumMachines.Value.Config = pobjFactory.UID Then
                lenumMachines.Value.BeginUpdate()
                If pstrDeleteTransition = "Delete" Then
                    lenumMachines.Value.Delete()
                Else
                    lenumMachines.Value.Terminate()
                End If
                lenumMachines.Value.FinishUpdate()
            End If
        End While

        SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSReport")
        Dim lcolAllReports As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByName("*")

        Dim lenumReports As IObjectEnumerator = lcolAllReports.GetEnumerator()
        While lenumReports.MoveNext()
            If lenumReports.Value.Config = pobjFactory.UID Then
                lenumReports.Value.BeginUpdate()
                If pstrDeleteTransition = "Delete" Then
                    lenumReports.Value.Delete()
                Else
                    lenumReports.Value.Terminate()
                End If
                lenumReports.Value.FinishUpdate()
            End If
        End While

        'Delete MMSInfoNotify objects
        SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSInfoNotify")
        Dim lcolInfoNotifyObjects As IObjectDictionary
        lcolInfoNotifyObjects = SPFRequestContext.Instance.QueryRequest.RunByName("*")

        Dim lenumInfoNotify As IObjectEnumerator = lcolInfoNotifyObjects.GetEnumerator()
        While lenumInfoNotify.MoveNext()
            If lenumInfoNotify.Value.Config = pobjFactory.UID Then
                lenumInfoNotify.Value.BeginUpdate()
                If pstrDeleteTransition = "Delete" Then
                    lenumInfoNotify.Value.Delete()
                Else
                    lenumInfoNotify.Value.Terminate()
                End If
                lenumInfoNotify.Value.FinishUpdate()
            End If
        End While
    End Sub

    ''' <summary>
    ''' A program linked to any SPFPlant other than this factory is kept whole; otherwise its
    ''' MMSFile children are removed first and then the program itself.
    ''' </summary>
    Private Shared Sub OnDeleteMMSProgram(ByVal pobjLevel2 As StructuredObject, ByVal pstrFactoryUID As String, ByVal pstrDeleteTransition As String)
        'Delete DYNM Files first then terminate the program.
        Dim lblnHasOtherFacoryRoutine As Boolean = False
        For Each lobjLevel3 As StructuredObject In pobjLevel2.Children
            If lobjLevel3.IObject.ClassDefinitionUID = "SPFPlant" AndAlso lobjLevel3.IObject.UID <> pstrFactoryUID Then
                '' Cannot delete the program if it involves another factory
                lblnHasOtherFacoryRoutine = True
                Exit For
            End If
        Next
        If Not lblnHasOtherFacoryRoutine Then
            For Each lobjFileObject As StructuredObject In pobjLevel2.Children
                If lobjFileObject.IObject.ClassDefinitionUID = "MMSFile" Then
                    lobjFileObject.IObject.BeginUpdate()
                    If pstrDeleteTransition = "Delete" Then
                        lobjFileObject.IObject.Delete()
                    Else
                        lobjFileObject.IObject.Terminate()
                    End If
                    lobjFileObject.IObject.FinishUpdate()
                End If
            Next
            pobjLevel2.IObject.BeginUpdate()
            If pstrDeleteTransition = "Delete" Then
                pobjLevel2.IObject.Delete()
            Else
                pobjLevel2.IObject.Terminate()
            End If
            pobjLevel2.IObject.FinishUpdate()
        End If
    End Sub

    ''' <summary>
    ''' A login user linked to another factory's SPFPlant is kept, and so is the user running this
    ''' request, so this method leaves the caller's own login user in place.
    ''' </summary>
    Private Shared Sub OnDeleteSPFLoginUser(ByVal pobjLevel2 As StructuredObject, ByVal pstrFactoryUID As String, ByVal pstrDeleteTransition As String)
        Dim lblnHasOtherFacoryRoutine As Boolean = False
        For Each lobjLevel3 As StructuredObject In pobjLevel2.Children
            If lobjLevel3.IObject.ClassDefinitionUID = "SPFPlant" AndAlso lobjLevel3.IObject.UID <> pstrFactoryUID Then
                '' Cannot delete the login user if it involves another factory
                lblnHasOtherFacoryRoutine = True
                Exit For
            End If
        Next
        If Not lblnHasOtherFacoryRoutine Then
            'Do not delete current login user
            If pobjLevel2.IObject.UID <> SPFRequestContext.Instance.LoginUser.UID Then
                pobjLevel2.IObject.BeginUpdate()
                If pstrDeleteTransition = "Delete" Then
                    pobjLevel2.IObject.Delete()
                Else
                    pobjLevel2.IObject.Terminate()
                End If
                pobjLevel2.IObject.FinishUpdate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes the vault's MMSFile children and then the vault, with no check for other factories,
    ''' unlike the program and login-user handlers.
    ''' </summary>
    Private Shared Sub OnDeleteSPFVault(ByVal pobjLevel2 As StructuredObject, ByVal pstrDeleteTransition As String)
        'may have more relationship
        For Each lobjLevel3 As StructuredObject In pobjLevel2.Children
            If lobjLevel3.IObject.ClassDefinitionUID = "MMSFile" Then
                lobjLevel3.IObject.BeginUpdate()
                If pstrDeleteTransition = "Delete" Then
                    lobjLevel3.IObject.Delete()
                Else
                    lobjLevel3.IObject.Terminate()
                End If
                lobjLevel3.IObject.FinishUpdate()
            End If
        Next
        'now delete or terminate the vault
        pobjLevel2.IObject.BeginUpdate()
        If pstrDeleteTransition = "Delete" Then
            pobjLevel2.IObject.Delete()
        Else
            pobjLevel2.IObject.Terminate()
        End If
        pobjLevel2.IObject.FinishUpdate()
    End Sub
#End Region

    ''' <summary>
    ''' Quotes each entry, doubling embedded single quotes, and wraps the list in parentheses: A and
    ''' B'C give ('A','B''C'). An empty list gives ().
    ''' </summary>
    Public Shared Function ConvertListToSQLString(pcolPartList As System.Collections.Generic.List(Of String)) As String
        Dim lstrSQLCriteria As String = String.Empty
        For Each lstrTempKey As String In pcolPartList
            If String.IsNullOrEmpty(lstrSQLCriteria) Then
                lstrSQLCriteria = "'" + Replace(lstrTempKey, "'", "''") + "'"
            Else
                lstrSQLCriteria = lstrSQLCriteria + ",'" + Replace(lstrTempKey, "'", "''") + "'"
            End If
        Next
        lstrSQLCriteria = "(" + lstrSQLCriteria + ")"
        Return lstrSQLCriteria
    End Function

    ''' <summary>
    ''' Builds a query-citing and a data-citing configuration from the factory's
    ''' ISPFConfigurationItem and returns a container over them; when pbSetQueryCreateConfig is True
    ''' it also sets the request's create configuration to the data-citing one and its query
    ''' configuration to the query-citing one, which then applies to the queries and creates that
    ''' follow in the same request.
    ''' </summary>
    Public Shared Function GetCreateContainerForConfig(pobjFactory As IObject, pbSetQueryCreateConfig As Boolean) As ContainerDictionary
        Dim lobjConfigurationItem As ISPFConfigurationItem = CType(pobjFactory.Interfaces("ISPFConfigurationItem"), ISPFConfigurationItem)
        Dim lobjCitingConfig As SPFConfiguration = ContainerDictionary.CreateConfiguration(lobjConfigurationItem, SPFConfiguration.SPFConfigurationType.QueryCitingConfig)
        Dim lobjDataCitingConfig As SPFConfiguration = ContainerDictionary.CreateConfiguration(lobjConfigurationItem, SPFConfiguration.SPFConfigurationType.DataCitingConfig)
        Dim lcolNewFactoryContainer As New ContainerDictionary(lobjCitingConfig, lobjDataCitingConfig, "", False)
        If pbSetQueryCreateConfig Then
            SPFRequestContext.Instance.SetCreateConfiguration(lobjDataCitingConfig)
            SPFRequestContext.Instance.SetQueryConfiguration(lobjCitingConfig)
        End If
        Return lcolNewFactoryContainer
    End Function

    ''' <summary>
    ''' Looks up the factory by UID among IMMSFactory objects and delegates to the overload above;
    ''' an empty or unknown UID gives Nothing and leaves the request's configurations unchanged.
    ''' </summary>
    Public Shared Function GetCreateContainerForConfig(pstrConfigurationUID As String, pbSetQueryCreateConfig As Boolean) As ContainerDictionary
        If Not String.IsNullOrEmpty(pstrConfigurationUID) Then
            SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSFactory")
            Dim lcolFactories As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(pstrConfigurationUID)
            If lcolFactories.Count > 0 Then
                Return GetCreateContainerForConfig(CType(lcolFactories(0), IObject), pbSetQueryCreateConfig)
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The element belongs to a new XmlDocument made only for it and is not appended there, so
    ''' callers must import it with ImportNode before adding it to another document.
    ''' </summary>
    Public Shared Function GetObjectNode(ByVal pobjIObject As IObject, Optional ByVal pstrNodeName As String = "Object") As XmlNode
        Dim lXmlDocument As New XmlDocument
        Dim lnodObject As XmlElement = lXmlDocument.CreateElement(pstrNodeName)
        lnodObject.SetAttribute("OBID", pobjIObject.OBID)
        lnodObject.SetAttribute("DomainUID", pobjIObject.DomainUID)
        Return lnodObject
    End Function

    Public Shared Function GetNode(ByVal pobjIObject As IObject) As XmlNode
        Return GetNode(pobjIObject, False, Nothing)
    End Function

    Public Shared Function GetNode(ByVal pobjIObject As IObject, ByVal pdomXmlDocument As XmlDocument) As XmlNode
        Return GetNode(pobjIObject, False, pdomXmlDocument)
    End Function

    ''' <summary>
    ''' Writes one element named after the class definition, one child per interface named after the
    ''' interface definition, and one attribute per property whose value is not Nothing. For form
    ''' export OBID, DomainUID, OBID1, OBID2 and LastUpdatedDate are left out by the empty Case
    ''' branches; otherwise only OBID1 and OBID2 are dropped. The element is created in the given or
    ''' a new document but not attached to it.
    ''' </summary>
    Public Shared Function GetNode(ByVal pobjIObject As IObject, ByVal pblnExportFromForm As Boolean, ByVal pdomXmlDocument As XmlDocument) As XmlNode
        'Initiale XmlDocument if it is null
        If pdomXmlDocument Is Nothing Then
            pdomXmlDocument = New XmlDocument
        End If

        'Create the object node document
        Dim lnodObject As XmlElement = pdomXmlDocument.CreateElement(pobjIObject.ClassDefinitionUID)

        'Generate all interfaces nodes
        Dim lenuminterfaces As IEnumerator(Of IInterface) = pobjIObject.Interfaces.GetEnumerator()
        While lenuminterfaces.MoveNext()
            Dim linterface As IInterface = lenuminterfaces.Current()
            ' Creating each interface node through lnodObject.OwnerDocument keeps it in the same
            ' document as the object node, so it can be appended without an import.
            Dim lnodInterface As XmlElement = lnodObject.AppendChild(lnodObject.OwnerDocument.CreateElement(linterface.InterfaceDefinitionUID))

            'Loop through properties.
            Dim lenumproperties As IEnumerator(Of SPF.Server.Schema.Model.IProperty) = linterface.Properties.GetEnumerator()
            While lenumproperties.MoveNext()
                Dim lproperty As SPF.Server.Schema.Model.IProperty = lenumproperties.Current

                If Not lproperty.Value Is Nothing Then
                    If pblnExportFromForm Then
                        Select Case lproperty.PropertyDefinitionUID.ToUpper
                            Case "OBID"
                            Case "DOMAINUID"
                            Case "OBID1"
                            Case "OBID2"
                            Case "LASTUPDATEDDATE"
                            Case Else
                                lnodInterface.SetAttribute(lproperty.PropertyDefinitionUID, lproperty.Value.ToString)
                        End Select
                    Else
                        Dim lstrPropUID As String = lproperty.PropertyDefinitionUID
                        Select Case lstrPropUID.ToUpper()
                            Case "OBID1"
                                Continue While
                            Case "OBID2"
                                Continue While
                        End Select
                        lnodInterface.SetAttribute(lstrPropUID, lproperty.Value.ToString)
                    End If
                End If
            End While
        End While
        Return lnodObject
    End Function

    Public Shared Function GetNode(ByVal pobjContainer As IObjectDictionary) As XmlNode
        Return GetNode(pobjContainer, "Container", NodeOutputTypes.Normal)
    End Function

    ''' <summary>
    ''' In Normal mode each object's element is copied into the container node; in InternalLoader
    ''' mode two child Container elements flagged CreatesAndInstructionsOnly and UpdatesOnly are
    ''' made, and every object goes into the updates one, leaving the creates one empty here. An
    ''' output type matching neither case returns the container with its attributes only.
    ''' </summary>
    Public Shared Function GetNode(ByVal pobjContainer As IObjectDictionary, ByVal pstrContainerName As String, ByVal ptypOutputTypes As NodeOutputTypes) As XmlNode
        'initiale the xml nodes
        Dim lXmlDocument As New XmlDocument
        Dim lcontainerNode As XmlElement = lXmlDocument.CreateElement(pstrContainerName)
        lcontainerNode.SetAttribute("CompSchema", "SPFComponent")
        lcontainerNode.SetAttribute("Scope", "Data")
        lcontainerNode.SetAttribute("SoftwareVersion", "04.00.00.01")
        Select Case ptypOutputTypes
            Case NodeOutputTypes.Normal
                'Generate object node
                Dim lenumcollContent As IObjectEnumerator = pobjContainer.GetEnumerator()
                While lenumcollContent.MoveNext()
                    'Import the object to the document
                    lcontainerNode.AppendChild(lXmlDocument.ImportNode(GetNode(lenumcollContent.Value, lXmlDocument), True))
                End While

            Case NodeOutputTypes.InternalLoader
                'Generate Creates - this is used so only IIntructns will be loaded on first cycle, to prevent duplicates
                Dim lcontainerCreatesNode As XmlElement = lcontainerNode.AppendChild(lcontainerNode.OwnerDocument.CreateElement("Container"))
                lcontainerCreatesNode.SetAttribute("CreatesAndInstructionsOnly", "True")

                'Generate Updates - will be consumed with no IIntructns on second loader cycle
                Dim lcontainerUpdatesNode As XmlElement = lcontainerNode.AppendChild(lcontainerNode.OwnerDocument.CreateElement("Container"))
                lcontainerUpdatesNode.SetAttribute("UpdatesOnly", "True")

                'Generate object node
                Dim lenumcollContent As IObjectEnumerator = pobjContainer.GetEnumerator()
                While lenumcollContent.MoveNext()
                    lcontainerUpdatesNode.AppendChild(lXmlDocument.ImportNode(GetNode(lenumcollContent.Value, lXmlDocument), True))
                End While

        End Select
        Return lcontainerNode
    End Function

    ''' <summary>
    ''' Two passes over the template's children: the first gives each child's IObject a new GUID UID
    ''' and records old to new, the second rewrites UID1 and UID2 of each IRel through that map,
    ''' leaving endpoints outside the template untouched. Example: objects A and B and relationship
    ''' R from A to B become g1, g2 and g3, with R's UID1 g1 and UID2 g2. Every child needs an
    ''' IObject element with a UID, and a repeated UID makes Hashtable.Add throw.
    ''' </summary>
    Public Shared Sub ReplaceUIDs(ByRef pnodTemplate As XmlElement)
        Dim lnodTemplate As XmlNode

        'first, loop through and generate new UIDs for IObjects and update matching IRel
        Dim lhstMap As New Hashtable
        Dim lattUID As XmlAttribute, lstrNewObjectUID As String
        Dim lenumNodes As System.Collections.IEnumerator = pnodTemplate.ChildNodes.GetEnumerator
        While lenumNodes.MoveNext
            lnodTemplate = lenumNodes.Current
            lattUID = CType(lnodTemplate.SelectSingleNode("IObject").Attributes.GetNamedItem("UID"), XmlAttribute)
            lstrNewObjectUID = System.Guid.NewGuid.ToString
            lhstMap.Add(lattUID.Value.ToString, lstrNewObjectUID)
            lattUID.Value = lstrNewObjectUID
        End While

        'next loop through and update any UIDs ( for IRels )
        lenumNodes = pnodTemplate.ChildNodes.GetEnumerator
        While lenumNodes.MoveNext
            lnodTemplate = lenumNodes.Current
            If Not lnodTemplate.SelectSingleNode("IRel") Is Nothing Then
                lattUID = CType(lnodTemplate.SelectSingleNode("IRel").Attributes.GetNamedItem("UID1"), XmlAttribute)
                If Not lhstMap.Item(lattUID.Value) Is Nothing Then
                    lattUID.Value = lhstMap.Item(lattUID.Value.ToString).ToString
                End If
                lattUID = CType(lnodTemplate.SelectSingleNode("IRel").Attributes.GetNamedItem("UID2"), XmlAttribute)
                If Not lhstMap.Item(lattUID.Value) Is Nothing Then
                    lattUID.Value = lhstMap.Item(lattUID.Value.ToString).ToString
                End If
            End If
        End While
    End Sub


    ''' <summary>
    ''' Instantiates a workflow template held as XML: plain objects first, then relationships. A
    ''' relationship node whose own IObject UID appears as UID1 or UID2 of some IRel under
    ''' /Container/Rel/IRel, meaning other relationships point at it, is created before the rest and
    ''' its old UID is mapped to the new one; the remaining relationships have UID1 and UID2
    ''' rewritten through that map before they are created. The SPFWorkflow object is handed back
    ''' through pobjWorkflowTemplate.
    ''' </summary>
    Public Shared Sub InstantiateWorkflowObjsAndRels(pobjTemplate As XmlElement, ByRef pobjTemplateContainer As ObjectDictionary, ByRef pobjWorkflowTemplate As ISPFWorkflowTemplate)

        If pobjTemplate Is Nothing Then
            Throw New ArgumentException("pobjTemplate argument must be supplied")
        End If

        If pobjTemplateContainer Is Nothing Then
            pobjTemplateContainer = New ObjectDictionary
        End If

        Dim listStandAloneIObjectNodes As New List(Of XmlElement)
        Dim listIObjectNodesWithRelDependency As New List(Of XmlElement)

        'instantiate all of the I-Objects
        Dim lenumNodes As System.Collections.IEnumerator = pobjTemplate.ChildNodes.GetEnumerator()


        While lenumNodes.MoveNext
            Dim lnodTemplate As XmlElement = lenumNodes.Current
            If lnodTemplate.SelectSingleNode("IRel") IsNot Nothing Then

                Dim lstrObjectUID As String = GetAttributeValue(lnodTemplate.SelectSingleNode("IObject"), "UID")
                ' The XPath is absolute, so it only finds references when the template's document
                ' root is a Container element whose Rel children hold the IRel nodes.
                Dim lnlDependentRels As XmlNodeList = pobjTemplate.SelectNodes("/Container/Rel/IRel[@UID1='" & lstrObjectUID & "' or @UID2='" & lstrObjectUID & "']")
                If lnlDependentRels.Count > 0 Then
                    listIObjectNodesWithRelDependency.Add(lnodTemplate)
                Else
                    listStandAloneIObjectNodes.Add(lnodTemplate)
                End If
            Else
                'save the I-Object
                Dim lobjObject As IObject = GeneralUtilities.InstantiateObject(lnodTemplate)
                If lobjObject.ClassDefinitionUID = "SPFWorkflow" Then pobjWorkflowTemplate = lobjObject.ToInterface("ISPFWorkflowTemplate")
                pobjTemplateContainer.Add(lobjObject)
            End If

        End While

        Dim lhtUIDMap As New Generic.Dictionary(Of String, String)

        'lhtUIDMap was filled with original I_Object UID and new IRel UIDs
        'The mapping will be used to replace UIDs in IObject part

        'create Rel objects and populate hashtable of UIDs
        For Each lnodRel As XmlElement In listIObjectNodesWithRelDependency

            ' work on IObject part first
            Dim lnodIObject As XmlNode = lnodRel.SelectSingleNode("IObject")
            If lnodIObject Is Nothing Then Throw New ArgumentException("IObject interface not found, cannot continue")
            Dim lstrObjectUID As String = GetAttributeValue(lnodIObject, "UID")
            ' The relationship is created from its node with its endpoint UIDs as they stand, and
            ' its new UID is recorded against the node's original IObject UID for the rewrite
            ' below.
            Dim lobjRel As IObject = GeneralUtilities.InstantiateRelation(lnodRel)
            lhtUIDMap.Add(lstrObjectUID, lobjRel.UID)
            pobjTemplateContainer.Add(lobjRel)
        Next

        For Each lnodIObject As XmlElement In listStandAloneIObjectNodes
            Dim lnodRel As XmlNode = lnodIObject.SelectSingleNode("IRel")
            If lnodRel Is Nothing Then Throw New ArgumentException("IRel interface not found, cannot continue")

            Dim lstrUID1 As String = GetAttributeValue(lnodRel, "UID1")
            ' Example: R1 links A and B, and R2 links R1 to C. R1 is referenced by R2, so it was
            ' created above and its old UID r1 maps to its new UID; here R2's UID1 is rewritten
            ' from r1 to that new UID before R2 is created.
            If lhtUIDMap.ContainsKey(lstrUID1) Then
                Dim lattUID1 As XmlAttribute = CType(lnodRel.Attributes.GetNamedItem("UID1"), XmlAttribute)
                lattUID1.Value = lhtUIDMap(lstrUID1)
            End If
            Dim lstrUID2 As String = GetAttributeValue(lnodRel, "UID2")
            If lhtUIDMap.ContainsKey(lstrUID2) Then
                Dim lattUID2 As XmlAttribute = CType(lnodRel.Attributes.GetNamedItem("UID2"), XmlAttribute)
                lattUID2.Value = lhtUIDMap(lstrUID2)
            End If

            'create the IRel object
            Dim lobjNewIObject As IObject = GeneralUtilities.InstantiateRelation(lnodIObject)

            'save the IRel object
            pobjTemplateContainer.Add(lobjNewIObject)
        Next

    End Sub

    ''' <summary>
    ''' Throws ArgumentException for a Nothing node, an empty attribute name or a missing attribute,
    ''' so callers get either the attribute's value, which may be empty, or an exception.
    ''' </summary>
    Private Shared Function GetAttributeValue(pobjIRel As XmlNode, pstrAttributeName As String) As String
        If pobjIRel Is Nothing Then
            Throw New ArgumentException("pobjIRel argument must be supplied")
        End If
        If String.IsNullOrEmpty(pstrAttributeName) Then
            Throw New ArgumentException("pstrAttributeName argument must be supplied")
        End If

        Dim lstrUID As String = ""
        If pobjIRel.Attributes.GetNamedItem(pstrAttributeName) IsNot Nothing Then
            lstrUID = pobjIRel.Attributes.GetNamedItem(pstrAttributeName).Value
        Else
            Throw New ArgumentException(pstrAttributeName & " argument must be supplied")
        End If

        Return lstrUID
    End Function

    ''' <summary>
    ''' True when the process cache returns an object for this UID under QueryTypes.ClassDefinition,
    ''' False when it returns Nothing.
    ''' </summary>
    Public Shared Function IsSchemaItemExists(pstrSchemaItemUID As String) As Boolean
        Dim lobjInterface As IObject = CType(SPFRequestContext.Instance.ProcessCache.Item(QueryTypes.ClassDefinition, pstrSchemaItemUID), IObject)
        If lobjInterface Is Nothing Then
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Sets the property only when IsSchemaItemExists accepts pstrPropertyUID and the value is
    ''' non-empty, so an empty value does not clear an existing one; the object must carry
    ''' pstrInterfaceDef.
    ''' </summary>
    Public Shared Sub CheckAndSetValue(ByVal pobjObject As IObject, ByVal pstrInterfaceDef As String, ByVal pstrPropertyUID As String, ByVal pstrValue As String)
        If IsSchemaItemExists(pstrPropertyUID) AndAlso Not String.IsNullOrEmpty(pstrValue) Then
            pobjObject.Interfaces(pstrInterfaceDef).Properties(pstrPropertyUID).SetValue(pstrValue)
        End If
    End Sub

#Region "EdgeDef"

    ''' <summary>
    ''' Creates edge definition on-the-fly to retrieve end 2 objects in a many-to-one end1 reference
    ''' </summary>
    ''' <param name="pstrStartInterfaceName"></param>
    ''' <param name="pstrPathDefn"></param>
    ''' <param name="pstrPropComparisons"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateEdgeDef(ByVal pstrStartInterfaceName As String, ByVal pstrPathDefn As String, ByVal pstrPropComparisons As String) As IEdgeDef
        'create the EdgeDef
        Dim lstrEdgeUIDPart As String = "Edge" & System.Guid.NewGuid.ToString
        ' Each call creates a new EdgeDef object named Edge plus a GUID, with UID EDG_ plus that
        ' name, so edges from different calls do not share a UID. PropComparisons is set only when
        ' given, so an empty string leaves that property unset.
        Dim lobjEdgeDefObject As IObject = GeneralUtilities.InstantiateObject("EdgeDef", lstrEdgeUIDPart, "", "", "EDG_" & lstrEdgeUIDPart, True)
        Dim lobjEdgeDef As IEdgeDef = CType(lobjEdgeDefObject.Interfaces("IEdgeDef"), IEdgeDef)


        'Next, fill in properties of the EdgeDef object to specify the traversal relationship
        With lobjEdgeDef
            .StartInterfaceName = pstrStartInterfaceName
            .PathDefn = pstrPathDefn         '# means right, - means left
            .DomainUID = "SCHEMA"
            If Not String.IsNullOrEmpty(pstrPropComparisons) Then
                .PropComparisons = pstrPropComparisons
            End If
        End With

        Return lobjEdgeDef
    End Function

#End Region
End Class
End Namespace
