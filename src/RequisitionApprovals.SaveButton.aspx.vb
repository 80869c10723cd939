Partial Public Class RequisitionApprovals
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Validates the approval form, then fills Holder0 with SQL "Column = value" fragments at fixed
    ''' slots. It inserts or updates the Approval row, runs notification checks, and recomputes the
    ''' parent requisition's overall ApprovalStatus from all of its approvals. Finally it stores the
    ''' approval ID in the session and reloads the page.
    ''' </summary>
    Protected Sub SaveApproval_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveApproval.Click

'Trace the module if the user turned tracing on
If Session("Tracing") = "False" Then
' With any other Tracing value no handler is installed, so a runtime error escapes as an unhandled
' exception instead of a message box.
On Error GoTo ErrorHandler
End If

If Session("LoggedIn") Is Nothing Then
' Response.Redirect ends the request with a ThreadAbortException, so nothing below runs for a
' timed-out session.
Response.Redirect("Login.aspx?SessionTimeout=True")
End If

Dim UserName As String
Dim LoginName As String
Dim RecordSet As New ADODB.Recordset
' Slots 0 to 18 are used by name; slots 2, 11 and 12 are never assigned and stay Nothing.
Dim Holder0(255) As Object
Dim RecordID As Object
Dim ModuleID As Object
Dim SaveObject As Object
Dim NotificationObject As Object
Dim Holder1 As String
Dim Holder2 As Object
Dim RequisitionApprovalsID As Object

Dim ApprovalYetToEvaluate As Boolean
Dim RecordLockActionRequired As Object
Dim RequisitionID As Object

Dim DateString As String


If Trim(Comments.Text) = "" Then

    ' Each validation message becomes a client-side VBScript MsgBox in the ErrorMessage label,
    ' with text looked up under "<Language> <Phrase>", and Exit Sub leaves the record unsaved.
    ErrorMessage.Text = "<script language=" & CHR(34) & "vbscript" & CHR(34) & ">MsgBox " & " " & CHR(34) & " " & Application(Session("Language") & " Please enter the Approval Description.") & " " & CHR(34) & ", vbInformation, " & CHR(34) & Session("MsgBoxTitle") & CHR(34) & "" & "</script>"
    Exit Sub
    
End If

' Exactly one approval type must be chosen; later code treats "not Individual" as Group, relying
' on this check.
If IndividualApproverRadioButton.Checked = False And GroupApprovalRadioButton.Checked = False Then

    ErrorMessage.Text = "<script language=" & CHR(34) & "vbscript" & CHR(34) & ">MsgBox " & " " & CHR(34) & " " & Application(Session("Language") & " Please select either an Individual Approval or Group Approval.") & " " & CHR(34) & ", vbInformation, " & CHR(34) & Session("MsgBoxTitle") & CHR(34) & "" & "</script>"
    Exit Sub
    
End If


' A blank deadline is allowed and is written as NULL further down; only non-blank text must parse
' as a date.
If Trim(ApprovalDeadline.Text) <> "" And IsDate(ApprovalDeadline.Text) = False Then

    ErrorMessage.Text = "<script language=" & CHR(34) & "vbscript" & CHR(34) & ">MsgBox " & CHR(34) & Application(Session("Language") & " The Approval Deadline Date is not a correct Date / Time format. Please use the Calendar to select.") & " " & CHR(34) & ", vbInformation, " & CHR(34) & Session("MsgBoxTitle") & CHR(34) & "" & "</script>"
    Exit Sub
    
End If


' With no selected item the check is skipped; an item whose text trims to empty blocks the save.
If IsNothing(ApprovalStatus.SelectedItem) = False Then

    If Trim(ApprovalStatus.SelectedItem.Text) = "" Then

        ErrorMessage.Text = "<script language=" & CHR(34) & "vbscript" & CHR(34) & ">MsgBox " & CHR(34) & Application(Session("Language") & " Please select the Approval Status") & " " & CHR(34) & ", vbInformation, " & CHR(34) & Session("MsgBoxTitle") & CHR(34) & "" & "</script>"
        Exit Sub
        
    End If

