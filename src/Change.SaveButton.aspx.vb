' Handles the save button of a change-request page: it checks the user's permission, validates the
' form, and turns each field into a SQL-style "Column = value" fragment stored at a fixed slot of
' one array. That array goes to a late-bound COM business object, which inserts a new change when
' ChangeID is blank and otherwise updates the existing one. The id returned by an insert is
' written back into the form before the notification, SLA, task, approval and agent-assignment
' calls, so they all work on the same record. Session state supplies the login, language, feature
' switches and record-lock keys, and application state gets a change timestamp under lock. The
' late-bound calls and the implicit string-to-date conversions depend on Option Strict Off.
Option Strict Off

Imports System.Web.UI

Partial Public Class Change
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs the checks in a fixed order: login, permission, required fields, number and date
    ''' formats, date ordering, categorization and status transition. The first check that fails
    ''' writes a client-side message box into ErrorMessage, usually moves focus to the control at
    ''' fault, and leaves the sub before anything is saved. Once every check passes, the sub builds
    ''' the field array, saves, runs the follow-up business calls and then redirects back to
    ''' Change.aspx.
    ''' </summary>
    Private Sub SaveChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveChange.Click

        ' The handler is installed only when tracing is not "False"-free. With tracing "False",
        ' any runtime error jumps to the handler at the end, and the save stops with the error
        ' text shown in a message box. Otherwise, errors propagate.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Response.Redirect ends the request by raising a ThreadAbortException. When the error
        ' handler is active, the check at the bottom of the sub lets that exception pass without
        ' showing a message.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim LoginIDForRecordLock As String

        Dim fieldlist()
        Dim rs As ADODB.Recordset

        Dim id

        Dim QueryString As String

        Dim CanDelete As Boolean

        Dim QueryString3


        ' Every save, updates included, needs the Create permission on Change. Single quotes in
        ' the login ID are doubled before it is passed.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Change") = False Then

            ' Each message text is looked up in application state under a key made of the session
            ' language, a space and the English text. The result is wrapped in a VBScript MsgBox
            ' that the browser runs when the page is rendered.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to Create a Change Request.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

            Exit Sub

        End If

        ' Gives slots 0 to 255. This sub fills slots 0 to 49, each by a fixed position. Any slot
        ' that is not assigned stays Nothing, and how that is treated is up to the save and update
        ' methods.
        ReDim fieldlist(255)

        rs = New ADODB.Recordset

        ' Check for Required Fields

        '-----------------------------------

        ' First Name	

        If Trim(FirstName.Text) = "" Then

            ' Required text fields count as empty after trimming, so a value made only of spaces
            ' is rejected here.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Contacts First Name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

            SetFocus(FirstName)

            Exit Sub

        End If

        ' Last Name

        If Trim(LastName.Text) = "" Then

            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Contacts Last Name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

            SetFocus(LastName)

            Exit Sub

        End If


        ' Phone

        If Trim(Phone.Text) = "" Then

            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Contacts Phone Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

            SetFocus(Phone)

            Exit Sub

        End If

        ' EMail

        If Trim(EMail.Text) = "" Then

            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Contacts E-Mail.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

            SetFocus(EMail)

            Exit Sub

        End If


        ' Sequence - integer

        If InStr(Sequence.Text, ".") > 0 Or InStr(Sequence.Text, ",") > 0 Then

            ' Catches text such as "2.5" or "1,000", which IsNumeric would accept but which is not
            ' a whole number. An empty Sequence passes this test and is later written as Null.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Sequence is not an Integer. Please enter a whole Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

            SetFocus(Sequence)

            Exit Sub

        End If

        ' Status

        If Trim(Status.SelectedItem.Text) = "" Then

            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Status.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

            SetFocus(Status)

            Exit Sub

        End If

        ' Summary


        If Trim(Summary.Text) = "" Then

            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Change Request Description.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

            SetFocus(Summary)

            Exit Sub

        End If
        ' Checks for required numeric etc

        If Trim(Sequence.Text) <> "" Then

            ' Runs after the period and comma test, so here it only rejects non-numeric text such
            ' as "abc".
            If IsNumeric(Sequence.Text) = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter a Sequence as a whole Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                SetFocus(Sequence)

                Exit Sub

            End If

        End If

        ' Only non-empty dates are parsed. An empty date passes here and is written as NULL
        ' further down.
        If Trim(PlannedStartDate.Text <> "") Then

            If IsDate(PlannedStartDate.Text) = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Planned Start Date is not a correct Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                SetFocus(PlannedStartDate)

                Exit Sub

            End If

        End If

        If Trim(PlannedEndDate.Text <> "") Then

            If IsDate(PlannedEndDate.Text) = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Planned End Date is not a correct Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                SetFocus(PlannedEndDate)

                Exit Sub

            End If

        End If

        ' The ordering test runs only when both dates are present and parse. DateDiff in minutes
        ' means an end only one minute earlier is rejected, for example a start at 10:00 and an
        ' end at 9:59 gives -1. Equal times are accepted.
        If Trim(PlannedStartDate.Text <> "") And Trim(PlannedEndDate.Text) <> "" Then

            If (IsDate(PlannedStartDate.Text) And IsDate(PlannedEndDate.Text)) Then

                ' In VB.NET the As clause applies to both names, so both are Date. The
                ' text-to-Date assignments below convert using the current culture.
                Dim StartDate, endDate As Date

                StartDate = PlannedStartDate.Text

                EndDate = PlannedEndDate.Text

                If DateDiff(DateInterval.Minute, StartDate, EndDate) < 0 Then

                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Planned End Date is before the Planned Start Date.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                    SetFocus(PlannedEndDate)

                    Exit Sub

                End If

            End If

        End If

        If Trim(ActualStartDate.Text <> "") Then

            If IsDate(ActualStartDate.Text) = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Actual Start Date is not a correct Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                SetFocus(ActualStartDate)

                Exit Sub

            End If

        End If

        If Trim(ActualEndDate.Text <> "") Then

            If IsDate(ActualEndDate.Text) = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Actual End Date is not a correct Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                SetFocus(ActualEndDate)

                Exit Sub

            End If

        End If

        If Trim(ActualStartDate.Text <> "") And Trim(ActualEndDate.Text) <> "" Then

            If (IsDate(ActualStartDate.Text) And IsDate(ActualEndDate.Text)) Then

                Dim StartDate, endDate As Date

                StartDate = ActualStartDate.Text

                EndDate = ActualEndDate.Text

                If DateDiff(DateInterval.Minute, StartDate, EndDate) < 0 Then

                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Actual End Date is before the Actual Start Date.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                    SetFocus(ActualEndDate)

                    Exit Sub

                End If

            End If

        End If

        If Trim(CompletionDate.Text <> "") Then

            If IsDate(CompletionDate.Text) = False Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Completion Date is not a correct Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                SetFocus(CompletionDate)

                Exit Sub

            End If

        End If

        ' Uses the same rule as the other date pairs, with CompletionDate in place of the end
        ' date.
        If Trim(ActualStartDate.Text <> "") And Trim(CompletionDate.Text) <> "" Then

            If (IsDate(ActualStartDate.Text) And IsDate(CompletionDate.Text)) Then

                Dim StartDate, endDate As Date

                StartDate = ActualStartDate.Text

                EndDate = CompletionDate.Text

                If DateDiff(DateInterval.Minute, StartDate, EndDate) < 0 Then

                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Completion Date is before the Actual Start Date.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                    SetFocus(CompletionDate)

                    Exit Sub

                End If

            End If

        End If

        ' If we have forced categorization we need to make sure that the 
        ' customer has selected something or we can not save

        Dim varForceCategorization

        ' When categorization is forced, a blank Product selection blocks the save. Version,
        ' Platform and Database are not required.
        varForceCategorization = Session("ForceCategorization")

        If varForceCategorization = "Enabled" Then

            If Trim(Product.SelectedItem.Text) = "" Then

                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You must select a Categorization in order to save.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                SetFocus(Product)

                Exit Sub

            End If

        End If

        ' The Change ID goes into the update criteria, so it must be a number

        If Trim(ChangeID.Text) <> "" And IsNumeric(ChangeID.Text) = False Then

            ' A non-numeric ChangeID ends the save without showing any message. The value is later
            ' placed unquoted into the update criteria.
            Exit Sub

        End If

        Dim ChangeObj As Object
        Dim blnChangeSave As Boolean

        ' The transition check runs only for a new record, or for an existing one whose original
        ' status is held in session.
        If IsNothing(Session("OriginalChangeStatus")) = False Or ChangeID.Text = "" Then

            ' And binds tighter than Or, so this reads as (existing record and status changed) or
            ' new record. A new change is always checked, and an existing one only when its status
            ' differs from the one saved in session.
            If ChangeID.Text <> "" And Trim(Session("OriginalChangeStatus")) <> Status.SelectedItem.Text Or ChangeID.Text = "" Then

                ChangeObj = CreateObject("BizClass.NET")

                ' The COM object decides whether moving to the selected status is allowed. The
                ' ChangeID text is passed as is, so it is empty for a new record.
                blnChangeSave = ChangeObj.CheckStatusTransition("Change", ChangeID.Text, Status.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)

                ChangeObj = Nothing

                If blnChangeSave = False Then

                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " This is an Invalid Status Transisition. Please select another Status.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                    SetFocus(Status)

                    Exit Sub

                End If

            End If

        End If

        ' Build the array 

        fieldlist(0) = "ContactID = '" & Replace(ContactID.SelectedItem.Text, "'", "''") & "'"
        ' Text values are single-quoted, with inner quotes doubled. For example, it's becomes
        ' 'it''s'.
        fieldlist(1) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'"
        fieldlist(2) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'"
        fieldlist(3) = "Address = '" & Replace(Address.Text, "'", "''") & "'"
        fieldlist(4) = "City = '" & Replace(City.Text, "'", "''") & "'"
        fieldlist(5) = "State = '" & Replace(State.SelectedItem.Text, "'", "''") & "'"
        fieldlist(6) = "ZipCode = '" & Replace(Zip.Text, "'", "''") & "'"
        ' Priority has three outcomes. With no selection, slot 7 is left unset. A blank selection
        ' writes NULL, and a number is written unquoted. Non-numeric text ends the save with no
        ' message, after the status check has already run.
        If IsNothing(Priority.SelectedItem) = False Then
            If Trim(Priority.SelectedItem.Text) <> "" Then
                If IsNumeric(Priority.SelectedItem.Text) = False Then
                    Exit Sub
                End If
                fieldlist(7) = "Priority = " & Priority.SelectedItem.Text
            Else
                fieldlist(7) = "Priority = NULL"
            End If
        End If
        fieldlist(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"

        ' With no selected item, slot 9 stays unset and the column is left out. A blank selection
        ' writes an empty string instead.
        If IsNothing(StatusReason.SelectedItem) = False Then
            If Trim(StatusReason.SelectedItem.Text) <> "" Then
                fieldlist(9) = "StatusReason = '" & Replace(StatusReason.SelectedItem.Text, "'", "''") & "'"
            Else
                fieldlist(9) = "StatusReason = ''"
            End If
        End If

        If IsNothing(ApprovalPhase.SelectedItem) = False Then
            If Trim(ApprovalPhase.SelectedItem.Text) <> "" Then
                fieldlist(10) = "ApprovalPhase = '" & Replace(ApprovalPhase.SelectedItem.Text, "'", "''") & "'"
            Else
                fieldlist(10) = "ApprovalPhase = ''"
            End If
        End If

        If IsNothing(ApprovalStatus.SelectedItem) = False Then
            If Trim(ApprovalStatus.SelectedItem.Text) <> "" Then
                fieldlist(11) = "ApprovalStatus = '" & Replace(ApprovalStatus.SelectedItem.Text, "'", "''") & "'"
            Else
                fieldlist(11) = "ApprovalStatus = ''"
            End If
        End If

        ' Unlike the lists above, these four always fill their slot, writing an empty string when
        ' nothing is selected.
        If IsNothing(Type.SelectedItem) = False Then
            fieldlist(12) = "Type = '" & Replace(Type.SelectedItem.Text, "'", "''") & "'"
        Else
            fieldlist(12) = "Type = ''"
        End If

        If IsNothing(Risk.SelectedItem) = False Then
            fieldlist(13) = "Risk = '" & Replace(Risk.SelectedItem.Text, "'", "''") & "'"
        Else
            fieldlist(13) = "Risk = ''"
        End If

        If IsNothing(Impact.SelectedItem) = False Then
            fieldlist(14) = "Impact = '" & Replace(Impact.SelectedItem.Text, "'", "''") & "'"
        Else
            fieldlist(14) = "Impact = ''"
        End If

        If IsNothing(Urgency.SelectedItem) = False Then
            fieldlist(15) = "Urgency = '" & Replace(Urgency.SelectedItem.Text, "'", "''") & "'"
        Else
            fieldlist(15) = "Urgency = ''"
        End If

        If IsNothing(SLA.SelectedItem) = False Then
            fieldlist(16) = "SLA = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'"
        Else
            ' With no selection, the record gets the literal SLA name "Default SLA", and the first
            ' list item is relabelled to match it.
            fieldlist(16) = "SLA = 'Default SLA'"
            SLA.Items.Item(0).Text = "Default SLA"
        End If

        If IsNothing(Product.SelectedItem) = False Then
            If Trim(Product.SelectedItem.Text) <> "" Then
                ' The categorization lists are saved under tier columns: Product becomes Tier1,
                ' Version Tier2, Platform Tier3 and Database Tier4.
                fieldlist(17) = "Tier1 = '" & Replace(Product.SelectedItem.Text, "'", "''") & "'"
            Else
                fieldlist(17) = "Tier1 = ''"
            End If
        End If

        If IsNothing(Version.SelectedItem) = False Then
            If Trim(Version.SelectedItem.Text) <> "" Then
                fieldlist(18) = "Tier2 = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'"
            Else
                fieldlist(18) = "Tier2 = ''"
            End If
        End If

        If IsNothing(Platform.SelectedItem) = False Then
            If Trim(Platform.SelectedItem.Text) <> "" Then
                fieldlist(19) = "Tier3 = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'"
            Else
                fieldlist(19) = "Tier3 = ''"
            End If
        End If

        If IsNothing(Database.SelectedItem) = False Then
            If Trim(Database.SelectedItem.Text) <> "" Then
                fieldlist(20) = "Tier4 = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'"
            Else
                fieldlist(20) = "Tier4 = ''"
            End If
        End If

        fieldlist(21) = "Summary = '" & Replace(Summary.Text, "'", "''") & "'"
        fieldlist(22) = "Phone = '" & Replace(Phone.Text, "'", "''") & "'"
        fieldlist(23) = "EMail = '" & Replace(EMail.Text, "'", "''") & "'"

        ' These lists are read through SelectedItem.Text with no Nothing check, so each is
        ' expected to have a selected item.
        If Trim(AssignedTo.SelectedItem.Text) <> "" Then
            fieldlist(24) = "AssignedTo = '" & Replace(AssignedTo.SelectedItem.Text, "'", "''") & "'"
        Else
            fieldlist(24) = "AssignedTo = ''"

        End If

        If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
            fieldlist(25) = "AssignedToGroup = '" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "'"
        Else
            fieldlist(25) = "AssignedToGroup = ''"

        End If

        If Trim(ChangeManager.SelectedItem.Text) <> "" Then
            fieldlist(26) = "ChangeManager = '" & Replace(ChangeManager.SelectedItem.Text, "'", "''") & "'"
        Else
            fieldlist(26) = "ChangeManager = ''"

        End If

        If Trim(Implementor.SelectedItem.Text) <> "" Then
            fieldlist(27) = "Implementor = '" & Replace(Implementor.SelectedItem.Text, "'", "''") & "'"
        Else
            fieldlist(27) = "Implementor = ''"

        End If

        If Trim(ImplementorGroup.SelectedItem.Text) <> "" Then
            fieldlist(28) = "ImplementorGroup = '" & Replace(ImplementorGroup.SelectedItem.Text, "'", "''") & "'"
        Else
            fieldlist(28) = "ImplementorGroup = ''"

        End If

        If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
            fieldlist(29) = "Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
        Else
            fieldlist(29) = "Company = ''"

        End If

        If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
            fieldlist(30) = "BusinessUnit = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        Else
            fieldlist(30) = "BusinessUnit = ''"

        End If

        If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
            fieldlist(31) = "Site = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
        Else
            fieldlist(31) = "Site = ''"

        End If

        If Trim(Organization.SelectedItem.Text) <> "" Then
            fieldlist(32) = "Organization = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
        Else
            fieldlist(32) = "Organization = ''"

        End If

        If Trim(Department.SelectedItem.Text) <> "" Then
            fieldlist(33) = "Department = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
        Else
            fieldlist(33) = "Department = ''"

        End If

        ' ChangeID and Sequence

        If Trim(ChangeID.Text) <> "" And Not IsNothing(ChangeID.Text) Then
            ' The numeric check above keeps this unquoted value a number. For a new record the
            ' slot holds an empty string.
            fieldlist(34) = "ChangeID = " & ChangeID.Text
        Else
            fieldlist(34) = ""
        End If

        ' Sequence is written unquoted because the earlier checks allowed only a whole number or
        ' an empty value, and an empty value becomes Null.
        If Trim(Sequence.Text) <> "" And Not IsNothing(Sequence) Then
            fieldlist(35) = "Sequence = " & Sequence.Text
        Else
            fieldlist(35) = "Sequence = Null"
        End If

        ' Only put this in if we are using it

        If IsNothing(AssetDropDownList.SelectedItem) = False Then

            If Trim(AssetDropDownList.SelectedItem.Text) <> "" Then

                ' This slot is filled only when the asset list has a selection. Otherwise slot 36
                ' stays unset.
                fieldlist(36) = "ChangeAssetID = '" & Replace(AssetDropDownList.SelectedItem.Text, "'", "''") & "'"

            Else

                fieldlist(36) = "ChangeAssetID = ''"

            End If

        End If

        If Trim(PlannedEndDate.Text).Length <> 0 And IsDate(PlannedEndDate.Text) Then

            QueryString = ""

            ' Builds year-month-day hour:minute:second with no zero padding. For example, month 3,
            ' day 5 at 9:05:07 gives year-3-5 9:5:7. This keeps the text independent of the
            ' culture used to show the date.
            QueryString = Year(CDate(PlannedEndDate.Text)) & "-" & Month(CDate(PlannedEndDate.Text)) & "-" & Day(CDate(PlannedEndDate.Text)) & " " & Hour(CDate(PlannedEndDate.Text)) & ":" & Minute(CDate(PlannedEndDate.Text)) & ":" & Second(CDate(PlannedEndDate.Text))

            fieldlist(37) = "PlannedEndDate = '" & Trim(QueryString) & "'"

        Else

            fieldlist(37) = "PlannedEndDate = NULL"

        End If

        If Trim(PlannedStartDate.Text).Length <> 0 And IsDate(PlannedStartDate.Text) Then

            QueryString = ""

            QueryString = Year(CDate(PlannedStartDate.Text)) & "-" & Month(CDate(PlannedStartDate.Text)) & "-" & Day(CDate(PlannedStartDate.Text)) & " " & Hour(CDate(PlannedStartDate.Text)) & ":" & Minute(CDate(PlannedStartDate.Text)) & ":" & Second(CDate(PlannedStartDate.Text))

            fieldlist(38) = "PlannedStartDate = '" & Trim(QueryString) & "'"

        Else

            fieldlist(38) = "PlannedStartDate = NULL"

        End If

        'ActualEnd

        If Trim(ActualEndDate.Text).Length <> 0 And IsDate(ActualEndDate.Text) Then

            QueryString = ""

            QueryString = Year(CDate(ActualEndDate.Text)) & "-" & Month(CDate(ActualEndDate.Text)) & "-" & Day(CDate(ActualEndDate.Text)) & " " & Hour(CDate(ActualEndDate.Text)) & ":" & Minute(CDate(ActualEndDate.Text)) & ":" & Second(CDate(ActualEndDate.Text))

            fieldlist(39) = "ActualEndDate = '" & Trim(QueryString) & "'"

        Else

            fieldlist(39) = "ActualEndDate = NULL"

        End If

        'ActualStart

        If Trim(ActualStartDate.Text).Length <> 0 And IsDate(ActualStartDate.Text) Then

            QueryString = ""

            QueryString = Year(CDate(ActualStartDate.Text)) & "-" & Month(CDate(ActualStartDate.Text)) & "-" & Day(CDate(ActualStartDate.Text)) & " " & Hour(CDate(ActualStartDate.Text)) & ":" & Minute(CDate(ActualStartDate.Text)) & ":" & Second(CDate(ActualStartDate.Text))

            fieldlist(40) = "ActualStartDate = '" & Trim(QueryString) & "'"

        Else

            fieldlist(40) = "ActualStartDate = NULL"

        End If

        ' The Else applies only when one of the two dates is empty. The validation earlier has
        ' already exited for dates that fail to parse, so the inner If holds whenever both are
        ' filled.
        If Trim(PlannedStartDate.Text <> "") And Trim(PlannedEndDate.Text) <> "" Then
            If (IsDate(PlannedStartDate.Text) And IsDate(PlannedEndDate.Text)) Then

                Dim StartDate As Date

                Dim endDate As Date

                Dim OutageDuration As Double

                StartDate = PlannedStartDate.Text

                EndDate = PlannedEndDate.Text

                Dim SLA_ As String

                ' The outage calculation always receives an SLA name. A blank or missing selection
                ' falls back to "Default SLA", the same name written to the record.
                If IsNothing(SLA.SelectedItem()) = False Then

                    If Trim(SLA.SelectedItem.Text) = "" Then

                        SLA_ = "Default SLA"

                    Else

                        SLA_ = SLA.SelectedItem.Text

                    End If

                Else

                    SLA_ = "Default SLA"

                End If

                Dim ObjBiz

                ObjBiz = CreateObject("EasyAccess.biz")

                ' The start, end and SLA name go to the COM object, whose result is divided by 60
                ' below.
                OutageDuration = ObjBiz.CalculateOutage(StartDate, endDate, SLA_)

                ObjBiz = Nothing

                ' The Double becomes text in the current culture. For example, a result of 90
                ' gives 1.5, or 1,5 where comma is the decimal separator. The next line swaps the
                ' comma for a period so the unquoted number in the fragment reads 1.5 either way.
                PlannedDuration.Text = OutageDuration / 60
                fieldlist(41) = "PlannedDuration = " & Replace(PlannedDuration.Text, ",", ".")

            End If

        Else

            fieldlist(41) = "PlannedDuration = NULL"

        End If

        If Trim(ActualStartDate.Text <> "") And Trim(ActualEndDate.Text) <> "" Then

            If (IsDate(ActualStartDate.Text) And IsDate(ActualEndDate.Text)) Then

                Dim StartDate As Date

                Dim endDate As Date

                Dim OutageDuration As Double

                StartDate = ActualStartDate.Text

                EndDate = ActualEndDate.Text

                Dim SLA_ As String

                If IsNothing(SLA.SelectedItem()) = False Then

                    If Trim(SLA.SelectedItem.Text) = "" Then

                        SLA_ = "Default SLA"

                    Else

                        SLA_ = SLA.SelectedItem.Text

                    End If

                Else

                    SLA_ = "Default SLA"

                End If

                Dim ObjBiz

                ObjBiz = CreateObject("EasyAccess.biz")

                OutageDuration = ObjBiz.CalculateOutage(StartDate, endDate, SLA_)

                ObjBiz = Nothing

                ' Same calculation as the planned duration, but over the actual start and end
                ' dates. It fills slot 42.
                ActualDuration.Text = OutageDuration / 60
                fieldlist(42) = "ActualDuration = " & Replace(ActualDuration.Text, ",", ".")

            End If

        Else

            fieldlist(42) = "ActualDuration = NULL"

        End If

        If Trim(ActualStartDate.Text <> "") And Trim(CompletionDate.Text) <> "" Then

            If (IsDate(ActualStartDate.Text) And IsDate(CompletionDate.Text)) Then

                Dim StartDate As Date

                Dim endDate As Date

                Dim OutageDuration As Double

                StartDate = ActualStartDate.Text

                EndDate = CompletionDate.Text

                Dim SLA_ As String

                If IsNothing(SLA.SelectedItem()) = False Then

                    If Trim(SLA.SelectedItem.Text) = "" Then

                        SLA_ = "Default SLA"

                    Else

                        SLA_ = SLA.SelectedItem.Text

                    End If

                Else

                    SLA_ = "Default SLA"

                End If

                Dim ObjBiz

                ObjBiz = CreateObject("EasyAccess.biz")

                OutageDuration = ObjBiz.CalculateOutage(StartDate, endDate, SLA_)

                ObjBiz = Nothing

                ' Duration spans from the actual start to the completion date, using the same SLA
                ' fallback and comma handling.
                Duration.Text = OutageDuration / 60
                fieldlist(43) = "Duration = " & Replace(Duration.Text, ",", ".")

            End If

        Else

            fieldlist(43) = "Duration = NULL"

        End If

        If Trim(CompletionDate.Text).Length <> 0 And IsDate(CompletionDate.Text) Then

            QueryString = ""

            QueryString = Year(CDate(CompletionDate.Text)) & "-" & Month(CDate(CompletionDate.Text)) & "-" & Day(CDate(CompletionDate.Text)) & " " & Hour(CDate(CompletionDate.Text)) & ":" & Minute(CDate(CompletionDate.Text)) & ":" & Second(CDate(CompletionDate.Text))

            fieldlist(44) = "CompletionDate = '" & Trim(QueryString) & "'"

        Else

            fieldlist(44) = "CompletionDate = NULL"

        End If

        ' The time is taken once, so CreateDate and LastModifiedDate get the same value on an
        ' insert.
        Dim SaveTime As Date = Now()

        ' A blank ChangeID means a new record, which also gets CreateDate (slot 45) and Submitter
        ' (slot 46). On an update those two slots are left unset, and only slots 47 and 48 record
        ' who changed the record and when.
        If Trim(ChangeID.Text) = "" Then

            If Trim(Now()).Length <> 0 And IsDate(Now()) Then

                QueryString = ""

                QueryString = Year(SaveTime) & "-" & Month(SaveTime) & "-" & Day(SaveTime) & " " & Hour(SaveTime) & ":" & Minute(SaveTime) & ":" & Second(SaveTime)

                fieldlist(45) = "CreateDate = '" & Trim(QueryString) & "'"

            End If

            QueryString = ""

            QueryString = Year(SaveTime) & "-" & Month(SaveTime) & "-" & Day(SaveTime) & " " & Hour(SaveTime) & ":" & Minute(SaveTime) & ":" & Second(SaveTime)

            ' The submitter and last modifier come from the session login ID, with single quotes
            ' doubled.
            fieldlist(46) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"

            fieldlist(47) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"

            fieldlist(48) = "LastModifiedDate = '" & Trim(QueryString) & "'"

        Else

            QueryString = ""

            QueryString = Year(SaveTime) & "-" & Month(SaveTime) & "-" & Day(SaveTime) & " " & Hour(SaveTime) & ":" & Minute(SaveTime) & ":" & Second(SaveTime)

            fieldlist(47) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"

            fieldlist(48) = "LastModifiedDate = '" & Trim(QueryString) & "'"

        End If

        ' CompletionType is a text box, not a list, and an empty value writes an empty string.
        If Trim(CompletionType.Text) <> "" Then

            fieldlist(49) = "CompletionType = '" & Replace(CompletionType.Text, "'", "''") & "'"

        Else

            fieldlist(49) = "CompletionType = ''"

        End If

        ' The raw login ID is kept here, and its quotes are doubled only when it is passed to the
        ' update as the lock owner.
        LoginIDForRecordLock = Session("LoginID")

        Dim Obj

        If Trim(ChangeID.Text) = "" Then

            Obj = CreateObject("EasyAccess.biz")

            ' The insert gets the table name, the key column name and the fragment array, and
            ' returns the new record's id.
            id = Obj.EASave("Change", "ChangeID", fieldlist, Session("LoginType"), Session("LoginID"), Session.SessionID)

            Obj = Nothing

            ' The new id is written back into ChangeID, and IssueForNotifications is read from
            ' ChangeID further down. That is how the follow-up calls reach the newly inserted
            ' record.
            ChangeID.Text = id

            ChangeRequestLabel.Text = "Change " & id

            SaveChange.Text = "Modify"

        Else

            ' The update criteria use the ChangeID unquoted. This is why a non-numeric ChangeID
            ' ended the save earlier.
            QueryString3 = "ChangeID = " & ChangeID.Text

            id = ChangeID.Text

            Obj = CreateObject("EasyAccess.biz")

            ' The update also receives the login ID as the record-lock owner, and its return value
            ' replaces id.
            id = Obj.EAUpdate(id, "Change", QueryString3, Replace(LoginIDForRecordLock, "'", "''"), fieldlist, Session("LoginType"), Session("LoginID"), Session.SessionID)

            Obj = Nothing

        End If

        ' Lock and UnLock keep the timestamp and the submitter's session ID consistent when
        ' several requests save at once.
        Application.Lock()
        Application.Item("ChangeDBTimestamp") = Now()

        ' The session ID is read from the request's ASP.NET_SessionID value, which the request
        ' collection can supply from its cookie.
        Application.Item("ChangeSubmitterSessionID") = Request.Item("ASP.NET_SessionID")
        Application.UnLock()

        ' Stores whatever the insert or update returned. The entry is replaced below with the
        ' change id itself.
        Session.Add("RecordLockChangeID", id)

        Dim IssueForNotifications

        Dim LoginIDForNotification As String

        Dim ObjNotificationCheck

        ' Read only after the save, so for a new record this already holds the id returned by the
        ' insert.
        IssueForNotifications = ChangeID.Text

        LoginIDForNotification = Session("LoginID")

        ObjNotificationCheck = CreateObject("EasyAccess.biz")

        ' The follow-up calls below each use a new COM object and all take the same change id.
        ' Their results go into CanDelete and id, and the change id itself is carried forward in
        ' IssueForNotifications.
        CanDelete = ObjNotificationCheck.CheckNotificationCriteria(IssueForNotifications, LoginIDForNotification, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ObjNotificationCheck = Nothing

        ObjNotificationCheck = CreateObject("EasyAccess.biz")

        id = ObjNotificationCheck.checkSLA(IssueForNotifications, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ObjNotificationCheck = Nothing

        ObjNotificationCheck = CreateObject("EasyAccess.biz")

        id = ObjNotificationCheck.checkPreDefinedTasks(IssueForNotifications, "Change", LoginIDForNotification, Session("LoginType"), Session("LoginID"), Session.SessionID)

        ObjNotificationCheck = Nothing

        ObjNotificationCheck = CreateObject("EasyAccess.biz")

        id = ObjNotificationCheck.checkPreDefinedApprovals(IssueForNotifications, "Change", LoginIDForNotification, Session("LoginType"), Session("LoginID"), Session.SessionID)

        ObjNotificationCheck = Nothing

        ' Lets check AssignedTo just in case we have Agent assignments on

        If (IsNothing(AssignedTo.SelectedItem) OrElse Trim(AssignedTo.SelectedItem.Text) = "") And Session("AgentAssignments") = "Enabled" Then

            ' Lets check for Round Robin variables

            Dim AssignedToGroupRoundRobin As String

            If IsNothing(AssignedToGroup.SelectedItem) = False Then

                If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then

                    AssignedToGroupRoundRobin = AssignedToGroup.SelectedItem.Text

                Else

                    AssignedToGroupRoundRobin = ""

                End If

            Else

                AssignedToGroupRoundRobin = ""

            End If

            ObjNotificationCheck = CreateObject("BizClass.NET")

            Dim AssignedToRoundRobin As String

            AssignedToRoundRobin = ObjNotificationCheck.AssignToAgent("Change", IssueForNotifications, AssignedToGroupRoundRobin, Session("LoginType"), Session("LoginID"), Session.SessionID)

            ObjNotificationCheck = Nothing

        End If

        Dim AgentAssigned As Boolean

        ' When agent assignments are enabled, assignment counts are checked after every save,
        ' whether or not an agent was picked above.
        If Session("AgentAssignments") = "Enabled" Then

            ObjNotificationCheck = CreateObject("BizClass.NET")

            AgentAssigned = ObjNotificationCheck.checkAssignmentCount(Session("LoginType"), Session("LoginID"), Session.SessionID)

            ObjNotificationCheck = Nothing

        End If

        ' To avoid issues, we'll just redirect here to this page

        SaveChange.Text = Application.Item(Session("Language") & " Modify")

        ' These controls need an existing record, which now exists after the save. They are set
        ' just before the redirect below.
        DeleteChange.Visible = True

        ApprovalsButton.Enabled = True

        TasksButton.Enabled = True

        Finances.Enabled = True

        Associations.Enabled = True

        ' Called after the save has gone through and before the redirect.
        Call ClearDirtyData()

        Session.Remove("RecordLockChangeID")
        ' Both lock keys are set to the saved change id, which the reloaded page can read from
        ' session.
        Session.Add("RecordLockChangeID", IssueForNotifications)

        Session.Remove("RecordLockChangeIDTryAndGetLock")
        Session.Add("RecordLockChangeIDTryAndGetLock", IssueForNotifications)

        ' The reload raises ThreadAbortException to end the request, and the handler below skips
        ' that exception.
        Response.Redirect("Change.aspx")

        ' Keeps the normal path from running on into the handler label.
        Exit Sub

ErrorHandler:

        ' The error text goes into a VBScript string literal. Double quotes are doubled and line
        ' breaks are replaced with spaces so the literal stays valid on one line. A
        ' ThreadAbortException, raised by Response.Redirect, produces no message.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Err.Description, """", """"""), vbCrLf, " ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"


    End Sub



End Class
