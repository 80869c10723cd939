' Keeps the change-approval form's unsaved values in session state so they survive moves between
' this page and its sibling pages. Each tab button first calls SaveDirtyData to copy control
' values into "ChangeApprovals…" session keys, then redirects. RestoreDirtyData copies those keys
' back into the controls, and ClearDirtyData removes them. Deleting is two-step:
' DeleteApproval_Click asks for confirmation, then Yes_Click removes the approval and its related
' audit rows through a late-bound object, clears everything and reloads the page. Every routine
' applies the same error rule, keyed on the "Tracing" session value.
Option Strict Off
Partial Public Class ChangeApprovals
    Inherits System.Web.UI.Page

    Private Sub ChangeConsole_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChangeConsole.Click
        ' When "Tracing" is exactly "False", any runtime error jumps to L0 and the handler ends
        ' quietly. With any other value, including a missing key, no handler is set and errors
        ' propagate.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' Saving before the redirect is what lets edits made on this tab reappear when the user
        ' comes back from the other page.
        SaveDirtyData()
        Response.Redirect("ChangeConsole.aspx")
L0:
    End Sub

    Private Sub ImpactedAreasButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImpactedAreasButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        ' Same save-then-redirect pattern as the console button, here leading to the
        ' impacted-areas page.
        SaveDirtyData()
        Response.Redirect("ChangeImpactedAreas.aspx")

L0:
    End Sub

    Private Sub Worklogs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Worklogs.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' Same save-then-redirect pattern, leading to the worklog page.
        SaveDirtyData()
        Response.Redirect("ChangeWorklog.aspx")
L0:
    End Sub

    Private Sub Attachments_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' Same save-then-redirect pattern, leading to the attachments page.
        SaveDirtyData()
        Response.Redirect("ChangeAttachments.aspx")
L0:
    End Sub

    Private Sub Audit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' Same save-then-redirect pattern, leading to the audit page.
        SaveDirtyData()
        Response.Redirect("ChangeAudit.aspx")
L0:
    End Sub


    Private Sub IndividualAprroverRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' Unlike the group handler below, this one saves the current values first and then unlocks
        ' the approver list.
        SaveDirtyData()
        ApproverName.Enabled = True
L0:
    End Sub

    Private Sub GroupApprovalRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' Only unlocks the group list; no values are saved here.
        ApprovalGroup.Enabled = True
L0:
    End Sub

    Private Sub ClearApproval_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearApproval.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' Session keys are dropped before ClearFields runs, because ClearFields redirects to this
        ' page and nothing should be restored afterward.
        ClearDirtyData()
        ClearFields()
L0:
    End Sub

    '   clears the fields that contain modified, but not saved data
    Private Sub ClearDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' Covers every key SaveDirtyData writes, including the two dotted radio-button keys, and
        ' also drops the record-lock ID key, which that routine does not set.
        Session.Remove("ChangeApprovalsApprovalPhase")
        Session.Remove("ChangeApprovalsApprovalStatus")
        Session.Remove("ChangeApprovalsSequence")
        Session.Remove("ChangeApprovalsActualApprover")
        Session.Remove("ChangeApprovalsApprovalDeadline")
        Session.Remove("ChangeApprovalsDecisionDate")
        Session.Remove("ChangeApprovalsSLA")
        Session.Remove("ChangeApprovalsDBID")
        Session.Remove("ChangeApprovalsSubmitter")
        Session.Remove("ChangeApprovalsCreateDate")
        Session.Remove("ChangeApprovalsLastModifiedDate")
        Session.Remove("ChangeApprovalsLastModifiedBy")
        Session.Remove("ChangeApprovalsComments")
        Session.Remove("ChangeApprovalsRejectionReason")
        Session.Remove("ChangeApprovalsApprovalGroup")
        Session.Remove("ChangeApprovalsApproverName")
        Session.Remove("ChangeApprovals.IndividualApproverRadioButton")
        Session.Remove("ChangeApprovals.GroupApprovalRadioButton")
        Session.Remove("RecordLockChangeApprovalID")
