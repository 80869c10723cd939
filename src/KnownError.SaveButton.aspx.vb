Partial Public Class KnownError
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Validates the form, then builds KnownErrorFields as "Column = 'value'" strings. It inserts
    ''' when KnownErrorDBID is blank and updates otherwise. A result of -1 stops with a license
    ''' message. On success it stamps Application state, runs the notification, SLA and assignment
    ''' checks, enables the record buttons, clears dirty data, sets the lock session keys and
    ''' reloads the page.
    ''' </summary>
    Private Sub SaveIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveIncident.Click
        ' With tracing on, no handler is installed and errors propagate; otherwise they jump to
        ' ErrorTrap.
        If Session("Tracing") = "False" Then On Error GoTo ErrorTrap

        'Page Setup and Error Handling
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        '----- CHECK RIGHTS -----
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to create a Known Error.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

            Exit Sub
        End If


        'Variable Dimensions
        Dim DBUser As String
        ' The array has 256 slots (0 to 255). Only indexes 0 through 27 are assigned below, and on
        ' an update 24 and 25 stay unassigned.
        Dim KnownErrorFields(255) As Object
        Dim ReturnValue As String
        Dim Answer As Object
        Dim MaxCount As Boolean
        Dim Sql As Object

        Dim thebiz As Object
        Dim KnownErrorDBIDReturned As Object
        Dim KnownErrorDBIDNumber As Object
        Dim RequestLoginID As String
        Dim StatusOK As Boolean
        Dim RoleAssignment As String

        ' OrElse keeps Text from being read when no item is selected. A blank " " item trims to ""
        ' and is rejected as well.
        If IsNothing(Status.SelectedItem) OrElse Trim(Status.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Status.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Status)
            Exit Sub
        End If
        If IsNothing(Priority.SelectedItem) OrElse Trim(Priority.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Priority.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Priority)
            Exit Sub
        End If

        'make sure the certain fields have data in them
        If Trim(Summary.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter a Summary.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Summary)
            Exit Sub
        End If
        ' A blank Start Date passes; only non-blank text that IsDate cannot parse is rejected.
        If Not IsDate(StartDate.Text) And Not StartDate.Text = "" And Not IsNothing(StartDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Start Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(StartDate)
            Exit Sub
        End If

        If Session("ForceCategorizations") = "Enabled" Then
            ' The blank " " product item trims to "", so it counts as no categorization.
            If Trim(Product.SelectedItem.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You must select a Categorization in order to save a Known Error.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                SetFocus(Product)
                Exit Sub
            End If
        End If

        thebiz = CreateObject("EasyAccess.biz")
        ' The transition is checked against the current id text, which is blank for a new record,
        ' and the chosen status text, before anything is written.
        StatusOK = thebiz.CheckStatusTransition("KnownError", KnownErrorDBID.Text, Status.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        thebiz = Nothing
        If StatusOK = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " This is an Invalid Status Transistion. Please select another Status.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Status)
            Exit Sub
        End If

        'Organize the fields into the KnownErrorFields Array for passing into the database
        If Not IsNothing(ViewAccess.SelectedItem) Then
            ' The blank " " item means no choice and saves an empty string. Any other value is
            ' quoted with its single quotes doubled, so O'Brien becomes 'O''Brien'. The same rule
            ' is repeated for each drop-down below.
            If ViewAccess.SelectedItem.Value <> " " Then
                KnownErrorFields(0) = "ViewAccess = '" & Replace(ViewAccess.SelectedItem.Value, "'", "''") & "'"
            Else
                KnownErrorFields(0) = "ViewAccess = ''"
            End If
        End If

        If Not IsNothing(StatusReason.SelectedItem) Then
            If StatusReason.SelectedItem.Value <> " " Then
                KnownErrorFields(1) = "StatusReason = '" & Replace(StatusReason.SelectedItem.Value, "'", "''") & "'"
            Else
                KnownErrorFields(1) = "StatusReason = ''"
            End If
        End If

        If Not IsNothing(Category.SelectedItem) Then
            If Category.SelectedItem.Value <> " " Then
                KnownErrorFields(2) = "Category = '" & Replace(Category.SelectedItem.Value, "'", "''") & "'"
            Else
                KnownErrorFields(2) = "Category = ''"
            End If
        End If

        If Not IsNothing(Impact.SelectedItem) Then
            If Impact.SelectedItem.Value <> " " Then
                KnownErrorFields(3) = "Impact = '" & Replace(Impact.SelectedItem.Value, "'", "''") & "'"
            Else
                KnownErrorFields(3) = "Impact = ''"
            End If
        End If

        If Not IsNothing(Urgency.SelectedItem) Then
            If Urgency.SelectedItem.Value <> " " Then
                KnownErrorFields(4) = "Urgency = '" & Replace(Urgency.SelectedItem.Value, "'", "''") & "'"
            Else
                KnownErrorFields(4) = "Urgency = ''"
            End If
        End If

        If Not IsNothing(Manager.SelectedItem) Then
            If Manager.SelectedItem.Value <> " " Then
                KnownErrorFields(5) = "Manager = '" & Replace(Manager.SelectedItem.Value, "'", "''") & "'"
            Else
                KnownErrorFields(5) = "Manager = ''"
            End If
        End If

        If Not IsNothing(VendorSLA.SelectedItem) Then
            If VendorSLA.SelectedItem.Value <> " " Then
                KnownErrorFields(6) = "VendorSLA = '" & Replace(VendorSLA.SelectedItem.Value, "'", "''") & "'"
            Else
                KnownErrorFields(6) = "VendorSLA = ''"
            End If
        End If

        ' Priority and Status were already checked non-blank above, so in practice only their
        ' value branch runs.
        If Not IsNothing(Priority.SelectedItem) Then
            If Priority.SelectedItem.Value <> " " Then
                KnownErrorFields(7) = "Priority = '" & Replace(Priority.SelectedItem.Value, "'", "''") & "'"
            Else
                KnownErrorFields(7) = "Priority = ''"
            End If
        End If

        If Not IsNothing(Status.SelectedItem) Then
            If Status.SelectedItem.Value <> " " Then
                KnownErrorFields(8) = "Status = '" & Replace(Status.SelectedItem.Value, "'", "''") & "'"
            Else
                KnownErrorFields(8) = "Status = ''"
            End If
        End If

        'SLA Field
        If Not IsNothing(SLA.SelectedItem) Then
            ' The SLA is saved by its Text. With nothing selected, "Default SLA" is saved and also
            ' added to the list so the control shows it.
            KnownErrorFields(9) = "SLAName = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'"
        Else
            KnownErrorFields(9) = "SLAName = 'Default SLA'"
            SLA.Items.Add("Default SLA")
        End If

        ' Free-text fields are always written, with quotes doubled; an empty box saves ''.
        KnownErrorFields(10) = "Ticket = '" & Replace(Ticket.Text, "'", "''") & "'"

        If Not IsNothing(Product.SelectedItem) Then
            If Product.SelectedItem.Value <> " " Then
                ' The four categorization lists map to Tier1 to Tier4: Product, Version, Platform
                ' and Database in that order.
                KnownErrorFields(11) = "Tier1 = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
            Else
                KnownErrorFields(11) = "Tier1 = ''"
            End If
        End If

        If Not IsNothing(Version.SelectedItem) Then
            If Version.SelectedItem.Value <> " " Then
                KnownErrorFields(12) = "Tier2 = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
            Else
                KnownErrorFields(12) = "Tier2 = ''"
            End If
        End If

        If Not IsNothing(Platform.SelectedItem) Then
            If Platform.SelectedItem.Value <> " " Then
                KnownErrorFields(13) = "Tier3 = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
            Else
                KnownErrorFields(13) = "Tier3 = ''"
            End If
        End If

        If Not IsNothing(Database.SelectedItem) Then
            If Database.SelectedItem.Value <> " " Then
                KnownErrorFields(14) = "Tier4 = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
            Else
                KnownErrorFields(14) = "Tier4 = ''"
            End If
        End If

        KnownErrorFields(15) = "Summary = '" & Replace(Summary.Text, "'", "''") & "'"

        If Not IsNothing(AssignedTo.SelectedItem) Then
            ' Assignment uses the item Text and trims it, so blank or whitespace text saves as ''.
            If Trim(AssignedTo.SelectedItem.Text) <> "" Then
                KnownErrorFields(16) = "AssignedTo = '" & Replace(AssignedTo.SelectedItem.Text, "'", "''") & "'"
            Else
                KnownErrorFields(16) = "AssignedTo = ''"
            End If
        End If

        If Not IsNothing(AssignedToGroup.SelectedItem) Then
            If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                KnownErrorFields(17) = "AssignedToGroup = '" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "'"
            Else
                KnownErrorFields(17) = "AssignedToGroup = ''"
            End If
        End If

        KnownErrorFields(18) = "VendorContact = '" & Replace(VendorContact.Text, "'", "''") & "'"
        KnownErrorFields(19) = "VendorName = '" & Replace(VendorName.Text, "'", "''") & "'"
        KnownErrorFields(20) = "VendorEmail = '" & Replace(VendorEmail.Text, "'", "''") & "'"
        KnownErrorFields(21) = "VendorPhone = '" & Replace(VendorPhone.Text, "'", "''") & "'"

        ' CompanyName is always written, as '' when there is no selection or its text is blank.
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                KnownErrorFields(22) = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            Else
                KnownErrorFields(22) = "CompanyName = ''"
            End If
        Else
            KnownErrorFields(22) = "CompanyName = ''"
        End If


        ' A blank or unparsable Assigned Date is saved as an unquoted NULL. A valid one is
        ' rewritten as year-month-day hour:minute:second without zero padding, for example a time
        ' of 14:05:00 becomes "14:5:0".
        If Not Trim(AssignedDate.Text).Length = 0 And IsDate(AssignedDate.Text) Then
            'assigned date is no longer just a date and time field, now the date field description is visible
            Dim tempAssignedDate As String = ""

            tempAssignedDate = Year(AssignedDate.Text) & "-" & Month(AssignedDate.Text) & "-" & Day(AssignedDate.Text) & " " & Hour(AssignedDate.Text) & ":" & Minute(AssignedDate.Text) & ":" & Second(AssignedDate.Text)
            KnownErrorFields(23) = "AssignedDate = '" & Trim(tempAssignedDate) & "'"
        Else
            KnownErrorFields(23) = "AssignedDate = NULL"
        End If


        'start creating audit fields

        'this should never be nothing now.
        DBUser = Session("LoginID")

        ' A blank hidden id marks a new record: all four audit fields (24 to 27) are filled with
        ' the same timestamp. The update branch fills only 26 and 27, so the create date and
        ' submitter are left unchanged.
        If KnownErrorDBID.Text = "" Then
            'then add audit fields to the create record statement
            Dim tempCreateDate As String = ""

            'load the createdate field
            Dim dtNow As Date = Date.Now
            tempCreateDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            KnownErrorFields(24) = "CreateDate = '" & Trim(tempCreateDate) & "'"
            KnownErrorFields(25) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            KnownErrorFields(26) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            KnownErrorFields(27) = "LastModifiedDate = '" & Trim(tempCreateDate) & "'"
            'add the record
            thebiz = CreateObject("EasyAccess.biz")
            ' Insert by table name and key column name; the returned value is treated as the new
            ' record id.
            Answer = thebiz.EASave _
                ("KnownError", _
                 "KnownErrorID", _
                 KnownErrorFields, _
                 Session("LoginType"), _
                 Session("LoginID"), _
                 Session.SessionID)
            thebiz = Nothing

            'the number is returned above, create display number and fill textbox
            KnownErrorDBID.Text = Answer
            ' The heading label shows the localized "Known Error" followed by the new id.
            KnownErrorDBIDLabel.Text = Application.Item(Session("Language") & " Known Error") & " " & Answer

        Else
            'the number is stored in the DBID field (hidden)
            'the number is retrieved from the DBIDNumber field (the display number)

            'add last modified date and author to field update
            Dim tempModifiedDate As String = ""
            Dim dtNow As Date = Date.Now
            tempModifiedDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            KnownErrorFields(26) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            KnownErrorFields(27) = "LastModifiedDate = '" & Trim(tempModifiedDate) & "'"

            ' Val turns the id text into a number for the where clause, so "42" gives
            ' "KnownErrorID = 42" and non-numeric text gives 0.
            Sql = "KnownErrorID = " & Val(KnownErrorDBID.Text)
            KnownErrorDBIDNumber = KnownErrorDBID.Text
            thebiz = CreateObject("EasyAccess.biz")
            Answer = thebiz.EAUpdate(KnownErrorDBIDNumber, _
                                     "KnownError", _
                                     Sql, _
                                     DBUser, _
                                     KnownErrorFields, _
                                     Session("LoginType"), _
                                     Session("LoginID"), _
                                     Session.SessionID)
            thebiz = Nothing
        End If

        'get back ANSWER


        If Answer = -1 Then
            ' A -1 from either EASave or EAUpdate ends the handler here, so no notification, SLA,
            ' assignment, lock update or redirect happens.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" " & Application.Item(Session("Language") & " Your current Server License has expired. Please contact your .Biz Administrator.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The timestamp and the submitter's session cookie value are written inside one
        ' Lock/UnLock, so other requests see both set together.
        Application.Lock()
        Application("KnownErrorDBTimestamp") = Now()
        Application("KnownErrorSubmitterSessionID") = Request.Item("ASP.NET_SessionID")
        Application.UnLock()

        'check notification criteria
        KnownErrorDBIDReturned = KnownErrorDBID.Text
        ' Both checks below use KnownErrorDBID.Text, which now holds the new id after an insert.
        RequestLoginID = Session("LoginID")
        thebiz = CreateObject("EasyAccess.biz")
        StatusOK = thebiz.CheckNotificationCriteria(KnownErrorDBIDReturned, _
                                                    RequestLoginID, _
                                                    "KnownError", _
                                                    Session("LoginType"), _
                                                    Session("LoginID"), _
                                                    Session.SessionID)
        thebiz = Nothing

        'check SLA
        thebiz = CreateObject("EasyAccess.biz")
        Answer = thebiz.checkSLA(KnownErrorDBIDReturned, _
                                 "KnownError", _
                                 Session("LoginType"), _
                                 Session("LoginID"), _
                                 Session.SessionID)
        thebiz = Nothing

        'Check Assignment
        '-----------------------------------------------------------------------------------------------------
        If (IsNothing(AssignedTo.SelectedItem) OrElse Trim(AssignedTo.SelectedItem.Text) = "") And Session("AgentAssignments") = "Enabled" Then
            If Not IsNothing(AssignedToGroup.SelectedItem) Then
                If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                    RoleAssignment = AssignedToGroup.SelectedItem.Text
                Else
                    RoleAssignment = "No Assigned Group"
                End If
            Else
                RoleAssignment = "No Assigned Group"
            End If
            thebiz = CreateObject("BizClass.NET")
            ReturnValue = thebiz.AssignToAgent("KnownError", _
                                               KnownErrorDBIDReturned, _
                                               RoleAssignment, _
                                               Session("LoginType"), _
                                               Session("LoginID"), _
                                               Session.SessionID)
            thebiz = Nothing
        End If


        'Check Availability
        '-----------------------------------------------------------------------------------------------------
        If Session("AgentAssignments") = "Enabled" Then
            thebiz = CreateObject("BizClass.NET")
            MaxCount = thebiz.checkAssignmentCount(Session("LoginType"), _
                                                   Session("LoginID"), _
                                                   Session.SessionID)
            thebiz = Nothing
        End If


        'if the update succeeds, allow access to secondary events
        SaveIncident.Text = Application.Item(Session("Language") & " Modify")
        DeleteIncident.Enabled = True
        PrintIncident.Enabled = True
        Worklogs.Enabled = True
        Attach.Enabled = True
        Audit.Enabled = True
        ResolutionButton.Enabled = True
        Associations.Enabled = True

        'Clear Dirty Data
        ClearDirtyData()

        'remove session so data lock is removed
        Session.Remove("RecordLockKnownErrorID")
        ' Remove then Add replaces any earlier value, so both lock keys now hold the id just
        ' saved.
        Session.Add("RecordLockKnownErrorID", KnownErrorDBID.Text)

        'below code is used for determining success of record locking mechanism
        Session.Remove("RecordLockKnownErrorIDTryAndGetLock")
        Session.Add("RecordLockKnownErrorIDTryAndGetLock", KnownErrorDBID.Text)

        'go to same page right now, refreshes everything nicely.
        Response.Redirect("KnownError.aspx")
        Exit Sub
' The label has no statements, so a trapped error ends the handler without showing any message.
ErrorTrap:

    End Sub

End Class
