Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Web.Security
Imports System.Globalization
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class IncidentResolution
    Inherits System.Web.UI.Page

    'Event handler
    Private Sub AddResolution_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddResolution.Click

        '### debug
        If Session("Tracing") = "False" Then
            ' When Session("Tracing") is exactly "False", any runtime error jumps to
            ' err_AddResolution and shows a generic failure box. With any other value, errors are
            ' left to propagate so their details surface.
            On Error GoTo err_AddResolution
        End If
        '### debug

        If IsDate(Me.WorklogDate.Text) = False And Me.WorklogDate.Text <> "" Then
            'Display error message
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Resolution Date is not a correct Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            ' Each rejected check writes a VBScript MsgBox into ErrorMessage and leaves before the
            ' field array is built, so nothing reaches the database. An empty date passes, because
            ' only non-empty text is tested.
            Exit Sub
        ElseIf IsDate(Me.WorklogDate.Text) = False And Me.WorklogDate.Text <> "" And IsNothing(Me.WorklogDate.Text) = False Then
            'Display error message
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Resolution Date is not a proper Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Blank or whitespace-only text is accepted and later saved as CallDuration = NULL. Only
        ' non-empty text that is not numeric, such as "2h", stops the save.
        If IsNumeric(Me.ProblemDuration.Text) = False And Trim(Me.ProblemDuration.Text) <> "" Then
            'Display error message
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Duration is not the correct format. Please enter a number.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Same rule as the duration: "42" passes, "" passes and is later saved as KBID = Null,
        ' while "KB42" stops the save.
        If IsNumeric(Me.KnowledgebaseEntry.Text) = False And Trim(Me.KnowledgebaseEntry.Text) <> "" Then
            'Display error message
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Knowledgebase Entry must be a number.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        '### Check if a Resolution is entered.
        Dim ResolutionDescriptionEmpty
        Dim ResolvedOrClosed
        ResolutionDescriptionEmpty = (Trim(ResolutionDescription.Text) = "")
        ' Both captions are looked up in the Application table for the session language. With
        ' Session("Language") = "French", the selected text is compared with the "French Closed"
        ' and "French Resolved" entries rather than the English words.
        ResolvedOrClosed = (Status.SelectedItem.Text = Application(Session("Language") & " Closed") Or Status.SelectedItem.Text = Application(Session("Language") & " Resolved"))

        ' A description is demanded only when both hold, so an open status with an empty
        ' description still saves.
        If ResolutionDescriptionEmpty And ResolvedOrClosed Then
            'Display error message
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " If the Status is Closed or Resolved,  then you must enter a Resolution.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The array goes whole to EAUpdate, and each filled slot is one ready "Column = value" SQL
        ' assignment. Indexes 0 to 12 are used below, skipping 4, and every other slot stays
        ' Nothing.
        Dim arrParamsResolutionInfo(255) 'Holds parameter field names and values
        'Add parameter to array
        arrParamsResolutionInfo(0) = "ResolutionSummary = '" & Replace(Replace(ResolutionDescription.Text, "'", "''") & "'", ";", ";")
        ' Single quotes are doubled to keep the SQL literal intact, so "can't" is written as
        ' 'can''t'.
        arrParamsResolutionInfo(1) = "WorkAround = '" & Replace(WorkAround.Text, "'", "''") & "'"
        arrParamsResolutionInfo(2) = "KnownError = '" & Replace(KnownErrorCreated.Text, "'", "''") & "'"

        If Trim(KnowledgebaseEntry.Text) <> "" And IsNumeric(KnowledgebaseEntry.Text) = True Then
            ' The number is written quoted, as KBID = '42'. Any blank or non-numeric entry ends as
            ' a literal Null instead.
            arrParamsResolutionInfo(3) = "KBID = '" & Replace(KnowledgebaseEntry.Text, "'", "''") & "'"
        Else
            arrParamsResolutionInfo(3) = "KBID = Null"
        End If

        ' With no selected item, slot 5 stays Nothing and RootCause is not assigned. A
        ' single-space item, the blank first entry that ClearWorklog_Click sets, is stored as an
        ' empty string.
        If Not IsNothing(RootCause.SelectedItem) Then
            If RootCause.SelectedItem.Text <> " " Then
                arrParamsResolutionInfo(5) = "RootCause = '" & Replace(RootCause.SelectedItem.Text, "'", "''") & "'"
            Else
                arrParamsResolutionInfo(5) = "RootCause = ''"
            End If
        End If
        ' ClosureSource follows the same three cases, in slot 6.
        If Not IsNothing(ClosureSource.SelectedItem) Then
            If ClosureSource.SelectedItem.Text <> " " Then
                arrParamsResolutionInfo(6) = "ClosureSource = '" & Replace(ClosureSource.SelectedItem.Text, "'", "''") & "'"
            Else
                arrParamsResolutionInfo(6) = "ClosureSource = ''"
            End If
        End If

        '### If status changes to resolved, then record todays date
        If Me.Status.SelectedItem.Text = "Closed" Or Me.Status.SelectedItem.Text = "Resolved" Then
            ' Closing or resolving with no resolution date stamps the current server time, so the
            ' date slot below and the outage calculation both get an end time. This test compares
            ' against the plain words "Closed" and "Resolved".
            If Trim(Me.WorklogDate.Text).Length = 0 Then
                Me.WorklogDate.Text = Now()
            End If
        End If
        '### If status changes to resolved, then record todays date

        'If date field is filled, then convert date/time field to MS SQL accepted format.
        If IsDate(Me.WorklogDate.Text) And Trim(Me.WorklogDate.Text).Length Then
            Dim strDateInFormat As String
            strDateInFormat = ""
            ' Parts are joined without zero padding, so a time of 8:05:09 on day 14 of month 3
            ' ends in "-3-14 8:5:9".
            strDateInFormat = Year(Me.WorklogDate.Text) & "-" & Month(Me.WorklogDate.Text) & "-" & Day(Me.WorklogDate.Text) & " " & Hour(Me.WorklogDate.Text) & ":" & Minute(Me.WorklogDate.Text) & ":" & Second(Me.WorklogDate.Text)
            arrParamsResolutionInfo(7) = "ResolutionDate = '" & Trim(strDateInFormat) & "'"
        Else
            ' Empty or unparseable date text clears the column to NULL rather than keeping the old
            ' value.
            arrParamsResolutionInfo(7) = "ResolutionDate = NULL"
        End If
        If IsDate(Me.WorkAroundDate.Text) And Trim(Me.WorkAroundDate.Text).Length Then
            Dim strDateInFormat As String
            strDateInFormat = ""
            ' Same conversion for the work-around date, written to slot 8.
            strDateInFormat = Year(Me.WorkAroundDate.Text) & "-" & Month(Me.WorkAroundDate.Text) & "-" & Day(Me.WorkAroundDate.Text) & " " & Hour(Me.WorkAroundDate.Text) & ":" & Minute(Me.WorkAroundDate.Text) & ":" & Second(Me.WorkAroundDate.Text)
            arrParamsResolutionInfo(8) = "WorkAroundDate = '" & Trim(strDateInFormat) & "'"
        Else
            arrParamsResolutionInfo(8) = "WorkAroundDate = NULL"
        End If
        Dim datNow As Date
        Dim strLastUpdate As String
        datNow = Now()
        ' The stamp uses server time to the minute, and seconds are left out.
        strLastUpdate = Year(datNow) & "-" & Month(datNow) & "-" & Day(datNow) & " " & Hour(datNow) & ":" & Minute(datNow)
        arrParamsResolutionInfo(9) = "LastModifiedDate = '" & strLastUpdate & "'"
        arrParamsResolutionInfo(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
        If Not IsNothing(Status.SelectedItem) Then
            arrParamsResolutionInfo(11) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
            'Write status to CurrentIncident session variable
            'The variable is used in the bizgroup to check for validity on status change
            'This has to be done here as well as in the IncidenDetail screen due to cases when
            'the Resolution is modified before saving the record the first time. When the record is
            'saved for the first time, the CurrentIncidentStatus has to be set to Status and LastUpdate
            Session.Remove("IncidentStatus")
            ' Session("IncidentStatus") now holds the chosen status, which the outage check below
            ' reads.
            Session.Add("IncidentStatus", Status.SelectedItem.Text)
        End If

        'Check if the status is different than the previous ticket
        'if diferent check status transisition
        If Me.Status.SelectedItem.Text <> Session("CurrentIncidentStatus") Then
            Dim objBiz
            objBiz = CreateObject("BizClass.NET")
            Dim Result As Boolean
            ' The transition is checked against the record-lock incident ID from session, not
            ' DBID.Text. A False result stops the save before anything is written.
            Result = objBiz.CheckStatusTransition("Incident", Session("RecordLockIncidentID"), Status.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objBiz = Nothing
            If Result = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " This is an Invalid Status Transisition. Please select another Status.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        'Only calculate outage if the status is Closed or Resolved
        If (Session("IncidentStatus") = "Closed" Or Session("IncidentStatus") = "Resolved") And IsNothing(Session("IncidentStartDate")) = False And Trim(WorklogDate.Text) <> "" And IsDate(WorklogDate.Text) And IsDate(Session("IncidentStartDate")) Then
            ' Outage is computed only when the session status is Closed or Resolved and both the
            ' session start date and the resolution date parse as dates. Otherwise the typed
            ' duration is kept.
            Dim datStartDateTime As Date
            Dim datEndDateTime As Date
            Dim strSLAGroup As String

            datStartDateTime = Session("IncidentStartDate")
            datEndDateTime = WorklogDate.Text
            strSLAGroup = Session("IncidentSLA")
            If Trim(strSLAGroup) = "" Then
                ' A blank or missing SLA group falls back to "Default SLA", so CalculateOutage is
                ' given a group name.
                strSLAGroup = "Default SLA"
            End If
            Dim objEasyAccess
            objEasyAccess = CreateObject("EasyAccess.biz")
            Dim dblOutage As Double
            dblOutage = objEasyAccess.CalculateOutage(datStartDateTime, datEndDateTime, strSLAGroup)
            objEasyAccess = Nothing
            ' The result is divided by 60 and overwrites whatever was typed, so a returned 150
            ' shows as 2.5 and is then saved as CallDuration below.
            ProblemDuration.Text = dblOutage / 60
        End If

        'Add Problem Duration
        Dim dblCallDuration As Double
        ' Commas become points and parsing is invariant, so "1,5" and "1.5" both give 1.5, while
        ' "1,234.5" turns into "1.234.5", fails, and is saved as NULL. The "R" format keeps the
        ' full value with a point separator in the SQL text.
        If Double.TryParse(Replace(ProblemDuration.Text, ",", "."), NumberStyles.Float, CultureInfo.InvariantCulture, dblCallDuration) Then
            arrParamsResolutionInfo(12) = "CallDuration = " & dblCallDuration.ToString("R", CultureInfo.InvariantCulture)
        Else
            arrParamsResolutionInfo(12) = "CallDuration = NULL"
        End If

        Dim strLogInUser As String
        Dim strWhereClause As String
        strLogInUser = Session("LoginID")
        ' Val reads only leading digits, so "123abc" gives 123 and empty text gives 0, keeping the
        ' WHERE clause numeric.
        strWhereClause = "IncidentID = " & Val(DBID.Text)

        Dim objBIZ2, strKey, vntResult
        strKey = DBID.Text
        objBIZ2 = CreateObject("BizClass.NET")
        ' All assignments go in one EAUpdate call on the Incident table, reached only after every
        ' check above has passed.
        vntResult = objBIZ2.EAUpdate(strKey, "Incident", strWhereClause, strLogInUser, arrParamsResolutionInfo, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBIZ2 = Nothing

        Dim lngCurrentRecordID As VariantType
        Dim strLoginID As String
        ' The calls below use the record-lock ID from session rather than DBID.Text.
        lngCurrentRecordID = Session("RecordLockIncidentID")
        strLoginID = Session("LoginID")

        Dim intAssignmentCount
        ' The assignment count is fetched only when the AgentAssignments setting is exactly
        ' "Enabled".
        If Session("AgentAssignments") = "Enabled" Then
            Dim objBiz3
            objBiz3 = CreateObject("BizClass.NET")
            intAssignmentCount = objBiz3.checkAssignmentCount(Session("LoginType"), Session("LoginID"), Session.SessionID)
            objBiz3 = Nothing
        End If

        'Biz: Check Notifications
        Dim blnResult
        Dim objBiz4
        objBiz4 = CreateObject("EasyAccess.biz")
        ' Notification criteria and the SLA check below run after the update, for the same
        ' record-lock ID and login details.
        blnResult = objBiz4.CheckNotificationCriteria(lngCurrentRecordID, strLoginID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz4 = Nothing

        'Trace the SLA when the record is set to RFA
        Dim strResult
        Dim objBiz5
        objBiz5 = CreateObject("BizClass.NET")
        strResult = objBiz5.checkSLA(lngCurrentRecordID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz5 = Nothing
        'Biz: Check Notifications

        'Display WorkLog
        WorklogLabel.Text = Application(Session("Language") & " Resolution") & " " & Application(Session("Language") & " for Incident") & " " & Session("RecordLockIncidentID")
        If Session("RecordLockIncidentID") <> "" And (Not Session("RecordLockIncidentID")) Then
            Dim varTemp
            varTemp = Session("RecordLockIncidentID")
        End If

        ' Field values are copied to session first, so RestoreDirtyData can refill the form after
        ' the page reloads.
        SaveDirtyData()
        ' Redirect with one argument ends the request by raising ThreadAbortException, so the
        ' lines after it do not run on success.
        Response.Redirect("IncidentResolution.aspx")
        Exit Sub

err_AddResolution:
        ' That abort reaches this label through On Error and is filtered out, so a successful save
        ' never shows the failure box.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Resolution could not be saved."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

End Class