L0:
    End Sub

    '   saves the fields that contain modified, but not saved data
    Private Sub SaveDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' Each list is saved only when it has a selection. With no selection, any value stored
        ' earlier in the session stays as it was.
        If Not IsNothing(ApprovalPhase.SelectedItem) Then
            Session.Remove("ChangeApprovalsApprovalPhase")
            Session.Add("ChangeApprovalsApprovalPhase", ApprovalPhase.SelectedItem.Text)
        End If
        If Not IsNothing(RejectionReason.SelectedItem) Then
            Session.Remove("ChangeApprovalsRejectionReason")
            Session.Add("ChangeApprovalsRejectionReason", RejectionReason.SelectedItem.Text)
        End If
        If Not IsNothing(ApprovalGroup.SelectedItem) Then
            Session.Remove("ChangeApprovalsApprovalGroup")
            Session.Add("ChangeApprovalsApprovalGroup", ApprovalGroup.SelectedItem.Text)
        End If
        If Not IsNothing(ApproverName.SelectedItem) Then
            Session.Remove("ChangeApprovalsApproverName")
            Session.Add("ChangeApprovalsApproverName", ApproverName.SelectedItem.Text)
        End If
        ' Each radio key is removed on every save and re-added only when its button is checked, so
        ' a missing key means the button was unchecked.
        Session.Remove("ChangeApprovals.IndividualApproverRadioButton")
        If IndividualApprover.Checked Then
            Session.Add("ChangeApprovals.IndividualApproverRadioButton", "Checked")
        End If
        Session.Remove("ChangeApprovals.GroupApprovalRadioButton")
        If GroupApproval.Checked Then
            Session.Add("ChangeApprovals.GroupApprovalRadioButton", "Checked")
        End If
        If Not IsNothing(ApprovalStatus.SelectedItem) Then
            Session.Remove("ChangeApprovalsApprovalStatus")
            Session.Add("ChangeApprovalsApprovalStatus", ApprovalStatus.SelectedItem.Text)
        End If

        If Not IsNothing(Sequence.SelectedItem) Then
            Session.Remove("ChangeApprovalsSequence")
            Session.Add("ChangeApprovalsSequence", Sequence.SelectedItem.Text)
        End If
        ' Text values are stored on every save whenever Text is not Nothing, so an empty box
        ' stores an empty string rather than keeping an older value.
        If Not IsNothing(ActualApprover.Text) Then
            Session.Remove("ChangeApprovalsActualApprover")
            Session.Add("ChangeApprovalsActualApprover", ActualApprover.Text)
        End If
        If Not IsNothing(ApprovalDeadline.Text) Then
            Session.Remove("ChangeApprovalsApprovalDeadline")
            Session.Add("ChangeApprovalsApprovalDeadline", ApprovalDeadline.Text)

        End If
        If Not IsNothing(DecisionDate.Text) Then
            Session.Remove("ChangeApprovalsDecisionDate")
            Session.Add("ChangeApprovalsDecisionDate", DecisionDate.Text)
        End If
        If Not IsNothing(Comments.Text) Then
            Session.Remove("ChangeApprovalsComments")
            Session.Add("ChangeApprovalsComments", Comments.Text)
        End If

        If Not IsNothing(DBID.Text) Then
            Session.Remove("ChangeApprovalsDBID")
            Session.Add("ChangeApprovalsDBID", DBID.Text)
        End If
        If Not IsNothing(Submitter.Text) Then
            Session.Remove("ChangeApprovalsSubmitter")
            Session.Add("ChangeApprovalsSubmitter", Submitter.Text)
        End If
        If Not IsNothing(CreateDate.Text) Then
            Session.Remove("ChangeApprovalsCreateDate")
            Session.Add("ChangeApprovalsCreateDate", CreateDate.Text)
        End If
        If Not IsNothing(LastModifiedDate.Text) Then
            Session.Remove("ChangeApprovalsLastModifiedDate")
            Session.Add("ChangeApprovalsLastModifiedDate", LastModifiedDate.Text)
        End If
        If Not IsNothing(LastModifiedBy.Text) Then
            Session.Remove("ChangeApprovalsLastModifiedBy")
            Session.Add("ChangeApprovalsLastModifiedBy", LastModifiedBy.Text)
        End If