End If

' Only the list that matches the chosen approval type is required; the other list may stay blank.
If IndividualApproverRadioButton.Checked = True Then

    If IsNothing(ApproverName.SelectedItem) = False Then

        If Trim(ApproverName.SelectedItem.Text) = "" Then

            ErrorMessage.Text = "<script language=" & CHR(34) & "vbscript" & CHR(34) & ">MsgBox " & " " & CHR(34) & " " & Application(Session("Language") & " Please select an Individual Approver.") & " " & CHR(34) & ", vbInformation, " & CHR(34) & Session("MsgBoxTitle") & CHR(34) & "" & "</script>"
            Exit Sub
            
        End If

    End If

End If

If GroupApprovalRadioButton.Checked = True Then

    If IsNothing(ApprovalGroup.SelectedItem) = False Then

        If Trim(ApprovalGroup.SelectedItem.Text) = "" Then

            ErrorMessage.Text = "<script language=" & CHR(34) & "vbscript" & CHR(34) & ">MsgBox " & " " & CHR(34) & " " & Application(Session("Language") & " Please select the Approval Group.") & " " & CHR(34) & ", vbInformation, " & CHR(34) & Session("MsgBoxTitle") & CHR(34) & "" & "</script>"
            Exit Sub
            
        End If

    End If

End If

' Doubling apostrophes keeps the value inside the quoted SQL literal, so O'Neil is sent as
' 'O''Neil'.
Holder0(0) = "Sequence = '" & Replace(Sequence.SelectedItem.Text, "'", "''") & "'"

If IsNothing(ApprovalStatus.SelectedItem) = False Then

    If ApprovalStatus.SelectedItem.Text <> " " Then


        Holder0(1) = "Status = '" & Replace(ApprovalStatus.SelectedItem.Text, "'", "''") & "'"

    Else

        Holder0(1) = "Status = '" & "Pending Approval" & "'"

    End If

End If

'Verify if the Status has actually been Changed
If Session("RequisitionApprovalOriginalStatus") <> ApprovalStatus.SelectedItem.Text And (ApprovalStatus.SelectedItem.Text = "Approved" Or ApprovalStatus.SelectedItem.Text = "Rejected") Then
    ' DecidedBy is filled only when the status moves to Approved or Rejected from the value
    ' remembered at load time; re-saving an already Approved record leaves slot 3 empty.
    Holder0(3) = "DecidedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
End If

If Trim(ApprovalDeadline.Text) <> "" Then

    DateString = ""

    ' Parts are joined without zero padding, so 7 minutes past the hour is written as ":7", not
    ' ":07".
    DateString = Year(CDate(ApprovalDeadline.Text)) & "-" & Month(CDate(ApprovalDeadline.Text)) & "-" & Day(CDate(ApprovalDeadline.Text)) & " " & Hour(CDate(ApprovalDeadline.Text)) & ":" & Minute(CDate(ApprovalDeadline.Text)) & ":" & Second(CDate(ApprovalDeadline.Text))


    Holder0(4) = "ApprovalDeadline = '" & Trim(DateString) & "'"

Else

    ' The unquoted NULL clears any deadline saved earlier.
    Holder0(4) = "ApprovalDeadline = NULL"

End If

If Session("RequisitionApprovalOriginalStatus") <> ApprovalStatus.SelectedItem.Text And (ApprovalStatus.SelectedItem.Text = "Approved" Or ApprovalStatus.SelectedItem.Text = "Rejected") Then

    DateString = ""

    Dim dtNow As Date = Now
    ' The decision time comes from the web server's clock, under the same status-change rule as
    ' DecidedBy.
    DateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

    Holder0(5) = "DecisionDate = '" & Trim(DateString) & "'"

End If

If IndividualApproverRadioButton.Checked = True Then

    Holder0(6) = "ApprovalType = '" & "Individual" & "'"

Else

    Holder0(6) = "ApprovalType = '" & "Group" & "'"

