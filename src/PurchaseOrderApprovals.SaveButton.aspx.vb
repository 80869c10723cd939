Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient

Partial Class PurchaseOrderApprovals
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Validates the form, then builds "Column = value" fragments in fixed slots of an array. It
    ''' inserts through EASave when DBID is empty and otherwise updates through EAUpdate. It then
    ''' runs notification checks, recomputes the purchase order's overall ApprovalStatus and reloads
    ''' the page.
    ''' </summary>
    Protected Sub SaveApproval_Click(sender As Object, e As EventArgs) Handles SaveApproval.Click
        If Session("Tracing") = "False" Then
            ' With tracing off, any error jumps to the end: no message and no redirect.
            On Error GoTo Err_Handler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Retval As Object
        ' Each column has its own slot index; slots never assigned stay Nothing.
        Dim UpdateSQL(255) As Object
        Dim LoginID As String
        Dim RecordID As Object
        Dim Status As String
        Dim TempStr As String
        Dim rstApproval As New ADODB.Recordset
        Dim ApprovalID As Object
        Dim ApprovalKey As Long
        Dim NotificationResult As Boolean
        Dim RecID As Object
        Dim LinkID As Object
        Dim SaveObject As Object
        Dim NotifyObject As Object
        Dim DataObject As Object

        'Data validation
        If Trim(Comments.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please enter the Approval Description.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Not (IndividualApproverRadioButton.Checked) And Not (GroupApprovalRadioButton.Checked) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select either an Individual Approval or Group Approval.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' A blank deadline passes here and is written as NULL below.
        If Not (Trim(ApprovalDeadline.Text) = "") And Not (IsDate(ApprovalDeadline.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Approval Deadline Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Not (IsNothing(ApprovalStatus.SelectedItem)) Then
            If Trim(ApprovalStatus.SelectedItem.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the Approval Status") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        If IndividualApproverRadioButton.Checked Then
            If Not (IsNothing(ApproverName.SelectedItem)) Then
                If Trim(ApproverName.SelectedItem.Text) = "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select an Individual Approver.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If

        If GroupApprovalRadioButton.Checked Then
            If Not (IsNothing(ApprovalGroup.SelectedItem)) Then
                If Trim(ApprovalGroup.SelectedItem.Text) = "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select the Approval Group.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If

        ' Single quotes are doubled in each quoted value, so "O'Neil" becomes 'O''Neil'.
        UpdateSQL(0) = "Sequence = '" & Replace(Sequence.SelectedItem.Text, "'", "''") & "'"

        If Not (IsNothing(ApprovalStatus.SelectedItem)) Then
            If ApprovalStatus.SelectedItem.Text <> " " Then
                UpdateSQL(1) = "Status = '" & Replace(ApprovalStatus.SelectedItem.Text, "'", "''") & "'"
            Else
                UpdateSQL(1) = "Status = 'Pending Approval'"
            End If
        End If

        ' DecidedBy is stamped only when the status moved to Approved or Rejected from the
        ' Page_Load snapshot. Pending to Approved stamps it; saving an already Approved approval
        ' again leaves slots 3 and 5 unset.
        If (Session("PurchaseOrderApprovalOriginalStatus") <> ApprovalStatus.SelectedItem.Text) And (ApprovalStatus.SelectedItem.Text = "Approved" Or ApprovalStatus.SelectedItem.Text = "Rejected") Then
            UpdateSQL(3) = "DecidedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
        End If

        If Trim(ApprovalDeadline.Text).Length <> 0 Then
            TempStr = ""
            ' The parts are not zero-padded, so 9:07:00 on day 5 of month 3 gives "...-3-5 9:7:0".
            ' The text is parsed with the current culture.
            TempStr = CStr(Year(ApprovalDeadline.Text)) & "-" & CStr(Month(ApprovalDeadline.Text)) & "-" & CStr(Day(ApprovalDeadline.Text)) & " " & CStr(Hour(ApprovalDeadline.Text)) & ":" & CStr(Minute(ApprovalDeadline.Text)) & ":" & CStr(Second(ApprovalDeadline.Text))
            UpdateSQL(4) = "ApprovalDeadline = '" & Trim(TempStr) & "'"
        Else
            UpdateSQL(4) = "ApprovalDeadline = NULL"
        End If

        If (Session("PurchaseOrderApprovalOriginalStatus") <> ApprovalStatus.SelectedItem.Text) And (ApprovalStatus.SelectedItem.Text = "Approved" Or ApprovalStatus.SelectedItem.Text = "Rejected") Then
            TempStr = ""
            Dim dtNow As Date = Now
            TempStr = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
            UpdateSQL(5) = "DecisionDate = '" & Trim(TempStr) & "'"
        End If

        If IndividualApproverRadioButton.Checked Then
            UpdateSQL(6) = "ApprovalType = 'Individual'"
        Else
            UpdateSQL(6) = "ApprovalType = 'Group'"
        End If

        UpdateSQL(7) = "Comments = '" & Replace(Comments.Text, "'", "''") & "'"

        ' The blank " " entry turns into NULL, so a group approval with no approver picked clears
        ' ApproverName.
        If Not IsNothing(ApproverName.SelectedItem) Then
            If ApproverName.SelectedItem.Text <> " " Then
                UpdateSQL(8) = "ApproverName = '" & Replace(ApproverName.SelectedItem.Text, "'", "''") & "'"
            Else
                UpdateSQL(8) = "ApproverName = NULL"
            End If
        End If

        If Not IsNothing(ApprovalGroup.SelectedItem) Then
            If ApprovalGroup.SelectedItem.Text <> " " Then
                UpdateSQL(9) = "ApprovalGroup = '" & Replace(ApprovalGroup.SelectedItem.Text, "'", "''") & "'"
            Else
                UpdateSQL(9) = "ApprovalGroup = NULL"
            End If
        End If

        If Not IsNothing(RejectionReason.SelectedItem) Then
            If RejectionReason.SelectedItem.Text <> " " Then
                UpdateSQL(10) = "RejectionReason = '" & Replace(RejectionReason.SelectedItem.Text, "'", "''") & "'"
            Else
                UpdateSQL(10) = "RejectionReason = NULL"
            End If
        End If

        UpdateSQL(13) = "EAModule = 'PurchaseOrder'"
        ' The order ID is spliced in unquoted, as a number.
        UpdateSQL(14) = "EAModuleID = " & Replace(Session("RecordLockPurchaseOrderID"), "'", "''")

        ' On insert, slot 15 is overwritten with CreateDate below.
        If ApprovalStatus.SelectedItem.Text = "Rejected" Then
            UpdateSQL(15) = ""
        End If

        'Checking if its a Insert or Update

        If DBID.Text = "" Then
            Dim dtNow As Date = DateTime.Now
            If Not Trim(DateTime.Now).Length = 0 And IsDate(DateTime.Now) Then
                TempStr = ""
                TempStr = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
                UpdateSQL(15) = "CreateDate = '" & Trim(TempStr) & "'"
            End If
            TempStr = ""
            TempStr = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
            UpdateSQL(16) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            UpdateSQL(17) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            UpdateSQL(18) = "LastModifiedDate = '" & Trim(TempStr) & "'"
        Else
            TempStr = ""
            Dim dtNow As Date = DateTime.Now
            TempStr = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
            UpdateSQL(17) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            UpdateSQL(18) = "LastModifiedDate = '" & Trim(TempStr) & "'"
        End If

        LoginID = Session("LoginID")

        ' EASave returns the new key. It is kept in DBID so the notification checks and the
        ' session entry below use it.
        If Trim(DBID.Text) = "" Then

            SaveObject = CreateObject("EasyAccess.biz")
            Retval = SaveObject.EASave("Approval", "ApprovalID", UpdateSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
            SaveObject = Nothing
            DBID.Text = Retval

            WorklogLabel.Text = Application(Session("Language") & " Approval") & " " & Retval & Application(Session("Language") & " For PurchaseOrder") & " " & Session("RecordLockPurchaseOrderID")

        Else

            ' Parsing with the invariant culture normalises the text, so " 0042" becomes "42".
            ' Text that is not numeric throws before any update runs.
            ApprovalKey = Long.Parse(Trim(DBID.Text), System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture)
            DBID.Text = ApprovalKey.ToString(System.Globalization.CultureInfo.InvariantCulture)

            ApprovalID = "ApprovalID = " & DBID.Text
            RecordID = DBID.Text

            DataObject = CreateObject("EasyAccess.biz")
            Retval = DataObject.EAUpdate(RecordID, "Approval", ApprovalID, LoginID, UpdateSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
            DataObject = Nothing

        End If

        'Checking for Notification

        RecID = DBID.Text
        LoginID = Session("LoginID")
        NotifyObject = CreateObject("EasyAccess.biz")
        ' Two checks run, one for the approval alone and one for the combined module name. Neither
        ' result is used.
        NotificationResult = NotifyObject.CheckNotificationCriteria(RecID, LoginID, "Approval", Session("LoginType"), Session("LoginID"), Session.SessionID)
        NotifyObject = Nothing

        NotifyObject = CreateObject("EasyAccess.biz")
        NotificationResult = NotifyObject.CheckNotificationCriteria(RecID, LoginID, "Approval, PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
        NotifyObject = Nothing

        ' Overall status starts as Approved. Any non-null status other than Approved makes it
        ' Pending Approval, and then any Rejected wins. For example, Approved, Pending and
        ' Rejected gives Rejected; no rows at all gives Approved.
        Status = "Approved"

        DataObject = CreateObject("EasyAccess.biz")
        ' This runs after the save, so the row just written is included.
        rstApproval = DataObject.EAGet("Approval", "ApprovalID, Status", "EAModule = 'PurchaseOrder' and " & "EAModuleID = " & Session("RecordLockPurchaseOrderID"), 99999, "ApprovalID", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If rstApproval.EOF = False Then
            rstApproval.MoveFirst()
        End If
        While rstApproval.EOF = False
            If Not (IsDBNull(rstApproval.Fields("Status").Value)) Then
                If rstApproval.Fields("Status").Value <> "Approved" Then
                    Status = "Pending Approval"
                End If
            End If
            rstApproval.MoveNext()
        End While

        ' The second pass needs the cursor rewound after the first loop reached EOF.
        rstApproval.MoveFirst()
        While rstApproval.EOF = False
            If Not (IsDBNull(rstApproval.Fields("Status").Value)) Then
                If rstApproval.Fields("Status").Value = "Rejected" Then
                    Status = "Rejected"
                End If
            End If
            rstApproval.MoveNext()
        End While

        rstApproval.Close()
        DataObject = Nothing

        DataObject = CreateObject("EasyAccess.biz")
        Retval = DataObject.EASQL("Update PurchaseOrder Set ApprovalStatus = '" & Status & "' Where PurchaseOrderID = " & Session("RecordLockPurchaseOrderID"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        DataObject = Nothing

        'Checking for Notification on the Document it is related to.

        LinkID = Session("RecordLockPurchaseOrderID")
        NotifyObject = CreateObject("EasyAccess.biz")
        ' This check runs after the order's status update, so it sees the new value.
        NotificationResult = NotifyObject.CheckNotificationCriteria(LinkID, LoginID, "PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
        NotifyObject = Nothing

        ' Page_Load reads this key, so the saved approval is shown again after the redirect.
        Session.Remove("RecordLockPurchaseOrderApprovalID")
        Session.Add("RecordLockPurchaseOrderApprovalID", DBID.Text)

        ' The redirect replaces the posted-back form with a fresh load.
        Response.Redirect("PurchaseOrderApprovals.aspx")

' Reached by falling through too, so nothing happens here.
Err_Handler:

    End Sub

End Class
