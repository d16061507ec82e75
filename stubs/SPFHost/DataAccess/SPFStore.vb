' Stand-in for the engineering-data server: the store, one SQLite file (Mono.Data.Sqlite) holding the
' server's tables in two groups, DATA (data domains) and SCHEMA (the schema, ADMIN and the other
' schema-group domains):
'   <P>OBJ    OBID, OBJUID, OBJNAME, OBJDESCRIPTION, OBJDEFUID, DOMAINUID, CONFIG, UNIQUEKEY,
'             CREATIONDATE, CREATIONUSER, LASTUPDATEDDATE, TERMINATIONDATE, TERMINATIONUSER
'   <P>OBJIF  OBID, OBJOBID, INTERFACEDEFUID, CREATIONDATE, CREATIONUSER, TERMINATIONDATE, TERMINATIONUSER
'   <P>OBJPR  OBID, OBJOBID, INTERFACEOBID, PROPERTYDEFUID, STRVALUE, CREATIONDATE, CREATIONUSER,
'             TERMINATIONDATE, TERMINATIONUSER
'   <P>REL    OBID, OBJUID, DEFUID, UID1, UID2, OBID1, OBID2, DOMAINUID, DOMAINUID1, DOMAINUID2, CONFIG,
'             CREATIONDATE, CREATIONUSER, LASTUPDATEDDATE, TERMINATIONDATE, TERMINATIONUSER
' Every value is text; dates are yyyy/MM/dd-HH:mm:ss:fff and a live row's TERMINATIONDATE is
' 9999/12/31-23:59:59:999. UNIQUEKEY holds the object's unique key (IObjectDefault.GetUniqueKey). A changed property value ends its row (TERMINATIONDATE) and gets a new
' one; a terminated object keeps its rows with their termination date; a deleted one loses them.
' Text compares without case, as on the server's SQL Server. The objects of the object API are
' read from and written to these rows, so the project's own SQL sees the same data; an object is
' read once per OBID and then kept, until a rollback, a new request, or the project's own SQL
' writes rows (its objects are then read anew).
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite
Imports SPF.Server.Context
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Interface.Default
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Namespace SPF.Server.DataAccess

    Friend NotInheritable Class SPFStore

        Friend Const LiveDate As String = SPFDate.TerminationDateServerString

        ''' <summary>The object columns of an OBJ row and the properties they hold.</summary>
        Private Shared ReadOnly mcolObjectColumns As String(,) = {
            {"OBID", "OBID"}, {"OBJUID", "UID"}, {"OBJNAME", "Name"}, {"OBJDESCRIPTION", "Description"},
            {"DOMAINUID", "DomainUID"}, {"CONFIG", "Config"}, {"CREATIONDATE", "CreationDate"},
            {"CREATIONUSER", "CreationUser"}, {"LASTUPDATEDDATE", "LastUpdatedDate"}, {"TERMINATIONDATE", "TerminationDate"}}

        ''' <summary>The relationship columns of a REL row and the properties they hold.</summary>
        Private Shared ReadOnly mcolRelColumns As String(,) = {
            {"OBID", "OBID"}, {"OBJUID", "UID"}, {"DEFUID", "DefUID"}, {"UID1", "UID1"}, {"UID2", "UID2"},
            {"OBID1", "OBID1"}, {"OBID2", "OBID2"}, {"DOMAINUID", "DomainUID"}, {"DOMAINUID1", "DomainUID1"},
            {"DOMAINUID2", "DomainUID2"}, {"CONFIG", "Config"}, {"CREATIONDATE", "CreationDate"},
            {"CREATIONUSER", "CreationUser"}, {"LASTUPDATEDDATE", "LastUpdatedDate"}, {"TERMINATIONDATE", "TerminationDate"}}

        Private Shared ReadOnly mcolTables As New Dictionary(Of String, String) From {
            {"OBJ", "OBID,OBJUID,OBJNAME,OBJDESCRIPTION,OBJDEFUID,DOMAINUID,CONFIG,UNIQUEKEY,CREATIONDATE,CREATIONUSER,LASTUPDATEDDATE,TERMINATIONDATE,TERMINATIONUSER"},
            {"OBJIF", "OBID,OBJOBID,INTERFACEDEFUID,CREATIONDATE,CREATIONUSER,TERMINATIONDATE,TERMINATIONUSER"},
            {"OBJPR", "OBID,OBJOBID,INTERFACEOBID,PROPERTYDEFUID,STRVALUE,CREATIONDATE,CREATIONUSER,TERMINATIONDATE,TERMINATIONUSER"},
            {"REL", "OBID,OBJUID,DEFUID,UID1,UID2,OBID1,OBID2,DOMAINUID,DOMAINUID1,DOMAINUID2,CONFIG,CREATIONDATE,CREATIONUSER,LASTUPDATEDDATE,TERMINATIONDATE,TERMINATIONUSER"}}

        Private Shared ReadOnly mcolGroups As String() = {"DATA", "SCHEMA"}
        Private Shared ReadOnly mobjTopPattern As New Regex("^\s*SELECT\s+TOP\s+(\d+)\s", RegexOptions.IgnoreCase)

        Private Shared mobjCurrent As SPFStore

        Private ReadOnly mobjConnection As SqliteConnection
        Private mobjTransaction As SqliteTransaction
        Private ReadOnly mcolObjects As New Dictionary(Of String, IObjectDefault)(StringComparer.OrdinalIgnoreCase)

#Region "Opening"

        ''' <summary>The open store.</summary>
        Friend Shared ReadOnly Property Current As SPFStore
            Get
                If mobjCurrent Is Nothing Then Throw New InvalidOperationException("The store is not open: SPFApplicationContext.Open opens it.")
                Return mobjCurrent
            End Get
        End Property

        Friend Shared ReadOnly Property IsOpen As Boolean
            Get
                Return mobjCurrent IsNot Nothing
            End Get
        End Property

        ''' <summary>Opens the store file (made with its tables when new) in place of the one open.</summary>
        Friend Shared Sub Open(ByVal pstrFile As String)
            Close()
            mobjCurrent = New SPFStore(pstrFile)
        End Sub

        Friend Shared Sub Close()
            If mobjCurrent Is Nothing Then Return
            mobjCurrent.RollbackTransaction()
            mobjCurrent.mobjConnection.Close()
            mobjCurrent.mobjConnection.Dispose()
            mobjCurrent = Nothing
        End Sub

        Private Sub New(ByVal pstrFile As String)
            mobjConnection = New SqliteConnection("Data Source=" & pstrFile & ";Version=3")
            mobjConnection.Open()
            For Each lstrGroup As String In mcolGroups
                For Each lobjTable As KeyValuePair(Of String, String) In mcolTables
                    Dim lcolColumns As IEnumerable(Of String) = lobjTable.Value.Split(","c).Select(Function(c) c & " TEXT COLLATE NOCASE" & If(c = "OBID", " PRIMARY KEY", ""))
                    Run("CREATE TABLE IF NOT EXISTS " & lstrGroup & lobjTable.Key & " (" & String.Join(", ", lcolColumns) & ")")
                Next
                Run("CREATE INDEX IF NOT EXISTS " & lstrGroup & "OBJ_UID ON " & lstrGroup & "OBJ (OBJUID)")
                Run("CREATE INDEX IF NOT EXISTS " & lstrGroup & "OBJIF_OBJ ON " & lstrGroup & "OBJIF (OBJOBID)")
                Run("CREATE INDEX IF NOT EXISTS " & lstrGroup & "OBJPR_OBJ ON " & lstrGroup & "OBJPR (OBJOBID)")
                Run("CREATE INDEX IF NOT EXISTS " & lstrGroup & "REL_UID1 ON " & lstrGroup & "REL (UID1)")
                Run("CREATE INDEX IF NOT EXISTS " & lstrGroup & "REL_UID2 ON " & lstrGroup & "REL (UID2)")
            Next
        End Sub

#End Region

#Region "SQL"

        ''' <summary>
        ''' Runs SQL as the project writes it for SQL Server, with its bound values; a leading
        ''' SELECT TOP n becomes SQLite's LIMIT n. Rows come back as a table (none for other statements).
        ''' </summary>
        Friend Function ExecuteDataTable(ByVal pstrSQL As String, ByVal pcolParameters As IEnumerable(Of KeyValuePair(Of String, Object))) As DataTable
            Dim lstrSQL As String = pstrSQL
            Dim lobjTop As Match = mobjTopPattern.Match(lstrSQL)
            If lobjTop.Success Then
                lstrSQL = "SELECT " & lstrSQL.Substring(lobjTop.Length) & " LIMIT " & lobjTop.Groups(1).Value
            End If
            Using lobjCommand As New SqliteCommand(lstrSQL, mobjConnection)
                If mobjTransaction IsNot Nothing Then lobjCommand.Transaction = mobjTransaction
                If pcolParameters IsNot Nothing Then
                    For Each lobjParameter As KeyValuePair(Of String, Object) In pcolParameters
                        ' Values are bound in the store's text form (numbers as they are: a text column compares them as text).
                        Dim lobjValue As Object = lobjParameter.Value
                        If lobjValue IsNot Nothing AndAlso Not TypeOf lobjValue Is String AndAlso Not (TypeOf lobjValue Is IConvertible AndAlso Not TypeOf lobjValue Is Boolean AndAlso Not TypeOf lobjValue Is Date) Then lobjValue = SchemaDefinitions.ToText(lobjValue)
                        lobjCommand.Parameters.AddWithValue(lobjParameter.Key, If(lobjValue, DBNull.Value))
                    Next
                End If
                ' SQL that writes rows itself (not through an object) leaves the kept objects stale.
                If Not lstrSQL.TrimStart().StartsWith("SELECT", StringComparison.OrdinalIgnoreCase) Then ForgetObjects()
                Using lobjReader As IDataReader = lobjCommand.ExecuteReader()
                    Dim lobjTable As New DataTable()
                    For lintColumn As Integer = 0 To lobjReader.FieldCount - 1
                        Dim lstrName As String = lobjReader.GetName(lintColumn)
                        If lobjTable.Columns.Contains(lstrName) Then lstrName = lstrName & lintColumn
                        lobjTable.Columns.Add(lstrName, GetType(Object))
                    Next
                    While lobjReader.Read()
                        Dim larrValues(lobjReader.FieldCount - 1) As Object
                        lobjReader.GetValues(larrValues)
                        lobjTable.Rows.Add(larrValues)
                    End While
                    Return lobjTable
                End Using
            End Using
        End Function

        ''' <summary>Runs the store's own SQL, the values bound to @p0, @p1, ...</summary>
        Private Function Query(ByVal pstrSQL As String, ByVal ParamArray parrValues As Object()) As DataTable
            Return ExecuteDataTable(pstrSQL, parrValues.Select(Function(v, i) New KeyValuePair(Of String, Object)("@p" & i, v)))
        End Function

        Private Sub Run(ByVal pstrSQL As String, ByVal ParamArray parrValues As Object())
            Query(pstrSQL, parrValues)
        End Sub

        Private Sub Insert(ByVal pstrTable As String, ByVal pcolValues As IDictionary(Of String, Object))
            Dim lcolColumns As List(Of String) = pcolValues.Keys.ToList()
            Run("INSERT INTO " & pstrTable & " (" & String.Join(",", lcolColumns) & ") VALUES (" &
                String.Join(",", lcolColumns.Select(Function(c, i) "@p" & i)) & ")", pcolValues.Values.ToArray())
        End Sub

#End Region

#Region "Transactions"

        Friend ReadOnly Property InTransaction As Boolean
            Get
                Return mobjTransaction IsNot Nothing
            End Get
        End Property

        Friend Sub BeginTransaction()
            If mobjTransaction Is Nothing Then mobjTransaction = mobjConnection.BeginTransaction()
        End Sub

        Friend Sub CommitTransaction()
            If mobjTransaction Is Nothing Then Return
            mobjTransaction.Commit()
            mobjTransaction.Dispose()
            mobjTransaction = Nothing
        End Sub

        ''' <summary>Objects are read anew from the store from now on.</summary>
        Friend Sub ForgetObjects()
            mcolObjects.Clear()
        End Sub

        ''' <summary>Undoes the transaction's writes; objects are read anew from the store afterwards.</summary>
        Friend Sub RollbackTransaction()
            If mobjTransaction Is Nothing Then Return
            mobjTransaction.Rollback()
            mobjTransaction.Dispose()
            mobjTransaction = Nothing
            ForgetObjects()
        End Sub

#End Region

#Region "Reading objects"

        Private Shared Function Head(ByVal pobjCore As IObjectDefault) As IObject
            Return If(pobjCore Is Nothing, Nothing, pobjCore.Head)
        End Function

        ''' <summary>The object or relationship of the OBID, from either table group; Nothing when there is none.</summary>
        Friend Function GetByOBID(ByVal pstrOBID As String) As IObject
            If String.IsNullOrEmpty(pstrOBID) Then Return Nothing
            Dim lobjCore As IObjectDefault = Nothing
            If mcolObjects.TryGetValue(pstrOBID, lobjCore) Then Return lobjCore.Head
            For Each lstrGroup As String In mcolGroups
                Dim lobjRows As DataTable = Query("SELECT * FROM " & lstrGroup & "OBJ WHERE OBID = @p0", pstrOBID)
                If lobjRows.Rows.Count > 0 Then Return Head(Materialize(lstrGroup, lobjRows.Rows(0), False, False))
                lobjRows = Query("SELECT * FROM " & lstrGroup & "REL WHERE OBID = @p0", pstrOBID)
                If lobjRows.Rows.Count > 0 Then Return Head(Materialize(lstrGroup, lobjRows.Rows(0), True, False))
            Next
            Return Nothing
        End Function

        ''' <summary>The live objects of the UID (in the domain, when one is given).</summary>
        Friend Function GetByUID(ByVal pstrUID As String, Optional ByVal pstrDomainUID As String = Nothing) As List(Of IObject)
            Dim lcolObjects As New List(Of IObject)
            If String.IsNullOrEmpty(pstrUID) Then Return lcolObjects
            For Each lstrGroup As String In mcolGroups
                Dim lobjRows As DataTable
                If String.IsNullOrEmpty(pstrDomainUID) Then
                    lobjRows = Query("SELECT OBID FROM " & lstrGroup & "OBJ WHERE OBJUID = @p0 AND TERMINATIONDATE = @p1", pstrUID, LiveDate)
                Else
                    lobjRows = Query("SELECT OBID FROM " & lstrGroup & "OBJ WHERE OBJUID = @p0 AND TERMINATIONDATE = @p1 AND DOMAINUID = @p2", pstrUID, LiveDate, pstrDomainUID)
                End If
                For Each lobjRow As DataRow In lobjRows.Rows
                    lcolObjects.Add(GetByOBID(lobjRow(0).ToString()))
                Next
            Next
            Return lcolObjects
        End Function

        ''' <summary>A relationship's end: the object of the OBID, else the live object of the UID (in the domain, if there is one).</summary>
        Friend Function GetEnd(ByVal pstrOBID As String, ByVal pstrUID As String, ByVal pstrDomainUID As String) As IObject
            Dim lobjEnd As IObject = GetByOBID(pstrOBID)
            If lobjEnd Is Nothing Then lobjEnd = GetByUID(pstrUID, pstrDomainUID).FirstOrDefault()
            If lobjEnd Is Nothing Then lobjEnd = GetByUID(pstrUID).FirstOrDefault()
            Return lobjEnd
        End Function

        ''' <summary>The schema item (class, interface, property, rel or graph def) of the UID.</summary>
        Friend Function GetSchemaItem(ByVal pstrUID As String) As IObject
            Return GetByUID(pstrUID, "SCHEMA").FirstOrDefault()
        End Function

        ''' <summary>The objects of the OBIDs a query selected (OBIDs of either table group), in order, once each.</summary>
        Friend Function GetByOBIDs(ByVal pcolOBIDs As IEnumerable(Of String)) As List(Of IObject)
            Dim lcolObjects As New List(Of IObject)
            For Each lstrOBID As String In pcolOBIDs.Distinct(StringComparer.OrdinalIgnoreCase)
                Dim lobjObject As IObject = GetByOBID(lstrOBID)
                If lobjObject IsNot Nothing Then lcolObjects.Add(lobjObject)
            Next
            Return lcolObjects
        End Function

        ''' <summary>The live relationships of which the object of the UID is End 1 (or End 2); the ended ones too when the request ignores effectivity.</summary>
        Friend Function GetRels(ByVal pstrUID As String, ByVal pblnAsEnd1 As Boolean) As List(Of IObject)
            Dim lcolOBIDs As New List(Of String)
            Dim lstrLive As String = If(SPFRequestContext.Instance.IgnoreEffectivity, "", " AND TERMINATIONDATE = @p1")
            For Each lstrGroup As String In mcolGroups
                For Each lobjRow As DataRow In Query("SELECT OBID FROM " & lstrGroup & "REL WHERE " & If(pblnAsEnd1, "UID1", "UID2") & " = @p0" & lstrLive & " ORDER BY CREATIONDATE", pstrUID, LiveDate).Rows
                    lcolOBIDs.Add(lobjRow(0).ToString())
                Next
            Next
            Return GetByOBIDs(lcolOBIDs)
        End Function

        ''' <summary>The object of the OBID with each property's values newest first, over its history.</summary>
        Friend Function GetHistoryByOBID(ByVal pstrOBID As String) As IObject
            For Each lstrGroup As String In mcolGroups
                Dim lobjRows As DataTable = Query("SELECT * FROM " & lstrGroup & "OBJ WHERE OBID = @p0", pstrOBID)
                If lobjRows.Rows.Count > 0 Then Return Head(Materialize(lstrGroup, lobjRows.Rows(0), False, True))
            Next
            Return Nothing
        End Function

        ''' <summary>Makes the object of an OBJ (or REL) row: its layers, identity and property values.</summary>
        Private Function Materialize(ByVal pstrGroup As String, ByVal pobjRow As DataRow, ByVal pblnRel As Boolean, ByVal pblnHistory As Boolean) As IObjectDefault
            Dim lstrOBID As String = pobjRow("OBID").ToString()
            Dim lstrTermination As String = Text(pobjRow("TERMINATIONDATE"))
            Dim lobjCore As IObjectDefault
            Dim lcolColumns As String(,)
            If pblnRel Then
                lobjCore = SchemaDefinitions.NewObject(IObjectDefault.RelClassDef)
                lcolColumns = mcolRelColumns
            Else
                Dim lobjInterfaceRows As DataTable = Query("SELECT OBID, INTERFACEDEFUID FROM " & pstrGroup & "OBJIF WHERE OBJOBID = @p0 AND TERMINATIONDATE = @p1", lstrOBID, lstrTermination)
                lobjCore = SchemaDefinitions.NewObject(Text(pobjRow("OBJDEFUID")), lobjInterfaceRows.Rows.Cast(Of DataRow)().Select(Function(r) r(1).ToString()))
                For Each lobjInterfaceRow As DataRow In lobjInterfaceRows.Rows
                    lobjCore.InterfaceRows(lobjInterfaceRow(1).ToString()) = lobjInterfaceRow(0).ToString()
                Next
                lcolColumns = mcolObjectColumns
            End If
            For lintColumn As Integer = 0 To lcolColumns.GetLength(0) - 1
                lobjCore.LoadValue(lcolColumns(lintColumn, 1), ValueOf(lcolColumns(lintColumn, 1), Text(pobjRow(lcolColumns(lintColumn, 0)))))
            Next
            Dim lobjValues As DataTable
            If pblnHistory Then
                lobjValues = Query("SELECT PROPERTYDEFUID, STRVALUE FROM " & pstrGroup & "OBJPR WHERE OBJOBID = @p0 ORDER BY TERMINATIONDATE DESC, CREATIONDATE DESC", lstrOBID)
            Else
                lobjValues = Query("SELECT PROPERTYDEFUID, STRVALUE FROM " & pstrGroup & "OBJPR WHERE OBJOBID = @p0 AND TERMINATIONDATE = @p1", lstrOBID, lstrTermination)
            End If
            For Each lobjValue As DataRow In lobjValues.Rows
                lobjCore.LoadValue(lobjValue(0).ToString(), ValueOf(lobjValue(0).ToString(), Text(lobjValue(1))), pblnHistory)
            Next
            lobjCore.MarkStored(pstrGroup)
            If Not pblnHistory Then mcolObjects(lstrOBID) = lobjCore
            Return lobjCore
        End Function

        Private Shared Function Text(ByVal pobjValue As Object) As String
            If pobjValue Is Nothing OrElse TypeOf pobjValue Is DBNull Then Return Nothing
            Return pobjValue.ToString()
        End Function

        Private Shared Function ValueOf(ByVal pstrPropertyDefUID As String, ByVal pstrText As String) As Object
            Dim lenuKind As PropertyKind? = SchemaDefinitions.KindOf(pstrPropertyDefUID)
            If Not lenuKind.HasValue Then Return pstrText
            Return SchemaDefinitions.FromText(pstrText, lenuKind.Value)
        End Function

#End Region

#Region "Writing objects"

        Private Shared Function Now() As String
            Return SPFDate.CreateServer(Date.UtcNow).ToServerString()
        End Function

        Private Shared Function UserName() As String
            Return SPFRequestContext.Instance.UserName
        End Function

        Private Shared Function NewOBID() As String
            Return Guid.NewGuid().ToString("N").ToUpperInvariant()
        End Function

        Private Shared Function IsColumn(ByVal pblnRel As Boolean, ByVal pstrPropertyDefUID As String) As Boolean
            Dim lcolColumns As String(,) = If(pblnRel, mcolRelColumns, mcolObjectColumns)
            For lintColumn As Integer = 0 To lcolColumns.GetLength(0) - 1
                If lcolColumns(lintColumn, 1) = pstrPropertyDefUID Then Return True
            Next
            Return False
        End Function

        Private Shared Function ColumnValues(ByVal pobjCore As IObjectDefault) As Dictionary(Of String, Object)
            Dim lcolColumns As String(,) = If(pobjCore.IsRel, mcolRelColumns, mcolObjectColumns)
            Dim lcolValues As New Dictionary(Of String, Object)
            For lintColumn As Integer = 0 To lcolColumns.GetLength(0) - 1
                Dim lobjProperty As IProperty = pobjCore.Properties.Item(lcolColumns(lintColumn, 1), False)
                lcolValues.Add(lcolColumns(lintColumn, 0), If(lobjProperty Is Nothing, Nothing, SchemaDefinitions.ToText(lobjProperty.Value)))
            Next
            Return lcolValues
        End Function

        ''' <summary>Writes a new object (OBJ, OBJIF and OBJPR rows) or relationship (REL and OBJPR rows).</summary>
        Friend Sub Insert(ByVal pobjCore As IObjectDefault)
            Dim lstrGroup As String = SchemaDefinitions.TablePrefixOf(pobjCore.DomainUID)
            Dim lstrNow As String = Now()
            If String.IsNullOrEmpty(pobjCore.OBID) Then pobjCore.OBID = NewOBID()
            If pobjCore.CreationDate Is Nothing Then pobjCore.CreationDate = New Model.PropertyTypes.DateTimeType(lstrNow)
            If String.IsNullOrEmpty(pobjCore.CreationUser) Then pobjCore.CreationUser = UserName()
            pobjCore.LastUpdatedDate = pobjCore.CreationDate
            ' A termination date the object already carries (an ended item loaded from XML) stays.
            If String.IsNullOrEmpty(pobjCore.TerminationDate) Then pobjCore.TerminationDate = LiveDate
            Dim lcolValues As Dictionary(Of String, Object) = ColumnValues(pobjCore)
            If pobjCore.IsRel Then
                Insert(lstrGroup & "REL", lcolValues)
            Else
                lcolValues.Add("OBJDEFUID", pobjCore.ClassDefinitionUID)
                lcolValues.Add("UNIQUEKEY", pobjCore.GetUniqueKey())
                Insert(lstrGroup & "OBJ", lcolValues)
            End If
            pobjCore.MarkStored(lstrGroup)
            WriteInterfacesAndValues(pobjCore, lstrNow, True)
            mcolObjects(pobjCore.OBID) = pobjCore
        End Sub

        ''' <summary>Writes the changes of an object: its columns, interfaces it gained and each changed property value.</summary>
        Friend Sub Update(ByVal pobjCore As IObjectDefault)
            Dim lstrNow As String = Now()
            pobjCore.LastUpdatedDate = New Model.PropertyTypes.DateTimeType(lstrNow)
            Dim lcolValues As Dictionary(Of String, Object) = ColumnValues(pobjCore)
            lcolValues.Remove("OBID")
            If Not pobjCore.IsRel Then lcolValues.Add("UNIQUEKEY", pobjCore.GetUniqueKey())
            Dim lcolColumns As List(Of String) = lcolValues.Keys.ToList()
            Dim lcolArguments As New List(Of Object)(lcolValues.Values)
            lcolArguments.Add(pobjCore.OBID)
            Run("UPDATE " & pobjCore.TablePrefix & If(pobjCore.IsRel, "REL", "OBJ") & " SET " &
                String.Join(", ", lcolColumns.Select(Function(c, i) c & " = @p" & i)) & " WHERE OBID = @p" & lcolColumns.Count, lcolArguments.ToArray())
            WriteInterfacesAndValues(pobjCore, lstrNow, False)
        End Sub

        Private Sub WriteInterfacesAndValues(ByVal pobjCore As IObjectDefault, ByVal pstrNow As String, ByVal pblnNew As Boolean)
            Dim lstrGroup As String = pobjCore.TablePrefix
            If Not pobjCore.IsRel Then
                For Each lobjLayer As IInterface In pobjCore.Interfaces
                    If pobjCore.InterfaceRows.ContainsKey(lobjLayer.InterfaceDefinitionUID) Then Continue For
                    Dim lstrRowOBID As String = NewOBID()
                    Insert(lstrGroup & "OBJIF", New Dictionary(Of String, Object) From {
                        {"OBID", lstrRowOBID}, {"OBJOBID", pobjCore.OBID}, {"INTERFACEDEFUID", lobjLayer.InterfaceDefinitionUID},
                        {"CREATIONDATE", pstrNow}, {"CREATIONUSER", UserName()}, {"TERMINATIONDATE", If(pblnNew, pobjCore.TerminationDate, LiveDate)}})
                    pobjCore.InterfaceRows(lobjLayer.InterfaceDefinitionUID) = lstrRowOBID
                Next
            End If
            For Each lobjProperty As IProperty In pobjCore.Properties.ToList()
                If IsColumn(pobjCore.IsRel, lobjProperty.PropertyDefinitionUID) Then Continue For
                If Not pblnNew AndAlso lobjProperty.CurrentValue.UpdateState = PropertyValueUpdateStates.Unchanged Then Continue For
                If Not pblnNew Then
                    Run("UPDATE " & lstrGroup & "OBJPR SET TERMINATIONDATE = @p0, TERMINATIONUSER = @p1 WHERE OBJOBID = @p2 AND PROPERTYDEFUID = @p3 AND TERMINATIONDATE = @p4",
                        pstrNow, UserName(), pobjCore.OBID, lobjProperty.PropertyDefinitionUID, LiveDate)
                End If
                If lobjProperty.Value Is Nothing Then Continue For
                Insert(lstrGroup & "OBJPR", New Dictionary(Of String, Object) From {
                    {"OBID", NewOBID()}, {"OBJOBID", pobjCore.OBID}, {"INTERFACEOBID", InterfaceRowOf(pobjCore, lobjProperty.PropertyDefinitionUID)},
                    {"PROPERTYDEFUID", lobjProperty.PropertyDefinitionUID}, {"STRVALUE", SchemaDefinitions.ToText(lobjProperty.Value)},
                    {"CREATIONDATE", pstrNow}, {"CREATIONUSER", UserName()}, {"TERMINATIONDATE", If(pblnNew, pobjCore.TerminationDate, LiveDate)}})
            Next
            If pblnNew Then pobjCore.AcceptChanges()
        End Sub

        ''' <summary>The OBJIF row of the interface exposing the property (the IObject row when the object lacks it).</summary>
        Private Shared Function InterfaceRowOf(ByVal pobjCore As IObjectDefault, ByVal pstrPropertyDefUID As String) As String
            If pobjCore.IsRel Then Return Nothing
            Dim lstrRowOBID As String = Nothing
            Dim lobjPropertyDef As PropertyDefInfo = SchemaDefinitions.PropertyDef(pstrPropertyDefUID)
            If lobjPropertyDef IsNot Nothing AndAlso pobjCore.InterfaceRows.TryGetValue(lobjPropertyDef.InterfaceDefUID, lstrRowOBID) Then Return lstrRowOBID
            pobjCore.InterfaceRows.TryGetValue("IObject", lstrRowOBID)
            Return lstrRowOBID
        End Function

        ''' <summary>Removes the rows of the object or relationship.</summary>
        Friend Sub Delete(ByVal pobjCore As IObjectDefault)
            Dim lstrGroup As String = pobjCore.TablePrefix
            Run("DELETE FROM " & lstrGroup & "OBJPR WHERE OBJOBID = @p0", pobjCore.OBID)
            If pobjCore.IsRel Then
                Run("DELETE FROM " & lstrGroup & "REL WHERE OBID = @p0", pobjCore.OBID)
            Else
                Run("DELETE FROM " & lstrGroup & "OBJIF WHERE OBJOBID = @p0", pobjCore.OBID)
                Run("DELETE FROM " & lstrGroup & "OBJ WHERE OBID = @p0", pobjCore.OBID)
            End If
            mcolObjects.Remove(pobjCore.OBID)
        End Sub

        ''' <summary>Ends the live rows of the object or relationship (they stay, with today's termination date).</summary>
        Friend Sub Terminate(ByVal pobjCore As IObjectDefault)
            Dim lstrGroup As String = pobjCore.TablePrefix
            Dim lstrNow As String = Now()
            For Each lstrTable As String In If(pobjCore.IsRel, {"OBJPR", "REL"}, {"OBJPR", "OBJIF", "OBJ"})
                Dim lstrKey As String = If(lstrTable = "OBJPR" OrElse lstrTable = "OBJIF", "OBJOBID", "OBID")
                Run("UPDATE " & lstrGroup & lstrTable & " SET TERMINATIONDATE = @p0, TERMINATIONUSER = @p1 WHERE " & lstrKey & " = @p2 AND TERMINATIONDATE = @p3",
                    lstrNow, UserName(), pobjCore.OBID, LiveDate)
            Next
            pobjCore.LoadValue("TerminationDate", lstrNow)
        End Sub

        ''' <summary>
        ''' Replaces the schema's own rows (domain SCHEMA) by those of the schema loaded: class, interface,
        ''' property, rel and graph defs as objects, joined by Realizes, Exposes and Implies. The component
        ''' schemas (CompSchema, of the same domain) are the store's, brought up by their own update, and stay.
        ''' </summary>
        Friend Sub WriteSchema()
            BeginTransaction()
            Try
                ' A schema item keeps the OBID it had, and only the relationships written here are written
                ' anew, so that what the store relates to a schema item (a task's interface def's
                ' SPFInterfaceDefScheduler relationship, which the scheduler's SQL joins) stays.
                mcolSchemaOBIDs = Query("SELECT OBJDEFUID, OBJUID, OBID FROM SCHEMAOBJ WHERE DOMAINUID = 'SCHEMA' AND OBJDEFUID <> 'CompSchema'").Rows.Cast(Of DataRow)().
                    GroupBy(Function(r) CStr(r("OBJDEFUID")) & "." & CStr(r("OBJUID"))).ToDictionary(Function(g) g.Key, Function(g) CStr(g.First()("OBID")))
                For Each lstrTable As String In {"OBJPR", "OBJIF"}
                    Run("DELETE FROM SCHEMA" & lstrTable & " WHERE OBJOBID IN (SELECT OBID FROM SCHEMAOBJ WHERE DOMAINUID = 'SCHEMA' AND OBJDEFUID <> 'CompSchema')")
                Next
                Run("DELETE FROM SCHEMAOBJ WHERE DOMAINUID = 'SCHEMA' AND OBJDEFUID <> 'CompSchema'")
                Run("DELETE FROM SCHEMAREL WHERE DOMAINUID = 'SCHEMA' AND DEFUID IN ('Realizes', 'Exposes', 'Implies')")
                mcolObjects.Clear()
                Dim lcolItems As New Dictionary(Of String, IObjectDefault)(StringComparer.Ordinal)
                For Each lobjClassDef As ClassDefInfo In SchemaDefinitions.ClassDefs
                    lcolItems(lobjClassDef.UID) = WriteSchemaItem("ClassDef", lobjClassDef.UID, "ClassDefDomain", lobjClassDef.DomainUID, "SPFUniqueKeyDef", lobjClassDef.UniqueKeyDef)
                Next
                For Each lobjInterfaceDef As InterfaceDefInfo In SchemaDefinitions.InterfaceDefs
                    lcolItems(lobjInterfaceDef.UID) = WriteSchemaItem("InterfaceDef", lobjInterfaceDef.UID, "InterfaceDefClass", lobjInterfaceDef.ClassName, "InterfaceDefAssembly", lobjInterfaceDef.AssemblyName)
                Next
                For Each lobjPropertyDef As PropertyDefInfo In SchemaDefinitions.PropertyDefs
                    lcolItems(lobjPropertyDef.UID) = WriteSchemaItem("PropertyDef", lobjPropertyDef.UID, "PropertyDefType", lobjPropertyDef.Kind.ToString())
                Next
                For Each lobjRelDef As RelDefInfo In SchemaDefinitions.RelDefs
                    lcolItems(lobjRelDef.UID) = WriteSchemaItem("RelDef", lobjRelDef.UID, "RelDefEnd1", lobjRelDef.End1, "RelDefEnd2", lobjRelDef.End2)
                Next
                For Each lobjGraphDef As GraphDefInfo In SchemaDefinitions.GraphDefs
                    lcolItems(lobjGraphDef.UID) = WriteSchemaItem("DirectedGraphDef", lobjGraphDef.UID, "GraphDefPaths", String.Join(";", lobjGraphDef.Paths))
                Next
                For Each lobjClassDef As ClassDefInfo In SchemaDefinitions.ClassDefs
                    For Each lstrInterface As String In lobjClassDef.Interfaces.Concat(lobjClassDef.OptionalInterfaces)
                        WriteSchemaRel("Realizes", lcolItems, lobjClassDef.UID, lstrInterface)
                    Next
                Next
                For Each lobjInterfaceDef As InterfaceDefInfo In SchemaDefinitions.InterfaceDefs
                    For Each lstrProperty As String In lobjInterfaceDef.Properties
                        WriteSchemaRel("Exposes", lcolItems, lobjInterfaceDef.UID, lstrProperty)
                    Next
                    For Each lstrImplied As String In lobjInterfaceDef.Implies
                        WriteSchemaRel("Implies", lcolItems, lobjInterfaceDef.UID, lstrImplied)
                    Next
                Next
                CommitTransaction()
            Catch
                RollbackTransaction()
                Throw
            End Try
        End Sub

        ''' <summary>The OBID of each schema item (by class def and UID) the store held when the schema was written anew.</summary>
        Private mcolSchemaOBIDs As Dictionary(Of String, String)

        Private Function WriteSchemaItem(ByVal pstrClassDefUID As String, ByVal pstrUID As String, ByVal ParamArray parrValues As String()) As IObjectDefault
            Dim lobjCore As IObjectDefault = SchemaDefinitions.NewObject(pstrClassDefUID)
            Dim lstrOBID As String = Nothing
            If mcolSchemaOBIDs.TryGetValue(pstrClassDefUID & "." & pstrUID, lstrOBID) Then lobjCore.OBID = lstrOBID
            lobjCore.UID = pstrUID
            lobjCore.Name = pstrUID
            lobjCore.DomainUID = "SCHEMA"
            For lintIndex As Integer = 0 To parrValues.Length - 2 Step 2
                If Not String.IsNullOrEmpty(parrValues(lintIndex + 1)) Then lobjCore.Properties.Item(parrValues(lintIndex)).SetValue(parrValues(lintIndex + 1))
            Next
            Insert(lobjCore)
            Return lobjCore
        End Function

        Private Sub WriteSchemaRel(ByVal pstrRelDefUID As String, ByVal pcolItems As Dictionary(Of String, IObjectDefault), ByVal pstrUID1 As String, ByVal pstrUID2 As String)
            Dim lobjEnd1 As IObjectDefault = Nothing
            Dim lobjEnd2 As IObjectDefault = Nothing
            If Not pcolItems.TryGetValue(pstrUID1, lobjEnd1) OrElse Not pcolItems.TryGetValue(pstrUID2, lobjEnd2) Then Return
            Dim lobjCore As IObjectDefault = IObjectDefault.NewRel(pstrRelDefUID, lobjEnd1.Head, lobjEnd2.Head)
            lobjCore.DomainUID = "SCHEMA"
            Insert(lobjCore)
        End Sub

#End Region

    End Class

End Namespace
