' Fills the incident approvals page's captions and tooltips, and handles its navigation buttons
' and approvals grid. Captions come from Application state under a key made of the session
' language and an English phrase. Tooltips are fixed English text. Grid paging and row selection
' are kept in Session before the grid is rebound or the page is reloaded. In each handler errors
' are skipped only when Session("Tracing") holds "False", and otherwise they are raised.
Imports System.Web.Mail
Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls

Imports Biz.ValidateLogins

Partial Class IncidentApprovals

    Inherits System.Web.UI.Page

    Private Sub Translate()
        ' Each key is the language, a space, then the phrase; a session language of "French" looks
        ' up "French Incident Approvals", so Application state must hold every such key for each
        ' language in use.
        ApprovalsLabel.Text = Application(Session("Language") & " Incident Approvals")
        IncidentButton.Text = Application(Session("Language") & " Incident")
        SearchButton.Text = Application(Session("Language") & " Search")
        Audit.Text = Application(Session("Language") & " Audit")
        Worklogs.Text = Application(Session("Language") & " Worklogs")
        MainConsole.Text = Application(Session("Language") & " Main Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        LinkButton2.Text = Application(Session("Language") & " My Incident Requests")
        ChangeProfile.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        LinkButton3.Text = Application(Session("Language") & " New Incident Request")
        Logout.Text = Application(Session("Language") & " Logout")
        SaveApproval.Text = Application(Session("Language") & " Save")
        ClearApproval.Text = Application(Session("Language") & " Clear")
        DeleteApproval.Text = Application(Session("Language") & " Delete")
        Yes.Text = Application(Session("Language") & " Yes")
        No.Text = Application(Session("Language") & " No")
        AprovalInformationLabel.Text = Application(Session("Language") & " Approval Information")
        CommentsLabel.Text = Application(Session("Language") & " Description")
        Label1.Text = Application(Session("Language") & " Deadline")
        ApprovalStatusLabel.Text = Application(Session("Language") & " Approval Status")
        SequenceLabel.Text = Application(Session("Language") & " Sequence")
        RejectionReasonLabel.Text = Application(Session("Language") & " Rejection Reason")
        IndividualApprover.Text = Application(Session("Language") & " Individual Approval")
        ApproverNameLabel.Text = Application(Session("Language") & " Approver Name")
        ApprovalGroupLabel.Text = Application(Session("Language") & " Approval Group")
        Label3.Text = Application(Session("Language") & " Decision Information")
        ActualApproverLabel.Text = Application(Session("Language") & " Decision Maker")
        ' The key is looked up exactly as spelled here, so the stored key must be spelled the same
        ' way for this label to get a caption.
        Label2.Text = Application(Session("Language") & " Descision Date")
        IncidentApprovalsButton.Text = Application(Session("Language") & " Approvals")
        Attributes.Text = Application(Session("Language") & " Request Fields")
        GroupApproval.Text = Application(Session("Language") & " Group Approval")
        Attach.Text = Application(Session("Language") & " Attachments")
        IncidentAssociations.Text = Application(Session("Language") & " Associations")
        ImpactedAreas.Text = Application(Session("Language") & " Impacted Areas")
    End Sub
    ''' <summary>
    ''' These texts do not go through the language lookup, so they appear in English whatever the
    ''' session language.
    ''' </summary>
    Private Sub LoadToolTips()
        SearchButton.ToolTip = "Click here to Search for Incidents."
        Worklogs.ToolTip = "Click here to Create/View/Modify/Delete Worklogs for this Incident."
        Audit.ToolTip = "Click here to View the Audit history for this Incident."
        SequenceLabel.ToolTip = "Select a sequence for this Approval"
        ApprovalGroupLabel.ToolTip = "Select the Approval Group for this Approval"
        ApprovalPhaseLabel.ToolTip = "Select the Approval Phase for this Approval"
        ApprovalStatusLabel.ToolTip = "Select the Status for this Approval"
        ActualApprover.ToolTip = "Select the Approver for this Approval"
        ApprovalDeadline.ToolTip = "Click here to select the Approval Deadline"
        DecisionDate.ToolTip = "Click here to select the Decision Date"
        Comments.ToolTip = "Enter in the Comments"
        ApproverName.ToolTip = "Click here if this is an Individual Approval"
        GroupApproval.ToolTip = "Click here if this is a Group Approval"
        RejectionReasonLabel.ToolTip = "Click here to select the Rejection Reason"
        ClearApproval.ToolTip = "Click here to clear the Approval"
        SaveApproval.ToolTip = "Click here to save the Approval"
        DeleteApproval.ToolTip = "Click here to delete the Approval"
    End Sub
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' When Tracing is "False" an error jumps to the label at the end, so the user stays on the
        ' page and nothing is shown.
        If Session("Tracing") = "False" Then
            On Error GoTo errorhandler1
        End If
        ' The session is ended before the redirect, so the login page starts without the user's
        ' session values.
        Session.Abandon()
        Response.Redirect("Login.aspx")
' This label is the last line of the sub, so a skipped error just ends the handler.
errorhandler1:
    End Sub
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo errorhandler1
        End If
        ' From here errors are skipped only when Tracing holds "False"; with any other value they
        ' are raised so they can be seen.
        If Session("Tracing") = "False" Then
            On Error Resume Next
        End If
        ' The console page is taken from Session; its value decides which page the user returns
        ' to.
        Response.Redirect(Session("ConsolePage"))
errorhandler1:
    End Sub
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo errorhandler1
        End If

        ' Pending edits go through SaveDirtyData before the redirect, because the redirect leaves
        ' this page.
        SaveDirtyData()
        Response.Redirect("Search.aspx")
errorhandler1:
    End Sub
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo errorhandler1
        End If
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' Removing and then adding keeps a single entry holding the new page number, which later
        ' binds can read back.
        Session.Remove("IncidentApprovalsPageIndex")
        Session.Add("IncidentApprovalsPageIndex", DataGrid1.CurrentPageIndex)
        ' The highlighted row index belongs to the page just left, so it is cleared rather than
        ' marking a row on the new page.
        Session.Remove("HighlightedIncidentApprovalsDatagridID")
        ' The grid is rebound so it shows the rows of the new page index.
        BindData()
errorhandler1:
    End Sub
    ''' <summary>
    ''' There is no Handles clause, so this runs only when the grid's command event is attached to
    ''' it.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo errorhandler1
        End If
        ' Commands with any other name are ignored.
        If e.CommandName = "ApprovalID_Click" Then
            Dim CurrIncidentApprovalID As String
            ' ItemIndex counts rows within the shown page, so clicking the third row reads
            ' DataKeys(2), which is that row's approval ID.
            CurrIncidentApprovalID = DataGrid1.DataKeys(e.Item.ItemIndex)

            ' The chosen ID and row index go into Session because the redirect below starts a new
            ' request and only Session carries them across.
            Session.Remove("RecordLockIncidentApprovalID")
            Session.Add("RecordLockIncidentApprovalID", CurrIncidentApprovalID)
            Session.Remove("HighlightedIncidentApprovalsDatagridID")
            Session.Add("HighlightedIncidentApprovalsDatagridID", e.Item.ItemIndex)


            ' The page reloads itself by redirect, not by rebinding in place, so the next load
            ' reads the selection from Session.
            Response.Redirect("IncidentApprovals.aspx")
        End If
errorhandler1:
    End Sub

End Class
