' Turns MMS exception and using records, read from XML nodes, into schema objects and
' relationships in a container, and keeps the related LinkedIn object's state in step with them.
' OnProcessExceptionRecordNode checks one exception node and decides whether it starts or ends an
' exception. It resolves the execute, login or exception record and a machine, opens a
' transaction, and hands off to OnStartExecuteError, OnStartGeneralError or OnEndErrorRecord. It
' commits on success and rolls back on any failure. The start methods create an MMSException with
' an empty end time and push the LinkedIn into a fixed state carrying the fault text, while the
' end method stamps the end time and restores a state taken from LinkedIn history.
' OnProcessDiagnosticData, OnProcessDiagnosticDataErrPosLogs and OnStartUsingRecord copy
' diagnostic attributes and using data onto new objects.
Imports System.Xml
Imports SPF.Server.Schema.Model
Imports SPF.Diagnostics
Imports SPF.Common
Imports SPF.Server.Query
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Definition
Imports SPF.Server.Connection
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Persistence
Imports SPF.Server.QueryClasses
Imports SPF.SPFDate
Namespace Utilities
  Partial Public Class MMSDataLoadingUtilities
#Region "Read MMS data from xml and create objects"

    ''' <summary>
    ''' Processes one exception record node in its own transaction. pobjMachines is optional: when
    ''' it is Nothing or empty, the machine is found through relationships of the resolved record,
    ''' and only its first entry is used either way. Every validation failure is traced and thrown
    ''' before any transaction begins. Failures after Transaction.Begin are rolled back in the Catch
    ''' and rethrown, so the caller always sees the exception.
    ''' </summary>
    Private Sub OnProcessExceptionRecordNode( _
                ByVal pobjMMSDataContainer As ContainerDictionary, _
                ByVal pnodExceptionRecordNode As XmlNode, _
                ByVal pobjMachines As IObjectDictionary)
      Dim strStartExceptionTime As String = String.Empty
      Dim strEndExceptionTime As String = String.Empty
      Dim strUID As String = String.Empty
      Dim strFaultDescription As String = String.Empty
      Dim nodException As XmlNode = Nothing
      Dim objMMSException As IObject = Nothing
      Try
        Dim strGUID As String = String.Empty
        ' The GUID child is mandatory, and its Value attribute has two uses: it becomes the UID of
        ' the new MMSException on a start record, and it is the lookup key of the existing
        ' MMSException on an end record. If the GUID element lacks a Value attribute, GetNamedItem
        ' returns Nothing and reading Value throws, which the Catch rethrows.
        nodException = pnodExceptionRecordNode.SelectSingleNode("GUID")
        If nodException IsNot Nothing Then
          strGUID = nodException.Attributes.GetNamedItem("Value").Value
        End If
        If String.IsNullOrEmpty(strGUID) Then
          Dim objExcept As New System.Exception("GUID value is required but is not given for Error record.")
          Tracing.Error(TracingTypes.Application, objExcept)
          Throw objExcept
        End If

        ' A StartRecord element must carry both Time and Description attributes. The description
        ' is trimmed before it is stored as the exception content and the LinkedIn exception text.
        nodException = pnodExceptionRecordNode.SelectSingleNode("StartRecord")
        If nodException IsNot Nothing Then
          strStartExceptionTime = nodException.Attributes.GetNamedItem("Time").Value
          strFaultDescription = nodException.Attributes.GetNamedItem("Description").Value
          strFaultDescription = strFaultDescription.Trim
        End If

        ' An EndRecord only contributes its Time attribute; the description of the exception was
        ' already stored when the start record was processed.
        nodException = pnodExceptionRecordNode.SelectSingleNode("EndRecord")
        If nodException IsNot Nothing Then
          strEndExceptionTime = nodException.Attributes.GetNamedItem("Time").Value
        End If

        ' Exactly one of the two times may be non-empty: this check rejects a node with neither,
        ' and the next rejects a node with both. Because of this, the start and end branches below
        ' are mutually exclusive, and one of them always runs.
        If String.IsNullOrEmpty(strStartExceptionTime) _
        AndAlso String.IsNullOrEmpty(strEndExceptionTime) Then
          Dim objExcept As New System.Exception("Unable to find exception information in MMS Data XML file.")
          Tracing.Error(TracingTypes.Application, objExcept)
          Throw objExcept
        End If

        ' For example, a node carrying StartRecord Time="T1" and EndRecord Time="T2" is rejected
        ' here, because the code cannot tell whether it opens or closes an exception.
        If (Not String.IsNullOrEmpty(strStartExceptionTime)) _
        AndAlso (Not String.IsNullOrEmpty(strEndExceptionTime)) Then
          Dim objExcept As New System.Exception("Both start record and end record are given for error record, therefore not sure this is a start record or end record.")
          Tracing.Error(TracingTypes.Application, objExcept)
          Throw objExcept
        End If

        ' A start record must name its parent through a Login GUID, an Execute GUID, or both. As
        ' in the GUID case above, an element present without its GUID attribute throws when Value
        ' is read.
        If Not String.IsNullOrEmpty(strStartExceptionTime) Then
          'Start exception record
          Dim strLoginUID As String = ""
          nodException = pnodExceptionRecordNode.SelectSingleNode("Login")
          If nodException IsNot Nothing Then
            strLoginUID = nodException.Attributes.GetNamedItem("GUID").Value
          End If
          Dim strExecuteUID As String = String.Empty
          nodException = pnodExceptionRecordNode.SelectSingleNode("Execute")
          If nodException IsNot Nothing Then
            strExecuteUID = nodException.Attributes.GetNamedItem("GUID").Value
          End If
          ' Both parent identifiers empty means there is nothing to attach the new exception to,
          ' so the node is refused before any lookup or transaction.
          If String.IsNullOrEmpty(strLoginUID) AndAlso String.IsNullOrEmpty(strExecuteUID) Then
            Dim objExcept As New System.Exception("Neither Login UID, nor Execute UID is given for Error record.")
            Tracing.Error(TracingTypes.Application, objExcept)
            Throw objExcept
          End If
          'Find MMS Machine for Execute or Login record, and start new error record,
          'and set Execute record or login record as Parent object for this new error record.

          If Not String.IsNullOrEmpty(strExecuteUID) Then
            'Find the Execute record object using strExecuteUID
            Dim objExecuteRecord As IObject = Nothing
            ' When both identifiers are given, the Execute GUID takes precedence and the Login
            ' GUID is ignored. Only the first result of RunByUID is used, and it must be of class
            ' MMSExecuteRecord; anything else is traced and thrown.
            Dim lstExecuteRecords As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(strExecuteUID)
            If lstExecuteRecords.Count = 0 Then
              Dim objExcept As New System.Exception("Can't find Machine execute Record with UID=" & strExecuteUID)
              Tracing.Error(TracingTypes.Application, objExcept)
              Throw objExcept
            End If
            objExecuteRecord = lstExecuteRecords(0)
            If objExecuteRecord.ClassDefinitionUID <> "MMSExecuteRecord" Then
              Dim objExcept As New System.Exception("The UID given is not for MMSExecuteRecord. UID=" & strExecuteUID & " ClassDefUID=" & objExecuteRecord.ClassDefinitionUID)
              Tracing.Error(TracingTypes.Application, objExcept)
              Throw objExcept
            End If
            'Find MMS Machine for the Execute record
            Dim lstMMSMachines As IObjectDictionary = pobjMachines
            ' Machines supplied by the caller win. Otherwise the machines are reached by following
            ' MMSExecuteMachine relationships from the execute record at end 1 to the machines at
            ' end 2.
            If lstMMSMachines Is Nothing OrElse lstMMSMachines.Count = 0 Then
              lstMMSMachines = objExecuteRecord.GetEnd1Relationships.GetRels("MMSExecuteMachine").GetEnd2s()
            End If
            If lstMMSMachines Is Nothing OrElse lstMMSMachines.Count = 0 Then
              Throw New System.Exception("Unable to find one or more valid MMS Machines for execute record using UID=" & strGUID)
            End If
            ' The parent record's creation user is handed to OnSetCreationUser before the
            ' transaction begins and before any object is created for this node.
            OnSetCreationUser(objExecuteRecord.CreationUser)
            ' The transaction is opened only after every lookup and check has passed, so a
            ' rejected node leaves no transaction open for the Catch to roll back.
            SPFRequestContext.Instance.Transaction.Begin()
            ' Only the first machine of the list is passed on, even when several machines are
            ' found or supplied.
            OnStartExecuteError(pobjMMSDataContainer, lstMMSMachines(0), strStartExceptionTime, strGUID, strFaultDescription, objExecuteRecord)


          ElseIf Not String.IsNullOrEmpty(strLoginUID) Then
            'Find the login record object using strLoginUID
            Dim objLoginRecord As IObject = Nothing
            ' This is the login path, used only when no Execute GUID was given. The first RunByUID
            ' result must be of class MMSLoginKindRecord.
            Dim lstMMSLoginRecords As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(strLoginUID)
            If lstMMSLoginRecords.Count = 0 Then
              Dim objExcept As New System.Exception("Cann't find Machine login record with UID=" & strLoginUID)
              Tracing.Error(TracingTypes.Application, objExcept)
              Throw objExcept
            End If
            objLoginRecord = lstMMSLoginRecords(0)
            If objLoginRecord.ClassDefinitionUID <> "MMSLoginKindRecord" Then
              Dim objExcept As New System.Exception("The UID given is not for MMSLoginKindRecord. UID=" & strLoginUID & " ClassDefUID=" & objLoginRecord.ClassDefinitionUID)
              Tracing.Error(TracingTypes.Application, objExcept)
              Throw objExcept
            End If
            'Find MMS Machine for the login record.
            Dim lstMMSMachines As IObjectDictionary = pobjMachines
            If lstMMSMachines Is Nothing OrElse lstMMSMachines.Count = 0 Then
              ' Without caller-supplied machines, the machines are found through
              ' MMSLoginRecordMachine relationships from the login record at end 1 to the machines
              ' at end 2.
              lstMMSMachines = objLoginRecord.GetEnd1Relationships.GetRels("MMSLoginRecordMachine").GetEnd2s()
            End If
            If lstMMSMachines Is Nothing OrElse lstMMSMachines.Count = 0 Then
              Throw New System.Exception("Unable to find one or more valid MMS Machines for login record using UID=" & strGUID)
            End If
            OnSetCreationUser(objLoginRecord.CreationUser)
            SPFRequestContext.Instance.Transaction.Begin()
            ' The LinkedIn argument is passed as Nothing, so OnStartGeneralError looks the
            ' LinkedIn up from the login record itself.
            OnStartGeneralError(pobjMMSDataContainer, lstMMSMachines(0), strStartExceptionTime, strGUID, strFaultDescription, objLoginRecord, Nothing)
          End If

        ElseIf Not String.IsNullOrEmpty(strEndExceptionTime) Then
          'End exception record
          Dim objExceptionRecord As IObject = Nothing
          ' For an end record, the node's GUID is the UID of an MMSException that an earlier start
          ' record created. That exception must exist and must be of class MMSException.
          Dim lstMMSExceptions As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUID(strGUID)
          If lstMMSExceptions.Count = 0 Then
            Dim objExcept As New System.Exception("Cann't find Machine exception Record with UID=" & strGUID)
            Tracing.Error(TracingTypes.Application, objExcept)
            Throw objExcept
          End If
          objExceptionRecord = lstMMSExceptions(0)
          If objExceptionRecord.ClassDefinitionUID <> "MMSException" Then
            Dim objExcept As New System.Exception("The UID given is not for MMSException. UID=" & strGUID & " ClassDefUID=" & objExceptionRecord.ClassDefinitionUID)
            Tracing.Error(TracingTypes.Application, objExcept)
            Throw objExcept
          End If
          'Find the Machine which has MMSLoginRecordMachine relationship with Login record
          'which has MMSLoginRecordException relationship with this exception record.
          Dim lstMMSMachines As IObjectDictionary = pobjMachines
          If lstMMSMachines Is Nothing OrElse lstMMSMachines.Count = 0 Then
            ' The machine is found in two hops. First, the login records at end 1 of
            ' MMSLoginRecordException relationships on this exception; then, from the first of
            ' those, the machines at end 2 of MMSLoginRecordMachine. OnStartExecuteError links its
            ' exception only through MMSExecuteException. For such an exception this path finds a
            ' machine only if an MMSLoginRecordException relationship also exists, so pobjMachines
            ' is needed otherwise.
            Dim lstMMSLoginRecords As IObjectDictionary = objExceptionRecord.GetEnd2Relationships.GetRels("MMSLoginRecordException").GetEnd1s
            If lstMMSLoginRecords.Count > 0 Then
              lstMMSMachines = lstMMSLoginRecords(0).GetEnd1Relationships.GetRels("MMSLoginRecordMachine").GetEnd2s()
            End If
          End If
          If lstMMSMachines Is Nothing OrElse lstMMSMachines.Count = 0 Then
            Throw New System.Exception("Can not find one or more valid machines for end exception record.")
          End If
          OnSetCreationUser(objExceptionRecord.CreationUser)
          SPFRequestContext.Instance.Transaction.Begin()
          ' The LinkedIn argument is passed as Nothing, so OnEndErrorRecord derives it from the
          ' exception's login record.
          OnEndErrorRecord(strEndExceptionTime, objExceptionRecord, lstMMSMachines(0), Nothing)
        End If

        ' Every branch that reaches this point has called Begin, so the check only guards against
        ' a branch that opened no transaction.
        If SPFRequestContext.Instance.Transaction.InTransaction Then
          SPFRequestContext.Instance.Transaction.Commit()
        End If

      Catch ex As System.Exception
        ' Rolling back undoes the objects, relationships and LinkedIn updates made by the helper
        ' methods. Throwing again passes the failure on to the caller instead of swallowing it.
        If SPFRequestContext.Instance.Transaction.InTransaction Then
          SPFRequestContext.Instance.Transaction.Rollback()
        End If
        Throw ex
      Finally

      End Try
    End Sub

    ''' <summary>
    ''' Creates an MMSException under an execute record. Its name is the raw start text prefixed
    ''' with "Fault-": a start time written as T gives the name Fault-T. Its UID is the node GUID,
    ''' which the matching end record later uses to find it.
    ''' </summary>
    Private Sub OnStartExecuteError( _
                ByVal pobjMMSDataContainer As ContainerDictionary, _
                ByVal pobjMMSMachine As IObject, _
                ByVal pstrStartExceptionTime As String, _
                ByVal pstrUID As String, _
                ByVal pstrExceptionContent As String, _
                ByVal pobjExecuteRecord As IObject)
      Dim strExceptionRecordName As String = "Fault" & "-" & pstrStartExceptionTime
      Dim objMMSException As IObject = pobjMMSDataContainer.CreateObject("MMSException", _
                                                                      strExceptionRecordName, _
                                                                      "", _
                                                                      "", _
                                                                      pstrUID)
      ' The stored start time is normalised through SPFDate.CreateServer and ToServerString, while
      ' the object name keeps the text exactly as it came from the XML.
      Dim strStartTime As String = SPFDate.CreateServer(pstrStartExceptionTime).ToServerString
      objMMSException.Interfaces.Item("IMMSException").Properties.Item("MMSExceptionStartTime").SetValue(strStartTime)
      objMMSException.Interfaces.Item("IMMSException").Properties.Item("MMSExceptionContent").SetValue(pstrExceptionContent)
      ' The end time is written as the server string of an empty date. OnEndErrorRecord replaces
      ' it only while RecordHasEndingTime reports no ending time for the record.
      Dim strEndTime As String = SPFDate.CreateServer("").ToServerString
      objMMSException.Interfaces.Item("IMMSException").Properties.Item("MMSExceptionEndTime").SetValue(strEndTime)
      ' All properties are set before FinishCreate, and the MMSExecuteException relationship is
      ' created only after the exception object is finished.
      objMMSException.GetClassDefinition.FinishCreate(objMMSException)
      'Create relation from machine execute record with machine exception record
      Dim objExecuteException As IObject = pobjMMSDataContainer.CreateRelation("MMSExecuteException", pobjExecuteRecord, objMMSException)
      objExecuteException.GetClassDefinition.FinishCreate(objExecuteException)
      'Check LinkedIn relationship
      Dim objLoginKindRecord As IObject = MMSCommonUtilities.GetLoginKindRecordFromExecuteRecord(pobjExecuteRecord)
      Dim objMMSLinkedIn As IObject = MMSCommonUtilities.GetLinkedInForLogin(objLoginKindRecord)
      If objMMSLinkedIn IsNot Nothing Then
        objMMSLinkedIn.BeginUpdate()
        ' The state value written here is the same one OnStartGeneralError writes. The history
        ' scan in OnEndErrorRecord compares against this value when it chooses the state to
        ' restore.
        objMMSLinkedIn.Interfaces.Item("IMMSLinkedIn").Properties.Item("MMSLinkedInMPState").SetValue("{2D66CC26-AF69-4C15-ADA5-3A8EA6FD69BF}")
        objMMSLinkedIn.Interfaces.Item("IMMSLinkedIn").Properties.Item("MMSLinkedInException").SetValue(pstrExceptionContent)
        objMMSLinkedIn.FinishUpdate()
      End If
    End Sub

    ''' <summary>
    ''' Creates an MMSException exactly as OnStartExecuteError does, but attaches it to a login kind
    ''' record through MMSLoginRecordException. It also accepts a LinkedIn chosen by the caller;
    ''' when that is Nothing, the LinkedIn is looked up from the login record.
    ''' </summary>
    Private Sub OnStartGeneralError( _
                ByVal pobjMMSDataContainer As ContainerDictionary, _
                ByVal pobjMMSMachine As IObject, _
                ByVal pstrStartExceptionTime As String, _
                ByVal pstrUID As String, _
                ByVal pstrFaultDescription As String, _
                ByVal pobjLoginKindRecord As IObject, _
                ByVal pobjLinkedIn As IObject)
      Dim strExceptionRecordName As String = "Fault" & "-" & pstrStartExceptionTime
      Dim objMMSException As IObject = pobjMMSDataContainer.CreateObject("MMSException", _
                                                                      strExceptionRecordName, _
                                                                      "", _
                                                                      "", _
                                                                      pstrUID)
      Dim strStartTime As String = SPFDate.CreateServer(pstrStartExceptionTime).ToServerString
      objMMSException.Interfaces.Item("IMMSException").Properties.Item("MMSExceptionStartTime").SetValue(strStartTime)
      objMMSException.Interfaces.Item("IMMSException").Properties.Item("MMSExceptionContent").SetValue(pstrFaultDescription)
      Dim strEndTime As String = SPFDate.CreateServer("").ToServerString
      objMMSException.Interfaces.Item("IMMSException").Properties.Item("MMSExceptionEndTime").SetValue(strEndTime)
      objMMSException.GetClassDefinition.FinishCreate(objMMSException)
      ' With no login record, the exception is created without a parent relationship. The LinkedIn
      ' lookup below is then passed Nothing, unless pobjLinkedIn was given.
      If pobjLoginKindRecord IsNot Nothing Then
        Dim objLoginException As IObject = pobjMMSDataContainer.CreateRelation("MMSLoginRecordException", pobjLoginKindRecord, objMMSException)
        objLoginException.GetClassDefinition.FinishCreate(objLoginException)
      End If

      ' A LinkedIn supplied by the caller takes precedence over the lookup through the login
      ' record.
      Dim objMMSLinkedIn As IObject = pobjLinkedIn
      If objMMSLinkedIn Is Nothing Then
        objMMSLinkedIn = MMSCommonUtilities.GetLinkedInForLogin(pobjLoginKindRecord)
      End If
      If objMMSLinkedIn IsNot Nothing Then
        objMMSLinkedIn.BeginUpdate()
        ' The fixed state value and the fault description are written together, so the LinkedIn
        ' shows the open fault until OnEndErrorRecord clears the text.
        objMMSLinkedIn.Interfaces.Item("IMMSLinkedIn").Properties.Item("MMSLinkedInMPState").SetValue("{2D66CC26-AF69-4C15-ADA5-3A8EA6FD69BF}")
        objMMSLinkedIn.Interfaces.Item("IMMSLinkedIn").Properties.Item("MMSLinkedInException").SetValue(pstrFaultDescription)
        objMMSLinkedIn.FinishUpdate()
      End If
    End Sub

    ''' <summary>
    ''' Closes an exception opened by one of the start methods. It stamps the end time once, then
    ''' restores the LinkedIn state chosen from its history and clears the LinkedIn exception text.
    ''' pobjLinkedIn, when given, replaces the lookup through the exception's login record.
    ''' </summary>
    Private Sub OnEndErrorRecord(ByVal pstrEndExceptionTime As String, _
                                 ByVal pobjMMSException As IObject, _
                                 ByVal pobjMMSMachine As IObject, _
                                 ByVal pobjLinkedIn As IObject)
      ' The end time is converted before the null check, so a bad time text fails even when
      ' pobjMMSException is Nothing.
      Dim strEndTime As String = SPFDate.CreateServer(pstrEndExceptionTime).ToServerString
      ' The end time is written only if none is recorded yet. A repeated end record for the same
      ' exception keeps the first end time but still resets the LinkedIn below.
      If pobjMMSException IsNot Nothing _
      AndAlso Not MMSCommonUtilities.RecordHasEndingTime(pobjMMSException) Then
        pobjMMSException.BeginUpdate()
        pobjMMSException.Interfaces.Item("IMMSException").Properties.Item("MMSExceptionEndTime").SetValue(strEndTime)
        pobjMMSException.FinishUpdate()
      End If
      'Check old LinkedIn status
      Dim objLoginKindRecord As IObject = MMSCommonUtilities.GetLoginKindRecordFromException(pobjMMSException)
      Dim objMMSLinkedIn As IObject = pobjLinkedIn
      If objMMSLinkedIn Is Nothing Then
        objMMSLinkedIn = MMSCommonUtilities.GetLinkedInForLogin(objLoginKindRecord)
      End If
      If objMMSLinkedIn IsNot Nothing Then
        Dim objQMgr As New GeneralQuery
        ' This is a history view of the same LinkedIn, fetched by OBID. Its MMSLinkedInMPState
        ' property holds several PropertyValues, whereas the live object holds one.
        Dim objLinkedInHistObject As IObject = objQMgr.GetObjHistoryByOBID(objMMSLinkedIn.OBID)
        ' This default survives when there is no history object, no MPState property in it, or
        ' fewer than two recorded values.
        Dim strLastMPState As String = "{EBF0419E-36A5-47F9-972D-7B0AC4864566}" 'Error Cleared
        If objLinkedInHistObject IsNot Nothing _
        AndAlso objLinkedInHistObject.Interfaces.Item("IMMSLinkedIn").Properties.Item("MMSLinkedInMPState") IsNot Nothing _
        AndAlso objLinkedInHistObject.Interfaces.Item("IMMSLinkedIn").Properties.Item("MMSLinkedInMPState").PropertyValues.Count() > 1 Then
          Dim intPVCounter As Integer = 0
          ' The first value is always taken and never tested. From the second value on, the loop
          ' stops at the first value that differs from the start-error state. For example, with
          ' values A, S, S, B, C, where S is that state, the result is B. With A, S, S, the result
          ' is the last S, because nothing differs.
          For Each objPV As PropertyValue In objLinkedInHistObject.Interfaces.Item("IMMSLinkedIn").Properties.Item("MMSLinkedInMPState").PropertyValues
            strLastMPState = objPV.Value.ToString
            If intPVCounter > 0 Then
              If strLastMPState <> "{2D66CC26-AF69-4C15-ADA5-3A8EA6FD69BF}" Then
                Exit For
              End If
            End If
            intPVCounter = intPVCounter + 1
          Next
          ' The chosen state is traced only when the history branch ran; the default case is not
          ' logged.
          Tracing.Info(TracingTypes.Application, "Last LinkedIn status from Historical Data: " & strLastMPState & " for " & objMMSLinkedIn.Name)
        End If
        ' The live LinkedIn receives the chosen state, and its exception text is emptied, undoing
        ' what the start methods wrote.
        objMMSLinkedIn.BeginUpdate()
        objMMSLinkedIn.Interfaces.Item("IMMSLinkedIn").Properties.Item("MMSLinkedInMPState").SetValue(strLastMPState)
        objMMSLinkedIn.Interfaces.Item("IMMSLinkedIn").Properties.Item("MMSLinkedInException").SetValue("")
        objMMSLinkedIn.FinishUpdate()
      End If
    End Sub

    ''' <summary>
    ''' Copies the optional ERRDIAGN block of an exception node onto pobjException through its
    ''' IMMSErrDiagn interface, and returns the same object. The caller must hand over an object
    ''' whose creation is not yet finished, because FinishCreate is called on it exactly once, on
    ''' both branches. ERRPOSLOG children become MMSErrPosLog objects related to the exception.
    ''' </summary>
    Private Function OnProcessDiagnosticData(ByVal pobjMMSDataContainer As ContainerDictionary, _
                                             ByVal pnodException As XmlNode, _
                                             ByVal pobjException As IObject) As IObject
      Dim nodErrDiagn As XmlNode = pnodException.SelectSingleNode("ERRDIAGN")
      Dim objAttr As XmlNode = Nothing
      If nodErrDiagn IsNot Nothing Then
        Dim nodErroDiagnAttr As XmlNode = Nothing
        ' Every attribute is optional. A missing one leaves its property untouched, and present
        ' values are stored as raw strings with no parsing or conversion.
        nodErroDiagnAttr = nodErrDiagn.Attributes.GetNamedItem("MODULE")
        If nodErroDiagnAttr IsNot Nothing Then
          pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnMODULE").SetValue(nodErroDiagnAttr.Value)
        End If
        nodErroDiagnAttr = nodErrDiagn.Attributes.GetNamedItem("ERRCOD")
        If nodErroDiagnAttr IsNot Nothing Then
          pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnERRCOD").SetValue(nodErroDiagnAttr.Value)
        End If
        nodErroDiagnAttr = nodErrDiagn.Attributes.GetNamedItem("LABEL")
        If nodErroDiagnAttr IsNot Nothing Then
          pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnLABEL").SetValue(nodErroDiagnAttr.Value)
        End If
        nodErroDiagnAttr = nodErrDiagn.Attributes.GetNamedItem("SETTIME")
        If nodErroDiagnAttr IsNot Nothing Then
          pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnSETTIME").SetValue(nodErroDiagnAttr.Value)
        End If
        nodErroDiagnAttr = nodErrDiagn.Attributes.GetNamedItem("RESTIME")
        If nodErroDiagnAttr IsNot Nothing Then
          pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnRESTIME").SetValue(nodErroDiagnAttr.Value)
        End If
        nodErroDiagnAttr = nodErrDiagn.Attributes.GetNamedItem("CURRCOM")
        If nodErroDiagnAttr IsNot Nothing Then
          pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnCURRCOM").SetValue(nodErroDiagnAttr.Value)
        End If
        nodErroDiagnAttr = nodErrDiagn.Attributes.GetNamedItem("ERRTYP")
        If nodErroDiagnAttr IsNot Nothing Then
          pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnERRTYP").SetValue(nodErroDiagnAttr.Value)
        End If
        nodErroDiagnAttr = nodErrDiagn.Attributes.GetNamedItem("MANAUTO")
        If nodErroDiagnAttr IsNot Nothing Then
          pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnMANAUTO").SetValue(nodErroDiagnAttr.Value)
        End If
        nodErroDiagnAttr = nodErrDiagn.Attributes.GetNamedItem("JOGCNC")
        If nodErroDiagnAttr IsNot Nothing Then
          pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnJOGCNC").SetValue(nodErroDiagnAttr.Value)
        End If
        nodErroDiagnAttr = nodErrDiagn.Attributes.GetNamedItem("PRCHNG")
        If nodErroDiagnAttr IsNot Nothing Then
          pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnPRCHNG").SetValue(nodErroDiagnAttr.Value)
        End If
        nodErroDiagnAttr = nodErrDiagn.Attributes.GetNamedItem("SAFEBARR")
        If nodErroDiagnAttr IsNot Nothing Then
          pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnSAFEBARR").SetValue(nodErroDiagnAttr.Value)
        End If
        nodErroDiagnAttr = nodErrDiagn.Attributes.GetNamedItem("PRBSTAT")
        If nodErroDiagnAttr IsNot Nothing Then
          pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnPRBSTAT").SetValue(nodErroDiagnAttr.Value)
        End If
        nodErroDiagnAttr = nodErrDiagn.Attributes.GetNamedItem("INPUTSTR")
        If nodErroDiagnAttr IsNot Nothing Then
          pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnINPUTSTR").SetValue(nodErroDiagnAttr.Value)
        End If
        ' ERRPOS carries the error position: the axes X, Y, Z, W, A and B, plus I, J and K. Each
        ' present axis maps to the property of the same suffix, and a missing ERRPOS element skips
        ' all nine.
        Dim nodErrPos As XmlNode = nodErrDiagn.SelectSingleNode("ERRPOS")
        If nodErrPos IsNot Nothing Then
          objAttr = nodErrPos.Attributes.GetNamedItem("X")
          If objAttr IsNot Nothing Then
            pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnErrPosX").SetValue(objAttr.Value)
          End If
          objAttr = nodErrPos.Attributes.GetNamedItem("Y")
          If objAttr IsNot Nothing Then
            pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnErrPosY").SetValue(objAttr.Value)
          End If
          objAttr = nodErrPos.Attributes.GetNamedItem("Z")
          If objAttr IsNot Nothing Then
            pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnErrPosZ").SetValue(objAttr.Value)
          End If
          objAttr = nodErrPos.Attributes.GetNamedItem("W")
          If objAttr IsNot Nothing Then
            pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnErrPosW").SetValue(objAttr.Value)
          End If
          objAttr = nodErrPos.Attributes.GetNamedItem("A")
          If objAttr IsNot Nothing Then
            pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnErrPosA").SetValue(objAttr.Value)
          End If
          objAttr = nodErrPos.Attributes.GetNamedItem("B")
          If objAttr IsNot Nothing Then
            pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnErrPosB").SetValue(objAttr.Value)
          End If

          objAttr = nodErrPos.Attributes.GetNamedItem("I")
          If objAttr IsNot Nothing Then
            pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnErrPosI").SetValue(objAttr.Value)
          End If
          objAttr = nodErrPos.Attributes.GetNamedItem("J")
          If objAttr IsNot Nothing Then
            pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnErrPosJ").SetValue(objAttr.Value)
          End If
          objAttr = nodErrPos.Attributes.GetNamedItem("K")
          If objAttr IsNot Nothing Then
            pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnErrPosK").SetValue(objAttr.Value)
          End If
        End If
        ' ERRVEL carries velocities for vX, vY, vZ, vW, vA and vB only; it has no I, J or K
        ' counterparts.
        Dim nodErrVel As XmlNode = nodErrDiagn.SelectSingleNode("ERRVEL")
        If nodErrVel IsNot Nothing Then
          objAttr = nodErrVel.Attributes.GetNamedItem("vX")
          If objAttr IsNot Nothing Then
            pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnErrVelvX").SetValue(objAttr.Value)
          End If
          objAttr = nodErrVel.Attributes.GetNamedItem("vY")
          If objAttr IsNot Nothing Then
            pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnErrVelvY").SetValue(objAttr.Value)
          End If
          objAttr = nodErrVel.Attributes.GetNamedItem("vZ")
          If objAttr IsNot Nothing Then
            pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnErrVelvZ").SetValue(objAttr.Value)
          End If

          objAttr = nodErrVel.Attributes.GetNamedItem("vW")
          If objAttr IsNot Nothing Then
            pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnErrVelvW").SetValue(objAttr.Value)
          End If
          objAttr = nodErrVel.Attributes.GetNamedItem("vA")
          If objAttr IsNot Nothing Then
            pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnErrVelvA").SetValue(objAttr.Value)
          End If
          objAttr = nodErrVel.Attributes.GetNamedItem("vB")
          If objAttr IsNot Nothing Then
            pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnErrVelvB").SetValue(objAttr.Value)
          End If
        End If
        ' LOCATION contributes the file, function and line values as plain strings.
        Dim nodLocation As XmlNode = nodErrDiagn.SelectSingleNode("LOCATION")
        If nodLocation IsNot Nothing Then
          objAttr = nodLocation.Attributes.GetNamedItem("File")
          If objAttr IsNot Nothing Then
            pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnLocationFile").SetValue(objAttr.Value)
          End If
          objAttr = nodLocation.Attributes.GetNamedItem("Function")
          If objAttr IsNot Nothing Then
            pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnLocationFunction").SetValue(objAttr.Value)
          End If
          objAttr = nodLocation.Attributes.GetNamedItem("Line")
          If objAttr IsNot Nothing Then
            pobjException.Interfaces.Item("IMMSErrDiagn").Properties.Item("MMSErrDiagnLocationLine").SetValue(objAttr.Value)
          End If
        End If
        ' The exception is finished after all diagnostic properties are set and before any
        ' MMSExceptionErrPosLog relationship points to it.
        pobjException.GetClassDefinition.FinishCreate(pobjException)

        'Process ERRPOSLOGs and all ERRPOSLOG
        Dim nodErrPosLogs As XmlNode = nodErrDiagn.SelectSingleNode("ERRPOSLOGs")
        If nodErrPosLogs IsNot Nothing Then
          ' Each child node of ERRPOSLOGs becomes one MMSErrPosLog with an empty name and an empty
          ' UID. The child's element name is not checked.
          For Each nodErrPosLog As System.Xml.XmlNode In nodErrPosLogs.ChildNodes
            Dim strErrPosLogName As String = ""
            Dim objErrPosLog As IObject = pobjMMSDataContainer.CreateObject("MMSErrPosLog", _
                                                                          strErrPosLogName, _
                                                                          "", _
                                                                          "", _
                                                                          "")
            ' ERRNUMPOS and TIMEELAPSED come first, followed by the same optional axis attributes
            ' as ERRPOS but without the V prefix.
            objAttr = nodErrPosLog.Attributes.GetNamedItem("ERRNUMPOS")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogERRNUMPOS").SetValue(objAttr.Value)
            End If
            objAttr = nodErrPosLog.Attributes.GetNamedItem("TIMEELAPSED")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogTIMEELAPSED").SetValue(objAttr.Value)
            End If
            objAttr = nodErrPosLog.Attributes.GetNamedItem("X")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogX").SetValue(objAttr.Value)
            End If
            objAttr = nodErrPosLog.Attributes.GetNamedItem("Y")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogY").SetValue(objAttr.Value)
            End If
            objAttr = nodErrPosLog.Attributes.GetNamedItem("Z")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogZ").SetValue(objAttr.Value)
            End If
            objAttr = nodErrPosLog.Attributes.GetNamedItem("W")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogW").SetValue(objAttr.Value)
            End If

            objAttr = nodErrPosLog.Attributes.GetNamedItem("I")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogI").SetValue(objAttr.Value)
            End If
            objAttr = nodErrPosLog.Attributes.GetNamedItem("J")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogJ").SetValue(objAttr.Value)
            End If
            objAttr = nodErrPosLog.Attributes.GetNamedItem("K")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogK").SetValue(objAttr.Value)
            End If

            objAttr = nodErrPosLog.Attributes.GetNamedItem("A")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogA").SetValue(objAttr.Value)
            End If
            objAttr = nodErrPosLog.Attributes.GetNamedItem("B")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogB").SetValue(objAttr.Value)
            End If
            ' Each log object is finished before the relationship that ties it to the exception is
            ' created.
            objErrPosLog.GetClassDefinition.FinishCreate(objErrPosLog)

            'Create ExceptionErrPosLog relationship
            Dim objExceptionErrPosLog As IObject = pobjMMSDataContainer.CreateRelation("MMSExceptionErrPosLog", _
                                                                                       pobjException, _
                                                                                       objErrPosLog)
            ' One MMSExceptionErrPosLog relationship is finished per child, with the exception at
            ' end 1 and the log at end 2.
            objExceptionErrPosLog.GetClassDefinition.FinishCreate(objExceptionErrPosLog)
          Next
        End If
      Else
        ' With no ERRDIAGN element, the exception still has to be finished, so both branches end
        ' with exactly one FinishCreate.
        pobjException.GetClassDefinition.FinishCreate(pobjException)
      End If
      Return pobjException
    End Function

    ''' <summary>
    ''' Parses the ERRPOSLOG children the same way as OnProcessDiagnosticData, but only collects the
    ''' finished logs without relating them to anything. It returns Nothing when ERRDIAGN or
    ''' ERRPOSLOGs is absent, and an empty dictionary when ERRPOSLOGs has no children. Callers must
    ''' check for Nothing and create any relationships themselves.
    ''' </summary>
    Private Function OnProcessDiagnosticDataErrPosLogs( _
                ByVal pobjMMSDataContainer As ContainerDictionary, _
                ByVal pnodException As XmlNode) As IObjectDictionary
      Dim listErrPosLogs As IObjectDictionary = Nothing
      Dim nodErrDiagn As XmlNode = pnodException.SelectSingleNode("ERRDIAGN")
      Dim objAttr As XmlNode = Nothing
      If nodErrDiagn IsNot Nothing Then
        'Process ERRPOSLOGs and all ERRPOSLOG
        Dim nodErrPosLogs As XmlNode = nodErrDiagn.SelectSingleNode("ERRPOSLOGs")
        If nodErrPosLogs IsNot Nothing Then
          ' The dictionary exists only once the ERRPOSLOGs element is found, which is how an
          ' absent block (Nothing) is told apart from an empty one.
          listErrPosLogs = New ObjectDictionary
          For Each nodErrPosLog As System.Xml.XmlNode In nodErrPosLogs.ChildNodes
            Dim strErrPosLogName As String = ""
            Dim objErrPosLog As IObject = pobjMMSDataContainer.CreateObject("MMSErrPosLog", _
                                                                          strErrPosLogName, _
                                                                          "", _
                                                                          "", _
                                                                          "")
            objAttr = nodErrPosLog.Attributes.GetNamedItem("ERRNUMPOS")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogERRNUMPOS").SetValue(objAttr.Value)
            End If
            objAttr = nodErrPosLog.Attributes.GetNamedItem("TIMEELAPSED")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogTIMEELAPSED").SetValue(objAttr.Value)
            End If
            objAttr = nodErrPosLog.Attributes.GetNamedItem("X")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogX").SetValue(objAttr.Value)
            End If
            objAttr = nodErrPosLog.Attributes.GetNamedItem("Y")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogY").SetValue(objAttr.Value)
            End If
            objAttr = nodErrPosLog.Attributes.GetNamedItem("Z")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogZ").SetValue(objAttr.Value)
            End If
            objAttr = nodErrPosLog.Attributes.GetNamedItem("W")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogW").SetValue(objAttr.Value)
            End If

            objAttr = nodErrPosLog.Attributes.GetNamedItem("I")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogI").SetValue(objAttr.Value)
            End If
            objAttr = nodErrPosLog.Attributes.GetNamedItem("J")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogJ").SetValue(objAttr.Value)
            End If
            objAttr = nodErrPosLog.Attributes.GetNamedItem("K")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogK").SetValue(objAttr.Value)
            End If

            objAttr = nodErrPosLog.Attributes.GetNamedItem("A")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogA").SetValue(objAttr.Value)
            End If
            objAttr = nodErrPosLog.Attributes.GetNamedItem("B")
            If objAttr IsNot Nothing Then
              objErrPosLog.Interfaces.Item("IMMSErrPosLog").Properties.Item("MMSErrPosLogB").SetValue(objAttr.Value)
            End If
            objErrPosLog.GetClassDefinition.FinishCreate(objErrPosLog)
            ' A log is added only after FinishCreate, so every entry in the returned dictionary is
            ' already finished.
            listErrPosLogs.Add(objErrPosLog)
          Next
        End If
      End If
      Return listErrPosLogs
    End Function

    ''' <summary>
    ''' Creates an MMSUsingRecord named "Using-" plus the time text, with the node GUID as its UID.
    ''' It relates the record to the machine and, optionally, to the login record, then marks the
    ''' LinkedIn as in use. Unlike the exception start methods, the time is stored unchanged, so the
    ''' caller must pass a value already in server form.
    ''' </summary>
    Private Sub OnStartUsingRecord( _
                ByVal pobjMMSDataContainer As ContainerDictionary, _
                ByVal pstrUID As String, _
                ByVal pstrServerTime As String, _
                ByVal pstrUsingPurpose As String, _
                ByVal pobjMachine As IObject, _
                ByVal pobjLoginRecord As IObject)
      Dim strExceptionRecordName As String = "Using" & "-" & pstrServerTime
      Dim objMMSUsing As IObject = pobjMMSDataContainer.CreateObject("MMSUsingRecord", _
                                                                      strExceptionRecordName, _
                                                                      "", _
                                                                      "", _
                                                                      pstrUID)
      objMMSUsing.Interfaces.Item("IMMSUsingRecord").Properties.Item("MMSUsingStartTime").SetValue(pstrServerTime)
      objMMSUsing.Interfaces.Item("IMMSUsingRecord").Properties.Item("MMSUsingPurpose").SetValue(pstrUsingPurpose)
      ' The end time starts as the server string of an empty date, the same open-record marker the
      ' exception start methods use.
      Dim strEndTime As String = SPFDate.CreateServer("").ToServerString
      objMMSUsing.Interfaces.Item("IMMSUsingRecord").Properties.Item("MMSUsingEndTime").SetValue(strEndTime)
      ' The record is finished before either relationship references it.
      objMMSUsing.GetClassDefinition.FinishCreate(objMMSUsing)
      'Create relation from Machine object to this using object
      Dim objMachineUsingRel As IObject = pobjMMSDataContainer.CreateRelation("MMSMachineUsingRecord", _
                                                                               pobjMachine, _
                                                                               objMMSUsing)
      ' The machine relationship is always created, so pobjMachine must be a real machine object.
      objMachineUsingRel.GetClassDefinition.FinishCreate(objMachineUsingRel)
      ' The login relationship is optional; with no login record, only the machine link exists.
      If pobjLoginRecord IsNot Nothing Then
        Dim objLoginUsingRel As IObject = pobjMMSDataContainer.CreateRelation("MMSLoginUsingRecord", _
                                                                               pobjLoginRecord, _
                                                                               objMMSUsing)
        objLoginUsingRel.GetClassDefinition.FinishCreate(objLoginUsingRel)
      End If

      'Deal with LinkedIn first
      Dim objLinkedIn As IObject = MMSCommonUtilities.DetermineLinkedIn(pobjMachine, pobjLoginRecord, Nothing)
      ' DetermineLinkedIn receives both the machine and the possibly empty login record. When it
      ' returns a LinkedIn, the state is set to a fixed value different from the one the exception
      ' start methods write, and the using purpose is copied onto it.
      If objLinkedIn IsNot Nothing _
      Then
        objLinkedIn.BeginUpdate()
        objLinkedIn.Interfaces.Item("IMMSLinkedIn").Properties.Item("MMSLinkedInMPState").SetValue("{7F321360-86EA-403C-A31B-C44EBF232E20}")
        objLinkedIn.Interfaces.Item("IMMSLinkedIn").Properties.Item("MMSLinkedInUsingPurpose").SetValue(pstrUsingPurpose)
        objLinkedIn.FinishUpdate()
      End If
    End Sub

#End Region

  End Class
End Namespace
