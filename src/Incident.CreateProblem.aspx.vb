' Turns an Incident into a new Problem record when the Create Problem button is clicked, or opens
' the linked Problem if one already exists. The click handler first checks the session and the
' caption, then permissions, then validates the contact, status, priority, summary, date and
' number fields. It builds an array of "Column = value" SQL fragments and saves them through a
' late-bound business object. The returned ProblemID goes into Session("IncidentProblemID"), and
' the Incident row is updated to point at it. Finally, notification and SLA checks run, and a
' two-way "Related To" Association record is written unless an identical one already exists.
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web
Imports System.Web.Mail
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class Incident
    Inherits System.Web.UI.Page
    Private Sub CreateProblem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateProblem.Click

        ' Error trapping depends on the session string: only when Tracing is "False" do runtime
        ' errors jump silently to L0. Otherwise they propagate as normal exceptions.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        ' A missing LoggedIn key means the session expired. Redirect ends processing of this
        ' request and sends the user to the login page with a timeout flag.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The caption is rewritten to "Problem N" after a successful save, so once it no longer
        ' matches the localized "Create Problem" text a Problem already exists. The click then
        ' saves pending data and opens that Problem instead of creating another. The lookup key is
        ' the language prefix plus the phrase; a language value L gives the key "L Create
        ' Problem".
        If CreateProblem.Text <> Application.Item(Session("Language") & " Create Problem") Then
            SaveDirtyData()
            'Clear the Problem Dirty Data.
            Dim myBizClass As New BizClass
            ' The Problem dirty-data state is cleared before leaving, so the Problem page starts
            ' without leftover edits.
            myBizClass.ClearProblemDirtyData()
            myBizClass = Nothing

            Session.Remove("RecordLockProblemIDTryAndGetLock")
            ' The stored ProblemID is written under this key before the redirect. It is removed
            ' first so the value is replaced rather than added twice.
            Session.Add("RecordLockProblemIDTryAndGetLock", Session("IncidentProblemID"))
            Response.Redirect("Problem.aspx")
        End If

        ' Single quotes in the login ID are doubled before it is passed on. The user needs the
        ' "Create" right on the Incident module.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident") = False Then
            ' Messages reach the user as a client-side VBScript MsgBox placed in the ErrorMessage
            ' label. The text is localized through the Application table, and the title comes from
            ' Session("MsgBoxTitle").
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to create a Problem.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The array holds 256 slots, indexes 0 to 255. Each filled slot is one "Column = value"
        ' fragment for the Problem save, and slots that are never assigned stay Nothing.
        Dim prbCriteria(255) As Object
        ' Required fields are checked in a fixed order. The first failure shows its message, moves
        ' focus to that control and exits, so at most one message appears per click.
        If Trim(FirstName.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the First Name of the Contact.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            SetFocus(FirstName)
            Exit Sub
        End If
        If Trim(LastName.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Last Name of the Contact.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            SetFocus(LastName)
            Exit Sub
        End If
        If Trim(Phone.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Phone Number of the Contact.") & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            SetFocus(Phone)
            Exit Sub
        End If

        If Trim(Status.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Status.") & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            SetFocus(Status)
            Exit Sub
        End If
        ' Priority may have no selection at all. OrElse stops the Text access when SelectedItem is
        ' Nothing.
        If IsNothing(Priority.SelectedItem) OrElse Trim(Priority.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Priority.") & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            SetFocus(Priority)
            Exit Sub
        End If
        If Trim(Summary.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter a Summary.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            SetFocus(Summary)
            Exit Sub
        End If
        ' Start Date is optional; only a non-empty value that IsDate rejects is reported.
        If IsDate(StartDate.Text) = False And StartDate.Text <> "" And IsNothing(StartDate.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Start Date is not a proper Date format.") & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            SetFocus(StartDate)
            Exit Sub
        End If
        ' Not gives a Boolean, Trim turns it into "True" or "False", and And converts that back.
        ' The test is therefore "not numeric and not empty". For "abc" both parts are True and the
        ' message shows; for "" the second part is False, so a blank Duration passes.
        If IsNumeric(Duration.Text) = False And Trim(Not Duration.Text = "") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Duration is not the correct format. Please enter a Number.") & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            SetFocus(Duration)
            Exit Sub
        End If
        ' Sequence uses the same "non-numeric and non-empty" test as Duration. IsNumeric also
        ' accepts decimals, so a value like 1.5 passes despite the "whole Number" wording.
        If IsNumeric(Sequence.Text) = False And Trim(Not Sequence.Text = "") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Sequence is not the correct format. Please enter a whole Number.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            SetFocus(Sequence)
            Exit Sub
        End If

        ' Ordering is checked only when both dates are filled in.
        If IsNothing(StartDate.Text) = False And IsNothing(AssignedDate.Text) = False And AssignedDate.Text <> "" And StartDate.Text <> "" Then
            ' DateDiff in seconds is negative when the Assigned Date comes before the Start Date.
            ' For example, start 10:00:00 and assigned 09:59:00 gives -60, and the save is
            ' refused.
            If DateDiff("s", StartDate.Text, AssignedDate.Text) < 0 Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Start Date is after the Assigned Date. Please correct.") & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                SetFocus(StartDate)
                Exit Sub
            End If
        End If

        ' A Product categorization is required only when the session flag equals "Enabled".
        If Session("ForceCategorizations") = "Enabled" Then
            If Trim(Product.SelectedItem.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You must select a Categorization in order to save a Problem.") & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                SetFocus(Product)
                Exit Sub
            End If
        End If

        'Contact
        If IsNothing(ContactID.SelectedItem) OrElse ContactID.SelectedItem.Value = "" Then
            ' With no contact chosen, or a blank value, ContactID is built from the trimmed first
            ' and last names with a space between them. For example, "A" and "B" give ContactID =
            ' 'A B'.
            prbCriteria(0) = "ContactID = '" & Trim(Replace(FirstName.Text, "'", "''")) & " " & Trim(Replace(LastName.Text, "'", "''")) & "'"
        Else
            prbCriteria(0) = "ContactID = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'"
        End If
        prbCriteria(1) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'"
        prbCriteria(2) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'"
        prbCriteria(3) = "Address = '" & Replace(Address.Text, "'", "''") & "'"
        prbCriteria(4) = "City = '" & Replace(City.Text, "'", "''") & "'"
        prbCriteria(5) = "State = '" & Replace(State.SelectedItem.Value, "'", "''") & "'"
        prbCriteria(6) = "Zip = '" & Replace(Zip.Text, "'", "''") & "'"

        'Problem
        If (Not IsNothing(Priority.SelectedItem)) AndAlso Trim(Priority.SelectedItem.Value) <> "" Then prbCriteria(7) = "Priority = " & CStr(CLng(Trim(Priority.SelectedItem.Value)))
        ' Status is stored from the item's display text, not its value.
        If Not IsNothing(Status.SelectedItem) AndAlso Not Trim(Status.SelectedItem.Text) = "" Then prbCriteria(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
        ' For each of the four tier lists, a value of a single space becomes an empty string
        ' literal. Any other value is quoted with its single quotes doubled. With no selection,
        ' the slot stays unset.
        If IsNothing(Product.SelectedItem) = False Then
            If Product.SelectedItem.Value <> " " Then
                prbCriteria(11) = "Tier1 = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
            Else
                prbCriteria(11) = "Tier1 = ''"
            End If
        End If
        If IsNothing(Version.SelectedItem) = False Then
            If Version.SelectedItem.Value <> " " Then
                prbCriteria(12) = "Tier2 = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
            Else
                prbCriteria(12) = "Tier2 = ''"
            End If
        End If
        If IsNothing(Platform.SelectedItem) = False Then
            If Platform.SelectedItem.Value <> " " Then
                prbCriteria(13) = "Tier3 = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
            Else
                prbCriteria(13) = "Tier3 = ''"
            End If
        End If
        If IsNothing(Database.SelectedItem) = False Then
            If Database.SelectedItem.Value <> " " Then
                prbCriteria(14) = "Tier4 = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
            Else
                prbCriteria(14) = "Tier4 = ''"
            End If
        End If

        prbCriteria(15) = "Summary = '" & Replace(Summary.Text, "'", "''") & "'"

        ' With no Create Date yet, the current time is taken from the server-time source or the
        ' local clock. It is written back into the textbox, so a later save reuses it.
        If Trim(CreateDate.Text) = "" Then
            Dim varWriteOut As Date
            If Session("ServerTime") = "Enabled" Then
                varWriteOut = GetServerTime()
            Else
                varWriteOut = Now()
            End If

            CreateDate.Text = CStr(varWriteOut)
            ' The SQL literal is built as year-month-day hour:minute:second with no zero padding.
            ' For example, 9 hours 5 minutes 7 seconds gives "9:5:7".
            Dim strWriteOut As String = CStr(Year(varWriteOut)) & "-" & CStr(Month(varWriteOut)) & "-" & CStr(Day(varWriteOut)) & " " & CStr(Hour(varWriteOut)) & ":" & CStr(Minute(varWriteOut)) & ":" & CStr(Second(varWriteOut))

            If Session("ServerTime") = "Enabled" Then
                prbCriteria(16) = "CreateDate = '" & strWriteOut & "'"
            Else
                prbCriteria(16) = "CreateDate = '" & strWriteOut & "'"
            End If
        Else
            Dim varWriteOut As Date
            ' An existing Create Date is parsed with CDate under the current culture and then
            ' reformatted in the same unpadded form.
            varWriteOut = CDate(CreateDate.Text)
            Dim strWriteOut As String = CStr(Year(varWriteOut)) & "-" & CStr(Month(varWriteOut)) & "-" & CStr(Day(varWriteOut)) & " " & CStr(Hour(varWriteOut)) & ":" & CStr(Minute(varWriteOut)) & ":" & CStr(Second(varWriteOut))
            prbCriteria(16) = "CreateDate = '" & strWriteOut & "'"
        End If

        prbCriteria(17) = "ContactPhone = '" & Replace(Phone.Text, "'", "''") & "'"
        prbCriteria(18) = "ContactEMail = '" & Replace(EMail.Text, "'", "''") & "'"
        ' AssignedTo and AssignedToGroup store display text. A blank choice becomes an empty
        ' string, and no selection leaves the slot unset.
        If IsNothing(AssignedTo.SelectedItem) = False Then
            If Trim(AssignedTo.SelectedItem.Text) <> "" Then
                prbCriteria(19) = "AssignedTo = '" & Replace(AssignedTo.SelectedItem.Text, "'", "''") & "'"
            Else
                prbCriteria(19) = "AssignedTo = ''"
            End If
        End If
        If IsNothing(AssignedToGroup.SelectedItem) = False Then
            If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                prbCriteria(20) = "AssignedToGroup = '" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "'"
            Else
                prbCriteria(20) = "AssignedToGroup = ''"
            End If
        End If

        ' A Closed or Resolved status with an empty Assigned Date gets the current time, so such
        ' records always carry an Assigned Date.
        If Status.SelectedItem.Text = "Closed" Or Status.SelectedItem.Text = "Resolved" Then
            If Trim(AssignedDate.Text) = "" Then
                If Session("ServerTime") = "Enabled" Then
                    AssignedDate.Text = GetServerTime()
                Else
                    AssignedDate.Text = Now()
                End If
            End If
        End If

        ' A non-empty, parseable Assigned Date is written as a quoted literal; anything else
        ' becomes SQL NULL.
        If (Not AssignedDate.Text = "") And IsDate(AssignedDate.Text) = True Then
            Dim varWriteOut As Date
            varWriteOut = CDate(AssignedDate.Text)
            Dim strWriteOut As String = CStr(Year(varWriteOut)) & "-" & CStr(Month(varWriteOut)) & "-" & CStr(Day(varWriteOut)) & " " & CStr(Hour(varWriteOut)) & ":" & CStr(Minute(varWriteOut)) & ":" & CStr(Second(varWriteOut))
            prbCriteria(22) = "AssignedDate = '" & Replace(strWriteOut, "'", "''") & "'"
        Else
            prbCriteria(22) = "AssignedDate  = NULL"
        End If

        ' When the page shows an IncidentID, the Problem keeps the Incident's submitter from the
        ' textbox; otherwise the current login ID is used.
        If Not IncidentID.Text = "" And Not IsNothing(IncidentID) Then
            prbCriteria(24) = "Submitter = '" & Replace(Submitter.Text, "'", "''") & "'"
        Else
            prbCriteria(24) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
        End If

        If IsNothing(AssetDropDownList.SelectedItem) = False Then
            If Trim(AssetDropDownList.SelectedItem.Text) <> "" Then
                ' Emptiness is tested on the item's text, but the stored value is the item's
                ' Value.
                prbCriteria(25) = "ProblemAssetID = '" & Replace(AssetDropDownList.SelectedItem.Value, "'", "''") & "'"
            Else
                prbCriteria(25) = "ProblemAssetID = ''"
            End If
        End If

        ' CompanyName is always set, and it becomes an empty string when there is no selection or
        ' a blank choice.
        If IsNothing(CompanyDropDownList.SelectedItem) = False Then
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                prbCriteria(26) = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            Else
                prbCriteria(26) = "CompanyName = ''"
            End If
        Else
            prbCriteria(26) = "CompanyName = ''"
        End If

        ' These four organisational fields are set only when a selection exists, and they store
        ' display text.
        If IsNothing(Me.BusinessUnit.SelectedItem) = False Then prbCriteria(27) = "BusinessUnit = '" & Replace(Me.BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        If IsNothing(SiteDropDownList.SelectedItem) = False Then prbCriteria(28) = "Site = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
        If IsNothing(Organization.SelectedItem) = False Then prbCriteria(29) = "Organization = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
        If IsNothing(Me.Department.SelectedItem) = False Then prbCriteria(30) = "Department = '" & Replace(Me.Department.SelectedItem.Text, "'", "''") & "'"

        If IsNothing(Impact.SelectedItem) = False Then
            If Trim(Impact.SelectedItem.Text) <> "" Then
                prbCriteria(31) = "Impact = '" & Replace(Impact.SelectedItem.Text, "'", "''") & "'"
            Else
                ' A blank Impact, like a blank Urgency, is written as an unquoted Null rather than
                ' an empty string.
                prbCriteria(31) = "Impact = Null"
            End If
        End If

        If IsNothing(Urgency.SelectedItem) = False Then
            If Trim(Urgency.SelectedItem.Text) <> "" Then
                prbCriteria(32) = "Urgency = '" & Replace(Urgency.SelectedItem.Text, "'", "''") & "'"
            Else
                prbCriteria(32) = "Urgency = Null"
            End If
        End If


        ' Vendor fields mix list text and free text. The list-based ones are set only when
        ' something is selected.
        If IsNothing(Vendor.SelectedItem) = False Then prbCriteria(34) = "VendorName = '" & Replace(Vendor.SelectedItem.Text, "'", "''") & "'"
        prbCriteria(35) = "VendorPhone = '" & Replace(VendorPhone.Text, "'", "''") & "'"
        prbCriteria(36) = "VendorEmail = '" & Replace(VendorEmail.Text, "'", "''") & "'"
        If IsNothing(VendorContact.SelectedItem) = False Then prbCriteria(37) = "VendorContact = '" & Replace(VendorContact.SelectedItem.Text, "'", "''") & "'"
        prbCriteria(38) = "Ticket = '" & Replace(Ticket.Text, "'", "''") & "'"
        If IsNothing(VendorSLA.SelectedItem) = False Then prbCriteria(39) = "VendorSLA = '" & Replace(VendorSLA.SelectedItem.Text, "'", "''") & "'"

        ' The Submitter textbox is overwritten only after slot 24 was built, so the saved Problem
        ' still uses the earlier submitter.
        Submitter.Text = CStr(Session("LoginID"))
        Dim sRule As String = CStr(Session("LoginID"))

        ' Instantiate .NET Object
        Dim biz As Object
        ' The business object is late-bound through its ProgID, so its members are resolved at run
        ' time.
        biz = CreateObject("BizClass.NET")

        'Add the Problem record.		
        Dim strProblemID As Object = biz.EASave("Problem", "ProblemID", prbCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        biz = Nothing
        Session.Remove("IncidentProblemID")
        Session.Add("IncidentProblemID", strProblemID)

        CreateProblem.Text = "Problem " & strProblemID
        CreateProblem.ToolTip = "Click here to view Problem " & strProblemID & " which was created by Incident " & IncidentID.Text

        ' The code treats a return of -1 as an expired server license. It stops before the
        ' Incident is linked or any Association is written.
        If strProblemID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & " " & Application.Item(Session("Language") & " Your current Server License has expired. Please contact your .Biz Administrator.") & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        Dim sql As Object
        sql = CreateObject("BizClass.NET")
        'Update the Incident with the ProblemID.
        Dim intIncidentID As Object = sql.EASQL("Update Incident Set ProblemID = " & CStr(CLng(strProblemID)) & " Where IncidentID = " & CStr(CLng(IncidentID.Text)), Session("LoginType"), Session("LoginID"), Session.SessionID)
        sql = Nothing

        ' The incident number is converted with CInt before being passed to the notification and
        ' SLA checks.
        Dim varIncidentID As VariantType = CInt(IncidentID.Text)
        Dim strLoginID As String = CStr(Session("LoginID"))

        Dim biz2 As Object
        biz2 = CreateObject("BizClass.NET")
        ' Notification criteria and then SLA checks run for the Incident in the "Problem" context,
        ' each through a fresh late-bound object.
        Dim myRuleReturn As Boolean = biz2.CheckNotificationCriteria(varIncidentID, strLoginID, "Problem", Session("LoginType"), Session("LoginID"), Session.SessionID)
        biz2 = Nothing

        biz2 = CreateObject("BizClass.NET")
        Dim intSLAReturn As Object = biz2.checkSLA(varIncidentID, "Problem", Session("LoginType"), Session("LoginID"), Session.SessionID)
        biz2 = Nothing

        Dim strCab() As Object
        ' Association fields follow the same "Column = value" fragment pattern in a 256-slot
        ' array.
        ReDim strCab(255)

        'Create the EAA record.
        strCab(0) = "PrimaryAssociationType = 'Related To'"
        strCab(1) = "SecondaryAssociationType = 'Related To'"

        Dim strAssociationDate As String
        ' The association timestamp always comes from the local clock, whatever the ServerTime
        ' setting.
        Dim dtNow As Date = Now()
        strAssociationDate = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))

        ' Both sides of the link are stored: the Problem as the primary module and the Incident as
        ' the associated one. The Incident side comes from Session("RecordLockIncidentID"), not
        ' from the IncidentID textbox.
        strCab(2) = "EAModuleID = " & Session("IncidentProblemID")
        strCab(3) = "EAModule = 'Problem'"
        strCab(4) = "SecondaryDescription = 'Incident " & Session("RecordLockIncidentID") & " Related to Problem " & Session("IncidentProblemID") & "'"

        strCab(5) = "AssociatedEAModuleID = " & Session("RecordLockIncidentID")
        strCab(6) = "AssociatedEAModule = 'Incident'"
        strCab(7) = "PrimaryDescription = 'Problem " & Session("IncidentProblemID") & " Related to Incident " & Session("RecordLockIncidentID") & "'"

        strCab(8) = "Status = 'Current'"
        strCab(9) = "Description = 'Incident to Problem Relationship'"

        'Check to see if the Association record is already present.
        Dim EasyAccess As Object
        EasyAccess = CreateObject("EasyAccess.biz")

        Dim rs1 As ADODB.Recordset
        ' This looks up any existing Association with the same type pair, the same Problem ID and
        ' the same Incident. The Problem has already been saved and the Incident updated at this
        ' point.
        rs1 = EasyAccess.EAGet("Association", "AssociationID", "PrimaryAssociationType = 'Related To' And SecondaryAssociationType = 'Related To' And EAModule = 'Problem' And EAModuleID = " & Session("IncidentProblemID") & " And AssociatedEAModuleID = " & Session("RecordLockIncidentID") & " And AssociatedEAModule = 'Incident' ", 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' A match ends the handler with a message, so no duplicate link is written. The recordset
        ' is closed on both branches.
        If Not rs1.EOF Then
            rs1.Close()
            EasyAccess = Nothing
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " This Incident has already been Related to this Problem.") & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        Else
            rs1.Close()
            EasyAccess = Nothing
            ' Submitter and CreateDate are added only when a new Association will be saved.
            strCab(10) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            strCab(11) = "CreateDate = '" & strAssociationDate & "'"
        End If

        Dim EasyAccess2 As Object
        EasyAccess2 = CreateObject("EasyAccess.biz")

        ' This saves the Association fragments through a separate late-bound object, in the same
        ' way as the Problem save.
        Dim AssnID As Object = EasyAccess2.EASave("Association", "AssociationID", strCab, Session("LoginType"), Session("LoginID"), Session.SessionID)

        EasyAccess2 = Nothing

        ' Problem association search, highlight and lock keys are removed after the link is
        ' created.
        Session.Remove("ProblemHighlightedModuleAssociationID")
        Session.Remove("ProblemAssociationSearchCriteria")
        Session.Remove("HighlightedProblemAssociationID")
        Session.Remove("RecordLockProblemAssociationID")
        Session.Remove("ProblemAssociationSearchCriteria")

' This is the jump target for trapped errors when tracing is off. The handler simply ends with no
' message.
L0:
    End Sub

End Class
