Partial Public Class IncidentResolution
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the resolution and marks the incident Resolved in one update, then runs the follow-up
    ''' business checks, saves dirty data and redirects back to the page. Validation failures show a
    ''' VBScript message box through ErrorMessage and return before anything is written.
    ''' </summary>
    Private Sub SaveAndResolveIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAndResolveIncident.Click
        'This code will save the Incident and then lock and resolve the Incident
        If Session("Tracing") = "False" Then
            ' Errors are trapped only when tracing is "False". The ThreadAbortException raised by
            ' the final Response.Redirect also lands in DidNotSave, so that handler has to tell it
            ' apart from a real failure.
            On Error GoTo DidNotSave
        End If
        Dim ResolutionError As Object
        Dim ResolutionErrorReply As Object
        Dim DelayedResolveReply As Object
        ' Each slot holds one "Column = value" assignment for the update. Slots are filled by
        ' fixed position, and any slot not assigned stays Nothing.
        Dim arrListFields(255) As Object
        Dim CounterString As String
        Dim SuppresionValue As Object
        Dim SuppresionError As Object
        Dim dtOutage As Double
        Dim do1date As DateTime
        Dim do2date As DateTime
        Dim DOsla As String
        Dim currentTime As DateTime
        Dim bizObject As Object
        Dim OutageReply As Object
        Dim SessionRecordLockError As Object
        Dim RecordMode As String

        If Not IsDate(WorklogDate.Text) And Not WorklogDate.Text = "" Then
            ' The message text is read from Application under the key language name, a space, then
            ' the English text. The key is used as given, with no fallback.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Resolution Date is not a correct Date format. Please select using the Calendar.") & _
                                        " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Not IsDate(WorklogDate.Text) And Not WorklogDate.Text = "" And Not IsNothing(WorklogDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Worklog Date is not a proper Date format. Please select using the Calendar.") & _
                                        " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' A blank duration passes this check. It is later either calculated from the outage or
        ' written as NULL.
        If Not IsNumeric(ProblemDuration.Text) And Not Trim(ProblemDuration.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Duration is not the correct format. Please enter a number.") & _
                                        """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Not IsNumeric(KnowledgebaseEntry.Text) And Not Trim(KnowledgebaseEntry.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Knowledgebase Entry must be a number.") & _
                                        """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'New code to handle call status and close date
        If Trim(ResolutionDescription.Text) = "" Then
            ' A resolution text is required on every save here, because this handler always sets
            ' the status to Resolved.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " If the Status is Closed or Resolved,  then you must enter a Resolution.") & _
                                        """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'end new code
        arrListFields(0) = "ResolutionSummary = '" & Replace(Replace(ResolutionDescription.Text, "'", "''") & "'", ";", ";")
        arrListFields(1) = "WorkAround = '" & Replace(WorkAround.Text, "'", "''") & "'"
        arrListFields(2) = "KnownError = '" & Replace(KnownErrorCreated.Text, "'", "''") & "'"

        ' A valid id is written as a quoted literal. A blank id clears the column to NULL.
        If Trim(KnowledgebaseEntry.Text) <> "" And IsNumeric(KnowledgebaseEntry.Text) Then
            arrListFields(3) = "KBID = '" & Replace(KnowledgebaseEntry.Text, "'", "''") & "'"
        Else
            arrListFields(3) = "KBID = Null"
        End If

        ' With no selected item the slot is left Nothing. An item whose text is a single space
        ' counts as the blank choice and stores an empty string.
        If IsNothing(RootCause.SelectedItem) = False Then
            If RootCause.SelectedItem.Text <> " " Then
                arrListFields(5) = "RootCause = '" & Replace(RootCause.SelectedItem.Text, "'", "''") & "'"

            Else
                arrListFields(5) = "RootCause = ''"
            End If
        End If
        If IsNothing(ClosureSource.SelectedItem) = False Then
            If ClosureSource.SelectedItem.Text <> " " Then
                arrListFields(6) = "ClosureSource = '" & Replace(ClosureSource.SelectedItem.Text, "'", "''") & "'"
            Else
                arrListFields(6) = "ClosureSource = ''"
            End If
        End If

        If Len(Trim(WorklogDate.Text)) <> 0 And IsDate(WorklogDate.Text) Then  'if date exists
            Dim ResolutionDateString As String 'Format Worklog Date for SQL
            ResolutionDateString = ""
            ' Parts are joined without zero padding, so month 3 and minute 7 appear as "3" and
            ' "7", not "03" and "07".
            ResolutionDateString = CStr(Year(CDate(WorklogDate.Text))) + "-" + _
                CStr(Month(CDate(WorklogDate.Text))) + "-" + _
                CStr(Day(CDate(WorklogDate.Text))) + " " + _
                (CStr(Hour(CDate(WorklogDate.Text))) + ":" _
                + CStr(Minute(CDate(WorklogDate.Text))) + ":" + _
                CStr(Second(CDate(WorklogDate.Text))))
            arrListFields(7) = "ResolutionDate = '" & Trim(ResolutionDateString) & "'"
        ElseIf Trim(WorklogDate.Text) = "" Then
            ' A blank resolution date is replaced by the current time in the text box. This makes
            ' the outage calculation below see a valid date.
            WorklogDate.Text = Now
            Dim ResolutionDateString As String
            ResolutionDateString = ""
            ResolutionDateString = CStr(Year(CDate(WorklogDate.Text))) + "-" + _
                CStr(Month(CDate(WorklogDate.Text))) + "-" + _
                CStr(Day(CDate(WorklogDate.Text))) + " " + _
                (CStr(Hour(CDate(WorklogDate.Text))) + ":" _
                + CStr(Minute(CDate(WorklogDate.Text))) + ":" + _
                CStr(Second(CDate(WorklogDate.Text))))
            arrListFields(7) = "ResolutionDate = '" & ResolutionDateString & "'"
            ' Only the blank-date path and the last branch copy the date string to the session. A
            ' typed valid date is not copied there.
            Session.Remove("IncidentResolutionDate")
            Session.Add("IncidentResolutionDate", ResolutionDateString)
        Else
            Dim ResolutionDateString As String
            ResolutionDateString = ""
            ResolutionDateString = CStr(Year(CDate(WorklogDate.Text))) + "-" + _
                CStr(Month(CDate(WorklogDate.Text))) + "-" + _
                CStr(Day(CDate(WorklogDate.Text))) + " " + _
                (CStr(Hour(CDate(WorklogDate.Text))) + ":" _
                + CStr(Minute(CDate(WorklogDate.Text))) + ":" + _
                CStr(Second(CDate(WorklogDate.Text))))
            arrListFields(7) = "ResolutionDate = '" & ResolutionDateString & "'"
            Session.Remove("IncidentResolutionDate")
            Session.Add("IncidentResolutionDate", ResolutionDateString)
        End If
        'Workaround Date
        If Len(Trim(WorkAroundDate.Text)) <> 0 And IsDate(WorkAroundDate.Text) Then  'if date exists
            Dim WorkAroundDateString As String
            WorkAroundDateString = ""
            WorkAroundDateString = CStr(Year(CDate(WorkAroundDate.Text))) + "-" + _
                CStr(Month(CDate(WorkAroundDate.Text))) + "-" + _
                CStr(Day(CDate(WorkAroundDate.Text))) + " " + _
                (CStr(Hour(CDate(WorkAroundDate.Text))) + ":" _
                + CStr(Minute(CDate(WorkAroundDate.Text))) + ":" + _
                CStr(Second(CDate(WorkAroundDate.Text))))
            arrListFields(8) = "WorkAroundDate = '" & Trim(WorkAroundDateString) & "'"
        Else
            ' A blank or invalid workaround date clears the column instead of failing the save.
            arrListFields(8) = "WorkAroundDate = NULL"
        End If

        Dim LastModifiedDateString As String
        currentTime = Now()
        ' This timestamp stops at minutes, unlike the resolution date, which includes seconds.
        LastModifiedDateString = CStr(Year(currentTime)) + "-" + _
            CStr(Month(currentTime)) + "-" + _
            CStr(Day(currentTime)) + " " + _
            (CStr(Hour(currentTime)) + ":" _
            + CStr(Minute(currentTime)))
        arrListFields(9) = "LastModifiedDate = '" & LastModifiedDateString & "'"
        arrListFields(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
        ' The status is set in both the update and the session before the duration block. Because
        ' of that, the block's status test always passes on this path.
        arrListFields(11) = "Status = 'Resolved'"
        Session.Remove("IncidentStatus")
        Session.Add("IncidentStatus", "Resolved")
        'put call duration in correct number format
        If (Session("IncidentStatus") = "Closed" Or Session("IncidentStatus") = "Resolved") AndAlso Not IsNothing(Session("IncidentStartDate")) And _
   Trim(WorklogDate.Text) <> "" And IsDate(WorklogDate.Text) And IsDate(Session("IncidentStartDate")) Then
            ' The outage is calculated from the incident start date to the resolution date under
            ' the incident's SLA. It runs only when both values are valid dates.
            do2date = CDate(Session("IncidentStartDate"))
            do1date = CDate(WorklogDate.Text)
            DOsla = Session("IncidentSLA")
            If Trim(DOsla) = "" Then
                ' An empty SLA name falls back to "Default SLA", so the outage call always
                ' receives a name.
                DOsla = "Default SLA"
            End If
            OutageReply = CreateObject("EasyAccess.biz")
            dtOutage = OutageReply.CalculateOutage(do2date, do1date, DOsla)
            OutageReply = Nothing
            ' The duration shown is the calculated outage divided by 60. For example, 150 becomes
            ' 2.5.
            ProblemDuration.Text = dtOutage / 60
        End If
        If IsNumeric(ProblemDuration.Text) Then
            ' The value is written unquoted. A comma decimal separator is turned into a point, so
            ' "2,5" goes into the SQL as 2.5.
            arrListFields(12) = "CallDuration = " & Replace(ProblemDuration.Text, ",", ".")
        Else
            arrListFields(12) = "CallDuration = NULL"
        End If
        RecordMode = Session("LoginID") 'get record mode from session variable
        ' CLng raises an error on a non-numeric id, which sends control to DidNotSave before any
        ' update is attempted.
        CounterString = "IncidentID = " & CStr(CLng(DBID.Text))
        ResolutionError = DBID.Text
        ResolutionErrorReply = CreateObject("BizClass.NET")
        ' The record is updated by IncidentID. The login id is passed in the record mode argument.
        SessionRecordLockError = ResolutionErrorReply.EAUpdate(ResolutionError, "Incident", CounterString, RecordMode, arrListFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ResolutionErrorReply = Nothing
        Dim SuppresionID As VariantType
        ' The follow-up checks take the incident id from the session's record lock, not from DBID.
        SuppresionID = Session("RecordLockIncidentID")
        Dim SuppresionTable As String
        SuppresionTable = Session("LoginID")
        ' The assignment count is rechecked only when agent assignments are enabled for the
        ' session.
        If Session("AgentAssignments") = "Enabled" Then
            bizObject = CreateObject("BizClass.NET")
            DelayedResolveReply = bizObject.checkAssignmentCount(Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If
        bizObject = CreateObject("EasyAccess.biz")
        ' The notification criteria check runs after the update, and then the SLA check runs.
        SuppresionError = bizObject.CheckNotificationCriteria(SuppresionID, SuppresionTable, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        bizObject = CreateObject("BizClass.NET")
        SessionRecordLockError = bizObject.checkSLA(SuppresionID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        WorklogLabel.Text = Application(Session("Language") & " Resolution") & " " & Application(Session("Language") & " for Incident") & " " & Session("RecordLockIncidentID")
        If Session("RecordLockIncidentID") <> "" And Not Session("RecordLockIncidentID") Then
            SuppresionValue = Session("RecordLockIncidentID")
        End If
        ' Dirty data is saved before the redirect because Response.Redirect ends the request.
        Call SaveDirtyData()
        Response.Redirect("IncidentResolution.aspx")
DidNotSave:
        ' The redirect's ThreadAbortException is skipped here, so a successful save does not show
        ' the failure message.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Incident was not saved."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
        Exit Sub
    End Sub

End Class
