Imports System.Data.OleDb
Imports System.Data.SqlClient
Partial Public Class ChangeApprovals
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves one approval row for the change held in Session("RecordLockChangeID"). It validates
    ''' the form and builds "Column = value" SQL assignments in arrFields. It then inserts or
    ''' updates through the business COM object, runs notification checks, recomputes the change's
    ''' overall approval status and redirects back to this page. Messages reach the user as
    ''' client-side VBScript written into the ErrorMessage label.
    ''' </summary>
    Private Sub SaveApproval_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveApproval.Click

        ' The error handler is armed only when tracing is off; with tracing on, runtime errors
        ' propagate unhandled instead of becoming a message box.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' An expired session (no LoggedIn entry) sends the user to the login page before any field
        ' is read.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim sLoginID As String

        Dim objBizRules As Object
        Dim sSQLWhere As Object

        ' Each filled slot holds one SQL assignment such as "Status = 'Approved'", and the slot
        ' index decides the column. Slots never assigned are passed to the save call as Nothing.
        Dim arrFields(255) As Object
        Dim objResultsRS As Object

        Dim sRecords As Object
        Dim objApp As Object

        Dim rsCount As New ADODB.Recordset

        Dim bDeliverable As Boolean
        Dim bizObject As Object

        If Trim(Comments.Text) = "" Then
            ' Application.Item, keyed by the session language plus the English text, supplies the
            ' localized message. The result is embedded in a VBScript MsgBox call that the browser
            ' runs.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Approval Description.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If IndividualApprover.Checked = False And GroupApproval.Checked = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select either an Individual Approval or Group Approval.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' An empty deadline is allowed and becomes NULL below; only non-empty text that IsDate
        ' rejects is stopped here.
        If Not Trim(ApprovalDeadline.Text) = "" And Not IsDate(ApprovalDeadline.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Approval Deadline Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The approver check fires only when the list has a selected item; with no selection at
        ' all, validation passes and slot 8 stays unset.
        If (IndividualApprover.Checked) Then
            If Not IsNothing(ApproverName.SelectedItem) Then
                If Trim(ApproverName.SelectedItem.Text) = "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Individual Approver.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If

        If (GroupApproval.Checked) Then
            If Not IsNothing(ApprovalGroup.SelectedItem) Then
                If Trim(ApprovalGroup.SelectedItem.Text) = "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select the Approval Group.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If

        ' Single quotes are doubled so the text stays inside its SQL literal, e.g. O'Neil becomes
        ' 'O''Neil'.
        arrFields(0) = "Sequence = '" & Replace(Sequence.SelectedItem.Text, "'", "''") & "'"

        If Not IsNothing(ApprovalStatus.SelectedItem) Then
            ' A blank status falls back to 'Pending Approval', so the row always gets a status
            ' when the list has a selection.
            If Trim(ApprovalStatus.SelectedItem.Text) <> "" Then
                arrFields(1) = "Status = '" & Replace(ApprovalStatus.SelectedItem.Text, "'", "''") & "'"
            Else
                arrFields(1) = "Status = 'Pending Approval'"
            End If
        End If

        If Not IsNothing(ApprovalPhase.SelectedItem) Then
            ' The lists use a single-space item as their empty entry; choosing it writes NULL
            ' rather than a blank string.
            If ApprovalPhase.SelectedItem.Text <> " " Then
                arrFields(2) = "Phase = '" & Replace(ApprovalPhase.SelectedItem.Text, "'", "''") & "'"
            Else
                arrFields(2) = "Phase = NULL"
            End If
        End If

        ' DecidedBy is recorded only on a transition: the status must differ from the one kept in
        ' Session("ChangeApprovalOriginalStatus") and must be Approved or Rejected. Saving an
        ' already-approved record again, or moving to any other status, leaves DecidedBy
        ' untouched.
        If (Session("ChangeApprovalOriginalStatus") <> ApprovalStatus.SelectedItem.Text) And (ApprovalStatus.SelectedItem.Text = "Approved" Or ApprovalStatus.SelectedItem.Text = "Rejected") Then
            arrFields(3) = "DecidedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
        End If

        ' Length converts to Boolean, so any non-empty deadline takes this branch; it already
        ' passed IsDate above.
        If Trim(ApprovalDeadline.Text).Length Then
            ' Builds year-month-day hour:minute:second from separately extracted parts without
            ' zero padding, so single-digit months, days and times appear as one digit.
            Dim sDate As String = "" & Year(ApprovalDeadline.Text) & "-" & _
                  Month(ApprovalDeadline.Text) & "-" & _
                   Day(ApprovalDeadline.Text) & " " & _
                   Hour(ApprovalDeadline.Text) & ":" & _
                  Minute(ApprovalDeadline.Text) & ":" & _
                   Second(ApprovalDeadline.Text) & ""
            arrFields(4) = "ApprovalDeadline = '" & Trim(sDate) & "'"
        Else
            arrFields(4) = "ApprovalDeadline = NULL"
        End If

        ' Uses the same transition rule as DecidedBy, so DecisionDate and DecidedBy are always
        ' written together.
        If (Session("ChangeApprovalOriginalStatus") <> ApprovalStatus.SelectedItem.Text) And (ApprovalStatus.SelectedItem.Text = "Approved" Or ApprovalStatus.SelectedItem.Text = "Rejected") Then
            Dim sDate As String = "" & Year(Now) & "-" & _
                  Month(Now) & "-" & _
                   Day(Now) & " " & _
                   Hour(Now) & ":" & _
                  Minute(Now) & ":" & _
                   Second(Now) & ""
            arrFields(5) = "DecisionDate = '" & Trim(sDate) & "'"
        End If

        ' Group is written whenever Individual is unchecked; the validation above guarantees that
        ' Group is checked in that case.
        If IndividualApprover.Checked Then
            arrFields(6) = "ApprovalType = 'Individual'"
        Else
            arrFields(6) = "ApprovalType = 'Group'"
        End If

        arrFields(7) = "Comments = '" & Replace(Comments.Text, "'", "''") & "'"

        If Not IsNothing(ApproverName.SelectedItem) Then
            If ApproverName.SelectedItem.Text <> " " Then
                arrFields(8) = "ApproverName = '" & Replace(ApproverName.SelectedItem.Text, "'", "''") & "'"
            Else
                arrFields(8) = "ApproverName = NULL"
            End If
        End If

        If Not IsNothing(ApprovalGroup.SelectedItem) Then
            If ApprovalGroup.SelectedItem.Text <> " " Then
                arrFields(9) = "ApprovalGroup = '" & Replace(ApprovalGroup.SelectedItem.Text, "'", "''") & "'"
            Else
                arrFields(9) = "ApprovalGroup = NULL"
            End If
        End If

        If Not IsNothing(RejectionReason.SelectedItem) Then
            If RejectionReason.SelectedItem.Text <> " " Then
                arrFields(10) = "RejectionReason = '" & Replace(RejectionReason.SelectedItem.Text, "'", "''") & "'"
            Else
                arrFields(10) = "RejectionReason = NULL"
            End If
        End If

        ' EAModule and EAModuleID tie the approval to its parent change; the ID is written
        ' unquoted as a number.
        arrFields(13) = "EAModule = 'Change'"

        arrFields(14) = "EAModuleID = " & Replace(Session("RecordLockChangeID"), "'", "''")

        ' On rejection slot 15 becomes an empty string; for a new record it is overwritten with
        ' CreateDate just below.
        If ApprovalStatus.SelectedItem.Text = "Rejected" Then
            arrFields(15) = ""
        End If

        ' An empty DBID means the approval has not been saved yet, so CreateDate and Submitter are
        ' set as well as the last-modified pair. An existing record gets only the last-modified
        ' pair.
        If DBID.Text = "" Then

            If Trim(Date.Now).Length > 0 And IsDate(Date.Now) = True Then
                Dim sDate As String = "" & Year(Date.Now) & "-" & _
                      Month(Date.Now) & "-" & _
                       Day(Date.Now) & " " & _
                       Hour(Date.Now) & ":" & _
                      Minute(Date.Now) & ":" & _
                       Second(Date.Now) & ""
                arrFields(15) = "CreateDate = '" & Trim(sDate) & "'"
            End If

            Dim sDateNowSave As String = "" & Year(Date.Now) & "-" & _
                  Month(Date.Now) & "-" & _
                   Day(Date.Now) & " " & _
                   Hour(Date.Now) & ":" & _
                  Minute(Date.Now) & ":" & _
                   Second(Date.Now) & ""
            arrFields(16) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            arrFields(17) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            arrFields(18) = "LastModifiedDate = '" & Trim(sDateNowSave) & "'"

        Else

            Dim sDateNowSave As String = "" & Year(Date.Now) & "-" & _
                  Month(Date.Now) & "-" & _
                   Day(Date.Now) & " " & _
                   Hour(Date.Now) & ":" & _
                  Minute(Date.Now) & ":" & _
                   Second(Date.Now) & ""
            arrFields(17) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            arrFields(18) = "LastModifiedDate = '" & Trim(sDateNowSave) & "'"

        End If

        Submitter.Text = Session("LoginID")
        sLoginID = Session("LoginID")

        If Trim(DBID.Text) = "" Then

            ' EASave inserts the row keyed by ApprovalID and returns its new ID. That ID goes into
            ' DBID, so the notification checks and the session entry below refer to the new
            ' record.
            bizObject = CreateObject("EasyAccess.biz")

            With bizObject
                objResultsRS = .EASave("Approval", "ApprovalID", arrFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With

            bizObject = Nothing
            DBID.Text = objResultsRS
            ApprovalsLabel.Text = Application.Item(Session("Language") & " Approval") & " " & objResultsRS & Application.Item(Session("Language") & " For Change") & " " & (Session("RecordLockChangeID"))

        Else
            ' Val takes the leading numeric part of the text, so the WHERE clause always receives
            ' a number, e.g. "42" gives ApprovalID = 42.
            sSQLWhere = "ApprovalID = " & Val(DBID.Text)
            sRecords = DBID.Text
            objApp = CreateObject("EasyAccess.biz")

            With objApp
                objResultsRS = .EAUpdate(sRecords, "Approval", sSQLWhere, sLoginID, arrFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With

            objApp = Nothing

        End If

        'CHECK NOTIFICATION REQUIREMENTS
        sRecords = DBID.Text
        sLoginID = Session("LoginID")
        ' Notification criteria for the saved approval are checked twice, first under the
        ' "Approval" scope and then under "Approval, Change"; each call overwrites bDeliverable.
        objBizRules = CreateObject("EasyAccess.biz")

        With objBizRules
            bDeliverable = .CheckNotificationCriteria(sRecords, sLoginID, "Approval", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        objBizRules = Nothing

        objBizRules = CreateObject("EasyAccess.biz")

        With objBizRules
            bDeliverable = .CheckNotificationCriteria(sRecords, sLoginID, "Approval, Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        objBizRules = Nothing

        'Update Overarching Change Status
        Dim sChangeStatus As String = "Approved"
        Dim objUpdateChangeStatus As Object
        objUpdateChangeStatus = CreateObject("EasyAccess.biz")
        With objUpdateChangeStatus
            ' Reads the ApprovalID and Status of up to 99999 approvals attached to this change,
            ' including the one just saved, to derive the change's overall approval status.
            rsCount = .EAGet("Approval", "ApprovalID, Status", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 99999, "ApprovalID", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        If rsCount.EOF = False Then
            rsCount.MoveFirst()
        End If

        ' First pass: any non-null status other than Approved turns the default "Approved" into
        ' "Pending Approval". Null statuses are ignored, and a change with no approvals stays
        ' "Approved".
        While rsCount.EOF = False

            If (Not IsDBNull(rsCount.Fields("Status").Value)) AndAlso rsCount.Fields("Status").Value <> "Approved" Then
                sChangeStatus = "Pending Approval"
            End If
            rsCount.MoveNext()
        End While

        ' The first pass left the recordset at EOF, so it is rewound before the second pass.
        If rsCount.RecordCount > 0 Then
            rsCount.MoveFirst()
        End If

        ' Second pass: any Rejected approval overrides both earlier results. Approved, Pending
        ' Approval and Rejected together yield Rejected, while Approved and Pending Approval yield
        ' Pending Approval.
        While rsCount.EOF = False

            If (Not IsDBNull(rsCount.Fields("Status").Value)) AndAlso rsCount.Fields("Status").Value = "Rejected" Then
                sChangeStatus = "Rejected"
            End If
            rsCount.MoveNext()

        End While
        rsCount.Close()
        objUpdateChangeStatus = Nothing

        objUpdateChangeStatus = CreateObject("EasyAccess.biz")
        With objUpdateChangeStatus
            ' Writes the derived status onto the parent Change row; the value is always one of the
            ' three fixed strings chosen above.
            objResultsRS = .EASQL("Update Change Set ApprovalStatus = '" & sChangeStatus & "' Where ChangeID = " & Session("RecordLockChangeID"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        objUpdateChangeStatus = Nothing
        ' The session copy keeps the derived status available to later requests without re-reading
        ' the Change row.
        Session.Remove("ChangeApprovalStatus")
        Session.Add("ChangeApprovalStatus", sChangeStatus)

        ' After the Change row is updated, a third notification check runs against the change
        ' itself, keyed by its ID.
        sRecords = Session("RecordLockChangeID")
        objBizRules = CreateObject("EasyAccess.biz")

        With objBizRules
            bDeliverable = .CheckNotificationCriteria(sRecords, sLoginID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        objBizRules = Nothing

        ClearDirtyData()

        Session.Remove("RecordLockChangeApprovalID")
        ' The saved approval's ID is kept in the session before the redirect back to
        ' ChangeApprovals.aspx.
        Session.Add("RecordLockChangeApprovalID", DBID.Text)

        ' Response.Redirect ends the request by raising ThreadAbortException, which the handler
        ' below filters out so it is not shown as an error.
        Response.Redirect("ChangeApprovals.aspx")

ErrorHandler:
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ' Double quotes in the error text become single quotes and line breaks become spaces,
            ' so the description fits inside one VBScript string literal.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

End Class
