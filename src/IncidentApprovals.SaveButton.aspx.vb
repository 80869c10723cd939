Option Strict Off
Partial Public Class IncidentApprovals
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Checks the form, builds "Field = value" strings into fixed slots (0 to 10, 13, 14 and 16 to
    ''' 19) of one array, and saves a new approval or updates the one whose ID is in DBID. It then
    ''' works out the incident's status from all its approvals, audits that status when auditing is
    ''' on, and redirects back to this page.
    ''' </summary>
    Private Sub SaveApproval_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveApproval.Click

        ' Error trapping is on only when the flag is the string "False". In that case any error
        ' jumps to ErrorHandler and shows a generic save-failure message.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If CType(Session("LoggedIn"), Object) Is Nothing Then
            ' A session without LoggedIn is sent to the login page before any check or save runs.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If Trim(Comments.Text) = "" Then
            ' Each failed check writes a client-side VBScript MsgBox into ErrorMessage and returns
            ' before any field is built, so nothing is saved.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Approval Description.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If IndividualApprover.Checked = False And GroupApproval.Checked = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select either an Individual Approval or Group Approval.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If IndividualApprover.Checked = True Then
            ' With no selected item this check passes. Only a selected item whose text trims to
            ' empty is rejected.
            If Not IsNothing(ApproverName.SelectedItem) Then
                If Trim(ApproverName.SelectedItem.Text) = "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Individual Approver.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If

        If GroupApproval.Checked = True Then
            If Not IsNothing(ApprovalGroup.SelectedItem) Then
                If Trim(ApprovalGroup.SelectedItem.Text) = "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select the Approval Group.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If

        Dim strFields(255) As Object
        Dim dstApprovals As DataSet
        Dim saveResult, ApprovalID As Object
        Dim LoginID As String
        Dim strStatus As String
        Dim blnOKToSend As Boolean
        Dim dtrApprovals As DataRow
        Dim approvalWhereClause As Object
        Dim strModule As String
        Dim strModuleID As Object
        Dim varFields() As Object

        ' Quotes are doubled so the text stays inside its single-quoted literal: O'Brien becomes
        ' O''Brien.
        strFields(0) = "Sequence = '" & Replace(Sequence.SelectedItem.Text, "'", "''") & "'"

        If Not IsNothing(ApprovalStatus.SelectedItem) Then
            ' A single space is the lists' blank entry. Here it maps to 'Pending Approval', while
            ' the other lists map it to NULL. With no selection, slot 1 stays Nothing.
            If ApprovalStatus.SelectedItem.Text <> " " Then
                strFields(1) = "Status = '" & Replace(ApprovalStatus.SelectedItem.Text, "'", "''") & "'"
            Else
                strFields(1) = "Status = 'Pending Approval'"
            End If
        End If

        If Not IsNothing(ApprovalPhase.SelectedItem) Then
            If ApprovalPhase.SelectedItem.Text <> " " Then
                strFields(2) = "Phase = '" & Replace(ApprovalPhase.SelectedItem.Text, "'", "''") & "'"
            Else
                strFields(2) = "Phase = NULL"
            End If
        End If

        'Status Approved
        If Session("IncidentApprovalOriginalStatus") <> ApprovalStatus.SelectedItem.Text And (ApprovalStatus.SelectedItem.Text = "Approved" Or ApprovalStatus.SelectedItem.Text = "Rejected") Then
            ' DecidedBy and DecisionDate are filled only when the status moves to Approved or
            ' Rejected from the value remembered in session. Saving again with the same decision
            ' leaves slots 3 and 5 as Nothing.
            strFields(3) = "DecidedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
        End If

        If Trim(ApprovalDeadline.Text).Length <> 0 Then
            ' An unparseable deadline stops the save, while an empty deadline is written as NULL.
            If Not IsDate(ApprovalDeadline.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" Please enter a valid Approval Deadline date. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            Dim strApprovalDeadline1 As String = ""
            ' The same text is parsed once per part, so all six parts come from one date. The
            ' output is always in year-month-day order, whatever culture was used to read the
            ' input.
            strApprovalDeadline1 = Year(CType(ApprovalDeadline.Text, Date)) & "-" & Month(CType(ApprovalDeadline.Text, Date)) & "-" & Day(CType(ApprovalDeadline.Text, Date)) & " " & Hour(CType(ApprovalDeadline.Text, Date)) & ":" & Minute(CType(ApprovalDeadline.Text, Date)) & ":" & Second(CType(ApprovalDeadline.Text, Date))
            strFields(4) = "ApprovalDeadline = '" & Trim(strApprovalDeadline1) & "'"
        Else
            strFields(4) = "ApprovalDeadline = NULL"
        End If

        'Status Approved
        If Session("IncidentApprovalOriginalStatus") <> ApprovalStatus.SelectedItem.Text And (ApprovalStatus.SelectedItem.Text = "Approved" Or ApprovalStatus.SelectedItem.Text = "Rejected") Then
            Dim strDecisionDate As String = ""
            ' Now is read once into dtNow so every part comes from the same instant. Separate
            ' calls could straddle a second or minute boundary.
            Dim dtNow As Date = Now
            strDecisionDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            strFields(5) = "DecisionDate = '" & Trim(strDecisionDate) & "'"
        End If

        ' If both boxes are checked, Individual is stored.
        If IndividualApprover.Checked = True Then
            strFields(6) = "ApprovalType = 'Individual'"
        Else
            strFields(6) = "ApprovalType = 'Group'"
        End If

        strFields(7) = "Comments = '" & Replace(Comments.Text, "'", "''") & "'"

        ' Approver and group are each written whenever their list has a selection, whichever
        ' approval type is chosen.
        If Not IsNothing(ApproverName.SelectedItem) Then
            If ApproverName.SelectedItem.Text <> " " Then
                strFields(8) = "ApproverName = '" & Replace(ApproverName.SelectedItem.Text, "'", "''") & "'"
            Else
                strFields(8) = "ApproverName = NULL"
            End If
        End If

        If Not IsNothing(ApprovalGroup.SelectedItem) Then
            If ApprovalGroup.SelectedItem.Text <> " " Then
                strFields(9) = "ApprovalGroup = '" & Replace(ApprovalGroup.SelectedItem.Text, "'", "''") & "'"
            Else
                strFields(9) = "ApprovalGroup = NULL"
            End If
        End If

        If Not IsNothing(RejectionReason.SelectedItem) Then
            If RejectionReason.SelectedItem.Text <> " " Then
                strFields(10) = "RejectionReason = '" & Replace(RejectionReason.SelectedItem.Text, "'", "''") & "'"
            Else
                strFields(10) = "RejectionReason = NULL"
            End If
        End If

        ' Slots 11, 12 and 15 are never filled and stay Nothing.
        strFields(13) = "EAModule = 'Incident'"
        strFields(14) = "EAModuleID = " & Replace(Session("RecordLockIncidentID"), "'", "''")

        ' An empty DBID means a new approval, which gets creation, submitter and modification
        ' fields. An existing approval gets only the modification fields.
        If DBID.Text = "" Then
            Dim dtNow As Date = Date.Now
            If Trim(CStr(Date.Now)).Length <> 0 And IsDate(Date.Now) Then
                Dim strCreateDate As String = ""
                strCreateDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                strFields(16) = "CreateDate = '" & Trim(strCreateDate) & "'"
            End If
            Dim strLastModifiedDate1 As String = ""
            strLastModifiedDate1 = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            strFields(17) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            strFields(18) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            strFields(19) = "LastModifiedDate = '" & Trim(strLastModifiedDate1) & "'"
        Else
            Dim strLastModifiedDate As String = ""
            Dim dtNow As Date = Date.Now
            strLastModifiedDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            strFields(18) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            strFields(19) = "LastModifiedDate = '" & Trim(strLastModifiedDate) & "'"
        End If
        Submitter.Text = Session("LoginID")
        LoginID = Session("LoginID")

        'Save the Approval
        If Trim(DBID.Text) = "" Then
            Dim objApproval As Object
            objApproval = CreateObject("BizClass.NET")
            ' The value EASave returns is treated as the new approval's ID and stored in DBID.
            saveResult = objApproval.EASave("Approval", "ApprovalID", strFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objApproval = Nothing
            ' DBID has to hold the new ID here, because the notification checks below read it.
            DBID.Text = saveResult
            ApprovalsLabel.Text = Application.Item(Session("Language") & " Approval") & " " & saveResult & Application.Item(Session("Language") & " For Incident") & " " & Session("RecordLockIncidentID")
        Else
            ' Val turns the text into a number, so "42abc" becomes 42 and wholly non-numeric text
            ' becomes 0.
            approvalWhereClause = "ApprovalID = " & Val(DBID.Text)
            ApprovalID = DBID.Text
            Dim objIncidentUpdate As Object
            objIncidentUpdate = CreateObject("BizClass.NET")
            saveResult = objIncidentUpdate.EAUpdate(ApprovalID, "Approval", approvalWhereClause, LoginID, strFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objIncidentUpdate = Nothing
        End If

        '------------------------------------------------
        'Use query objects to inform the component if confirmation message 
        'should be sent to submitor
        'incident approver
        '------------------------------------------------
        strModuleID = DBID.Text
        ' Both notification calls pass the approval ID and this login. The second widens the scope
        ' string to "Approval, Incident", and each result overwrites blnOKToSend.
        strModule = Session("LoginID")
        Dim objMailMessage As Object
        objMailMessage = CreateObject("BizClass.NET")
        blnOKToSend = objMailMessage.CheckNotificationCriteria(strModuleID, strModule, "Approval", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objMailMessage = Nothing

        objMailMessage = CreateObject("BizClass.NET")
        blnOKToSend = objMailMessage.CheckNotificationCriteria(strModuleID, strModule, "Approval, Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objMailMessage = Nothing

        '------------------------------------------------
        ' Approval Event-Change Determination
        '------------------------------------------------
        strStatus = "Approved"
        Dim objApprovals As Object
        objApprovals = CreateObject("BizClass.NET")
        ' Every approval of the incident, up to 99999 rows ordered by ApprovalID, is read to
        ' derive the incident's own status.
        dstApprovals = objApprovals.EAGet("Approval", "ApprovalID, Status", "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), 99999, "ApprovalID", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' The status starts as Approved, and any approval not marked Approved makes it Pending
        ' Approval. A blank status gives an empty string and counts as not Approved. The second
        ' pass then lets any Rejected approval override both. For example, Approved, Pending
        ' Approval and Rejected give Rejected; Approved and Approved give Approved; no rows leaves
        ' Approved.
        For Each dtrApprovals In dstApprovals.Tables(0).Rows
            If Not IsDBNull(dtrApprovals("Status").ToString) Then
                If dtrApprovals("Status").ToString <> "Approved" Then
                    strStatus = "Pending Approval"
                End If
            End If
        Next

        For Each dtrApprovals In dstApprovals.Tables(0).Rows
            If Not IsDBNull(dtrApprovals("Status").ToString) Then
                If dtrApprovals("Status").ToString = "Rejected" Then
                    strStatus = "Rejected"
                End If
            End If
        Next

        dstApprovals.Dispose()
        objApprovals = Nothing

        objApprovals = CreateObject("BizClass.NET")
        ' strStatus is always one of three fixed literals, so it is quoted without doubling.
        saveResult = objApprovals.EASQL("Update Incident Set Status = '" & strStatus & "' Where IncidentID = " & Session("RecordLockIncidentID"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        objApprovals = Nothing

        'If Audit Trail is enabled - audit the Status
        If Session("Auditing") = "Enabled" Then
            ' A fresh 256-slot array is used for the audit record, and only slots 0 to 7 are
            ' filled.
            ReDim varFields(255)
            varFields(0) = "ID = " & Session("RecordLockIncidentID")
            varFields(1) = "AuditField = 'Incident Approval'"
            varFields(2) = "AgentID = '" & Replace((Session("LoginID")), "'", "''") & "'"
            varFields(3) = "Action = 'Incident Approval'"
            varFields(4) = "EAModule = 'Incident'"
            Dim dtNow As Date = Now
            varFields(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
            ' BeforeValue is the approval status remembered in session, while AfterValue is the
            ' status just computed for the incident.
            varFields(6) = "BeforeValue = '" & Replace((Session("IncidentApprovalOriginalStatus")), "'", "''") & "'"
            varFields(7) = "AfterValue = '" & strStatus & "'"

            objApprovals = CreateObject("BizClass.NET")
            saveResult = objApprovals.EASave("Audit", "AuditID", varFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objApprovals = Nothing
        End If

        ClearDirtyData()
        Session.Remove("RecordLockIncidentApprovalID")
        ' The saved approval's ID is kept in session because the redirect starts a new request
        ' that carries no postback data.
        Session.Add("RecordLockIncidentApprovalID", DBID.Text)
        Session.Remove("IncidentStatus")

        Response.Redirect("IncidentApprovals.aspx")
        Exit Sub

ErrorHandler:
        ' Response.Redirect ends the request by raising ThreadAbortException, which the active
        ' handler also catches. That exception is skipped here so a successful save shows no
        ' failure message.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" The Approval could not be saved. Please check the entered values and try again. "", vbExclamation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