End If

Holder0(7) = "Comments = '" & Replace(Comments.Text, "'", "''") & "'"

' Both approver fields are written whatever the approval type; a single-space item becomes SQL
' NULL.
If IsNothing(ApproverName.SelectedItem) = False Then

    If ApproverName.SelectedItem.Text <> " " Then

        Holder0(8) = "ApproverName = '" & Replace(ApproverName.SelectedItem.Text, "'", "''") & "'"

    Else

        Holder0(8) = "ApproverName = NULL"

    End If

End If

If IsNothing(ApprovalGroup.SelectedItem) = False Then

    If ApprovalGroup.SelectedItem.Text <> " " Then

        Holder0(9) = "ApprovalGroup = '" & Replace(ApprovalGroup.SelectedItem.Text, "'", "''") & "'"

    Else

        Holder0(9) = "ApprovalGroup = NULL"

    End If

End If


' Rejection reason is optional; a single-space item clears it.
If IsNothing(RejectionReason.SelectedItem) = False Then

    If RejectionReason.SelectedItem.Text <> " " Then

        Holder0(10) = "RejectionReason = '" & Replace(RejectionReason.SelectedItem.Text, "'", "''") & "'"

    Else

        Holder0(10) = "RejectionReason = NULL"

    End If

End If

'Link to the Record that this was created from
Holder0(13) = "EAModule = '" & "Requisition" & "'"
' The requisition ID goes in unquoted, so it must be numeric for the fragment to be valid SQL.
Holder0(14) = "EAModuleID = " & Replace(Session("RecordLockRequisitionID"), "'", "''")

If ApprovalStatus.SelectedItem.Text = "Rejected" Then

    ' For a new record the CreateDate branch below assigns slot 15 again, so this value stays only
    ' on updates.
    Holder0(15) = ""

End If

'Get the Create Date, Submitter, LastModifiedBy and LastModifiedDate
If DBID.Text = "" Then

    Dim dtNow As Date = Now
    If Trim(Now) <> "" And IsDate(Now) = True Then

        DateString = ""

        DateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

        Holder0(15) = "CreateDate = '" & Trim(DateString) & "'"

    End If


    DateString = ""

    ' Rebuilt from the same dtNow, so CreateDate and LastModifiedDate carry the identical
    ' timestamp.
    DateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

    Holder0(16) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
    Holder0(17) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
    Holder0(18) = "LastModifiedDate = '" & Trim(DateString) & "'"


Else

    DateString = ""

    Dim dtNow As Date = Now
    DateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

    Holder0(17) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
    Holder0(18) = "LastModifiedDate = '" & Trim(DateString) & "'"


End If

UserName = Session("LoginID")

If Trim(DBID.Text) = "" Then

    SaveObject = CreateObject("EasyAccess.biz")

    ' EASave returns the new ApprovalID, which is copied into DBID so the notification, session
    ' and reload steps below see the saved record.
    ModuleID = SaveObject.EASave("Approval", "ApprovalID", Holder0, Session("LoginType"), Session("LoginID"), Session.SessionID)

    SaveObject = Nothing

    DBID.Text = ModuleID

    WorklogLabel.Text = Application(Session("Language") & " Approval") & " " & ModuleID & " " & Application(Session("Language") & " For Requisition") & " " & Session("RecordLockRequisitionID")

Else

    ' CLng raises an error when DBID is not numeric, before any update is attempted.
    Holder2 = "ApprovalID = " & CLng(DBID.Text)

    RequisitionApprovalsID = DBID.Text

    RecordLockActionRequired = CreateObject("EasyAccess.biz")


    ModuleID = RecordLockActionRequired.EAUpdate(RequisitionApprovalsID, "Approval", Holder2, UserName, Holder0, Session("LoginType"), Session("LoginID"), Session.SessionID)

    RecordLockActionRequired = Nothing

End If
' Read after both branches, so it holds the new or existing ID alike.
RecordID = DBID.Text

LoginName = Session("LoginID")

