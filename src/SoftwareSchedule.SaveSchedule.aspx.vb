Imports System.IO
Imports System.Net.Mail
Imports System.Web.UI.WebControls
Imports System.Web.UI

Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web

Partial Class SoftwareSchedule
    Inherits System.Web.UI.Page

#Region "Save Software Quote Schedule"
    ''' <summary>
    ''' Validates the schedule form, turns each field into a "column = value" text fragment in
    ''' FieldandValue, and saves it through the EasyAccess.biz object. An empty DBID inserts a new
    ''' record and a filled DBID updates that record. The notification and SLA checks then run
    ''' against the saved ID, the record is stored as the selected one in session, and the page
    ''' reloads itself.
    ''' </summary>
    Private Sub SaveSchedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSchedule.Click
        ' Errors are trapped only when Tracing is exactly "False". With any other value they
        ' propagate normally.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        'check for session time out
        If Session("LoggedIn") Is Nothing Then
            ' Redirect ends the request at this point, so nothing below runs for a timed-out
            ' session.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim LoginID, ActionID, ID, ModuleName As String
        Dim EANotifyResponse, EASLAResponse, CreateEmailNotificationResponse, NotificationCriteriaExists, iServiceRequestID
        Dim FReadOnlyFields As Boolean
        Dim rsPopulate As New ADODB.Recordset
        Dim RecordID
        ' Holds 256 slots. The code below fills slot 0 and slots 2 through 30, and any slot it
        ' skips stays Nothing.
        Dim FieldandValue(255)

        'get reference to EAbiz.dll
        Dim ObjectBiz
        ObjectBiz = CreateObject("EasyAccess.biz")
        'initialize variables
        Dim ScheduleDateString As String

        If IsNothing(ScheduleType.SelectedItem) Then
            ' Builds a client-side VBScript MsgBox. The text is looked up in application state by
            ' language prefix, so with Language "English" the key is "English Please select a
            ' Schedule Type.".
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select a Schedule Type.") & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If Trim(ScheduleType.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select a Schedule Type.") & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If Not IsNothing(ScheduledStartDate) Then
            ' A blank date is allowed and saved as NULL later. Only text that is present but not a
            ' date stops the save.
            If Not IsDate(ScheduledStartDate.Text) And Not ScheduledStartDate.Text = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  """ & " " & Application.Item(Session("Language") & " The Scheduled Start Date is not a proper Date format. Please select using the Calendar.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
        End If
        If Not IsNothing(ScheduledEndDate) Then
            If Not IsDate(ScheduledEndDate.Text) And Not ScheduledEndDate.Text = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  """ & " " & Application.Item(Session("Language") & " The Scheduled End Date is not a proper Date format. Please select using the Calendar.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
        End If
        If Not IsNothing(ActualStartDate) Then
            If Not IsDate(ActualStartDate.Text) And Not ActualStartDate.Text = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  """ & " " & Application.Item(Session("Language") & " The Actual Start Date is not a proper Date format. Please select using the Calendar.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
        End If
        If Not IsNothing(ActualEndDate) Then
            If Not IsDate(ActualEndDate.Text) And Not ActualEndDate.Text = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  """ & " " & Application.Item(Session("Language") & " The Actual End Date is not a proper Date format. Please select using the Calendar.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
        End If

        'build string with list of columns and = values and put in FieldandValue
        If Trim(ScheduleType.SelectedItem.Text).Length <> 0 Then
            ' Single quotes are doubled before quoting, so an entry of O'Neil is written as
            ' 'O''Neil'.
            FieldandValue(0) = "ScheduleType = '" & Replace((Trim(ScheduleType.SelectedItem.Text)), "'", "''") & "'"
        Else
            FieldandValue(0) = "ScheduleType= NULL"
        End If

        If Trim(Name.Text).Length <> 0 Then
            FieldandValue(2) = "Name = '" & Replace((Trim(Name.Text)), "'", "''") & "'"
        Else
            FieldandValue(2) = "Name= NULL"
        End If

        If Trim(Description.Text).Length <> 0 Then
            FieldandValue(3) = "Description = '" & Replace((Trim(Description.Text)), "'", "''") & "'"
        Else
            FieldandValue(3) = "Description= NULL"
        End If

        ' Unlike ScheduleType, this list and the ones after it are read without a Nothing check. A
        ' list with no selection raises an error, which goes to ErrorHandler when Tracing is
        ' "False".
        If Trim(ScheduleClass.SelectedItem.Text).Length <> 0 Then
            FieldandValue(4) = "Class = '" & Replace((Trim(ScheduleClass.SelectedItem.Text)), "'", "''") & "'"
        Else
            FieldandValue(4) = "Class= NULL"
        End If

        If Trim(Type.SelectedItem.Text).Length <> 0 Then
            FieldandValue(5) = "Type = '" & Replace((Trim(Type.SelectedItem.Text)), "'", "''") & "'"
        Else
            FieldandValue(5) = "Type= NULL"
        End If

        If Trim(Frequency.SelectedItem.Text).Length <> 0 Then
            FieldandValue(6) = "Frequency = '" & Replace((Trim(Frequency.SelectedItem.Text)), "'", "''") & "'"
        Else
            FieldandValue(6) = "Frequency= NULL"
        End If

        ' Period is a free text box, yet it is stored as a quoted string like the list values.
        If Trim(Period.Text).Length <> 0 Then
            FieldandValue(7) = "Period = '" & Replace((Trim(Period.Text)), "'", "''") & "'"
        Else
            FieldandValue(7) = "Period= NULL"
        End If

        If Trim(Tier1.SelectedItem.Text).Length <> 0 Then
            FieldandValue(8) = "Tier1 = '" & Replace((Trim(Tier1.SelectedItem.Text)), "'", "''") & "'"
        Else
            FieldandValue(8) = "Tier1= NULL"
        End If

        If Trim(Tier2.SelectedItem.Text).Length <> 0 Then
            FieldandValue(9) = "Tier2 = '" & Replace((Trim(Tier2.SelectedItem.Text)), "'", "''") & "'"
        Else
            FieldandValue(9) = "Tier2= NULL"
        End If

        If Trim(Tier3.SelectedItem.Text).Length <> 0 Then
            FieldandValue(10) = "Tier3 = '" & Replace((Trim(Tier3.SelectedItem.Text)), "'", "''") & "'"
        Else
            FieldandValue(10) = "Tier3= NULL"
        End If

        If Trim(Tier4.SelectedItem.Text).Length <> 0 Then
            FieldandValue(11) = "Tier4 = '" & Replace((Trim(Tier4.SelectedItem.Text)), "'", "''") & "'"
        Else
            FieldandValue(11) = "Tier4= NULL"
        End If

        If Trim(Status.SelectedItem.Text).Length <> 0 Then
            FieldandValue(12) = "Status = '" & Replace((Trim(Status.SelectedItem.Text)), "'", "''") & "'"
        Else
            FieldandValue(12) = "Status= NULL"
        End If

        If Trim(Company.SelectedItem.Text).Length <> 0 Then
            FieldandValue(13) = "Company = '" & Replace((Trim(Company.SelectedItem.Text)), "'", "''") & "'"
        Else
            FieldandValue(13) = "Company= NULL"
        End If

        If Trim(BusinessUnit.SelectedItem.Text).Length <> 0 Then
            FieldandValue(14) = "BusinessUnit = '" & Replace((Trim(BusinessUnit.SelectedItem.Text)), "'", "''") & "'"
        Else
            FieldandValue(14) = "BusinessUnit= NULL"
        End If

        If Trim(ScheduleSite.SelectedItem.Text).Length <> 0 Then
            FieldandValue(15) = "Site = '" & Replace((Trim(ScheduleSite.SelectedItem.Text)), "'", "''") & "'"
        Else
            FieldandValue(15) = "Site= NULL"
        End If

        If Trim(Organization.SelectedItem.Text).Length <> 0 Then
            FieldandValue(16) = "Organization = '" & Replace((Trim(Organization.SelectedItem.Text)), "'", "''") & "'"
        Else
            FieldandValue(16) = "Organization= NULL"
        End If

        If Trim(Department.SelectedItem.Text).Length <> 0 Then
            FieldandValue(17) = "Department = '" & Replace((Trim(Department.SelectedItem.Text)), "'", "''") & "'"
        Else
            FieldandValue(17) = "Department= NULL"
        End If

        If Trim(AssignedTo.SelectedItem.Text).Length <> 0 Then
            FieldandValue(18) = "AssignedTo = '" & Replace((Trim(AssignedTo.SelectedItem.Text)), "'", "''") & "'"
        Else
            FieldandValue(18) = "AssignedTo= NULL"
        End If

        If Trim(ScheduledStartDate.Text).Length <> 0 And IsDate(ScheduledStartDate.Text) Then
            ' Rebuilds the date as year-month-day hour:minute:second without zero padding. A month
            ' of 3 and a minute of 5 appear as -3- and :5. This keeps the text independent of the
            ' culture the date was typed in.
            ScheduleDateString = Year(ScheduledStartDate.Text) & "-" & Month(ScheduledStartDate.Text) & "-" & Day(ScheduledStartDate.Text) & " " & Hour(ScheduledStartDate.Text) & ":" & Minute(ScheduledStartDate.Text) & ":" & Second(ScheduledStartDate.Text)
            FieldandValue(19) = "ScheduledStartDate = '" & Trim(ScheduleDateString) & "'"
        Else
            FieldandValue(19) = "ScheduledStartDate= NULL"
        End If

        If Trim(ScheduledEndDate.Text).Length <> 0 And IsDate(ScheduledEndDate.Text) Then
            ScheduleDateString = Year(ScheduledEndDate.Text) & "-" & Month(ScheduledEndDate.Text) & "-" & Day(ScheduledEndDate.Text) & " " & Hour(ScheduledEndDate.Text) & ":" & Minute(ScheduledEndDate.Text) & ":" & Second(ScheduledEndDate.Text)
            FieldandValue(20) = "ScheduledEndDate = '" & Trim(ScheduleDateString) & "'"
        Else
            FieldandValue(20) = "ScheduledEndDate= NULL"
        End If

        If Not IsNothing(ScheduledStartDate.Text) And Not IsNothing(ScheduledEndDate.Text) And IsDate(ScheduledStartDate.Text) And IsDate(ScheduledEndDate.Text) Then
            ' Recomputed whenever both dates are valid, which overwrites any duration typed by the
            ' user. DateDiff with "h" counts hour boundaries crossed, so a start at 9:50 and an
            ' end at 10:10 give 1.
            ScheduledDuration.Text = DateDiff("h", ScheduledStartDate.Text, ScheduledEndDate.Text)
        End If
        If Trim(ScheduledDuration.Text).Length <> 0 And IsNumeric(Trim(ScheduledDuration.Text)) Then
            ' Stored unquoted as a number. A decimal comma is turned into a point, so "2,5" is
            ' written as 2.5.
            FieldandValue(21) = "ScheduledDuration = " & Replace((Trim(ScheduledDuration.Text)), ",", ".")
        Else
            FieldandValue(21) = "ScheduledDuration= NULL"
        End If

        If Trim(ActualStartDate.Text).Length <> 0 And IsDate(ActualStartDate.Text) Then
            ScheduleDateString = Year(ActualStartDate.Text) & "-" & Month(ActualStartDate.Text) & "-" & Day(ActualStartDate.Text) & " " & Hour(ActualStartDate.Text) & ":" & Minute(ActualStartDate.Text) & ":" & Second(ActualStartDate.Text)
            FieldandValue(22) = "ActualStartDate = '" & Trim(ScheduleDateString) & "'"
        Else
            FieldandValue(22) = "ActualStartDate= NULL"
        End If

        If Trim(ActualEndDate.Text).Length <> 0 And IsDate(ActualEndDate.Text) Then
            ScheduleDateString = Year(ActualEndDate.Text) & "-" & Month(ActualEndDate.Text) & "-" & Day(ActualEndDate.Text) & " " & Hour(ActualEndDate.Text) & ":" & Minute(ActualEndDate.Text) & ":" & Second(ActualEndDate.Text)
            FieldandValue(23) = "ActualEndDate = '" & Trim(ScheduleDateString) & "'"
        Else
            FieldandValue(23) = "ActualEndDate= NULL"
        End If

        If Not IsNothing(ActualStartDate.Text) And Not IsNothing(ActualEndDate.Text) And IsDate(ActualStartDate.Text) And IsDate(ActualEndDate.Text) Then
            ActualDuration.Text = DateDiff("h", ActualStartDate.Text, ActualEndDate.Text)
        End If
        If Trim(ActualDuration.Text).Length <> 0 And IsNumeric(Trim(ActualDuration.Text)) Then
            FieldandValue(24) = "ActualDuration = " & Replace((Trim(ActualDuration.Text)), ",", ".")
        Else
            FieldandValue(24) = "ActualDuration=NULL"
        End If

        'LastModifiedBy
        If Trim(Session("LoginID")).Length <> 0 Then
            ' Written only when a login ID is present. Otherwise slot 25 stays Nothing.
            FieldandValue(25) = "LastModifiedBy = '" & Trim(Replace((Session("LoginID")), "'", "''")) & "'"
        End If

        Dim DateString As String = ""

        'LastModifiedDate
        Dim dtNow As Date = Now()
        ' Uses the web server's local clock. The same dtNow value is reused for CreateDate, so a
        ' new record gets identical create and modify times.
        DateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
        FieldandValue(26) = "LastModifiedDate = '" & Trim(DateString) & "'"

        FieldandValue(27) = "EAModule = 'Software'"
        ' Links the schedule to the software record held in session under RecordLockSoftwareID.
        ' The value is written unquoted, as a number.
        FieldandValue(28) = "EAModuleID = " & Trim(Replace((Session("RecordLockSoftwareID")), "'", "''"))
        'only set these values when user is creating a new record
        If DBID.Text = "" Then
            If Trim(Session("LoginID")).Length <> 0 Then
                FieldandValue(29) = "Submitter = '" & Trim(Replace((Session("LoginID")), "'", "''")) & "'"
            End If

            'CreateDate
            DateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            FieldandValue(30) = "CreateDate = '" & Trim(DateString) & "'"

            Dim CreateDateResponse
            CreateDateResponse = CreateObject("EasyAccess.biz")
            'write EA file and get ID
            RecordID = CreateDateResponse.EASave("Schedule", "ScheduleID", FieldandValue, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' EASave returns the new key. Storing it in DBID lets the steps below use it and makes
            ' the next save take the update path.
            DBID.Text = RecordID
        Else 'Modify existing record
            Dim ScheduleIDValue As Long
            ' A DBID that is not a whole number ends the handler with nothing saved and no message
            ' shown.
            If Not Long.TryParse(Trim(DBID.Text), ScheduleIDValue) Then
                Exit Sub
            End If
            ' Normalises the ID to plain invariant digits, so " 0042 " becomes "42" and the
            ' criterion reads "ScheduleID = 42".
            DBID.Text = ScheduleIDValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
            Dim UpdateCriteria As String = "ScheduleID = " & DBID.Text
            Dim UpdateLoginID As String = Session("LoginID")
            Dim RecordID2 As String = DBID.Text
            Dim UpdateDateResponse
            UpdateDateResponse = CreateObject("EasyAccess.biz")
            'write EA file and get ID
            RecordID = UpdateDateResponse.EAUpdate(RecordID2, "Schedule", UpdateCriteria, UpdateLoginID, FieldandValue, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        'check if there is a notification criteria match
        LoginID = Session("LoginID")
        ' Both paths arrive here with DBID holding the record's ID. That ID is passed to the
        ' notification and SLA checks.
        RecordID = DBID.Text
        CreateEmailNotificationResponse = CreateObject("EasyAccess.biz")
        EANotifyResponse = CreateEmailNotificationResponse.CheckNotificationCriteria(RecordID, LoginID, "Schedule", Session("LoginType"), Session("LoginID"), Session.SessionID)
        CreateEmailNotificationResponse = Nothing

        'run SLA after the notification check
        Dim SLAObject
        SLAObject = CreateObject("EasyAccess.biz")
        ' The SLA check runs after the notification check, each through its own EasyAccess.biz
        ' instance.
        EASLAResponse = SLAObject.checkSLA(RecordID, "Schedule", Session("LoginType"), Session("LoginID"), Session.SessionID)
        SLAObject = Nothing
        ObjectBiz = Nothing
        ' Rebuilds the grid from the search criteria stored in session, so the saved record shows
        ' up in the list.
        BindData()
        'keep track of record locked
        Session.Remove("RecordLockScheduleID")
        ' Stores the saved ID as the selected record so the reloaded page opens on it. Remove then
        ' Add replaces any earlier value.
        Session.Add("RecordLockScheduleID", DBID.Text)
        SaveSchedule.Text = Application.Item(Session("Language") & " Modify")
        ' Redirect ends the request by raising ThreadAbortException. With tracing off, that
        ' exception reaches ErrorHandler, which ignores it.
        Response.Redirect("SoftwareSchedule.aspx")
        ' Keeps the normal path from falling through into the error handler.
        Exit Sub
ErrorHandler:
        ' Makes the error text safe to embed in the script literal. Double quotes become single
        ' quotes, CR and LF become spaces, and "<" becomes a space, so the text cannot end the
        ' string or the script block. A ThreadAbortException from a redirect shows no message.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " "), "<", " ") & """" & ", vbCritical, """ & Session("MsgBoxTitle") & """" & "</script>"
    End Sub

#End Region

End Class
