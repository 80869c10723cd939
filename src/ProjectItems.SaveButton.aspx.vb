Partial Class ProjectItems
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Validates the form, then fills row() with "Column = value" strings, one fixed slot per
    ''' column. It saves or updates the categorization record first, so that its ID can be linked in
    ''' row(30). It then inserts or updates the item itself and, on update, checks dependencies.
    ''' Finally it runs the notification check and reloads the page. Each validation failure and the
    ''' dependency message end the handler early, leaving a client-side message box in ErrorMessage.
    ''' </summary>
    Private Sub SaveProjectItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveProjectItem.Click

        Dim sql As String
        Dim strLoginID As String
        ' These four locals are untyped Objects, so calls made through rsItem are late-bound and
        ' resolved only at run time.
        Dim ProjectItemID
        Dim rsItem
        Dim newItemID
        Dim result

        ' When armed, any runtime error jumps to ErrorHandler. That handler shows the message in a
        ' client-side message box on this page rather than sending the user to ErrorPage.aspx.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Response.Redirect ends the request by aborting the thread, so nothing below runs for a
        ' timed-out session. ErrorHandler ignores that abort.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim bizObject As New bizClass

        ' The login ID has its single quotes doubled before the check. Modify permission on
        ' Project is required for both new and existing items.
        If Not (bizObject.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Project")) Then
            ' The message text comes from Application state, under a key made of the session
            ' language followed by a space and the English phrase. The same pattern is used for
            ' every message in this handler.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to modify a Project.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            bizObject = Nothing
            Exit Sub
        End If
        bizObject = Nothing

        ' Slots a branch skips stay Nothing. For example, row(25) to row(27) are set only when the
        ' matching cost text is numeric, and row(10) to row(17) only when their control or
        ' selection exists.
        Dim row(255)
        Dim rs As New ADODB.Recordset
        ' Receives the text returned by the dependency check in the update branch.
        Dim y As String 'Bug 2273

        '-----------------------------------------------BEGIN NEW ERROR CHECKING ---------------------------------------------------------

        If Trim(Name.Text) = "" Then
            ' The checks run in order and stop at the first failure, so one click shows at most
            ' one message.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please enter the Item Name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Trim(Sequence.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please enter the Item Sequence. Please use a whole Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Trim(Sequence.Text) <> "" AndAlso Not IsNumeric(Sequence.Text) Then
            ' Reached only for non-blank text, because the blank case was caught just above.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Sequence is not an Integer. Please enter a whole Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
            'This is to deal with the fact that decimal numbers in the text box throw and exception after an update fails which results
            'in the data request not getting made which causes a forward error. If I can find out why the exception is being caught and why
            'the error is cascading down the bug will leave and this check can be removed. This test for just the absence of a decimal 
            'after the isnumeric check for numbers.
        ElseIf InStr(Sequence.Text, ".") > 0 Or InStr(Sequence.Text, ",") > 0 Then
            ' IsNumeric accepts text such as "2.5" or "2,0", so both separators are refused here.
            ' "12" passes, while "12.0" is rejected.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Sequence is not an Integer. Please enter a whole Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Trim(Description.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please enter the Item Description.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not (IsDate(ProposedStart.Text)) And Not (ProposedStart.Text = "") And Not (IsNothing(ProposedStart.Text)) Then
            ' An empty date box is allowed. Only non-empty text that IsDate cannot parse is
            ' refused. The same rule holds for the five date checks that follow.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Proposed Start Date is not a proper Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not (IsDate(ActualStart.Text)) And Not (ActualStart.Text = "") And Not (IsNothing(ActualStart.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Actual Start Date is not a proper Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not (IsDate(ProposedEnd.Text)) And Not (ProposedEnd.Text = "") And Not (IsNothing(ProposedEnd.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Proposed End Date is not a proper Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not (IsDate(ActualEnd.Text)) And Not (ActualEnd.Text = "") And Not (IsNothing(ActualEnd.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Actual End date is not a proper Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not (IsDate(Deadline.Text)) And Not (Deadline.Text = "") And Not (IsNothing(Deadline.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Deadline Date is not a proper Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not (IsDate(AuditDate.Text)) And Not (AuditDate.Text = "") And Not (IsNothing(AuditDate.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Audit Date is not a proper Date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not IsNothing(PercentageCompleted) AndAlso ((Trim(Len(PercentageCompleted.Text)) > 0) AndAlso (Not (IsNumeric(PercentageCompleted.Text)) OrElse CDbl(PercentageCompleted.Text) < 0 OrElse CDbl(PercentageCompleted.Text) > 100)) Then
            ' A blank percentage is allowed. Otherwise the text must be numeric and between 0 and
            ' 100 inclusive, so "100" passes and "100.5" or "-1" fail.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please specify the Percentage Complete as a Number between 0 and 100.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        '-----------------------------------------------END NEW ERROR CHECKING -----------------------------------------------------------


        row(0) = "ProjectPhase = '" & Replace(Phase.SelectedItem.Text, "'", "''") & "'"
        'BUG#4870
        row(1) = "ItemName = '" & Replace(Name.Text, "'", "''") & "'"
        ' The project ID comes from the session's project lock entry and is written unquoted, as a
        ' number.
        row(2) = "ProjectID = " & Session("RecordLockProjectID")
        row(3) = "Description = '" & Replace(Description.Text, "'", "''") & "'"
        row(4) = "Sequence = '" & Replace(Sequence.Text, "'", "''") & "'"
        row(5) = "ItemType = '" & Replace(ItemType.SelectedItem.Text, "'", "''") & "'"
        row(6) = "Priority = '" & Priority.SelectedItem.Text & "'"
        row(7) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
        ' Tier1 takes the project's tier from the session, while Tier2 repeats the phase text
        ' already stored in row(0).
        row(8) = "Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "'"
        row(9) = "Tier2 = '" & Replace(Phase.SelectedItem.Text, "'", "''") & "'"

        If Not IsNothing(Tier3) Then
            If Trim(Tier3.Text) <> "" Then
                ' Tier3 falls back to the item name when its own box is blank. It becomes NULL
                ' only when both are blank.
                row(10) = "Tier3 = '" & Replace(Tier3.Text, "'", "''") & "'"
            ElseIf Trim(Name.Text) <> "" Then
                row(10) = "Tier3 = '" & Replace(Name.Text, "'", "''") & "'"
            Else
                row(10) = "Tier3 = NULL"
            End If
        End If

        If Not IsNothing(Tier4) Then
            ' A single space is the blank choice and becomes NULL. Any other text, including an
            ' empty string, is stored as given.
            If Tier4.Text <> " " Then
                row(11) = "Tier4 = '" & Replace(Tier4.Text, "'", "''") & "'"
            Else
                row(11) = "Tier4 = NULL"
            End If
        End If

        ' With no selection the slot stays unset and no Company assignment is built. The same
        ' applies to the dropdowns below.
        If Not IsNothing(Company.SelectedItem) Then
            If Company.SelectedItem.Text <> " " Then
                row(12) = "Company = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
            Else
                row(12) = "Company = NULL"
            End If
        End If

        If Not IsNothing(BusinessUnit.SelectedItem) Then
            If BusinessUnit.SelectedItem.Text <> " " Then
                row(13) = "BusinessUnit = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
            Else
                row(13) = "BusinessUnit = NULL"
            End If
        End If

        If Not IsNothing(SiteDropDown.SelectedItem) Then
            If SiteDropDown.SelectedItem.Text <> " " Then
                row(14) = "Site = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
            Else
                row(14) = "Site = NULL"
            End If
        End If

        If Not IsNothing(Organization.SelectedItem) Then
            If Organization.SelectedItem.Text <> " " Then
                row(15) = "Organization = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
            Else
                row(15) = "Organization = NULL"
            End If
        End If

        If Not IsNothing(Department.SelectedItem) Then
            If Department.SelectedItem.Text <> " " Then
                row(16) = "Department = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
            Else
                row(16) = "Department = NULL"
            End If
        End If

        If Not IsNothing(AssignedTo.SelectedItem) Then
            'Bug 2924
            If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
                ' The inner IsNothing test repeats the outer one, so only the single-space check
                ' decides between a name and NULL.
                row(17) = "AssignedTo = '" & Replace(AssignedTo.SelectedItem.Text, "'", "''") & "'"
            Else
                row(17) = "AssignedTo = NULL"
            End If
        End If

        'BUG# 3521: Put in the code from the Requests() to format date fields to SQL.
        'proposed start
        If Trim(ProposedStart.Text) <> "" And IsDate(ProposedStart.Text) Then
            Dim row1 As String = ""
            ' The parts are joined without zero-padding, so a time of 9:05:00 becomes "9:5:0"
            ' after the year-month-day part. CDate parses the box text using the current culture.
            row1 = row1 & CStr(Year(CDate(ProposedStart.Text))) & "-" & CStr(Month(CDate(ProposedStart.Text))) & "-" & CStr(Day(CDate(ProposedStart.Text))) & " " & CStr(Hour(CDate(ProposedStart.Text))) & ":" & CStr(Minute(CDate(ProposedStart.Text))) _
                    & ":" & CStr(Second(CDate(ProposedStart.Text)))

            'The "00001' was removed from the middle of the line.
            row(18) = "ProposedStartDate = '" & row1 & "'"
        Else
            ' Blank or unparsable text writes NULL, so clearing the box erases the stored date on
            ' update.
            row(18) = "ProposedStartDate = NULL"
        End If

        'actual start
        If Trim(ActualStart.Text) <> "" And IsDate(ActualStart.Text) Then
            Dim row2 As String = ""
            ' Same year-month-day hour:minute:second text as the proposed start. The other four
            ' dates below follow it too.
            row2 = row2 & CStr(Year(CDate(ActualStart.Text))) & "-" & CStr(Month(CDate(ActualStart.Text))) & "-" & CStr(Day(CDate(ActualStart.Text))) & " " & CStr(Hour(CDate(ActualStart.Text))) & ":" & CStr(Minute(CDate(ActualStart.Text))) _
                    & ":" & CStr(Second(CDate(ActualStart.Text)))

            'removed The "00001' was removed from the middle of the line.
            row(19) = "ActualStartDate = '" & row2 & "'"
        Else
            row(19) = "ActualStartDate = NULL"
        End If

        'proposed end
        If Trim(ProposedEnd.Text) <> "" And IsDate(ProposedEnd.Text) Then
            Dim row3 As String = ""
            row3 = row3 & CStr(Year(CDate(ProposedEnd.Text))) & "-" & CStr(Month(CDate(ProposedEnd.Text))) & "-" & CStr(Day(CDate(ProposedEnd.Text))) & " " & CStr(Hour(CDate(ProposedEnd.Text))) & ":" & CStr(Minute(CDate(ProposedEnd.Text))) _
                    & ":" & CStr(Second(CDate(ProposedEnd.Text)))

            'removed The "00001' was removed from the middle of the line
            row(20) = "ProposedEndDate = '" & row3 & "'"
        Else
            row(20) = "ProposedEndDate = NULL"
        End If

        'actual end
        If Trim(ActualEnd.Text) <> "" And IsDate(ActualEnd.Text) Then
            Dim row4 As String = ""
            row4 = row4 & CStr(Year(CDate(ActualEnd.Text))) & "-" & CStr(Month(CDate(ActualEnd.Text))) & "-" & CStr(Day(CDate(ActualEnd.Text))) & " " & CStr(Hour(CDate(ActualEnd.Text))) & ":" & CStr(Minute(CDate(ActualEnd.Text))) _
                    & ":" & CStr(Second(CDate(ActualEnd.Text)))

            'removed The "00001' was removed from the middle of the line.
            row(21) = "ActualEndDate = '" & row4 & "'"
        Else
            row(21) = "ActualEndDate = NULL"
        End If

        'dead line
        If Trim(Deadline.Text) <> "" And IsDate(Deadline.Text) Then
            Dim row5 As String = ""

            row5 = row5 & CStr(Year(CDate(Deadline.Text))) & "-" & CStr(Month(CDate(Deadline.Text))) & "-" & CStr(Day(CDate(Deadline.Text))) & " " & CStr(Hour(CDate(Deadline.Text))) & ":" & CStr(Minute(CDate(Deadline.Text))) _
                    & ":" & CStr(Second(CDate(Deadline.Text)))

            'changed the format of Deadline
            row(22) = "Deadline = '" & row5 & "'"
        Else
            row(22) = "Deadline = NULL"
        End If

        'audit date
        If Trim(AuditDate.Text) <> "" And IsDate(AuditDate.Text) Then
            Dim row6 As String = ""

            row6 = row6 & CStr(Year(CDate(AuditDate.Text))) & "-" & CStr(Month(CDate(AuditDate.Text))) & "-" & CStr(Day(CDate(AuditDate.Text))) & " " & CStr(Hour(CDate(AuditDate.Text))) & ":" & CStr(Minute(CDate(AuditDate.Text))) _
                    & ":" & CStr(Second(CDate(AuditDate.Text)))

            'changed the format of AuditDate
            row(23) = "AuditDate = '" & row6 & "'"
        Else
            row(23) = "AuditDate = NULL"
        End If

        'Submitter
        row(24) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"

        'Project Cost values
        If Trim(ProjectedCost.Text) <> "" AndAlso IsNumeric(Replace(ProjectedCost.Text, ",", ".")) Then
            ' A comma becomes a point, so "1234,5" is written as the bare number 1234.5. Blank or
            ' non-numeric text leaves the slot unset, and the column is not assigned.
            row(25) = "ProjectedCost = " & Replace(ProjectedCost.Text, ",", ".")
        End If

        If Trim(ActualCost.Text) <> "" AndAlso IsNumeric(Replace(ActualCost.Text, ",", ".")) Then
            row(26) = "ActualCost = " & Replace(ActualCost.Text, ",", ".")
        End If

        If Trim(CurrentCost.Text) <> "" AndAlso IsNumeric(Replace(CurrentCost.Text, ",", ".")) Then
            row(27) = "CurrentCost = " & Replace(CurrentCost.Text, ",", ".")
        End If

        'project percentage completed value
        If Trim(PercentageCompleted.Text) <> "" Then
            ' The percentage was range-checked during validation, so only the comma is swapped
            ' here.
            row(29) = "PercentageComplete = " & Replace(PercentageCompleted.Text, ",", ".")
        End If

        ' SQLrow holds the categorization record's columns, filled from the Tier boxes with
        ' fallbacks to the item name.
        Dim SQLrow(255)
        'BUG#4870
        SQLrow(0) = "Product = '" & Replace(Tier1.Text, "'", "''") & "'"

        sql = "Product = '" & Replace(Tier1.Text, "'", "''") & "'"

        If Not IsNothing(Tier2.Text) And Trim(Tier2.Text) <> "" Then
            SQLrow(1) = "Version = '" & Replace(Tier2.Text, "'", "''") & "'"
            sql = sql & " And Version = '" & Replace(Tier2.Text, "'", "''") & "'"
        Else
            ' When Tier2 is blank, Version takes the item name.
            SQLrow(1) = "Version = '" & Replace(Name.Text, "'", "''") & "'"
            sql = sql & " And Version = '" & Replace(Name.Text, "'", "''") & "'"
        End If

        If Not IsNothing(Tier3.Text) And Trim(Tier3.Text) <> "" Then
            SQLrow(2) = "Platform = '" & Replace(Tier3.Text, "'", "''") & "'"
            sql = sql & " And  Platform = '" & Replace(Tier3.Text, "'", "''") & "'"
        Else
            ' When Tier3 is blank, the stored Platform takes the item name.
            SQLrow(2) = "Platform = '" & Replace(Name.Text, "'", "''") & "'"
            sql = sql & " And  Platform = '-- All --'"
        End If

        If Not IsNothing(Tier4.Text) And Trim(Tier4.Text) <> "" Then
            SQLrow(3) = "DB = '" & Replace(Tier4.Text, "'", "''") & "'"
            sql = sql & " And DB = '" & Replace(Tier4.Text, "'", "''") & "'"
        Else
            ' When Tier4 is blank, the stored DB is the literal '-- All --'.
            SQLrow(3) = "DB = '-- All --'"
            sql = sql & " And DB = '-- All --'"

        End If

        'Changed the Row() to SQLrow()
        'This fields are defaulted because they are being phase out.
        SQLrow(4) = "Company = ''"

        sql = sql & " And Company = ''"
        'Changed the Row() to SQLrow()
        SQLrow(5) = "EAModule = ''"

        ' A blank categorization ID means no categorization exists yet. EASave creates it, and its
        ' returned ID is written back to the text box so row(30) below can link it. Otherwise
        ' EAUpdate changes the existing record.
        If Trim(ProjectItemCategorizationID.Text) = "" Then
            rsItem = CreateObject("EasyAccess.biz")
            newItemID = rsItem.EASave("Categorizations", "CategorizationID", SQLrow, Session("LoginType"), Session("LoginID"), Session.SessionID)
            'End Edit in Bug 2989
            rsItem = Nothing
            ProjectItemCategorizationID.Text = newItemID
        Else
            Dim objectstring
            ' RecordIdText turns the box text into plain invariant digits before it goes into the
            ' key condition. Text that is not an integer throws here, and ErrorHandler reports it
            ' when armed.
            objectstring = "CategorizationID = " & RecordIdText(ProjectItemCategorizationID.Text)
            strLoginID = Replace(Session("LoginID"), "'", "''")
            ProjectItemID = RecordIdText(ProjectItemCategorizationID.Text)

            'Bug 2989
            'Start Edit
            rsItem = CreateObject("EasyAccess.biz")
            result = rsItem.EAUpdate(ProjectItemID, "Categorizations", objectstring, strLoginID, SQLrow, Session("LoginType"), Session("LoginID"), Session.SessionID)
            'End Edit in Bug 2989
            rsItem = Nothing
        End If
        ' Tested after the save, so a categorization ID created just above is linked to the item.
        If Trim(ProjectItemCategorizationID.Text) <> "" Then
            row(30) = "ProjectItemCategorizationID = " & RecordIdText(ProjectItemCategorizationID.Text)
        Else
            row(30) = "ProjectItemCategorizationID = NULL"
        End If

        'Bug#4896
        If Not IsNothing(Phase.SelectedItem) Then
            If Trim(Phase.SelectedItem.Text) <> "" Then
                ' The phase link uses the dropdown's Value, while row(0) and row(9) store its
                ' display text.
                row(31) = "ProjectPhaseID = " & Phase.SelectedItem.Value
            Else
                row(31) = "ProjectPhaseID = NULL"
            End If
        Else
            row(31) = "ProjectPhaseID = NULL"
        End If

        strLoginID = Session("LoginID")

        'need is the begin of edit information
        If Trim(DBID.Text) = "" Then
            rsItem = CreateObject("EasyAccess.biz")
            ' A blank DBID means a new item. EASave returns the new ID, which becomes DBID, the
            ' lock entry and the notification key. The button text then switches to the localized
            ' "Modify".
            newItemID = rsItem.EASave("ProjectItem", "ProjectItemID", row, Session("LoginType"), Session("LoginID"), Session.SessionID)
            rsItem = Nothing
            DBID.Text = newItemID
            'Record Locking
            'Kill/remove any existing RecordLockProjectID (in case they were navigated away) then set to current ID
            Session.Remove("RecordLockProjectItemID")
            Session.Add("RecordLockProjectItemID", newItemID)
            'SE00020225 - Replace character and word Modify to Language.
            SaveProjectItem.Text = Application(Session("Language") & " Modify")

        Else

            'Begin Edit in Bug 3760.
            Dim objectstring

            ' Key condition naming the record to update, built from the normalized ID.
            objectstring = "ProjectItemID = " & RecordIdText(DBID.Text)

            'Bug 2989
            'Start Edit
            ProjectItemID = RecordIdText(DBID.Text)
            rsItem = CreateObject("EasyAccess.biz")
            ' In this branch newItemID takes EAUpdate's return value, and that value is what
            ' CheckNotificationCriteria receives below.
            newItemID = rsItem.EAUpdate(ProjectItemID, "ProjectItem", objectstring, strLoginID, row, Session("LoginType"), Session("LoginID"), Session.SessionID)
            rsItem = Nothing
            'END Edit in Bug 2989

            'Check Dependency
            rsItem = CreateObject("EasyAccess.biz")
            ' Checks the item against its project, which is identified by the session's project
            ' lock ID.
            y = rsItem.checkDependency("Project", Session("RecordLockProjectID"), "ProjectItem", ProjectItemID)
            rsItem = Nothing

            ' Any text other than "No Dependencies" is shown and ends the handler. The item update
            ' above has already been sent, but the notification check and the reload are skipped.
            If y <> "No Dependencies" Then
                ' Double quotes are doubled so the text stays inside the VBScript string literal.
                y = Replace(y, """", """""")
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""  " & y & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub

            End If

        End If
        'End Edit in Bug 3760.

        rsItem = CreateObject("EasyAccess.biz")
        ' Runs for both new and updated items once the item save has gone through.
        result = rsItem.CheckNotificationCriteria(newItemID, Session("LoginID"), "ProjectItem", Session("LoginType"), Session("LoginID"), Session.SessionID)
        rsItem = Nothing

        'assign it temporary variable to disable right click on grid which
        'causes a javascript error
        Dim temp
        ' DBID's text is captured before ClearDirtyData runs and then written to the lock entry,
        ' so the reloaded page reopens the saved item.
        temp = DBID.Text
        Dim strUserLoginID As String
        strUserLoginID = Session("LoginID")

        ClearDirtyData()
        ' These resource and delete controls are enabled once the item has been saved.
        Delete.Enabled = True
        AddResource.Enabled = True
        SelectResource.Enabled = True
        SelectResourceLabel.Enabled = True
        ItemResources.Enabled = True
        ItemResourceLabel.Enabled = True

        Session.Remove("RecordLockProjectItemID")
        Session.Add("RecordLockProjectItemID", temp)

        ' The reload ends the request with a thread abort. ErrorHandler skips that exception, so
        ' no message box is shown for it.
        Response.Redirect("ProjectItems.aspx")
        Exit Sub

ErrorHandler:
        ' Quotes in the error text are doubled, and CR and LF become spaces, so the text stays a
        ' single VBScript string literal on one line.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Parses the text as a Long with invariant culture, allowing surrounding white space and a
    ''' leading sign, and returns its canonical digits: " 0042 " gives "42" and "-7" gives "-7".
    ''' Empty text, non-integer text or values beyond the Long range throw.
    ''' </summary>
    Private Function RecordIdText(ByVal value As String) As String
        Return Long.Parse(value, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
