' Turns a finished time record (execute, exception, login, idle or using) into per-day utilization
' totals, in seconds, attached to the record's machines and to its user. OnEndRecord is the entry
' point: it checks the end time, takes the span between the lazily read start and end times, and
' for each target either creates a utilization object for the day ID or adds to the one a query
' finds. Machines and user are either passed in or resolved lazily from the record's relationships
' and cached in fields. The constructors use which of them were given to decide whether machine
' totals, user totals or both are written. Spans that cross midnight are split over consecutive
' day IDs, and accumulated daily totals are capped at one day of seconds. The utilization writes
' share one request transaction that is committed at the end or rolled back if anything throws.
Option Strict On
Imports SPF.Diagnostics
Imports SPF.Server.Context
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Model.PropertyTypes

Namespace Utilities
''' <summary>
''' An instance caches start time, end time, machines and user on first use, so it describes one
''' record as it stood when first read; build a new instance for each record.
''' </summary>
Public Class UtilizationRecord
    ''' <summary>
    ''' The record's ClassDefinitionUID selects every property name, relationship name and
    ''' utilization counter used below.
    ''' </summary>
    Private mobjRecord As IObject
    ''' <summary>
    ''' Chooses between the two exception counters and gates the machine-warning and user branches
    ''' in OnEndRecord.
    ''' </summary>
    Private meMachineRecordType As UtilizationRecordType
    ''' <summary>
    ''' Filled by StartTime on first read; if the lookup yields Nothing it stays Nothing and is
    ''' looked up again on the next read.
    ''' </summary>
    Private mobjStartTime As DateTimeType = Nothing
    Private mobjEndTime As DateTimeType = Nothing
    ''' <summary>
    ''' Cap in seconds (24 × 3600): the most a later day of a split record is credited, and the
    ''' ceiling for any accumulated counter.
    ''' </summary>
    Private mdblMaximumTime As Double = 86400
    ''' <summary>
    ''' Set only by the constructors; OnEndRecord reads it to decide whether machine totals, user
    ''' totals or both are written.
    ''' </summary>
    Private meUtilizationType As UtilizationType
    ''' <summary>
    ''' Either supplied by a constructor or filled by GetMachines from the record's relationships.
    ''' </summary>
    Private mobjMachines As IObjectDictionary = Nothing
    Private mobjUser As IObject = Nothing
    ''' <summary>
    ''' Session offset in minutes once parsed; zero doubles as "not yet parsed", so a genuine zero
    ''' offset is re-read on every access.
    ''' </summary>
    Private mintUtcOffset As Integer = 0
    ''' <summary>
    ''' When True, OnEndRecord writes utilization for the first machine only.
    ''' </summary>
    Private mbCalledFromDBUpdate As Boolean

    ''' <summary>
    ''' Leaves both machines and user unset and the type at MachineAndUser, so GetMachines and
    ''' GetUser resolve both from relationships.
    ''' </summary>
    Public Sub New(ByVal pobjRecord As IObject, ByVal peMachineRecordType As UtilizationRecordType)
        mobjRecord = pobjRecord
        meMachineRecordType = peMachineRecordType
        meUtilizationType = UtilizationType.MachineAndUser
        mobjMachines = Nothing
        mobjUser = Nothing
        mbCalledFromDBUpdate = False
    End Sub

    ' To avoid making API method call
    Public Sub New(ByVal pobjRecord As IObject, ByVal peMachineRecordType As UtilizationRecordType, ByVal pobjMachines As IObjectDictionary, _
                   ByVal pbCalledFromDBUpdate As Boolean)
        ' Passing Nothing for the user makes this MachineOnly when machines are given; with no
        ' machines either, it stays MachineAndUser.
        Me.New(pobjRecord, peMachineRecordType, pobjMachines, Nothing, pbCalledFromDBUpdate)
    End Sub

    ' To avoid making API method call
    Public Sub New(ByVal pobjRecord As IObject, ByVal peMachineRecordType As UtilizationRecordType, ByVal pobjMachines As IObjectDictionary, _
                   ByVal pobjUser As IObject, ByVal pbCalledFromDBUpdate As Boolean)
        Me.New(pobjRecord, peMachineRecordType)

        mobjMachines = pobjMachines
        mobjUser = pobjUser
        ' Only a user gives UserOnly and only machines gives MachineOnly; both or neither keep
        ' MachineAndUser, in which case the supplied values are used and any missing one is
        ' resolved later from relationships.
        If mobjMachines Is Nothing And mobjUser IsNot Nothing Then
            meUtilizationType = UtilizationType.UserOnly
        ElseIf mobjMachines IsNot Nothing And mobjUser Is Nothing Then
            meUtilizationType = UtilizationType.MachineOnly
        End If
        mbCalledFromDBUpdate = pbCalledFromDBUpdate
    End Sub

    Public ReadOnly Property Record() As IObject
        Get
            Return mobjRecord
        End Get
    End Property

    Public ReadOnly Property RecordType() As UtilizationRecordType
        Get
            Return meMachineRecordType
        End Get
    End Property

    Public ReadOnly Property StartTime() As DateTimeType
        Get
            ' Cached after the first successful read.
            If mobjStartTime Is Nothing Then
                mobjStartTime = GetStartime()
            End If
            Return mobjStartTime
        End Get
    End Property

    Public ReadOnly Property EndTime() As DateTimeType
        Get
            If mobjEndTime Is Nothing Then
                ' Cached the same way as StartTime.
                mobjEndTime = MMSCommonUtilities.GetRecordEndingTime(mobjRecord)
            End If
            Return mobjEndTime
        End Get
    End Property

    Public ReadOnly Property UtcOffset() As Integer?
        Get
            ' An Integer compared with Nothing is compared with 0, so this branch runs only for a
            ' non-zero cached offset.
            If mintUtcOffset <> Nothing Then
                Return mintUtcOffset
            Else
                Dim lstrUtcOffset As String = MMSSessionManager.SessionUtcOffSet
                ' TryParse writes straight into the field, so a session value of "480" caches 480;
                ' a failed parse leaves 0 and the property returns Nothing.
                If Not String.IsNullOrEmpty(lstrUtcOffset) AndAlso Integer.TryParse(lstrUtcOffset, mintUtcOffset) Then
                    Return mintUtcOffset
                Else
                    Return Nothing
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Entry point, called once the record has ended: it sets routine time for execute records,
    ''' then writes machine and user utilization, swallowing and logging any exception after rolling
    ''' back.
    ''' </summary>
    Public Sub OnEndRecord()
        Try
            ' only when end record has end date time, do this
            If HasEndTime() Then
                ' For execute Record, find its Routine and set its ManHour
                If meMachineRecordType = UtilizationRecordType.ExecuteRecord Then
                    ' Runs and commits its own transaction before the shared one below begins, so
                    ' routine time is kept even if utilization writing later fails.
                    OnSetRoutineExecutionTime()
                End If

                ' Get & Set Machine Utilization
                SPFRequestContext.Instance.Transaction.Begin()
                If meUtilizationType = UtilizationType.MachineOnly OrElse meUtilizationType = UtilizationType.MachineAndUser Then
                    ' Calling GetMachines fills mobjMachines when it was not passed in, which is
                    ' why the enumerator is taken from the field directly.
                    If GetMachines IsNot Nothing AndAlso GetMachines.Count > 0 Then
                        Dim lobjMachineEnumerator As IObjectEnumerator = mobjMachines.GetEnumerator()
                        While lobjMachineEnumerator.MoveNext()
                            OnEndRecordForMachine(meMachineRecordType, lobjMachineEnumerator.Value)
                            ' With the DB update flag set, only the first machine in the
                            ' collection is credited.
                            If mbCalledFromDBUpdate Then
                                Exit While
                            End If
                        End While
                        lobjMachineEnumerator = Nothing
                    ElseIf meMachineRecordType <> UtilizationRecordType.LoginRecord Then
                        ' Login records are expected to lack a machine, so they do not produce
                        ' this warning.
                        Tracing.Warning(SPF.Diagnostics.TracingTypes.MMSServer, "Can't find machine for record, Name=" + mobjRecord.Name)
                    End If
                End If

                ' User pre-record utilization
                If meUtilizationType = UtilizationType.UserOnly OrElse meUtilizationType = UtilizationType.MachineAndUser Then
                    ' Only execute records, using records and login records without the
                    ' IMMSLoginMachineGroup interface feed user totals; exception and idle records
                    ' never do.
                    If meMachineRecordType = UtilizationRecordType.ExecuteRecord OrElse meMachineRecordType = UtilizationRecordType.UsingRecord _
                        OrElse (meMachineRecordType = UtilizationRecordType.LoginRecord AndAlso Not mobjRecord.Interfaces.Contains("IMMSLoginMachineGroup")) Then
                        ' A missing user is skipped silently, since a login record with no user
                        ' relationship is only a message.
                        If GetUser() IsNot Nothing Then
                            OnEndRecordForUser(meMachineRecordType)
                        ElseIf meMachineRecordType <> UtilizationRecordType.LoginRecord Then
                            ' there is no user relationship for login record, it is just a message. Should not report warning
                        End If
                    End If
                End If

                ' A nested call may already have ended the transaction, so commit only if one is
                ' still open.
                If SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Commit()
                End If
            Else
                Tracing.Warning(SPF.Diagnostics.TracingTypes.MMSServer, "Has no end date for record: " + mobjRecord.Name + ", " + mobjRecord.UID)
            End If
        Catch ex As Exception
            Tracing.[Error](SPF.Diagnostics.TracingTypes.MMSServer, ex)
            ' Rolls back whatever part of the machine and user writes ran before the exception.
            If SPFRequestContext.Instance.Transaction.InTransaction Then
                SPFRequestContext.Instance.Transaction.Rollback()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Treats only end years from 2011 through 2109 as real; a Nothing end time or any other year
    ''' counts as not ended, and OnEndRecord then only logs a warning.
    ''' </summary>
    Private Function HasEndTime() As Boolean
        If EndTime IsNot Nothing Then
            If EndTime.Date.Year < 2110 AndAlso EndTime.Date.Year > 2010 Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Shifts the start by the session offset in minutes before formatting; for example, a start of
    ''' 2020-05-01 23:30 with offset 60 becomes 2020-05-02 00:30 and gives "20200502". A missing or
    ''' zero offset formats the start as is.
    ''' </summary>
    Private Function DateID() As String
        If UtcOffset IsNot Nothing AndAlso CBool(UtcOffset) Then
            Return New DateTimeType(StartTime.Date.AddMinutes(CInt(UtcOffset))).Date.ToString("yyyyMMdd")
        Else
            Return StartTime.Date.ToString("yyyyMMdd")
        End If
    End Function

    ''' <summary>
    ''' Counts days from the offset-adjusted start date, not from the previous ID: with a start day
    ''' of 20200501, pintDay 2 gives "20200503".
    ''' </summary>
    Private Function NewDateID(ByVal pintDay As Integer) As String
        If UtcOffset IsNot Nothing AndAlso CBool(UtcOffset) Then
            Return New DateTimeType(StartTime.Date.AddMinutes(CInt(UtcOffset))).Date.AddDays(pintDay).ToString("yyyyMMdd")
        Else
            Return StartTime.Date.AddDays(pintDay).ToString("yyyyMMdd")
        End If
    End Function

    ''' <summary>
    ''' Returns end minus start. Spans over 8 hours or below zero are only logged and still
    ''' returned, and the callers' greater-than-zero check discards the negative ones; a missing
    ''' start or end gives TimeSpan.Zero.
    ''' </summary>
    Private Function TotalTime() As TimeSpan
        Dim lobjTotalTime As TimeSpan = TimeSpan.Zero
        If EndTime IsNot Nothing Then
            If StartTime IsNot Nothing Then
                lobjTotalTime = EndTime.Date - StartTime.Date
                If lobjTotalTime.TotalHours > 8 Then
                    Tracing.Warning(SPF.Diagnostics.TracingTypes.MMSServer, "Suspicious record, Total hours: " + CStr(lobjTotalTime.TotalHours) + ", DEFUID=" + mobjRecord.ClassDefinitionUID + ", NAME=" + mobjRecord.Name _
                                        + ", Start Time=" + StartTime.Date.ToString("yyyyMMddHHmmss") + ", End Time=" + EndTime.Date.ToString("yyyyMMddHHmmss") + ", UID=" + mobjRecord.UID)
                ElseIf lobjTotalTime.TotalSeconds < 0 Then
                    ' Suspecious errors
                    Tracing.Warning(SPF.Diagnostics.TracingTypes.MMSServer, "Suspicious record, Total hours: " + CStr(lobjTotalTime.TotalHours) + ", DEFUID=" + mobjRecord.ClassDefinitionUID + ", NAME=" + mobjRecord.Name _
                                        + ", Start Time=" + StartTime.Date.ToString("yyyyMMddHHmmss") + ", End Time=" + EndTime.Date.ToString("yyyyMMddHHmmss") + ", UID=" + mobjRecord.UID)
                End If
                Return lobjTotalTime
            End If
        End If
        Return lobjTotalTime
    End Function

    ''' <summary>
    ''' Seconds from the start time to 23:59:59.999 of the start's own calendar date, without the
    ''' UTC offset; a start of 22:00:00 gives about 7199.999.
    ''' </summary>
    Private Function MaximumTimeOfTheDay() As Double
        Dim lstrEndDate As String = StartTime.Date.ToString("yyyy/MM/dd") + "-23:59:59:999"

        ' The end-of-day string is parsed by SPFDate.CreateServer and its server date is
        ' subtracted from the start.
        Dim lobjTimeSpan As TimeSpan = SPF.SPFDate.CreateServer(lstrEndDate).ServerDate - StartTime.Date
        Return lobjTimeSpan.TotalSeconds
    End Function

    Private Sub OnEndRecordForMachine(ByVal peMachineRecordType As UtilizationRecordType, ByVal pobjMachine As IObject)
        Dim lobjTotalTime As TimeSpan = TotalTime()
        ' A zero-length or negative span, or a record without a start time, writes nothing.
        If lobjTotalTime > TimeSpan.Zero Then
            Dim lstrDateID As String = DateID()

            Dim ldblMaximumHour As Double = MaximumTimeOfTheDay()
            ' Spreads a record that runs past the end of its start day across consecutive day IDs.
            ' The first day is credited only the seconds left before midnight, and every later day
            ' is credited mdblMaximumTime, the last day only what remains. For example, a 30-hour
            ' record starting at 22:00 writes to three day IDs: 7200 seconds to the first, a full
            ' day to the second and the remaining 14400 seconds to the third.
            If lobjTotalTime.TotalSeconds > ldblMaximumHour Then
                ' Starts at the full span, so the first-day share is subtracted on the first pass
                ' like every later one.
                Dim ldblRemainingTime As Double = lobjTotalTime.TotalSeconds
                Dim lintDay As Integer = 0

                Do
                    ' Each pass looks up that day's row, so records ending on the same day add to
                    ' one utilization object instead of creating duplicates.
                    Dim lobjMachineUtilization As IObject = GetMachineUtilization(pobjMachine, lstrDateID)
                    Dim ldblTimeInThisRecord As Double
                    If lintDay = 0 Then
                        ldblTimeInThisRecord = ldblMaximumHour
                    Else
                        ldblTimeInThisRecord = Math.Min(mdblMaximumTime, ldblRemainingTime)
                    End If

                    If lobjMachineUtilization Is Nothing Then
                        CreateMachineUtilization(peMachineRecordType, pobjMachine, lstrDateID, ldblTimeInThisRecord)
                    Else
                        UpdateMachineUtilization(peMachineRecordType, lobjMachineUtilization, ldblTimeInThisRecord)
                    End If

                    ldblRemainingTime = ldblRemainingTime - ldblTimeInThisRecord
                    lintDay = lintDay + 1

                    ' lintDay is incremented first because NewDateID counts from the start day;
                    ' after the first pass lintDay 1 names the day after the start.
                    lstrDateID = NewDateID(lintDay)
                Loop While ldblRemainingTime > 0

            Else
                ' The whole span fits before midnight of the start day, so one day ID receives all
                ' of it.
                Dim lobjMachineUtilization As IObject = GetMachineUtilization(pobjMachine, lstrDateID)
                If lobjMachineUtilization Is Nothing Then
                    CreateMachineUtilization(peMachineRecordType, pobjMachine, lstrDateID, lobjTotalTime.TotalSeconds)
                Else
                    UpdateMachineUtilization(peMachineRecordType, lobjMachineUtilization, lobjTotalTime.TotalSeconds)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps the record class to one counter; an MMSException whose record type is neither exception
    ''' kind, or any class not listed, creates nothing and returns Nothing. Callers ignore the
    ''' returned object.
    ''' </summary>
    Private Function CreateMachineUtilization(ByVal peMachineRecordType As UtilizationRecordType, ByVal pobjMachine As IObject, ByVal pstrDateID As String, ByVal pdblTotalTime As Double) As IObject
        Tracing.Info(SPF.Diagnostics.TracingTypes.MMSServer, "Creating machine utilization: type=" + peMachineRecordType.ToString() _
                     + ", machine=" + pobjMachine.Name + ", DateID=" + pstrDateID + ", Total time=" + CStr(pdblTotalTime))

        Select Case mobjRecord.ClassDefinitionUID
            Case "MMSExecuteRecord"
                Return OnCreateMachineUtilization(pobjMachine, pstrDateID, "TotalExecutionTime", pdblTotalTime)
            Case "MMSException"
                If peMachineRecordType = UtilizationRecordType.GeneralException Then
                    Return OnCreateMachineUtilization(pobjMachine, pstrDateID, "TotalExceptionTime", pdblTotalTime)
                ElseIf peMachineRecordType = UtilizationRecordType.ExecuteException Then
                    Return OnCreateMachineUtilization(pobjMachine, pstrDateID, "TotalExecuteExceptionTime", pdblTotalTime)
                End If
            Case "MMSLoginKindRecord"
                Return OnCreateMachineUtilization(pobjMachine, pstrDateID, "TotalLoginTime", pdblTotalTime)
            Case "MMSExecuteIdleRecord"
                Return OnCreateMachineUtilization(pobjMachine, pstrDateID, "TotalExecuteIdleTime", pdblTotalTime)
            Case "MMSUsingRecord"
                Return OnCreateMachineUtilization(pobjMachine, pstrDateID, "TotalUsingTime", pdblTotalTime)
        End Select
        Return Nothing
    End Function

    Private Function OnCreateMachineUtilization(ByVal pobjMachine As IObject, ByVal pstrDateID As String, ByVal pstrPropertyDef As String, ByVal pdblTotalTime As Double) As IObject
        Dim lobjContainer As ContainerDictionary = Nothing

        ' A utilization for a machine with a factory is created in that factory's config
        ' container; otherwise a fresh container is used.
        Dim lobjFactory As IObject = MMSCommonUtilities.GetFactoryForObject(pobjMachine)
        If lobjFactory IsNot Nothing Then
            lobjContainer = MMSCommonUtilities.GetCreateContainerForConfig(lobjFactory, True)
        Else
            lobjContainer = New ContainerDictionary()
        End If
        ' The machine must be in the container so the relation below can be created there.
        lobjContainer.Add(pobjMachine)

        Dim lobjUtilization As IObject = lobjContainer.CreateObject("MMSUtilization", "", "", "", Guid.NewGuid().ToString())
        lobjUtilization.Interfaces("IMMSUtilization").Properties("MMSUtilizationDateID").SetValue(pstrDateID)
        lobjUtilization.Interfaces("IMMSUtilization").Properties(pstrPropertyDef).SetValue(pdblTotalTime)
        ' Every other counter is set to "0" so that all six hold parsable numbers;
        ' OnUpdateMachineUtilization would otherwise fail its TryParse and only log a warning.
        If pstrPropertyDef <> "TotalLoginTime" Then
            lobjUtilization.Interfaces("IMMSUtilization").Properties("TotalLoginTime").SetValue("0")
        End If
        If pstrPropertyDef <> "TotalExecutionTime" Then
            lobjUtilization.Interfaces("IMMSUtilization").Properties("TotalExecutionTime").SetValue("0")
        End If
        If pstrPropertyDef <> "TotalExecuteExceptionTime" Then
            lobjUtilization.Interfaces("IMMSUtilization").Properties("TotalExecuteExceptionTime").SetValue("0")
        End If
        If pstrPropertyDef <> "TotalExecuteIdleTime" Then
            lobjUtilization.Interfaces("IMMSUtilization").Properties("TotalExecuteIdleTime").SetValue("0")
        End If
        If pstrPropertyDef <> "TotalExceptionTime" Then
            lobjUtilization.Interfaces("IMMSUtilization").Properties("TotalExceptionTime").SetValue("0")
        End If
        If pstrPropertyDef <> "TotalUsingTime" Then
            lobjUtilization.Interfaces("IMMSUtilization").Properties("TotalUsingTime").SetValue("0")
        End If

        ' The object is finished before the relation that references it is created.
        lobjUtilization.GetClassDefinition().FinishCreate(lobjUtilization)

        ' This relation is what GetMachineUtilization follows to find the row again for the same
        ' machine and day.
        Dim lMachineUtilizationRel As IObject = lobjContainer.CreateRelation("MMSMachineUtilization", pobjMachine, lobjUtilization)
        lMachineUtilizationRel.GetClassDefinition().FinishCreate(lMachineUtilizationRel)

        Return lobjUtilization
    End Function

    ''' <summary>
    ''' Uses the same class-to-counter mapping as CreateMachineUtilization, so one record class
    ''' always adds to the same counter.
    ''' </summary>
    Private Sub UpdateMachineUtilization(ByVal peMachineRecordType As UtilizationRecordType, ByVal pobjUtilization As IObject, ByVal pldblTotalNewTime As Double)
        Tracing.Info(SPF.Diagnostics.TracingTypes.MMSServer, "Updating machine utilization: type=" + peMachineRecordType.ToString() _
                     + ", total new time=" + CStr(pldblTotalNewTime))

        Select Case mobjRecord.ClassDefinitionUID
            Case "MMSExecuteRecord"
                OnUpdateMachineUtilization(pobjUtilization, "TotalExecutionTime", pldblTotalNewTime)
            Case "MMSException"
                If peMachineRecordType = UtilizationRecordType.GeneralException Then
                    OnUpdateMachineUtilization(pobjUtilization, "TotalExceptionTime", pldblTotalNewTime)
                ElseIf peMachineRecordType = UtilizationRecordType.ExecuteException Then
                    OnUpdateMachineUtilization(pobjUtilization, "TotalExecuteExceptionTime", pldblTotalNewTime)
                End If
            Case "MMSLoginKindRecord"
                OnUpdateMachineUtilization(pobjUtilization, "TotalLoginTime", pldblTotalNewTime)
            Case "MMSExecuteIdleRecord"
                OnUpdateMachineUtilization(pobjUtilization, "TotalExecuteIdleTime", pldblTotalNewTime)
            Case "MMSUsingRecord"
                OnUpdateMachineUtilization(pobjUtilization, "TotalUsingTime", pldblTotalNewTime)
        End Select
    End Sub

    ''' <summary>
    ''' Adds the new seconds to the stored value and caps the sum: 80000 stored plus 10000 new gives
    ''' 90000, which is stored as 86400.
    ''' </summary>
    Private Sub OnUpdateMachineUtilization(ByVal pobjUtilization As IObject, ByVal pstrPropertyDef As String, ByVal pldblTotalNewTime As Double)
        Dim lstrInterfaceDef As String = "IMMSUtilization"

        Dim ldblTotalTime As Double
        ' The value is read back through its display text; if it does not parse, nothing is
        ' written and only a warning is logged.
        If Double.TryParse(pobjUtilization.Interfaces(lstrInterfaceDef).Properties(pstrPropertyDef).ToDisplayValue(), ldblTotalTime) Then
            Dim ldblNewTotalTime As Double = ldblTotalTime + pldblTotalNewTime
            If ldblNewTotalTime > mdblMaximumTime Then
                ldblNewTotalTime = mdblMaximumTime
            End If
            ' The property change is bracketed by BeginUpdate and FinishUpdate so it is saved as
            ' an update of the existing object.
            pobjUtilization.BeginUpdate()
            pobjUtilization.Interfaces(lstrInterfaceDef).Properties(pstrPropertyDef).SetValue(ldblNewTotalTime)
            pobjUtilization.FinishUpdate()
        Else
            Tracing.Warning(SPF.Diagnostics.TracingTypes.MMSServer, "Failed to parse property value for " + pstrPropertyDef + ", UID=" + pobjUtilization.UID)
        End If
    End Sub

    ''' <summary>
    ''' Adds criteria to the shared request query and runs it: MMSUtilization objects with the given
    ''' date ID linked through MMSMachineUtilization to an object with the machine's Name. The match
    ''' is by name, and the first hit is taken if several are found. A Nothing machine or no hit
    ''' returns Nothing, and the caller then creates a new row.
    ''' </summary>
    Private Function GetMachineUtilization(ByVal pobjMachine As IObject, ByVal pstrDateID As String) As IObject
        Dim lobjMachineUtilization As IObject = Nothing
        If pobjMachine IsNot Nothing Then
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSUtilization")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSUtilization", "MMSUtilizationDateID", pstrDateID)
            SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSMachineUtilization", DataAccess.ExpandRelationDirection.Relation1To2, _
                                                                            "IObject~Name~=~" + pobjMachine.Name)
            Dim lobjUtilizationColl As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
            If lobjUtilizationColl.Count > 0 Then
                lobjMachineUtilization = lobjUtilizationColl(0)
            End If
        End If
        Return lobjMachineUtilization
    End Function

    ''' <summary>
    ''' Resolves machines once per instance: execute and login records link to them directly,
    ''' exceptions through their first execute record or else their first login record, idle records
    ''' through their first execute record, and using records from the machine end. Any other class,
    ''' or no parent record, leaves Nothing, which OnEndRecord treats as no machines.
    ''' </summary>
    Private Function GetMachines() As IObjectDictionary
        If mobjMachines Is Nothing Then
            Select Case mobjRecord.ClassDefinitionUID
                Case "MMSExecuteRecord"
                    mobjMachines = mobjRecord.GetEnd1Relationships.GetRels("MMSExecuteMachine").GetEnd2s
                Case "MMSException"
                    Dim lobjExecRecordColl As IObjectDictionary = mobjRecord.GetEnd2Relationships.GetRels("MMSExecuteException").GetEnd1s
                    If lobjExecRecordColl.Count > 0 Then
                        mobjMachines = lobjExecRecordColl(0).GetEnd1Relationships.GetRels("MMSExecuteMachine").GetEnd2s
                    Else
                        Dim lobjLoginRecordColl As IObjectDictionary = mobjRecord.GetEnd2Relationships.GetRels("MMSLoginRecordException").GetEnd1s
                        If lobjLoginRecordColl.Count > 0 Then
                            mobjMachines = lobjLoginRecordColl(0).GetEnd1Relationships.GetRels("MMSLoginRecordMachine").GetEnd2s
                        End If
                    End If
                Case "MMSLoginKindRecord"
                    mobjMachines = mobjRecord.GetEnd1Relationships.GetRels("MMSLoginRecordMachine").GetEnd2s
                Case "MMSExecuteIdleRecord"
                    Dim lobjExecRecordColl As IObjectDictionary = mobjRecord.GetEnd2Relationships.GetRels("MMSExecuteExecuteIdle").GetEnd1s
                    If lobjExecRecordColl.Count > 0 Then
                        mobjMachines = lobjExecRecordColl(0).GetEnd1Relationships.GetRels("MMSExecuteMachine").GetEnd2s
                    End If
                Case "MMSUsingRecord"
                    mobjMachines = mobjRecord.GetEnd2Relationships.GetRels("MMSMachineUsingRecord").GetEnd1s
            End Select
        End If
        Return mobjMachines
    End Function

    ''' <summary>
    ''' Stores the record's total span in minutes on the first routine linked by MMSExecuteProgram,
    ''' so a 90-minute record sets 90. An exception here propagates to OnEndRecord's handler.
    ''' </summary>
    Private Sub OnSetRoutineExecutionTime()
        If mobjRecord IsNot Nothing AndAlso mobjRecord.ClassDefinitionUID = "MMSExecuteRecord" Then
            Dim lobjRoutineColl As IObjectDictionary = mobjRecord.GetEnd1Relationships.GetRels("MMSExecuteProgram").GetEnd2s
            If lobjRoutineColl.Count > 0 Then
                Tracing.Info(SPF.Diagnostics.TracingTypes.MMSServer, "Setting MMSProgramManHour for routine in end execution record, routine name = " + lobjRoutineColl(0).Name)
                Dim lobjTotalTime As TimeSpan = TotalTime()
                ' This transaction is committed here, before OnEndRecord opens the one for
                ' utilization.
                SPFRequestContext.Instance.Transaction.Begin()
                Dim lobjRoutine As IObject = lobjRoutineColl(0)
                lobjRoutine.BeginUpdate()
                lobjRoutine.Interfaces("IMMSProgram").Properties("MMSProgramManHour").SetValue(lobjTotalTime.TotalMinutes)
                lobjRoutine.FinishUpdate()
                SPFRequestContext.Instance.Transaction.Commit()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the same whole-day and split-day rules as OnEndRecordForMachine, with the user's
    ''' utilization rows in place of the machine's.
    ''' </summary>
    Private Sub OnEndRecordForUser(ByVal peMachineRecordType As UtilizationRecordType)
        Dim lobjTotalTime As TimeSpan = TotalTime()

        If lobjTotalTime > TimeSpan.Zero Then
            Dim lstrDateID As String = DateID()

            Dim ldblMaximumHour As Double = MaximumTimeOfTheDay()
            If lobjTotalTime.TotalSeconds > ldblMaximumHour Then
                Dim ldblRemainingTime As Double = lobjTotalTime.TotalSeconds
                Dim lintDay As Integer = 0

                Do
                    Dim lobjUserUtilization As IObject = GetUserUtilization(lstrDateID)
                    Dim ldblTimeInThisRecord As Double
                    If lintDay = 0 Then
                        ldblTimeInThisRecord = ldblMaximumHour
                    Else
                        ldblTimeInThisRecord = Math.Min(mdblMaximumTime, ldblRemainingTime)
                    End If

                    If lobjUserUtilization Is Nothing Then
                        CreateUserUtilization(peMachineRecordType, lstrDateID, ldblTimeInThisRecord)
                    Else
                        UpdateUserUtilization(peMachineRecordType, lobjUserUtilization, ldblTimeInThisRecord)
                    End If

                    ldblRemainingTime = ldblRemainingTime - ldblTimeInThisRecord
                    lintDay = lintDay + 1

                    lstrDateID = NewDateID(lintDay)
                Loop While ldblRemainingTime > 0
            Else
                Dim lobjUserUtilization As IObject = GetUserUtilization(lstrDateID)
                If lobjUserUtilization Is Nothing Then
                    CreateUserUtilization(peMachineRecordType, lstrDateID, lobjTotalTime.TotalSeconds)
                Else
                    UpdateUserUtilization(peMachineRecordType, lobjUserUtilization, lobjTotalTime.TotalSeconds)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' MMSInService records, exceptions and any unlisted class create no user utilization and
    ''' return Nothing.
    ''' </summary>
    Private Function CreateUserUtilization(ByVal peMachineRecordType As UtilizationRecordType, ByVal pstrDateID As String, ByVal pdblTotalTime As Double) As IObject
        Select Case mobjRecord.ClassDefinitionUID
            Case "MMSExecuteRecord"
                Return OnCreateUserUtilization(pstrDateID, "TotalUserExecuteTime", pdblTotalTime)
            Case "MMSLoginKindRecord"
                Return OnCreateUserUtilization(pstrDateID, "TotalUserLoginTime", pdblTotalTime)
            Case "MMSInService"
                ' Note : Do not update or create utilization record for MMSInService. If there is no end date for MMSInService, user still using
                '            MMSInService. So the service time changes. MMSInService does not have end date.
            Case "MMSUsingRecord"
                Return OnCreateUserUtilization(pstrDateID, "TotalUserUsingTime", pdblTotalTime)
        End Select
        Return Nothing
    End Function

    Private Function OnCreateUserUtilization(ByVal pstrDateID As String, ByVal pstrPropertyDef As String, ByVal pdblTotalTime As Double) As IObject
        ' Always a fresh container, unlike the machine path, which uses the factory's container.
        Dim lobjContainer As New ContainerDictionary()

        Dim lstrMMSUserUtilizationDateID As String = pstrDateID
        Dim lobjUserUtilization As IObject = lobjContainer.CreateObject("MMSUserUtilization", "", "", "", Guid.NewGuid().ToString())
        lobjUserUtilization.Interfaces("IMMSUserUtilization").Properties("MMSUserUtilizationDateID").SetValue(lstrMMSUserUtilizationDateID)
        lobjUserUtilization.Interfaces("IMMSUserUtilization").Properties(pstrPropertyDef).SetValue(pdblTotalTime)
        If pstrPropertyDef <> "TotalUserExecuteTime" Then
            lobjUserUtilization.Interfaces("IMMSUserUtilization").Properties("TotalUserExecuteTime").SetValue("0")
        End If
        If pstrPropertyDef <> "TotalUserLoginTime" Then
            lobjUserUtilization.Interfaces("IMMSUserUtilization").Properties("TotalUserLoginTime").SetValue("0")
        End If
        If pstrPropertyDef <> "TotalUserUsingTime" Then
            lobjUserUtilization.Interfaces("IMMSUserUtilization").Properties("TotalUserUsingTime").SetValue("0")
        End If
        lobjUserUtilization.GetClassDefinition().FinishCreate(lobjUserUtilization)

        ' Ensures mobjUser is resolved; with no user the object is still created but has no
        ' relation, so GetUserUtilization cannot find it later.
        GetUser()
        If mobjUser IsNot Nothing Then
            Dim lUserUtilizationRel As IObject = lobjContainer.CreateRelation("MMSUserUserUtilization", GetUser(), lobjUserUtilization)
            lUserUtilizationRel.GetClassDefinition.FinishCreate(lUserUtilizationRel)
        End If

        Return lobjUserUtilization
    End Function

    ''' <summary>
    ''' Uses the same class-to-counter mapping as CreateUserUtilization; MMSInService and any
    ''' unlisted class leave the row unchanged.
    ''' </summary>
    Private Sub UpdateUserUtilization(ByVal peMachineRecordType As UtilizationRecordType, ByVal pobjUserUtilization As IObject, ByVal pdblTotalNewTime As Double)
        Select Case mobjRecord.ClassDefinitionUID
            Case "MMSExecuteRecord"
                OnUpdateUserUtilization(pobjUserUtilization, "TotalUserExecuteTime", pdblTotalNewTime)
            Case "MMSLoginKindRecord"
                OnUpdateUserUtilization(pobjUserUtilization, "TotalUserLoginTime", pdblTotalNewTime)
            Case "MMSInService"
                ' do not update utilization if there is no end user time for mmsinservice
            Case "MMSUsingRecord"
                OnUpdateUserUtilization(pobjUserUtilization, "TotalUserUsingTime", pdblTotalNewTime)
        End Select
    End Sub

    ''' <summary>
    ''' Same add-and-cap rule as OnUpdateMachineUtilization, so no user counter is stored above
    ''' 86400.
    ''' </summary>
    Private Sub OnUpdateUserUtilization(ByVal pobjUserUtilization As IObject, ByVal pstrPropertyDef As String, ByVal pldblTotalNewTime As Double)
        Dim ldblTotalTime As Double
        If Double.TryParse(pobjUserUtilization.Interfaces("IMMSUserUtilization").Properties(pstrPropertyDef).ToDisplayValue(), ldblTotalTime) Then
            Dim ldblNewTotalTime As Double = ldblTotalTime + pldblTotalNewTime
            If ldblNewTotalTime > mdblMaximumTime Then
                ldblNewTotalTime = mdblMaximumTime
            End If
            pobjUserUtilization.BeginUpdate()
            pobjUserUtilization.Interfaces("IMMSUserUtilization").Properties(pstrPropertyDef).SetValue(ldblNewTotalTime)
            pobjUserUtilization.FinishUpdate()
        Else
            Tracing.Warning(SPF.Diagnostics.TracingTypes.MMSServer, "Failed to parse value for property" + pstrPropertyDef + ", UID=" + pobjUserUtilization.UID)
        End If
    End Sub

    ''' <summary>
    ''' Resolves the user once per instance: login records link to it directly, while execute and
    ''' using records go through their first login record to its first user. Any other class leaves
    ''' Nothing.
    ''' </summary>
    Private Function GetUser() As IObject
        If mobjUser Is Nothing Then
            Select Case mobjRecord.ClassDefinitionUID
                Case "MMSExecuteRecord"
                    Dim lobjLoginRecordColl As IObjectDictionary = mobjRecord.GetEnd2Relationships.GetRels("MMSLoginRecordExecuteRecord").GetEnd1s
                    If lobjLoginRecordColl IsNot Nothing AndAlso lobjLoginRecordColl.Count > 0 Then
                        Dim lobjUserColl As IObjectDictionary = lobjLoginRecordColl(0).GetEnd1Relationships.GetRels("MMSLoginRecordUser").GetEnd2s
                        If lobjUserColl IsNot Nothing AndAlso lobjUserColl.Count > 0 Then
                            mobjUser = lobjUserColl(0)
                        End If
                    End If
                Case "MMSLoginKindRecord"
                    Dim lobjUserColl As IObjectDictionary = mobjRecord.GetEnd1Relationships.GetRels("MMSLoginRecordUser").GetEnd2s
                    If lobjUserColl IsNot Nothing AndAlso lobjUserColl.Count > 0 Then
                        mobjUser = lobjUserColl(0)
                    End If
                Case "MMSUsingRecord"
                    Dim lLoginRecordsColl As IObjectDictionary = mobjRecord.GetEnd2Relationships.GetRels("MMSLoginUsingRecord").GetEnd1s()
                    If lLoginRecordsColl IsNot Nothing AndAlso lLoginRecordsColl.Count > 0 Then
                        Dim lobjUserColl As IObjectDictionary = lLoginRecordsColl(0).GetEnd1Relationships.GetRels("MMSLoginRecordUser").GetEnd2s
                        If lobjUserColl IsNot Nothing AndAlso lobjUserColl.Count > 0 Then
                            mobjUser = lobjUserColl(0)
                        End If
                    End If
            End Select
        End If
        Return mobjUser
    End Function

    ''' <summary>
    ''' Same query shape as GetMachineUtilization: MMSUserUtilization rows with the date ID, linked
    ''' through MMSUserUserUtilization to an object with the user's Name, taking the first hit. With
    ''' no user it returns Nothing without querying.
    ''' </summary>
    Private Function GetUserUtilization(ByVal pstrDateID As String) As IObject
        Dim lObjUserUtilization As IObject = Nothing
        If GetUser() IsNot Nothing Then
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSUserUtilization")
            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IMMSUserUtilization", "MMSUserUtilizationDateID", pstrDateID)
            SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSUserUserUtilization", DataAccess.ExpandRelationDirection.Relation1To2, _
                                                                            "IObject~Name~=~" + mobjUser.Name)
            Dim lUserUtilizationColl As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
            If lUserUtilizationColl.Count > 0 Then
                lObjUserUtilization = lUserUtilizationColl(0)
            End If
        End If
        Return lObjUserUtilization
    End Function

    ''' <summary>
    ''' Each record class keeps its start time in its own property; an unlisted class yields
    ''' Nothing, which makes TotalTime zero and so writes no utilization.
    ''' </summary>
    Private Function GetStartime() As DateTimeType
        Dim lobjProperty As IProperty = Nothing
        Select Case mobjRecord.ClassDefinitionUID
            Case "MMSExecuteRecord"
                lobjProperty = mobjRecord.Interfaces("IMMSExecuteRecord").Properties("MMSExecuteRecordStartTime")
            Case "MMSException"
                lobjProperty = mobjRecord.Interfaces("IMMSException").Properties("MMSExceptionStartTime")
            Case "MMSLoginKindRecord"
                lobjProperty = mobjRecord.Interfaces("IMMSLoginKindRecord").Properties("MMSLoginKindRecordStartTime")
            Case "MMSExecuteIdleRecord"
                lobjProperty = mobjRecord.Interfaces("IMMSExecuteIdleRecord").Properties("MMSExecuteIdleStartTime")
            Case "MMSUsingRecord"
                lobjProperty = mobjRecord.Interfaces("IMMSUsingRecord").Properties("MMSUsingStartTime")
        End Select
        Return GetDateTimeValue(lobjProperty)
    End Function

    ''' <summary>
    ''' Casts the property value to DateTimeType; a Nothing property gives Nothing.
    ''' </summary>
    Private Function GetDateTimeValue(ByVal pobjProperty As IProperty) As DateTimeType
        If pobjProperty IsNot Nothing Then
            Return CType(pobjProperty.Value, DateTimeType)
        Else
            Return Nothing
        End If
    End Function
End Class
End Namespace