NotificationObject = CreateObject("EasyAccess.biz")


' Notification rules are checked twice with the same record ID, first under "Approval" and then
' under "Approval, Requisition", each on a fresh object.
ApprovalYetToEvaluate = NotificationObject.CheckNotificationCriteria(RecordID, LoginName, "Approval", Session("LoginType"), Session("LoginID"), Session.SessionID)

NotificationObject = Nothing

NotificationObject = CreateObject("EasyAccess.biz")


ApprovalYetToEvaluate = NotificationObject.CheckNotificationCriteria(RecordID, LoginName, "Approval, Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)

NotificationObject = Nothing

'We now update the Requisition that the Approval is for with the Overall approval status (Rejected/Pending or Approved)
Holder1 = "Approved"

'Pull Information from the Record Store the Information
RecordLockActionRequired = CreateObject("EasyAccess.biz")

' Reads up to 99999 approvals linked to this requisition, including the one just saved, so the
' overall status reflects this change.
RecordSet = RecordLockActionRequired.EAGet("Approval", "ApprovalID, Status", "EAModule = " & "'" & "Requisition" & "'" & " and EAModuleID = " & Session("RecordLockRequisitionID"), 99999, "ApprovalID", Session("LoginType"), Session("LoginID"), Session.SessionID)

'See if there are any records (see if it reached the end of file)
If RecordSet.EOF = False Then

    RecordSet.MoveFirst()

End If

' First pass: any non-null status other than Approved downgrades the overall result to Pending
' Approval; NULL statuses are ignored.
Do While Not RecordSet.EOF

    If IsDBNull(RecordSet("Status").Value) = False Then

        If RecordSet("Status").Value <> "Approved" Then

            Holder1 = "Pending Approval"

        End If

    End If

    RecordSet.MoveNext()

Loop

' Second pass: any Rejected approval overrides the first pass. For Approved, Rejected and Pending
' the result is Rejected; with no approvals it stays Approved.
RecordSet.MoveFirst()

Do While Not RecordSet.EOF

    If IsDBNull(RecordSet("Status").Value) = False Then

        If RecordSet("Status").Value = "Rejected" Then

            Holder1 = "Rejected"

        End If

    End If

    RecordSet.MoveNext()

Loop

RecordSet.Close()

RecordLockActionRequired = Nothing

RecordLockActionRequired = CreateObject("EasyAccess.biz")


' Writes the combined result onto the requisition row itself.
ModuleID = RecordLockActionRequired.EASQL("Update Requisition Set ApprovalStatus = '" & Holder1 & "' Where RequisitionID = " & Session("RecordLockRequisitionID"), Session("LoginType"), Session("LoginID"), Session.SessionID)

RecordLockActionRequired = Nothing

RequisitionID = Session("RecordLockRequisitionID")

NotificationObject = CreateObject("EasyAccess.biz")


' Checked after the requisition's status changes so notification rules for the requisition see the
' new value.
ApprovalYetToEvaluate = NotificationObject.CheckNotificationCriteria(RequisitionID, LoginName, "Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)

NotificationObject = Nothing

Session.Remove("RecordLockRequisitionApprovalID")
' Remove then Add replaces the stored ID, so the reloaded page opens the approval just saved.
Session.Add("RecordLockRequisitionApprovalID", DBID.Text)

Response.Redirect("RequisitionApprovals.aspx")

ErrorHandler:
' Redirect's ThreadAbortException is not a real failure and is filtered out; Err.Number is zero
' when control falls into this label without an error.
If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
    ' Double quotes become apostrophes and CR/LF become spaces so the description stays one
    ' VBScript string literal.
    ErrorMessage.Text = "<script language=" & CHR(34) & "vbscript" & CHR(34) & ">MsgBox " & CHR(34) & Replace(Replace(Err.Description, CHR(34), "'"), vbCrLf, " ") & CHR(34) & ", vbCritical, " & CHR(34) & Session("MsgBoxTitle") & CHR(34) & "" & "</script>"
End If
End Sub

End Class
