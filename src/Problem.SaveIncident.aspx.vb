' Handles the Save click on the problem page. After checking that the user is logged in and may
' create records, it validates required fields and asks a late-bound business component whether
' the chosen status transition is allowed. It then turns each field into a "Column = value" text
' entry in a fixed slot of the Condition array. A blank ProblemID means a new record saved through
' EASave, whose returned ID is written back to the page; otherwise EAUpdate changes the existing
' row. After a save it stamps shared application state, runs notification and SLA checks, may
' auto-assign an agent, stores record-lock IDs in session and redirects to Problem.aspx.
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports System.Web.UI.WebControls


Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class Problem
    Inherits System.Web.UI.Page

    Private Sub SaveIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveIncident.Click

        ' Tracing is compared with the string "False". Any other value, including an unset session
        ' entry, installs no handler, so errors propagate to the page normally.
        If Session("Tracing") = "False" Then
            ' The handler only traps errors when Tracing is "False". Any runtime error then
            ' jumps to the label at the end, which shows the error to the user. Steps that
            ' already ran are not undone here, so a failure after the save leaves the record
            ' saved but notification, SLA and lock steps skipped.
            On Error GoTo CreateProblemSave_Err
        End If

        'check to see if user is logged in and if the current session is still valid
        'If they are not, send them to the login screen
        If Session("LoggedIn") Is Nothing Then
            ' Redirect ends the request by aborting the thread, so nothing below runs for an
            ' expired session. If the handler is active, the abort lands on the error label, which
            ' ignores ThreadAbortException.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'check to see if the user has permissions to create a incidents
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident") = False Then
            'present the user with an error message
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to create a Problem.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Each slot holds one "Column = value" text fragment for a fixed column, for example slot
        ' 7 for Priority and slot 44 for LastModifiedDate. Slots that no branch fills, such as 19,
        ' 45 to 50 and 53 upward, stay Nothing when the array goes to EASave or EAUpdate.
        Dim Condition(255) As Object
        Dim DocrecordSet As New ADODB.Recordset
        Dim EASaveProblemResult As Object
        Dim EAUpdate As Object

        ' Holds the login ID and is passed to EAUpdate as its fourth argument.
        Dim j As String
        Dim SavedIncidentID As Object
        Dim daterecord As String
        Dim CalcOut As Double
        Dim OutageStartTime As DateTime
        Dim ProblemSLA As String
        Dim oEA As Object
        Dim TransitionResult As Boolean
        Dim oSLA As Object

        Dim dtCreated As DateTime

        'Added for v1.1
        Dim CallDuration As Double

        Dim assignToGroupName As String
        Dim result2 As String

        ' Begin workgroup_assignment_by_territory
        Dim MatchingAgentsByTerritoryCount As Integer
        ' End workgroup_assignment_by_territory

        'parameters required to check for notification email(s)
        Dim ProblemComp As String
        Dim ProblemRet As Boolean

        ' The validations run in order. The first failure shows its message, moves focus to the
        ' field and returns, so no database work happens until every check passes.
        If Trim(FirstName.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the First Name of the Contact.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(FirstName)
            Exit Sub
        End If

        If Trim(LastName.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the Last Name of the Contact.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(LastName)
            Exit Sub
        End If

        If Trim(Phone.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the Phone Number of the Contact.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Phone)
            Exit Sub
        End If

        If Trim(Status.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the Status.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Status)
            Exit Sub
        End If

        If IsNothing(Priority.SelectedItem) OrElse Trim(Priority.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter the Priority.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Priority)
            Exit Sub
        End If

        If Trim(Summary.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter a Summary.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Summary)
            Exit Sub
        End If

        ' A blank Sequence passes this check and is later written as NULL. Non-numeric text stops
        ' the save.
        If IsNumeric(Sequence.Text) = False And Trim(Sequence.Text <> "") = True Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Sequence is not the correct format. Please enter a whole Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Sequence)
            Exit Sub
        End If

        'if you have enforced the use of categorizations then the categorization must not be left blank
        If Session("ForceCategorizations") = "Enabled" Then
            If Trim(Product.SelectedItem.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You must select a Categorization in order to save a Problem.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                SetFocus(Product)
                Exit Sub
            End If
        End If

        ' IsNumeric accepts decimals and thousands separators, so "2.5" or "1,000" pass the
        ' earlier check. This check rejects them so that only whole numbers reach the Sequence
        ' column.
        If InStr(Sequence.Text, ".") > 0 Or InStr(Sequence.Text, ",") > 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Sequence is not an Integer. Please enter a whole Number.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Sequence)
            Exit Sub
        End If

        ' The transition is checked against the current ProblemID, which is blank for a problem
        ' not yet saved. A False result stops the save before any Condition entry is built.
        EAUpdate = CreateObject("EasyAccess.biz")
        TransitionResult = EAUpdate.CheckStatusTransition("Problem", ProblemID.Text, Status.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EAUpdate = Nothing


        If TransitionResult = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " This is an invalid Status Transition. Please select another Status. ") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Status)
            Exit Sub
        End If


        'set the contact info incase they are different
        If IsNothing(ContactID.SelectedItem) OrElse ContactID.SelectedItem.Value = "" Then
            ' With no contact selected, the ContactID is made from the trimmed first and last
            ' names joined by a space. For example, "Ann" and "Lee" give "Ann Lee".
            Condition(0) = "ContactID = '" & Trim(Replace(FirstName.Text, "'", "''")) & " " & Trim(Replace(LastName.Text, "'", "''")) & "'"
        Else
            Condition(0) = "ContactID = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'"
        End If

        ' Every text value is placed inside single quotes, and embedded apostrophes are doubled so
        ' they stay part of the value.
        Condition(1) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'"
        Condition(2) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'"
        Condition(3) = "Address = '" & Replace(Address.Text, "'", "''") & "'"
        Condition(4) = "City = '" & Replace(City.Text, "'", "''") & "'"
        Condition(5) = "State = '" & Replace(State.SelectedItem.Value, "'", "''") & "'"
        Condition(6) = "Zip = '" & Replace(Zip.Text, "'", "''") & "'"


        If Not IsNothing(Priority.SelectedItem) Then
            If Trim(Priority.SelectedItem.Text) <> "" Then
                ' Priority is written unquoted as a number, so every Priority list entry must
                ' convert with CLng. Text that does not convert raises an error and, with
                ' tracing off, ends the save with that error shown.
                Condition(7) = "Priority = " & CLng(Trim(Priority.SelectedItem.Text))
            End If
        End If

        If Not IsNothing(Status.SelectedItem) AndAlso Trim(Status.SelectedItem.Text) <> "" Then
            Condition(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
        End If

        ' If the SLA list has no selection, "Default SLA" is written and also added to the list,
        ' so the page still shows an SLA entry.
        If Not IsNothing(SLA.SelectedItem) Then
            Condition(9) = "SLAName = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'"

        Else
            Condition(9) = "SLAName = 'Default SLA'"
            SLA.Items.Add("Default SLA")
        End If

        If Not IsNothing(Product.SelectedItem) Then
            ' A Value of a single space marks the blank list entry and is written as an empty
            ' string. With no selection at all, slots 10 to 13 stay unset, so those columns are
            ' left out of the save.
            If Product.SelectedItem.Value <> " " Then
                Condition(10) = "Tier1 = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
            Else
                Condition(10) = "Tier1 = ''"
            End If
        End If


        If Not IsNothing(Version.SelectedItem) Then
            If Version.SelectedItem.Value <> " " Then
                Condition(11) = "Tier2 = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
            Else
                Condition(11) = "Tier2 = ''"
            End If
        End If


        If Not IsNothing(Platform.SelectedItem) Then
            If Platform.SelectedItem.Value <> " " Then
                Condition(12) = "Tier3 = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
            Else
                Condition(12) = "Tier3 = ''"
            End If
        End If

        If Not IsNothing(Database.SelectedItem) Then
            If Database.SelectedItem.Value <> " " Then
                Condition(13) = "Tier4 = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
            Else
                Condition(13) = "Tier4 = ''"
            End If
        End If

        Condition(14) = "Summary = '" & Replace(Summary.Text, "'", "''") & "'"
        Condition(15) = "ContactPhone = '" & Replace(Phone.Text, "'", "''") & "'"
        Condition(16) = "ContactEMail = '" & Replace(EMail.Text, "'", "''") & "'"


        ' AssignedTo and AssignedToGroup write an empty string when the selected text is blank.
        ' They are left unset when nothing is selected, unlike the company and organisation fields
        ' below.
        If Not IsNothing(AssignedTo.SelectedItem) Then
            If Trim(AssignedTo.SelectedItem.Text) <> "" Then
                Condition(17) = "AssignedTo = '" & Replace(AssignedTo.SelectedItem.Text, "'", "''") & "'"
            Else
                Condition(17) = "AssignedTo = ''"
            End If
        End If


        If Not IsNothing(AssignedToGroup.SelectedItem) Then
            If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                Condition(18) = "AssignedToGroup = '" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "'"
            Else
                Condition(18) = "AssignedToGroup = ''"
            End If
        End If

        If Not IsNothing(AssetDropDownList.SelectedItem) Then
            If Trim(AssetDropDownList.SelectedItem.Text) <> "" Then
                ' The blank test uses the item's Text, but the stored value is the item's Value,
                ' the asset identifier.
                Condition(20) = "ProblemAssetID = '" & Replace(AssetDropDownList.SelectedItem.Value, "'", "''") & "'"
            Else
                Condition(20) = "ProblemAssetID = ''"
            End If
        End If

        ' For slots 21 to 30, a missing selection and a blank selection both write an empty
        ' string, so these columns are always included in the save.
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                Condition(21) = "CompanyName = '" + Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") + "'"
            Else
                Condition(21) = "CompanyName = ''"
            End If
        Else
            Condition(21) = "CompanyName = ''"
        End If

        If Not IsNothing(BusinessUnit.SelectedItem) Then
            If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                Condition(22) = "BusinessUnit = '" + Replace(BusinessUnit.SelectedItem.Text, "'", "''") + "'"
            Else
                Condition(22) = "BusinessUnit = ''"
            End If
        Else
            Condition(22) = "BusinessUnit = ''"
        End If

        If Not IsNothing(SiteDropDown.SelectedItem) Then
            If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
                Condition(23) = "Site = '" + Replace(SiteDropDown.SelectedItem.Text, "'", "''") + "'"
            Else
                Condition(23) = "Site = ''"
            End If
        Else
            Condition(23) = "Site = ''"
        End If

        If Not IsNothing(Organization.SelectedItem) Then
            If Trim(Organization.SelectedItem.Text) <> "" Then
                Condition(24) = "Organization = '" + Replace(Organization.SelectedItem.Text, "'", "''") + "'"
            Else
                Condition(24) = "Organization = ''"
            End If
        Else
            Condition(24) = "Organization = ''"
        End If
        If Not IsNothing(Department.SelectedItem) Then
            If Trim(Department.SelectedItem.Text) <> "" Then
                Condition(25) = "Department = '" + Replace(Department.SelectedItem.Text, "'", "''") + "'"
            Else
                Condition(25) = "Department = ''"
            End If
        Else
            Condition(25) = "Department = ''"
        End If



        If Not IsNothing(StatusReason.SelectedItem) Then
            If Trim(StatusReason.SelectedItem.Text) <> "" Then
                Condition(26) = "StatusReason = '" + Replace(StatusReason.SelectedItem.Text, "'", "''") + "'"
            Else
                Condition(26) = "StatusReason = ''"
            End If
        Else
            Condition(26) = "StatusReason = ''"
        End If

        If Not IsNothing(Impact.SelectedItem) Then
            If Trim(Impact.SelectedItem.Text) <> "" Then
                Condition(27) = "Impact = '" + Replace(Impact.SelectedItem.Text, "'", "''") + "'"
            Else
                Condition(27) = "Impact = ''"
            End If
        Else
            Condition(27) = "Impact = ''"
        End If

        If Not IsNothing(Urgency.SelectedItem) Then
            If Trim(Urgency.SelectedItem.Text) <> "" Then
                Condition(28) = "Urgency = '" + Replace(Urgency.SelectedItem.Text, "'", "''") + "'"
            Else
                Condition(28) = "Urgency = ''"
            End If
        Else
            Condition(28) = "Urgency = ''"
        End If

        If Not IsNothing(ProblemDriver.SelectedItem) Then
            If Trim(ProblemDriver.SelectedItem.Text) <> "" Then
                Condition(29) = "ProblemDriver = '" + Replace(ProblemDriver.SelectedItem.Text, "'", "''") + "'"
            Else
                Condition(29) = "ProblemDriver = ''"
            End If
        Else
            Condition(29) = "ProblemDriver = ''"
        End If

        If Not IsNothing(ProblemManager.SelectedItem) Then
            If Trim(ProblemManager.SelectedItem.Text) <> "" Then
                Condition(30) = "ProblemManager = '" + Replace(ProblemManager.SelectedItem.Text, "'", "''") + "'"
            Else
                Condition(30) = "ProblemManager = ''"
            End If
        Else
            Condition(30) = "ProblemManager = ''"
        End If

        If Trim(Sequence.Text) <> "" And IsNothing(Sequence) = False Then
            ' Sequence is stored quoted, as text. Blank input writes NULL rather than an empty
            ' string.
            Condition(31) = "Sequence = '" & Replace(Sequence.Text, "'", "''") & "'"
        Else
            Condition(31) = "Sequence = NULL"
        End If

        ' Text that is not a date is dropped silently and the column is set to NULL. A valid date
        ' is rebuilt as year-month-day hour:minute:second without zero padding, so minute 5
        ' appears as "5", not "05".
        If Trim(TargetResolutionDate.Text).Length <> 0 And IsDate(TargetResolutionDate.Text) = True Then
            daterecord = ""
            daterecord = Year(CType(TargetResolutionDate.Text, DateTime)) & "-" & Month(CType(TargetResolutionDate.Text, DateTime)) & "-" & Day(CType(TargetResolutionDate.Text, DateTime)) & " " & Hour(CType(TargetResolutionDate.Text, DateTime)) & ":" & Minute(CType(TargetResolutionDate.Text, DateTime)) & ":" & Second(CType(TargetResolutionDate.Text, DateTime))
            Condition(32) = "TargetResolutionDate = '" & Trim(daterecord) & "'"
        Else
            Condition(32) = "TargetResolutionDate = NULL"
        End If


        ' Same rebuild as the target date. Missing or unparsable text writes NULL.
        If Trim(AssignedDate.Text).Length <> 0 And IsDate(AssignedDate.Text) = True Then
            daterecord = ""
            daterecord = Year(CType(AssignedDate.Text, DateTime)) & "-" & Month(CType(AssignedDate.Text, DateTime)) & "-" & Day(CType(AssignedDate.Text, DateTime)) & " " & Hour(CType(AssignedDate.Text, DateTime)) & ":" & Minute(CType(AssignedDate.Text, DateTime)) & ":" & Second(CType(AssignedDate.Text, DateTime))
            Condition(33) = "AssignedDate = '" & Trim(daterecord) & "'"
        Else
            Condition(33) = "AssignedDate = NULL"
        End If

        ' Each vendor field that is blank writes an empty string, so all five vendor columns are
        ' always included.
        If Trim(VendorName.Text) <> "" And IsNothing(VendorName) = False Then
            Condition(34) = "VendorName = '" & Replace(VendorName.Text, "'", "''") & "'"
        Else
            Condition(34) = "VendorName = ''"
        End If

        If Trim(Ticket.Text) <> "" And IsNothing(Ticket) = False Then
            Condition(35) = "Ticket = '" & Replace(Ticket.Text, "'", "''") & "'"
        Else
            Condition(35) = "Ticket = ''"
        End If

        If Trim(VendorContact.Text) <> "" And IsNothing(VendorContact) = False Then
            Condition(36) = "VendorContact = '" & Replace(VendorContact.Text, "'", "''") & "'"
        Else
            Condition(36) = "VendorContact = ''"
        End If

        If Trim(VendorEmail.Text) <> "" And IsNothing(VendorEmail) = False Then
            Condition(37) = "VendorEmail = '" & Replace(VendorEmail.Text, "'", "''") & "'"
        Else
            Condition(37) = "VendorEmail = ''"
        End If

        If Trim(VendorPhone.Text) <> "" And IsNothing(VendorPhone) = False Then
            Condition(38) = "VendorPhone = '" & Replace(VendorPhone.Text, "'", "''") & "'"
        Else
            Condition(38) = "VendorPhone = ''"
        End If

        If Not IsNothing(VendorSLA.SelectedItem) Then
            If Trim(VendorSLA.SelectedItem.Text) <> "" Then
                Condition(39) = "VendorSLA = '" & Replace(VendorSLA.SelectedItem.Text, "'", "''") & "'"
            Else
                Condition(39) = "VendorSLA = ''"
            End If
        Else
            Condition(39) = "VendorSLA = ''"
        End If

        'Added to handle reproducability on an Problem
        If YesReproduce.Checked = True Then
            ' If neither box is checked, slot 40 stays unset and Reproducible is not changed. If
            ' both are checked, the later assignment wins and "False" is stored.
            Condition(40) = "Reproducible='True'"
        End If

        If NoReproduce.Checked = True Then
            Condition(40) = "Reproducible='False'"
        End If

        ' Resolution values are set only when the status moves into Closed or Resolved from a
        ' different original status. Saving an already closed problem again keeps its first
        ' duration and resolution date.
        If Status.SelectedItem.Text = "Closed" Or Status.SelectedItem.Text = ("Resolved") Then
            If Session("OriginalProblemStatus") <> "Closed" And Session("OriginalProblemStatus") <> "Resolved" Then

                If Trim(CreateDate.Text) = "" Then
                    ' A blank or unparsable CreateDate falls back to the current time, which makes
                    ' the span given to CalculateOutage close to zero.
                    dtCreated = Now()
                ElseIf IsDate(CreateDate.Text) Then
                    dtCreated = CDate(CreateDate.Text)
                Else
                    dtCreated = Now()
                End If

                OutageStartTime = Now()

                ' A missing or blank session SLA falls back to "Default SLA", matching the value
                ' used when no SLA is selected.
                ProblemSLA = Session("ProblemSLA")

                If Trim(ProblemSLA) = "" Then
                    ProblemSLA = "Default SLA"
                End If

                oSLA = CreateObject("EasyAccess.biz")
                ' The outage is calculated from creation to now under the named SLA, through a
                ' separate instance of the business component.
                CalcOut = oSLA.CalculateOutage(dtCreated, OutageStartTime, ProblemSLA)
                oSLA = Nothing

                'Added for V1.1
                CallDuration = CalcOut / 60
                If Trim(CallDuration) = "" Then
                    Condition(51) = "CallDuration = NULL"
                Else
                    ' Double-to-string conversion follows the current culture. Replacing the comma
                    ' keeps the unquoted number valid, so "1,5" becomes "1.5".
                    Condition(51) = "CallDuration = " & Replace(CallDuration, ",", ".")
                End If
                '-----------------------


                daterecord = ""
                Dim dtNow As Date = Now
                ' The resolution time is stamped with the same unpadded year-month-day format used
                ' for the other dates.
                daterecord = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                Condition(52) = "ResolutionDate = '" & Trim(daterecord) & "'"

            End If
        End If


        ' The login ID is captured once, for the update call below.
        j = Session("LoginID")
        'check to see if we are saving a new problem or modifying a existing problem
        If ProblemID.Text = "" Then

            ' A single timestamp feeds both CreateDate and LastModifiedDate, so a new record's
            ' creation and modification times match.
            Dim dtNow As Date = Now
            If Trim(Now).Length <> 0 And IsDate(Now) = True Then
                daterecord = ""
                daterecord = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                Condition(41) = "CreateDate = '" & Trim(daterecord) & "'"
            End If

            ''''''''''''''''''''' INSERT INTO DATABASE
            daterecord = ""
            daterecord = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            ' Submitter is set only on insert. Updates change only the last-modified user and
            ' time.
            Condition(42) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Condition(43) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Condition(44) = "LastModifiedDate = '" & Trim(daterecord) & "'"

            oEA = CreateObject("EasyAccess.biz")
            ' The component is given the table name, the key column and the Condition array. Its
            ' result is the new problem's ID, or -1 as checked below.
            EASaveProblemResult = oEA.EASave("Problem", "ProblemID", Condition, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oEA = Nothing

            ' The new ID is written to the page before the -1 check, so the notification, SLA and
            ' lock steps below use it.
            ProblemID.Text = EASaveProblemResult

            ProblemLabel.Text = Application(Session("Language") & " Problem") & " " & EASaveProblemResult

            'Remember ProblemID for record locking
            Session.Remove("RecordLockProblemIDTryAndGetLock")
            ' Both lock keys are replaced, not merged, so only the new problem's ID is held.
            Session.Add("RecordLockProblemIDTryAndGetLock", EASaveProblemResult)
            Session.Remove("RecordLockProblemID")
            Session.Add("RecordLockProblemID", EASaveProblemResult)

        Else

            'update database
            daterecord = ""
            Dim dtNow As Date = Now
            daterecord = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            Condition(43) = ("LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'")
            Condition(44) = "LastModifiedDate = '" & Trim(daterecord) & "'"

            Dim strUpdateSQL As Object
            ' Val reads leading digits, so "123" gives 123 and "12abc" gives 12. Text that starts
            ' with no digits gives 0. CLng then makes the key a whole number written unquoted.
            strUpdateSQL = "ProblemID = " & CLng(Val(ProblemID.Text))
            SavedIncidentID = ProblemID.Text
            oEA = CreateObject("EasyAccess.biz")
            ' Passes the existing ID, the key filter and the same Condition array. Its result is
            ' tested for -1 like the insert result.
            EASaveProblemResult = oEA.EAUpdate(SavedIncidentID, "Problem", strUpdateSQL, j, Condition, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oEA = Nothing

        End If

        'Check for updated Problem
        If EASaveProblemResult = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" " & Application(Session("Language") & " Your current Server License has expired. Please contact your .Biz Administrator.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            ' On this exit, a newly inserted record keeps its ID on the page and its session lock
            ' keys, but notifications, SLA checks and the redirect are skipped.
            Exit Sub
        End If

        ' Locking Application state makes the timestamp and the submitter's session ID change
        ' together for other requests reading them.
        Application.Lock()
        Application("ProblemDBTimestamp") = Now
        ' Request(...) searches query string, form, cookies and server variables in turn, so the
        ' session cookie value is normally found here.
        Application("ProblemSubmitterSessionID") = Request("ASP.NET_SessionID")
        Application.UnLock()

        Dim strIncident As Object
        strIncident = ProblemID.Text

        ProblemComp = Session("LoginID")

        oEA = CreateObject("EasyAccess.biz")
        ' Notification criteria are checked with the saved problem's ID and the current login as
        ' the comparison user.
        ProblemRet = oEA.CheckNotificationCriteria(strIncident, ProblemComp, "Problem", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oEA = Nothing

        oEA = CreateObject("EasyAccess.biz")
        ' The SLA check runs after notifications. Its result overwrites the save result, which is
        ' not tested again.
        EASaveProblemResult = oEA.checkSLA(strIncident, "Problem", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oEA = Nothing

        'If Assigned To is blank...
        If (IsNothing(AssignedTo.SelectedItem) OrElse Trim(AssignedTo.SelectedItem.Text) = "") And Session("AgentAssignments") = "Enabled" Then

            ' The group name is passed to agent assignment when one is chosen. Otherwise an empty
            ' string is passed.
            If Not IsNothing(AssignedToGroup.SelectedItem) Then
                If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                    assignToGroupName = AssignedToGroup.SelectedItem.Text
                Else
                    assignToGroupName = ""
                End If
            Else
                assignToGroupName = ""
            End If

            ' This call is a generic function suitable for more than just Problem
            oEA = CreateObject("BizClass.NET")
            ' Runs only when no agent is selected and agent assignment is enabled in session. It
            ' uses a different component from the save calls.
            result2 = oEA.AssignToAgent("Problem", strIncident, assignToGroupName, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oEA = Nothing
        End If

        If Session("AgentAssignments") = "Enabled" Then
            oEA = CreateObject("BizClass.NET")
            ' The territory assignment count is fetched whenever agent assignment is enabled,
            ' whether or not an agent was assigned above.
            MatchingAgentsByTerritoryCount = oEA.checkAssignmentCount(Session("LoginType"), Session("LoginID"), Session.SessionID)
            oEA = Nothing

        End If

        SaveIncident.Text = Application(Session("Language") & " Modify Problem")

        ' The record now exists, so the actions that need a saved problem are enabled.
        DeleteIncident.Enabled = True
        CreateKnownError.Enabled = True
        ResolveRelatedIncidents.Enabled = True
        PrintIncident.Enabled = True
        Worklogs.Enabled = True
        AttachmentsButton.Enabled = True
        Audit.Enabled = True

        'save the contact data
        AutoSaveContact()

        'clear dirty data (if any in Session("DirtyData")
        ClearDirtyData()

        'keep the ProblemID record lock
        Session.Remove("RecordLockProblemID")
        ' Both lock keys are set to the page's ProblemID. This covers the update path, which did
        ' not set them earlier, and repeats the insert path's values.
        Session.Add("RecordLockProblemID", ProblemID.Text)
        Session.Remove("RecordLockProblemIDTryAndGetLock")
        Session.Add("RecordLockProblemIDTryAndGetLock", ProblemID.Text)

        ' Redirect reloads the problem page and ends this request with a thread abort. If the
        ' error handler is active, control reaches the label, which ignores that abort.
        Response.Redirect("Problem.aspx")

' Handler target: an error (not the redirect's thread abort) that ends the save is shown to the user.
CreateProblemSave_Err:
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ShowMessage(Err.Description)

    End Sub

End Class
