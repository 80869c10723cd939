Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.IO.StringWriter
Imports System.Web.UI
Imports System.xml

Imports Crystal
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Partial Class Requisition
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Validates the requisition form, turns the controls into "Column = value" SQL fragments in a
    ''' fixed-slot array, and passes that array to a business COM object that either inserts a new
    ''' requisition or updates the one whose ID is in IncidentID. After a successful save it runs
    ''' predefined approvals, notification criteria, SLA checks and optional agent assignment for
    ''' that ID, enables the record buttons, stores the ID in two session lock keys and redirects
    ''' back to the page. Any failed check puts a localized message box script in ErrorMessage and
    ''' exits before anything is saved. Errors are trapped only when Session("Tracing") is "False";
    ''' a trapped error jumps to the end label and the handler returns with no message.
    ''' </summary>
    Private Sub SaveIncident_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveIncident.Click
        ' Any other value, including no value at all, leaves the trap off, so errors propagate.
        If Session("Tracing") = "False" Then
            On Error GoTo SaveIncident_Click_Error
        End If
        If Session("LoggedIn") Is Nothing Then
            ' Redirect ends the request, so nothing below runs once the session has expired.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The login ID has its quotes doubled before the check, the same escaping used for every
        ' string value in this handler. A denied user gets a message and nothing is saved.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Requisition") = False Then
            ' Messages are read from Application state under a key made of the session language, a
            ' space and the English text. For a language value "EN" the key is "EN You do not have
            ' permission to create a Requisition.", and the result is wrapped in a VBScript MsgBox
            ' that the browser runs.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to create a Requisition.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Each slot holds one column fragment at a fixed index. Slots 10, 17, 26 to 29, 35, 36, 39
        ' and 47 onward are never set in this handler and stay Nothing.
        Dim ArrData(255) As Object
        Dim oRs As New ADODB.Recordset
        Dim intID As Object

        ' Required fields are checked in this order and the first blank one stops the save with
        ' its own message. Trim makes a field of only spaces count as blank.
        If Trim(FirstName.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the First Name of the Contact.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Trim(LastName.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Last Name of the Contact.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Trim(Phone.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Phone Number of the Contact.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Trim(Status.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Status.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' OrElse keeps SelectedItem.Text from being read when no priority is selected.
        If IsNothing(Priority.SelectedItem) = True OrElse Trim(Priority.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Priority.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Trim(Summary.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter a Summary") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If IsNothing(CreateDate.Text) = False And IsNothing(AssignedDate.Text) = False Then
            ' The order check runs only when both dates have text.
            If AssignedDate.Text <> "" And CreateDate.Text <> "" Then
                ' DateDiff with "s" gives AssignedDate minus CreateDate in seconds. Created at
                ' 10:00 and assigned at 09:30 on the same day gives -1800, so the save is blocked.
                If DateDiff("s", CreateDate.Text, AssignedDate.Text) < 0 Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Start Date is after the Assigned Date. Please correct") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If
        ' An empty completion date is allowed here; only non-empty text must parse as a date. It
        ' may still be filled in further down when the status is Completed.
        If IsNothing(CompletionDate.Text) = False Then
            If Trim(CompletionDate.Text) <> "" Then
                If IsDate(CompletionDate.Text) = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Completion Date is not the correct format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If
        ' This rule is read from the session key "ForceCategorizations", and the block below reads
        ' "ForceCategorization". Either key set to "Enabled" requires a product, and only the
        ' second also moves focus to the product list.
        If Session("ForceCategorizations") = "Enabled" Then
            If Trim(Product.SelectedItem.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You must select a Categorization in order to save a Requisition.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        Dim li As Object
        li = Session("ForceCategorization")
        If li = "Enabled" Then
            If Trim(Product.SelectedItem.Text) = "" Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You must select a Categorization in order to save.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                SetFocus(Product)
                Exit Sub
            End If
        End If

        Dim objCheckStatusTransition As Object

        Dim blnCheckStatusTransition As Boolean
        ' The business object is given the requisition ID text, which is empty for a new record,
        ' and the selected status. A False result blocks the save.
        objCheckStatusTransition = CreateObject("BeldaLia.biz")
        blnCheckStatusTransition = objCheckStatusTransition.CheckStatusTransition("Requisition", _
        IncidentID.Text, Status.SelectedItem.Text, Session("LoginType"), Session("LoginID"), _
         Session.SessionID)
        objCheckStatusTransition = Nothing
        If blnCheckStatusTransition = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " This is an Invalid Status Transition. Please select another Status.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        ' With no contact chosen, the contact ID becomes the trimmed first and last name. First
        ' name Ann and last name O'Brien give ContactID = 'Ann O''Brien'.
        If IsNothing(ContactID.SelectedItem) = True OrElse ContactID.SelectedItem.Value = "" Then
            ArrData(0) = "ContactID = '" & Trim(Replace(FirstName.Text, "'", "''")) & " " & Trim(Replace(LastName.Text, "'", "''")) & "'"
        Else
            ArrData(0) = "ContactID = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'"
        End If


        ' These text fields are set on every save, so an empty box still produces a fragment such
        ' as Address = ''.
        ArrData(1) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'"
        ArrData(2) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'"
        ArrData(3) = "Address = '" & Replace(Address.Text, "'", "''") & "'"
        ArrData(4) = "City = '" & Replace(City.Text, "'", "''") & "'"
        ' State stores the list item's Value, while most other lists below store the visible Text.
        ArrData(5) = "State = '" & Replace(State.SelectedItem.Value, "'", "''") & "'"
        ArrData(6) = "Zip = '" & Replace(Zip.Text, "'", "''") & "'"
        If IsNothing(Priority.SelectedItem) = False Then
            If Trim(Priority.SelectedItem.Text) <> "" Then
                ' Priority goes in unquoted as a number from Val, which reads leading digits. Text
                ' "2 - High" gives Priority = 2, and text with no leading digits gives 0.
                ArrData(7) = "Priority = " & Val(Priority.SelectedItem.Text)
            End If
        End If

        If IsNothing(Impact.SelectedItem) = False Then
            If Trim(Impact.SelectedItem.Text) <> "" Then
                ArrData(8) = "Impact = '" & Replace(Impact.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        If IsNothing(Urgency.SelectedItem) = False Then
            If Trim(Urgency.SelectedItem.Text) <> "" Then
                ArrData(9) = "Urgency = '" & Replace(Urgency.SelectedItem.Text, "'", "''") & "'"
            End If
        End If


        If IsNothing(Status.SelectedItem) = False AndAlso Trim(Status.SelectedItem.Text) <> "" Then
            ArrData(11) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
        End If
        If IsNothing(BusinessUnit.SelectedItem) = False AndAlso Trim(BusinessUnit.SelectedItem.Text) <> "" Then
            ArrData(12) = "BusinessUnit = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If
        If IsNothing(SiteDropDownList.SelectedItem) = False AndAlso Trim(SiteDropDownList.SelectedItem.Text) <> "" Then
            ArrData(13) = "Site = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
        End If
        If IsNothing(Organization.SelectedItem) = False AndAlso Trim(Organization.SelectedItem.Text) <> "" Then
            ArrData(14) = "Organization = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
        End If

        If IsNothing(Department.SelectedItem) = False AndAlso Trim(Department.SelectedItem.Text) <> "" Then
            ArrData(15) = "Department = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
        End If
        If IsNothing(Manager.SelectedItem) = False AndAlso Trim(Manager.SelectedItem.Text) <> "" Then
            ArrData(16) = "Manager = '" & Replace(Manager.SelectedItem.Text, "'", "''") & "'"
        End If
        ' A blank or missing status reason is sent as SQL Null rather than leaving the slot unset.
        If IsNothing(StatusReason.SelectedItem) = False Then
            If Trim(StatusReason.SelectedItem.Text) <> "" Then
                ArrData(18) = "StatusReason = '" & Replace(StatusReason.SelectedItem.Text, "'", "''") & "'"
            Else : ArrData(18) = "StatusReason = Null"
            End If
        Else : ArrData(18) = "StatusReason = Null"
        End If


        ' With no SLA selected, the fragment names 'Default SLA' and that item is added to the
        ' list so the control shows it.
        If IsNothing(SLA.SelectedItem) = False Then
            ArrData(19) = "SLAName = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'"
        Else
            ArrData(19) = "SLAName = 'Default SLA'"
            SLA.Items.Add("Default SLA")
        End If
        If IsNothing(Product.SelectedItem) = False Then
            ' A Value of a single space is the blank placeholder and is sent as an empty string.
            ' With nothing selected the slot stays unset. Version, Platform and Database follow
            ' the same rule.
            If Product.SelectedItem.Value <> " " Then
                ArrData(20) = "Product = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
            Else : ArrData(20) = "Product = ''"
            End If
        End If
        If IsNothing(Version.SelectedItem) = False Then
            If Version.SelectedItem.Value <> " " Then
                ArrData(21) = "Version = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
            Else : ArrData(21) = "Version = ''"
            End If
        End If
        If IsNothing(Platform.SelectedItem) = False Then
            If Platform.SelectedItem.Value <> " " Then
                ArrData(22) = "Platform = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
            Else : ArrData(22) = "Platform = ''"
            End If
        End If
        If IsNothing(Database.SelectedItem) = False Then
            If Database.SelectedItem.Value <> " " Then
                ArrData(23) = "DB = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
            Else : ArrData(23) = "DB = ''"
            End If
        End If
        ' Summary, phone, ticket and e-mail are set on every save, like the name and address
        ' fields.
        ArrData(24) = "Summary = '" & Replace(Summary.Text, "'", "''") & "'"
        ArrData(25) = "ContactPhone = '" & Replace(Phone.Text, "'", "''") & "'"

        ArrData(30) = "Ticket = '" & Replace(Ticket.Text, "'", "''") & "'"
        ArrData(31) = "ContactEMail = '" & Replace(EMail.Text, "'", "''") & "'"
        ' A blank selection sends '' for the column, while no selection at all leaves the slot
        ' unset. The group, service type and asset lists follow the same rule.
        If IsNothing(AssignedTo.SelectedItem) = False Then
            If Trim(AssignedTo.SelectedItem.Text) <> "" Then
                ArrData(32) = "AssignedTo = '" & Replace(AssignedTo.SelectedItem.Text, "'", "''") & "'"
            Else : ArrData(32) = "AssignedTo = ''"
            End If
        End If
        If IsNothing(AssignedToGroup.SelectedItem) = False Then
            If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                ArrData(33) = "AssignedToGroup = '" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "'"
            Else : ArrData(33) = "AssignedToGroup = ''"
            End If
        End If
        If IsNothing(ServiceType.SelectedItem) = False Then
            If Trim(ServiceType.SelectedItem.Text) <> "" Then
                ArrData(34) = "ServiceType = '" & Replace(ServiceType.SelectedItem.Text, "'", "''") & "'"
            Else : ArrData(34) = "ServiceType = ''"
            End If
        End If
        If IsNothing(AssetDropDownList.SelectedItem) = False Then
            If Trim(AssetDropDownList.SelectedItem.Text) <> "" Then
                ' The asset check looks at the item's Text, but the stored fragment uses its
                ' Value.
                ArrData(37) = "RequisitionAssetID = '" & Replace(AssetDropDownList.SelectedItem.Value, "'", "''") & "'"
            Else : ArrData(37) = "RequisitionAssetID = ''"
            End If
        End If

        ' CompanyName is the one list column that is set in every case, as '' when nothing usable
        ' is selected.
        If IsNothing(CompanyDropDownList.SelectedItem) = False Then
            'CompanyName
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                ArrData(38) = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            Else : ArrData(38) = "CompanyName = ''"
            End If
        Else : ArrData(38) = "CompanyName = ''"
        End If

        ' Text that is empty or not a date sends AssignedDate = NULL.
        If Trim(AssignedDate.Text).Length <> 0 And IsDate(AssignedDate.Text) = True Then
            Dim varDate As String = ""
            ' The date is rebuilt as year-month-day hour:minute:second without zero padding. Month
            ' 3, day 7 at 9:05:00 becomes Y-3-7 9:5:0.
            varDate = Year(AssignedDate.Text) & "-" & Month(AssignedDate.Text) & "-" & Day(AssignedDate.Text) & " " & Hour(AssignedDate.Text) & ":" & Minute(AssignedDate.Text) & ":" & Second(AssignedDate.Text)
            ArrData(40) = "AssignedDate = '" & Trim(varDate) & "'"
        Else : ArrData(40) = "AssignedDate = NULL"
        End If
        If IsNothing(ApprovalStatus.SelectedItem) = False Then
            If Trim(ApprovalStatus.SelectedItem.Text) <> "" Then
                ArrData(45) = "ApprovalStatus = '" & Replace(ApprovalStatus.SelectedItem.Text, "'", "''") & "'"
            Else : ArrData(45) = "ApprovalStatus = Null"
            End If
        Else : ArrData(45) = "ApprovalStatus = Null"
        End If

        ' This must run before the block below, so a Completed requisition with no completion date
        ' is stamped with the current time and that time is saved.
        If Status.SelectedItem.Text = "Completed" Then
            If Trim(CompletionDate.Text) = "" Then
                CompletionDate.Text = Now()
            End If
        End If
        If Trim(CompletionDate.Text) <> "" Then
            ' Input was already checked above, so a non-date here is skipped and leaves slot 46
            ' unset.
            If IsDate(CompletionDate.Text) Then
                Dim varDate As String = ""
                varDate = Year(CompletionDate.Text) & "-" & Month(CompletionDate.Text) & "-" & Day(CompletionDate.Text) & " " & Hour(CompletionDate.Text) & ":" & Minute(CompletionDate.Text) & ":" & Second(CompletionDate.Text)
                ArrData(46) = "CompletionDate = '" & Trim(varDate) & "'"
            End If
        End If
        ' The submitter label shows the current login on every save, for new and existing records
        ' alike.
        Submitter.Text = Session("LoginID")
        Dim strLoginID As String = Session("LoginID")

        ' An empty ID means the record is new and is inserted. Otherwise the existing record is
        ' updated by ID.
        If IncidentID.Text = "" Then
            ' Now is read once into dtNow, so CreateDate and LastModifiedDate on a new record
            ' carry the same time.
            Dim dtNow As Date = Now
            If Trim(Now).Length <> 0 And IsDate(Now) = True Then
                Dim varDate As String = ""
                varDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                ArrData(41) = "CreateDate = '" & Trim(varDate) & "'"
            End If
            Dim varDate2 As String = ""
            varDate2 = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            ArrData(42) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            ArrData(43) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            ArrData(44) = "LastModifiedDate = '" & Trim(varDate2) & "'"
            Dim objSave As Object
            objSave = CreateObject("BeldaLia.biz")
            ' EASave receives the table name, the key column and the fragment array. Its result is
            ' the new ID, or -1, which is checked after both branches.
            intID = objSave.EASave("Requisition", "RequisitionID", ArrData, Session("LoginType"), Session("LoginID"), _
            Session.SessionID)
            objSave = Nothing
            ' The new ID is written back to IncidentID, because the approval, SLA and lock steps
            ' below read the ID from there.
            IncidentID.Text = CStr(intID)

            IncidentLabel.Text = Application.Item(Session("Language") & " Requisition") & " " & intID
        Else
            Dim varDate As String = ""
            Dim dtNow As Date = Now
            varDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            ArrData(43) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            ArrData(44) = "LastModifiedDate = '" & Trim(varDate) & "'"
            Dim strWhere As Object
            ' Val takes the numeric part of the ID text, so "42" gives the condition RequisitionID
            ' = 42 with no quotes.
            strWhere = "RequisitionID = " & Val(IncidentID.Text)
            Dim strStatus As Object = IncidentID.Text
            Dim AddWorklogRet As Object
            AddWorklogRet = CreateObject("BeldaLia.biz")
            ' The login ID is passed once with quotes doubled for the modified-by value and again
            ' unescaped with the login type and session ID. Only the LastModified fields are added
            ' here, so the creation fields are not sent on update.
            intID = AddWorklogRet.EAUpdate(strStatus, "Requisition", strWhere, Replace(strLoginID, "'", "''"), ArrData, Session("LoginType"), Session("LoginID"), _
            Session.SessionID)
            AddWorklogRet = Nothing
        End If
        ' A result of -1 from either the insert or the update shows the license message and stops
        ' before the follow-up steps and the redirect.
        If intID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Your current Request License has expired. Please contact Sample Vendor Services at 555-0100 or 555-0199 or visit our web site at http://www.vendor.example ."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        '#Region "SLA Measures"
        Dim strRequisitionID As Object
        Dim strSLALoginID As String

        ' After an insert this is the new ID, not the empty text the handler started with.
        strRequisitionID = IncidentID.Text
        strSLALoginID = Session("LoginID")

        Dim objPreDefinedApprovals As Object
        objPreDefinedApprovals = CreateObject("BeldaLia.biz")
        ' Predefined approvals, notification criteria and SLA checks run in this order, each keyed
        ' by the requisition ID and the table name "Requisition".
        intID = objPreDefinedApprovals.checkPreDefinedApprovals(strRequisitionID, "Requisition", strSLALoginID, _
        Session("LoginType"), Session("LoginID"), _
         Session.SessionID)
        objPreDefinedApprovals = Nothing

        Dim objNotification As Object
        Dim strCheckNotification As Boolean
        objNotification = CreateObject("BeldaLia.biz")
        strCheckNotification = objNotification.CheckNotificationCriteria(strRequisitionID, strSLALoginID, "Requisition", _
         Session("LoginType"), Session("LoginID"), _
         Session.SessionID)
        objNotification = Nothing

        Dim objSLA As Object
        objSLA = CreateObject("BeldaLia.biz")
        intID = objSLA.checkSLA(strRequisitionID, "Requisition", _
         Session("LoginType"), Session("LoginID"), Session.SessionID)
        objSLA = Nothing

        Dim objAssignment As Object
        Dim strAgent As String
        ' Auto-assignment runs only when no agent is chosen (nothing selected or the " "
        ' placeholder), the AgentAssignments setting is "Enabled", and a group other than " " is
        ' selected. AndAlso skips reading the group's Text when no group is selected.
        If (IsNothing(AssignedTo.SelectedItem) OrElse AssignedTo.SelectedItem.Text = " ") And Session("AgentAssignments") = "Enabled" And IsNothing(AssignedToGroup.SelectedItem) = False AndAlso AssignedToGroup.SelectedItem.Text <> " " Then
            Dim strAssignmentGroup As String = AssignedToGroup.SelectedItem.Text
            objAssignment = CreateObject("BeldaLia.biz")
            strAgent = objAssignment.AssignToAgent(strRequisitionID, strAssignmentGroup, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objAssignment = Nothing
        End If

        Dim AssignmentCount As Boolean
        Dim objCount As Object
        ' The assignment count check runs only when agent assignments are enabled, whether or not
        ' an agent was assigned above.
        If Session("AgentAssignments") = "Enabled" Then
            objCount = CreateObject("BeldaLia.biz")
            AssignmentCount = objCount.checkAssignmentCount(Session("LoginType"), Session("LoginID"), Session.SessionID)
            objCount = Nothing
        End If

        '#End Region

        SaveIncident.Text = Application.Item(Session("Language") & " Modify")

        ' These buttons are enabled now that the record has an ID.
        DeleteRequisition.Enabled() = True

        PrintRequisition.Enabled() = True
        Worklogs.Enabled() = True
        IncidentAssociations.Enabled() = True
        Attach.Enabled() = True
        ClearDirtyData()
        ' Remove then Add replaces any earlier values, so both lock keys hold the saved
        ' requisition ID for the next request.
        Session.Remove("RecordLockRequisitionID")
        Session.Add("RecordLockRequisitionID", IncidentID.Text)
        Session.Remove("RecordLockRequisitionIDTryAndGetLock")
        Session.Add("RecordLockRequisitionIDTryAndGetLock", IncidentID.Text)


        ' Redirect ends this request, so the label below is reached only through the error trap.
        Response.Redirect("Requisition.aspx")

' A trapped error ends the handler here without a message. Anything already saved or run by the
' business object before the error is not undone.
SaveIncident_Click_Error:
    End Sub

End Class