L0:
    End Sub

    '   restores the fields that contain modified, not saved data
    Private Sub RestoreDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' Restores only Sequence, Phase, Status and the text fields. The group, approver name,
        ' rejection reason, DBID and radio keys are not read back here.
        If Not (IsNothing(Session("ChangeApprovalsSequence"))) Then
            ' This does not search for a matching item. It selects item 0 and overwrites that
            ' item's text with the saved value. Sequence gets no placeholder item, so it must
            ' already hold at least one item; otherwise the next line fails and, with tracing off,
            ' the remaining restores are skipped.
            Sequence.SelectedIndex = 0
            Sequence.SelectedItem.Text = CType(Session("ChangeApprovalsSequence"), String)
        End If

        If Not (IsNothing(Session("ChangeApprovalsApprovalPhase"))) Then
            ' An empty list gets a single " " item first, so that SelectedIndex 0 has an item to
            ' rename.
            If ApprovalPhase.Items.Count < 1 Then
                ApprovalPhase.Items.Add(" ")
            End If

            ApprovalPhase.SelectedIndex = 0
            ApprovalPhase.SelectedItem.Text = CType(Session("ChangeApprovalsApprovalPhase"), String)
        End If

        If Not (IsNothing(Session("ChangeApprovalsApprovalStatus"))) Then
            ' Same placeholder rule as ApprovalPhase: with no items, a " " item is added so its
            ' text can be replaced with the saved status.
            If ApprovalStatus.Items.Count < 1 Then
                ApprovalStatus.Items.Add(" ")
            End If

            ApprovalStatus.SelectedIndex = 0
            ApprovalStatus.SelectedItem.Text = CType(Session("ChangeApprovalsApprovalStatus"), String)
        End If

        If Not (IsNothing(Session("ChangeApprovalsActualApprover"))) Then
            ActualApprover.Text = CType(Session("ChangeApprovalsActualApprover"), String)
        End If

        If Not (IsNothing(Session("ChangeApprovalsApprovalDeadline"))) Then
            ApprovalDeadline.Text = CType(Session("ChangeApprovalsApprovalDeadline"), String)
        End If

        If Not (IsNothing(Session("ChangeApprovalsDecisionDate"))) Then
            DecisionDate.Text = CType(Session("ChangeApprovalsDecisionDate"), String)
        End If

        If Not (IsNothing(Session("ChangeApprovalsComments"))) Then
            Comments.Text = CType(Session("ChangeApprovalsComments"), String)
        End If

        If Not (IsNothing(Session("ChangeApprovalsCreateDate"))) Then
            CreateDate.Text = CType(Session("ChangeApprovalsCreateDate"), String)
        End If

        If Not (IsNothing(Session("ChangeApprovalsSubmitter"))) Then
            Submitter.Text = CType(Session("ChangeApprovalsSubmitter"), String)
        End If

        If Not (IsNothing(Session("ChangeApprovalsLastModifiedDate"))) Then
            LastModifiedDate.Text = CType(Session("ChangeApprovalsLastModifiedDate"), String)
        End If

        If Not (IsNothing(Session("ChangeApprovalsLastModifiedBy"))) Then
            LastModifiedBy.Text = CType(Session("ChangeApprovalsLastModifiedBy"), String)
        End If

