Imports System.Web.Mail
Imports EasyAccess
Imports FreeTextBoxControls

Partial Class ProjectWorklog
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Validates and saves one project worklog entry, then resets the form. The handler checks
    ''' Modify permission on the Project module and rejects a date it cannot parse, non-numeric
    ''' hours or a blank entry, showing each refusal as a client-side VBScript MsgBox. It then fills
    ''' an array of "Field = 'value'" strings, which EASave takes for a new entry and EAUpdate for
    ''' the entry named in WorklogID. The resulting key goes to CheckNotificationCriteria before the
    ''' form is cleared. The navigation handlers run SaveDirtyData before redirecting, and
    ''' GetServerTime falls back to the local clock when the server call fails.
    ''' </summary>
    Private Sub AddWorklog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddWorklog.Click
        ' Errors jump to Error_Renamed only when Tracing is "False"; otherwise they propagate. The
        ' jump shows a fixed English failure message, not one looked up by language.
        If Session("Tracing") = "False" Then On Error GoTo Error_Renamed

        Dim sUser As String
        Dim SQLStmt As String
        Dim objKeyAdd As Object

        Dim objBusiness As New bizClass

        ' Single quotes in the login ID are doubled before the check. A denial returns before any
        ' validation or save.
        If Not (objBusiness.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Project")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permissions to Modify a Project.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            objBusiness = Nothing
            Return
        End If
        objBusiness = Nothing

        Dim oRs As New ADODB.Recordset
        ' An empty date passes here; it is filled in later from the server or local clock.
        If (Not (IsDate(WorklogDate.Text)) And (Not (WorklogDate.Text = ""))) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Worklog Date is not the correct format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Return
        End If

        If (Not (IsDate(WorklogDate.Text)) And (Not (WorklogDate.Text = "")) And (Not (IsNothing(WorklogDate.Text)))) Then

            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Worklog Date is not the correct format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Return
        End If

        ' An empty hours field passes and is stored as zero below.
        If (Not (IsNumeric(WorklogDuration.Text)) And (Not (WorklogDuration.Text = ""))) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Hours is not the correct format. Please enter a Decimal or a Whole Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Return
        End If

        If (Not (IsNothing(WorklogDuration.Text)) And (Not (WorklogDuration.Text = ""))) Then
            If Not (IsNumeric(WorklogDuration.Text)) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Worklog Duration must be Numeric. Please enter the number of yours you have worked on this entry, example 30 minutes = 0.5 hours.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Return
            End If
        End If

        ' Trim makes an entry of only spaces count as empty.
        If Trim(WorklogEntry.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Worklog Details.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Return
        End If

        If Not (WorklogEntry.Text = "") Then

            ' Only slots 0 to 13 are filled; the rest stay Nothing. Slots 5 and 6 are set only for
            ' a new worklog, so an update sends no CreateDate or Submitter.
            Dim strItems(0 To 255) As Object
            Dim CVTime As Date
            ' The project comes from the record lock held in the session.
            strItems(0) = "ProjectID = '" & Session("RecordLockProjectID") & "'"
            strItems(1) = "Comments = '" & Replace(Replace(WorklogEntry.Text, "'", "''") & "'", ";", ";")


            If Trim(WorklogDuration.Text) = "" Then
                strItems(2) = "HoursWorked = 0"
            Else
                ' A decimal comma becomes a point, so "1,5" is stored as 1.5.
                strItems(2) = "HoursWorked = " & Replace(WorklogDuration.Text, ",", ".")

            End If

            If (WorklogDate.Text = "") Then
                ' When ServerTime is "Enabled", the time comes from the business object through
                ' GetServerTime. Any other value uses the web server clock.
                If Session("ServerTime") = "Enabled" Then
                    CVTime = GetServerTime()
                Else
                    CVTime = Now()
                End If
            Else
                ' The implicit conversion follows the same rules that IsDate already accepted
                ' above.
                CVTime = WorklogDate.Text
            End If


            ' Month, day, hour and minute are not zero-padded and seconds are dropped, so five
            ' past nine in the morning is written as 9:5.
            Dim tmpstr As String = CStr(Year(CVTime)) + "-" + CStr(Month(CVTime)) + "-" + CStr(Day(CVTime)) + " " + CStr(Hour(CVTime)) + ":" + CStr(Minute(CVTime))

            strItems(3) = "WorkLogDate = '" & tmpstr & "'"
            ' The selected resource names the agent. With no selection, or blank text, the
            ' logged-in user is recorded instead.
            If Not (IsNothing(Resource.SelectedItem)) Then

                If Not (Trim(Resource.SelectedItem.Text) = "") Then
                    strItems(4) = "Agent = '" & Replace(Resource.SelectedItem.Text, "'", "''") & "'"
                Else
                    strItems(4) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"
                End If
            Else
                strItems(4) = "Agent = '" & Replace(Session("LoginID"), "'", "''") & "'"
            End If
            ' An empty WorklogID marks a new entry; a filled one means an edit of that stored
            ' worklog.
            If (WorklogID.Text = "") Then
                Dim dtNow As Date = Now()
                If Not (Trim(CStr(Now())).Length = 0) And (IsDate(Now())) Then
                    Dim CreateDateTmp As String = ""
                    ' CreateDate and LastModifiedDate keep seconds, unlike WorkLogDate.
                    CreateDateTmp = CStr(Year(dtNow)) + "-" + CStr(Month(dtNow)) + "-" + CStr(Day(dtNow)) + " " + CStr(Hour(dtNow)) + ":" + CStr(Minute(dtNow)) + ":" + CStr(Second(dtNow))
                    strItems(5) = "CreateDate = '" & Trim(CreateDateTmp) & "'"
                End If

                'New worklog or No worklogid has been created yet.
                Dim tmpstr2 As String = ""
                tmpstr2 = CStr(Year(dtNow)) + "-" + CStr(Month(dtNow)) + "-" + CStr(Day(dtNow)) + " " + CStr(Hour(dtNow)) + ":" + CStr(Minute(dtNow)) + ":" + CStr(Second(dtNow))
                strItems(6) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
                strItems(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                strItems(8) = "LastModifiedDate = '" & Trim(tmpstr2) & "'"

            Else
                Dim tmpstr2 As String = ""
                Dim dtNow As Date = Now()
                tmpstr2 = CStr(Year(dtNow)) + "-" + CStr(Month(dtNow)) + "-" + CStr(Day(dtNow)) + " " + CStr(Hour(dtNow)) + ":" + CStr(Minute(dtNow)) + ":" + CStr(Second(dtNow))
                strItems(7) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                strItems(8) = "LastModifiedDate = '" & Trim(tmpstr2) & "'"


            End If
            ' Each list field is written only when an item is selected, with quotes doubled for
            ' the SQL literal.
            If Not IsNothing(Tier1.Text) Then
                strItems(9) = "Tier1 = '" & Replace(Tier1.Text, "'", "''") & "'"
            End If
            If Not IsNothing(Tier2.SelectedItem) Then
                strItems(10) = "Tier2 = '" & Replace(Tier2.SelectedItem.Text, "'", "''") & "'"
            End If
            If Not IsNothing(Tier3.SelectedItem) Then
                strItems(11) = "Tier3 = '" & Replace(Tier3.SelectedItem.Text, "'", "''") & "'"
            End If
            If Not IsNothing(Tier4.SelectedItem) Then
                strItems(12) = "Tier4 = '" & Replace(Tier4.SelectedItem.Text, "'", "''") & "'"
            End If
            If Not IsNothing(Rate.SelectedItem) Then
                ' Rate is stored as the item's text. The worklog cost query lists only rows whose
                ' Rate is 'Overtime Rate' or 'Standard Rate'.
                strItems(13) = "Rate = '" & Replace(Rate.SelectedItem.Text, "'", "''") & "'"
            End If

            Dim oBusinessAdd As Object
            If (WorklogID.Text = "") Then
                oBusinessAdd = CreateObject("EasyAccess.biz")
                ' EASave returns the new record's key, which feeds the notification check below.
                objKeyAdd = oBusinessAdd.EASave("ProjectWorkLog", "ProjectWorkLogID", strItems, Session("LoginType"), Session("LoginID"), Session.SessionID)
                oBusinessAdd = Nothing
            Else
                sUser = Session("LoginID")
                ' Val keeps only the leading number, so only digits reach the criteria. The raw
                ' text is passed as the id and kept as the key.
                SQLStmt = "ProjectWorkLogID = " & Val(WorklogID.Text)
                Dim id As Object
                id = WorklogID.Text

                oBusinessAdd = CreateObject("EasyAccess.biz")
                objKeyAdd = oBusinessAdd.EAUpdate(id, "ProjectWorkLog", SQLStmt, sUser, strItems, Session("LoginType"), Session("LoginID"), Session.SessionID)
                oBusinessAdd = Nothing
                objKeyAdd = id
            End If
        End If

        Dim objBusinessNotify As Object
        Dim collect As Object
        objBusinessNotify = CreateObject("EasyAccess.biz")
        ' Runs for both new and edited entries, keyed by the saved worklog.
        collect = objBusinessNotify.CheckNotificationCriteria(objKeyAdd, Session("LoginID"), "ProjectWorklog", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBusinessNotify = Nothing


        If ((Session("RecordLockProjectID") <> "") And Not (Session("RecordLockProjectID"))) Then
            Dim SRLProjectID As Object
            SRLProjectID = Session("RecordLockProjectID")
            BindData()
        End If
        ' The button is relabelled Save from the language table, then Clear_Worklog runs.
        AddWorklog.Enabled = True
        AddWorklog.Text = Application.Item(Session("Language") & " Save")
        Clear_Worklog()
        Exit Sub
Error_Renamed:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" The Worklog could not be saved. Please try again. "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        Exit Sub

    End Sub

    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo Error_Renamed

        ' Only the session is ended here. On a caught error the handler exits without a message.
        Session.Abandon()
        Response.Redirect("Login.aspx")

        Exit Sub
Error_Renamed:
        Exit Sub

    End Sub


    Public Function GetServerTime() As DateTime
        If Session("Tracing") = "False" Then On Error GoTo Error_Renamed
        Dim bizObject As Object
        bizObject = CreateObject("EasyAccess.biz")
        GetServerTime = bizObject.GetServerTime
        bizObject = Nothing
        Exit Function
Error_Renamed:
        ' On a caught error the web server's local time is returned instead of the server time.
        GetServerTime = Now()
        Exit Function
    End Function

    Private Sub GoBack_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo Error_Renamed

        ' SaveDirtyData runs before each redirect in these handlers. If it raises a caught error,
        ' the redirect is skipped and the user stays on the page.
        SaveDirtyData()
        Response.Redirect("Project.aspx?ProjectID=" & Session("RecordLockProjectID"))
        Exit Sub
Error_Renamed:
        Exit Sub
    End Sub

    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo Error_Renamed

        SaveDirtyData()
        ' The target is the console page stored in the session, not a fixed page.
        Response.Redirect(Session("ConsolePage"))

        Exit Sub
Error_Renamed:
        Exit Sub
    End Sub

    Private Sub Attachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then On Error GoTo Error_Renamed

        SaveDirtyData()

        Response.Redirect("ProjectAttachments.aspx")

        Exit Sub
Error_Renamed:
        Exit Sub
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo Error_Renamed

        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")

        Exit Sub
Error_Renamed:
        Exit Sub
    End Sub

End Class
