Imports System
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Drawing.Image
Imports System.Web
Imports System.Web.Mail
Imports System.Web.Mail.MailMessage
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Security.Cryptography
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class IncidentResolution
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the resolution fields and closes the incident. It validates input, builds an array of
    ''' "Column = value" assignment strings and passes them to EAUpdate for the ID in DBID. It then
    ''' runs the assignment, notification and SLA checks, stores dirty fields and redirects back to
    ''' this page so Page_Load reloads the record. A failed validation shows a client message box
    ''' and ends the save before anything is written.
    ''' </summary>
    Private Sub SaveAndCloseIncident_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveAndCloseIncident.Click
        ' As in Page_Load, errors are routed to line1 only when the tracing setting is "False";
        ' otherwise they are raised.
        If Session("Tracing") = "False" Then
            On Error GoTo line1
        End If

        'Validation for Number Data Types
        If Not IsDate(WorklogDate.Text) And Not WorklogDate.Text = "" Then
            ' Text that is neither empty nor a date stops the save. An empty resolution date is
            ' allowed and is later replaced by the current time.
            ErrorMessage.Text = "<script language=" & chr(34) & "vbscript" & chr(34) & ">MsgBox " & chr(34) & "" & Application(Session("Language") & " The Resolution Date is not a correct Date format. Please select using the Calendar.") & " " & chr(34) & ", vbInformation, " & chr(34) & "" & Session("MsgBoxTitle") & "" & chr(34) & "" & "</script>"
            Exit Sub
        End If
        If Not IsDate(WorklogDate.Text) And Not WorklogDate.Text = "" And Not IsNothing(WorklogDate.Text) Then
            ErrorMessage.Text = "<script language=" & chr(34) & "vbscript" & chr(34) & ">MsgBox " & chr(34) & "" & Application(Session("Language") & " The Worklog Date is not a proper Date format. Please select using the Calendar.") & " " & chr(34) & ", vbInformation, " & chr(34) & "" & Session("MsgBoxTitle") & "" & chr(34) & "" & "</script>"
            Exit Sub
        End If
        ' Duration and knowledgebase entry may be blank, but non-blank text must pass IsNumeric:
        ' "2.5" passes and "2h" stops the save.
        If Not IsNumeric(ProblemDuration.Text) And Not Trim(ProblemDuration.Text) = "" Then
            ErrorMessage.Text = "<script language=" & chr(34) & "vbscript" & chr(34) & ">MsgBox " & chr(34) & "" & Application(Session("Language") & " The Duration is not the correct format. Please enter a number.") & chr(34) & ", vbInformation, " & chr(34) & "" & Session("MsgBoxTitle") & "" & chr(34) & "" & "</script>"
            Exit Sub
        End If
        If Not IsNumeric(KnowledgebaseEntry.Text) And Not Trim(KnowledgebaseEntry.Text) = "" Then
            ErrorMessage.Text = "<script language=" & chr(34) & "vbscript" & chr(34) & ">MsgBox " & chr(34) & "" & Application(Session("Language") & " The Knowledgebase Entry must be a number.") & chr(34) & ", vbInformation, " & chr(34) & "" & Session("MsgBoxTitle") & "" & chr(34) & "" & "</script>"
            Exit Sub
        End If
        '*******Start New Code 20070116 HP871 CRC00000533 Resolution Enhancement **************
        If Trim(ResolutionDescription.Text) = "" Then
            ' The save always sets Status to Closed, so a blank or whitespace-only resolution text
            ' stops every call.
            ErrorMessage.Text = "<script language=" & chr(34) & "vbscript" & chr(34) & ">MsgBox " & chr(34) & "" & Application(Session("Language") & " If the Status is Closed or Resolved,  then you must enter a Resolution.") & chr(34) & ", vbInformation, " & chr(34) & "" & Session("MsgBoxTitle") & "" & chr(34) & "" & "</script>"
            Exit Sub
        End If
        '*******End New Code 20070116 HP871 CRC00000533 Resolution Enhancement **************

        Dim strSQLString(255) As Object
        ' strSQLString holds one assignment per slot, and strSQL becomes the row filter. Slot 4 is
        ' never filled here, and slots 5 and 6 stay empty when their dropdown has no selection.
        Dim strSQL As String
        Dim RowID As Object
        Dim strLoginID As String

        'Encode single quote
        strSQLString(0) = "ResolutionSummary = '" & Replace(Replace(ResolutionDescription.Text, "'", "''") & "'", ";", ";")
        ' Text values are quoted for SQL by doubling single quotes, so O'Neil is written as
        ' 'O''Neil'.
        strSQLString(1) = "WorkAround = '" & Replace(WorkAround.Text, "'", "''") & "'"
        strSQLString(2) = "KnownError = '" & Replace(KnownErrorCreated.Text, "'", "''") & "'"
        ' KBID is written only for non-blank numeric input; any other value stores Null.
        If Not Trim(KnowledgebaseEntry.Text) = "" And IsNumeric(KnowledgebaseEntry.Text) Then
            strSQLString(3) = "KBID = '" & Replace(KnowledgebaseEntry.Text, "'", "''") & "'"
        Else
            strSQLString(3) = "KBID = Null"
        End If
        ' The placeholder item, a single space, stores an empty string. Page_Load renames item 0
        ' to the stored value, so leaving the first item selected writes that stored value back.
        If Not IsNothing(RootCause.SelectedItem) Then
            If RootCause.SelectedItem.Text <> " " Then
                strSQLString(5) = "RootCause = '" & Replace(RootCause.SelectedItem.Text, "'", "''") & "'"
            Else
                strSQLString(5) = "RootCause = ''"
            End If
        End If

        '*** New QID724 06292004 - START ******************
        If Not IsNothing(ClosureSource.SelectedItem) Then
            If ClosureSource.SelectedItem.Text <> " " Then
                strSQLString(6) = "ClosureSource = '" & Replace(ClosureSource.SelectedItem.Text, "'", "''") & "'"
            Else
                strSQLString(6) = "ClosureSource = ''"
            End If
        End If
        Dim strResolutionDate As String
        ' A valid date is rebuilt as year-month-day hour:minute:second without zero padding, so 5
        ' minutes is written as 5, not 05.
        If Not (Trim(WorklogDate.Text).Length = 0) And (IsDate(WorklogDate.Text)) Then
            strResolutionDate = ""
            strResolutionDate = Year(WorklogDate.Text) & "-" & Month(WorklogDate.Text) & "-" & Day(WorklogDate.Text) & " " & Hour(WorklogDate.Text) & ":" & Minute(WorklogDate.Text) & ":" & Second(WorklogDate.Text)
            strSQLString(7) = "ResolutionDate = '" & Trim(strResolutionDate) & "'"
        ElseIf Trim(WorklogDate.Text) = "" Then
            WorklogDate.Text = Now()
            strResolutionDate = ""
            strResolutionDate = Year(WorklogDate.Text) & "-" & Month(WorklogDate.Text) & "-" & Day(WorklogDate.Text) & " " & Hour(WorklogDate.Text) & ":" & Minute(WorklogDate.Text) & ":" & Second(WorklogDate.Text)
            strSQLString(7) = "ResolutionDate = '" & strResolutionDate & "'"
            Session.Remove("IncidentResolutionDate")
            Session.Add("IncidentResolutionDate", strResolutionDate)
        Else
            strResolutionDate = ""
            strResolutionDate = Year(WorklogDate.Text) & "-" & Month(WorklogDate.Text) & "-" & Day(WorklogDate.Text) & " " & Hour(WorklogDate.Text) & ":" & Minute(WorklogDate.Text) & ":" & Second(WorklogDate.Text)
            strSQLString(7) = "ResolutionDate = '" & strResolutionDate & "'"
            Session.Remove("IncidentResolutionDate")
            Session.Add("IncidentResolutionDate", strResolutionDate)
        End If
        Dim strWorkAroundDate As String
        ' The workaround date is optional: a blank or unparsable value sets the column to NULL
        ' rather than stopping the save.
        If Not (Trim(WorkAroundDate.Text).Length = 0) And (IsDate(WorkAroundDate.Text)) Then
            strWorkAroundDate = ""
            strWorkAroundDate = Year(WorkAroundDate.Text) & "-" & Month(WorkAroundDate.Text) & "-" & Day(WorkAroundDate.Text) & " " & Hour(WorkAroundDate.Text) & ":" & Minute(WorkAroundDate.Text) & ":" & Second(WorkAroundDate.Text)
            strSQLString(8) = "WorkAroundDate = '" & Trim(strWorkAroundDate) & "'"
        Else
            strSQLString(8) = "WorkAroundDate = NULL"
        End If
        '*** New QID724 06292004 - END ******************

        Dim d As DateTime = Now()
        Dim sLastModifiedDate As String
        ' The last-modified stamp uses the server clock and drops seconds, unlike the resolution
        ' date.
        sLastModifiedDate = Year(d) & "-" & Month(d) & "-" & Day(d) & " " & Hour(d) & ":" & Minute(d)
        strSQLString(9) = "LastModifiedDate = '" & sLastModifiedDate & "'"
        strSQLString(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
        ' Status is set to Closed whatever the Status dropdown shows. The session copy is updated
        ' so the next page load shows Closed.
        strSQLString(11) = "Status = 'Closed'"
        Session.Remove("IncidentStatus")
        Session.Add("IncidentStatus", "Closed")

        ' IncidentStatus was just set to Closed, so the status test always passes here. The outage
        ' is recalculated only when a start date is in session and both dates parse.
        If (Session("IncidentStatus") = "Closed" Or Session("IncidentStatus") = "Resolved") _
        And Not IsNothing(Session("IncidentStartDate")) And Not Trim(WorklogDate.Text) = "" And IsDate(WorklogDate.Text) And IsDate(Session("IncidentStartDate")) Then
            Dim sDateStart As DateTime = CType(Session("IncidentStartDate"), DateTime)
            Dim sDateEnd As DateTime = CType(WorklogDate.Text, DateTime)
            Dim sSLAName As String = CType(Session("IncidentSLA"), String)
            If Trim(sSLAName) = "" Then
                sSLAName = "Default SLA"
            End If
            Dim objOutage As Object
            objOutage = CreateObject("EasyAccess.biz")
            ' A blank SLA name falls back to "Default SLA". The result is divided by 60 into
            ' ProblemDuration, so 150 becomes 2.5, replacing any typed duration.
            Dim sOutage As Double = objOutage.CalculateOutage(sDateStart, sDateEnd, sSLAName)
            objOutage = Nothing
            ProblemDuration.Text = sOutage / 60
        End If

        '*** New QID724 06292004 - START ******************
        If IsNumeric(ProblemDuration.Text) Then
            ' Commas become periods so a decimal comma still gives an SQL number: "2,5" is written
            ' as 2.5.
            strSQLString(12) = "CallDuration = " & Replace(ProblemDuration.Text, ",", ".")
        Else
            strSQLString(12) = "CallDuration = NULL"
        End If
        '*** New QID724 06292004 - END ******************

        strLoginID = Session("LoginID")
        Dim lIncidentID As Long
        ' A DBID that is not a whole number ends the save silently, before any update. Parsing
        ' also means the filter text holds only digits.
        If Not Long.TryParse(DBID.Text, lIncidentID) Then
            Exit Sub
        End If
        strSQL = "IncidentID = " & lIncidentID.ToString()

        '1. Update Incident
        RowID = lIncidentID.ToString()

        Dim objUpdate As Object
        Dim bizObject As Object
        Dim objCheckNotification As Object
        Dim objApp As Object

        objUpdate = CreateObject("BizClass.NET")
        ' EAUpdate receives the row ID, table name, filter, login and the assignment array, along
        ' with the session identity values.
        Dim iReturn As Object = objUpdate.EAUpdate(RowID, "Incident", strSQL, strLoginID, strSQLString, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objUpdate = Nothing

        '2. Get Appointment ID
        Dim lApptID As VariantType = CType(Session("RecordLockIncidentID"), VariantType)
        Dim sAssignedTo As String = CStr(Session("LoginID"))

        '3. Check Assignment Count before Creating Notification
        If (Session("AgentAssignments") = "Enabled") Then
            bizObject = CreateObject("BizClass.NET")
            Dim iAssignments As Object = bizObject.checkAssignmentCount(Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If

        objApp = CreateObject("EasyAccess.biz")
        Dim iReturn3 As Object = objApp.CheckNotificationCriteria(lApptID, sAssignedTo, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objApp = Nothing

        objCheckNotification = CreateObject("BizClass.NET")
        Dim lSLAReturn As Object = objCheckNotification.checkSLA(lApptID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objCheckNotification = Nothing

        WorklogLabel.Text = Application(Session("Language") & " Resolution") & " " & Application(Session("Language") & " for Incident") & " " & Session("RecordLockIncidentID")

        Dim lRecordlock As Object

        If (Session("RecordLockIncidentID") <> "" And Not Session("RecordLockIncidentID")) Then
            lRecordlock = Session("RecordLockIncidentID")
        End If

        ' SaveDirtyData runs before the redirect, and Page_Load calls RestoreDirtyData on the
        ' first load of the new request. Response.Redirect ends the request with a
        ' ThreadAbortException, which line1 ignores.
        SaveDirtyData()
        Response.Redirect("IncidentResolution.aspx")
line1:
        ' Any other error shows a generic failure message. The incident update may already have
        ' run if the error came after it.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=" & chr(34) & "vbscript" & chr(34) & ">MsgBox " & chr(34) & "The Incident could not be saved." & chr(34) & ", vbCritical, " & chr(34) & "" & Session("MsgBoxTitle") & "" & chr(34) & "" & "</script>"
        End If
    End Sub

End Class