L0:
    End Sub

    '   clears all fields for a new approval
    Private Sub ClearFields()
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' Blanks the first Sequence item's text in place, the same way RestoreDirtyData writes
        ' into it.
        Sequence.SelectedIndex = 0
        Sequence.SelectedItem.Text = ""
        ApprovalDeadline.Text = ""

        DecisionDate.Text = ""
        ActualApprover.Text = ""
        Comments.Text = ""

        ' A list is reset only when it currently has a selection. It is then left with one item
        ' whose text is empty.
        If Not IsNothing(ApprovalGroup.SelectedItem) Then
            ApprovalGroup.Items.Clear()
            ApprovalGroup.Items.Add(" ")
            ApprovalGroup.Items(0).Text = ""
        End If

        ' ApprovalPhase is emptied without adding a placeholder, unlike the other lists here.
        If Not IsNothing(ApprovalPhase.SelectedItem) Then
            ApprovalPhase.Items.Clear()
        End If

        If Not IsNothing(ApprovalStatus.SelectedItem) Then
            ApprovalStatus.Items.Clear()
            ApprovalStatus.Items.Add(" ")
            ApprovalStatus.Items(0).Text = ""
        End If

        If Not IsNothing(ApproverName.SelectedItem) Then
            ApproverName.Items.Clear()
            ApproverName.Items.Add(" ")
            ApproverName.Items(0).Text = ""
        End If


        If Not IsNothing(RejectionReason.SelectedItem) Then
            RejectionReason.Items.Clear()
            RejectionReason.Items.Add(" ")
            RejectionReason.Items(0).Text = ""
        End If


        DBID.Text = ""
        Submitter.Text = ""
        CreateDate.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedDate.Text = ""
        ' Delete and its Yes/No confirmation are turned off because a blank form has no saved
        ' approval to delete.
        DeleteApproval.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        RejectionReason.Enabled = False
        ' These two disables are overridden further down, where ApproverName and ApprovalGroup are
        ' enabled again, so both end up enabled.
        ApproverName.Enabled = False
        ApprovalGroup.Enabled = False
        ' Captions come from Application state, keyed by language plus a phrase. For example, a
        ' language of "English" reads the key "English Save".
        SaveApproval.Text = Application.Item(Session("Language") & " Save")

        ' Fix the browse back bug
        Session.Remove("ChangeApprovalOriginalStatus")

        'clear the highlighted ID
        Session.Remove("HighlightedChangeApprovalsDatagridID")

        'Clear the Highlighted page index of the Approvals Datagrid used in browse back
        Session.Remove("ChangeApprovalsPageIndex")
        ' Also drops the approver flag, so the next request starts with no approver state from the
        ' previous record.
        Session.Remove("IsChangeApprover")

        ' Re-enables every input and label, so a blank form is fully editable whatever state the
        ' previous record left it in.
        IndividualApprover.Enabled = True

        GroupApproval.Enabled = True

        ApproverName.Enabled = True

        ApproverNameLabel.Enabled = True

        ApprovalGroup.Enabled = True

        ApprovalGroupLabel.Enabled = True

        ApprovalStatus.Enabled = True

        ApprovalStatusLabel.Enabled = True

        Sequence.Enabled = True

        SequenceLabel.Enabled = True

        SaveApproval.Enabled = True

        ApprovalDeadline.Enabled = True

        Label1.Enabled = True

        Comments.Enabled = True

        CommentsLabel.Enabled = True

        ' Using the following line of code instead of Response.Redirect("ChangeApprovals.aspx?step=first")
        ' because that doesn't preserve the "record lock" setting (the Yes/No/No buttons wouldn't come up during a "record lock")
        Response.Redirect("ChangeApprovals.aspx")
L0:
    End Sub

    '   erases all data for an approval from the database
    Private Sub DeleteApproval_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteApproval.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' A missing "LoggedIn" value is treated as an expired session and sends the user to the
        ' login page with the timeout flag.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' First step of the two-step delete: the button caption switches to the localized "Are you
        ' sure?" and the actual deletion waits for Yes.
        DeleteApproval.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteApproval.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
L0:
    End Sub

    Private Sub Yes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' Repeats the session check, because Yes can be posted on its own after a timeout.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim recID As Object = DBID.Text
        Dim liRowsAffected As Boolean

        ' With no record ID on the form there is nothing to delete, so the handler stops before
        ' touching the database.
        If DBID.Text = "" Then Exit Sub

        Dim approvalID As Long
        ' Only a whole number survives this check, so the filters below always embed a numeric ID.
        ' For example, " 42 " trims to 42 and gives "ApprovalID= 42"; "4a" stops here.
        If Not Long.TryParse(DBID.Text.Trim(), approvalID) Then Exit Sub
        recID = approvalID

        'Delete a change approval here
        Dim ea As Object
        ' The business object is created late-bound from its COM ProgID, which Option Strict Off
        ' allows; a fresh instance is made for each delete.
        ea = CreateObject("EasyAccess.biz")

        ' The approval row is deleted first, then the notification, escalation and SLA rows tagged
        ' with module 'Approval' and the same ID. Each call passes the login type, login ID and
        ' session ID.
        liRowsAffected = ea.EADelete("Approval", "ApprovalID= " & recID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ea = Nothing

        'Delete the notificationAudit rows created by this change approval here
        ea = CreateObject("EasyAccess.biz")
        ' Related rows are matched by module name and module ID together, so rows with the same ID
        ' from other modules are untouched.
        liRowsAffected = ea.EADelete("NotificationAudit", "EAModule = 'Approval' and EAModuleID= " & recID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ea = Nothing

        'Delete the EscalationAudit Rows created by this change approval here
        ea = CreateObject("EasyAccess.biz")
        liRowsAffected = ea.EADelete("EscalationAudit", "EAModule = 'Approval' and EAModuleID= " & recID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ea = Nothing

        'Delete the SLAMeasurement Rows created by this change approval here
        ea = CreateObject("EasyAccess.biz")
        liRowsAffected = ea.EADelete("SLAMeasurement", "EAModule = 'Approval' and EAModuleID= " & recID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ea = Nothing

        ' After deletion the session keys and form are cleared as for a new approval. ClearFields
        ' issues its own redirect to this page.
        ClearDirtyData()
        ClearFields()

        Yes.Enabled = False
        No.Enabled = False
        ' Restores the button caption from "Are you sure?" back to the localized "Delete".
        DeleteApproval.Text = Application.Item(Session("Language") & " Delete")

        DeleteApproval.Enabled = False
        Response.Redirect("ChangeApprovals.aspx")
L0:
    End Sub
End Class
