Imports System.Data
Imports System.Drawing
Imports System.Globalization
Imports System.Web.UI


Partial Class ChangeWorklog
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves a worklog entry for the change whose id is in Session("RecordLockChangeID"), then
    ''' resets the form and refreshes the worklog count. The date, duration and comment are checked
    ''' first, then an array of "column = value" strings is filled. A blank WorklogID inserts
    ''' through EASave; otherwise the entry is updated through EAUpdate, keyed by ChangeWorkLogID.
    ''' The resulting id goes to CheckNotificationCriteria, the form is cleared, and a fresh EAGet
    ''' on ChangeWorkLog sets the Worklogs caption. With tracing "False", any runtime error ends at
    ''' Errorhandler with a generic save-failure message.
    ''' </summary>
    Private Sub AddWorklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddWorklog.Click
        Dim RetVal As Object
        Dim sVerb As String
        Dim sMergeAdd As String
        Dim sDateString As String
        Dim theValue As Object

            If Session("Tracing") = "False" Then On Error GoTo Errorhandler

            ' A blank date is accepted and later replaced by the current time.
            If IsDate(WorklogDate.Text) = False And WorklogDate.Text <> "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Worklog Date is not the correct format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            ElseIf IsDate(WorklogDate.Text) = False And WorklogDate.Text <> "" Then
                If Not IsNothing(WorklogDate.Text) Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Worklog Date is not a proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
            ' A blank duration is accepted and stored as 0. Any non-blank value that IsNumeric
            ' rejects stops the save.
            If IsNumeric(WorklogDuration.Text) = False And WorklogDuration.Text <> "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Duration is not the correct format. Please enter a number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            ElseIf IsNothing(WorklogDuration.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Worklog Duration is required. Please enter the number of hours you have worked on this entry, example 30 Minutes = 0.5 hours.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            ElseIf Not IsNothing(WorklogDuration.Text) And WorklogDuration.Text <> "" AndAlso Not IsNumeric(WorklogDuration.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Worklog Duration is required. Please enter the number of hours you have worked on this entry, example 30 Minutes = 0.5 hours.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            ' Trim makes a comment made only of spaces count as empty.
            If Trim(WorklogEntry.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Worklog Comment.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub

            End If
            If WorklogEntry.Text <> "" Then
                Dim NewWorklogDate As Date
                ' The array has 256 slots, but only indexes 0 to 8 are filled. On an update, slots
                ' 5 and 6 stay empty, so CreateDate and Submitter are left out.
                Dim saveString(255) As Object
                Dim saveID As Object

                saveString(0) = "ChangeID = '" & Session("RecordLockChangeID") & "'"
                saveString(1) = "Comments = '" & Replace(Replace(WorklogEntry.Text, "'", "''") & "'", ";", ";")
                If Trim(WorklogDuration.Text) = "" Then
                    saveString(2) = "HoursWorked = 0"
                Else
                    ' Commas are turned into dots and the number is parsed and written with the
                    ' invariant culture. "1,5" and "1.5" both become "HoursWorked = 1.5" whatever
                    ' the server culture is.
                    saveString(2) = "HoursWorked = " & Double.Parse(Replace(Trim(WorklogDuration.Text), ",", "."), NumberStyles.Float, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
                End If
                ' For a blank date, the time comes from GetServerTime when Session("ServerTime")
                ' is "Enabled", otherwise from the web server's own clock.
                If WorklogDate.Text = "" Then
                    If Session("ServerTime") = "Enabled" Then
                        NewWorklogDate = GetServerTime()
                    Else
                        NewWorklogDate = Now
                    End If
                Else
                    NewWorklogDate = CDate(WorklogDate.Text)
                End If
                ' The string is year-month-day hour:minute, unpadded and without seconds. A time
                ' of 9:05 is written as "9:5".
                sDateString = Year(NewWorklogDate) & "-" & Month(NewWorklogDate) & "-" & Day(NewWorklogDate) & " " & Hour(NewWorklogDate) & ":" & Minute(NewWorklogDate)
                saveString(3) = "WorkLogDate = '" & sDateString & "'"
                saveString(4) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"
                ' A new entry gets CreateDate, Submitter and both LastModified fields. An existing
                ' one gets only the LastModified pair. On insert, CreateDate and LastModifiedDate
                ' come from the same dtNow, so they are equal.
                If WorklogID.Text = "" Then
                    Dim dtNow As Date = Date.Now
                    If Not Trim(CStr(Date.Now)).Length = 0 And IsDate(Date.Now) Then
                        Dim temp As String = ""
                        temp &= Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow)
                        temp &= " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                        saveString(5) = "CreateDate = '" & Trim(temp) & "'"
                    End If

                    Dim temp2 As String = ""
                    temp2 &= Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow)
                    temp2 &= " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                    saveString(6) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
                    saveString(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                    saveString(8) = "LastModifiedDate = '" & Trim(temp2) & "'"
                Else
                    Dim temp As String = ""
                    Dim dtNow As Date = Date.Now
                    temp &= Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow)
                    temp &= " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                    saveString(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                    saveString(8) = "LastModifiedDate = '" & Trim(temp) & "'"
                End If

                If WorklogID.Text = "" Then
                    'ChangeWorkLog table
                    Dim obizEA As Object
                    obizEA = CreateObject("EasyAccess.biz")
                    ' For an insert, RetVal is whatever EASave returns. It is passed on to the
                    ' notification check below.
                    RetVal = obizEA.EASave("ChangeWorkLog", "ChangeWorkLogID", saveString, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    obizEA = Nothing
                Else
                    sVerb = Session("LoginID")
                    ' Val reads leading digits and stops at the first other character, so "12abc"
                    ' gives 12 and a non-numeric id gives 0.
                    sMergeAdd = "ChangeWorkLogID = " & CLng(Val(WorklogID.Text))
                    saveID = CStr(CLng(Val(WorklogID.Text)))


                    Dim obizEA As Object
                    obizEA = CreateObject("EasyAccess.biz")
                    RetVal = obizEA.EAUpdate(saveID, "ChangeWorkLog", sMergeAdd, sVerb, saveString, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    obizEA = Nothing

                    ' After an update, the id of the edited entry stands in for the save result,
                    ' so notifications get an id in both branches.
                    RetVal = saveID
                End If
            End If

            Dim obizEventEA As Object
            obizEventEA = CreateObject("EasyAccess.biz")

            ' The notification check runs after every successful save, for both inserts and
            ' updates.
            theValue = obizEventEA.CheckNotificationCriteria(RetVal, Session("LoginID"), "ChangeWorklog", Session("LoginType"), Session("LoginID"), Session.SessionID)

            obizEventEA = Nothing

            ' Clearing WorklogID matters: the next click sees it blank and inserts a new entry
            ' instead of overwriting this one.
            WorklogEntry.Text = ""
            WorklogDuration.Text = ""
            WorklogDate.Text = ""
            WorklogID.Text = ""
            Submitter.Text = ""
            LastModifiedBy.Text = ""
            LastModifiedDate.Text = ""
            CreateDate.Text = ""

            WorklogLabel.Text = Application.Item(Session("Language") & " Worklogs for Change") & " " & Session("RecordLockChangeID")

            AddWorklog.Text = Application.Item(Session("Language") & " Save")
            DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")

            ' The delete and confirmation buttons are disabled because no worklog is selected
            ' after the reset.
            DeleteWorklog.Enabled = False
            Yes.Enabled = False
            No.Enabled = False

            ClearDirtyData()

            If Session("RecordLockChangeID") <> "" And Not Session("RecordLockChangeID") Then
                theValue = Session("RecordLockChangeID")
                BindData()
            End If

            Dim dsOpenChanges As New DataSet

            Dim obiz As Object
            obiz = CreateObject("BizClass.NET")

            ' The rows are fetched for the current change, newest first, but only their count is
            ' used. One row gives "1 Worklog", three give "3 Worklogs". Zero rows leave the
            ' caption and its style unchanged.
            dsOpenChanges = obiz.EAGet("ChangeWorkLog", "ChangeID", "ChangeID = " & Session("RecordLockChangeID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If dsOpenChanges.Tables(0).Rows.Count > 0 Then
                Worklogs.ForeColor = Color.DarkBlue
                Worklogs.Font.Bold = True
                If dsOpenChanges.Tables(0).Rows.Count = 1 Then
                    Worklogs.Text = dsOpenChanges.Tables(0).Rows.Count & " Worklog"
                Else
                    Worklogs.Text = dsOpenChanges.Tables(0).Rows.Count & " Worklogs"
                End If

            End If

            dsOpenChanges.Dispose()

            obiz = Nothing
    Exit Sub

Errorhandler:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" The Worklog could not be saved. Please try again. "", vbExclamation, """ & Session("MsgBoxTitle") & """</script>"

    End Sub


    ''' <summary>
    ''' Abandons the session and then redirects to the login page. Any error is ignored by the empty
    ''' handler.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
    If Session("Tracing") = "False" Then On Error GoTo Errorhandler
        Session.Abandon()

        Response.Redirect("Login.aspx")
    Exit Sub

Errorhandler:

    End Sub

    ''' <summary>
    ''' Gets the time from the late-bound server object. If that call fails while tracing is
    ''' "False", it falls back to the web server's local time.
    ''' </summary>
    Public Function GetServerTime() As Date
          If Session("Tracing") = "False" Then On Error GoTo Errorhandler
            Dim obiz As Object
            obiz = CreateObject("EasyAccess.biz")
            GetServerTime = obiz.GetServerTime
            obiz = Nothing
           Exit Function
Errorhandler:
        Return Now
    End Function
    ''' <summary>
    ''' SaveDirtyData must run first, because Response.Redirect ends the current request. Code
    ''' placed after the redirect would not run.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo Errorhandler
        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))
    Exit Sub
Errorhandler:

    End Sub
End Class
