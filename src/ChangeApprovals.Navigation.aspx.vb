' Handles the navigation side of the change approvals page. It sets control captions from
' language-keyed Application entries and fixed tooltips. Navigation buttons call SaveDirtyData
' before redirecting to sibling change pages. Paging and row clicks on the approvals grid record
' their state in Session and then rebind or reload the page. Every handler follows the same
' pattern: when Session "Tracing" is exactly "False", a runtime error jumps to LabelError and the
' handler ends silently. Any other value, including a missing entry, lets the error propagate.
Imports Biz.TraceFile
Partial Public Class ChangeApprovals
    Inherits System.Web.UI.Page

#Region " Web Form Controls "

#End Region

    ''' <summary>
    ''' Each caption is read from Application state under a key built from the session language, a
    ''' space, and the English phrase. For example, with Language "English" the search button reads
    ''' the entry "English Search". A language or phrase with no stored entry yields Nothing for
    ''' that caption.
    ''' </summary>
    Private Sub Translate()
        ApprovalsLabel.Text = Application.Item(Session.Item("Language") & " Change Approvals")
        SearchButton.Text = Application.Item(Session.Item("Language") & " Search")
        ChangeButton.Text = Application.Item(Session.Item("Language") & " Change")
        ImpactedAreasButton.Text = Application.Item(Session.Item("Language") & " Impacted Areas")
        TasksButton.Text = Application.Item(Session.Item("Language") & " Tasks")
        ApprovalsButton.Text = Application.Item(Session.Item("Language") & " Approvals")
        Attachments.Text = Application.Item(Session.Item("Language") & " Attachments")
        Associations.Text = Application.Item(Session.Item("Language") & " Associations")
        Audit.Text = Application.Item(Session.Item("Language") & " Audit")
        Worklogs.Text = Application.Item(Session.Item("Language") & " Worklogs")
        Finances.Text = Application.Item(Session.Item("Language") & " Finances")
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        ChangeConsole.Text = Application.Item(Session.Item("Language") & " Change Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        LinkButton2.Text = Application.Item(Session.Item("Language") & " My Change Requests")
        ChangeProfile.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        LinkButton3.Text = Application.Item(Session.Item("Language") & " New Change Request")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")
        SaveApproval.Text = Application.Item(Session.Item("Language") & " Save")
        ClearApproval.Text = Application.Item(Session.Item("Language") & " Clear")
        DeleteApproval.Text = Application.Item(Session.Item("Language") & " Delete")
        Yes.Text = Application.Item(Session.Item("Language") & " Yes")
        No.Text = Application.Item(Session.Item("Language") & " No")
        AprovalInformationLabel.Text = Application.Item(Session.Item("Language") & " Approval Information")
        CommentsLabel.Text = Application.Item(Session.Item("Language") & " Description")
        Label1.Text = Application.Item(Session.Item("Language") & " Deadline")
        ApprovalStatusLabel.Text = Application.Item(Session.Item("Language") & " Approval Status")
        SequenceLabel.Text = Application.Item(Session.Item("Language") & " Sequence")
        RejectionReasonLabel.Text = Application.Item(Session.Item("Language") & " Rejection Reason")
        IndividualApprover.Text = Application.Item(Session.Item("Language") & " Individual Approval")
        ApproverNameLabel.Text = Application.Item(Session.Item("Language") & " Approver Name")
        ApprovalGroupLabel.Text = Application.Item(Session.Item("Language") & " Approval Group")
        Label3.Text = Application.Item(Session.Item("Language") & " Decision Information")
        ActualApproverLabel.Text = Application.Item(Session.Item("Language") & " Decision Maker")
        ' The key is matched exactly against the stored entry, so the spelling used here must stay
        ' in step with the entry that supplies it.
        Label2.Text = Application.Item(Session.Item("Language") & " Descision Date")
        Label1.Text = Application.Item(Session.Item("Language") & " Deadline")
        Attributes.Text = Application.Item(Session.Item("Language") & " Request Fields")
        GroupApproval.Text = Application.Item(Session.Item("Language") & " Group Approval")

    End Sub
    ''' <summary>
    ''' Tooltips are fixed English strings and are not looked up per language the way Translate does
    ''' captions.
    ''' </summary>
    Private Sub LoadToolTips()

        SearchButton.ToolTip = "Click here to Search for Changes."
        ChangeButton.ToolTip = "Click here to Create/View/Modify/Delete Changes."
        ImpactedAreasButton.ToolTip = "Click here to Create/View/Modify/Delete  Impacted Areas."
        TasksButton.ToolTip = "Click here to Create/View/Modify/Delete  Tasks for this Change."
        ApprovalsButton.ToolTip = "Click here to Create/View/Modify/Delete Approvals for this Change."
        Worklogs.ToolTip = "Click here to Create/View/Modify/Delete Worklogs for this Change."
        Finances.ToolTip = "Click here to Create/View/Modify/Delete Finances for this Change."
        Associations.ToolTip = "Click here to Create/View/Modify/Delete Associations for this Change."
        Attachments.ToolTip = "Click here to Create/View/Modify/Delete  Attachments for this Change."
        Audit.ToolTip = "Click here to View the Audit history for this Change."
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

        ' Session "Tracing" compares equal to "False" only when it holds exactly that text. A
        ' missing entry compares as an empty string, so errors are not trapped.
        If Session.Item("Tracing") = "False" Then On Error GoTo LabelError

        'abandon current session and redirect to login page
        Session.Abandon()
        ' Redirect ends the response, so the session is abandoned before the browser is sent to
        ' the login page.
        Response.Redirect("Login.aspx")

LabelError:
    End Sub
    ''' <summary>
    ''' Creates a late-bound COM object by ProgID and reads the time from it. If tracing is off and
    ''' creation or the call fails, the function returns the default Date value.
    ''' </summary>
    Public Function GetServerTime() As Date

        If Session.Item("Tracing") = "False" Then On Error GoTo LabelError

        Dim oTracer As Object
        oTracer = CreateObject("EasyAccess.biz")
        GetServerTime = oTracer.GetServerTime

        ' Exit Function keeps the normal path from running into the error label. The reference is
        ' released only on this path.
        oTracer = Nothing
        Exit Function

LabelError:
    End Function
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo LabelError

        'redirect to main console page
        On Error Resume Next
        ' The destination comes from Session "ConsolePage", so the target depends on what earlier
        ' code stored there.
        Response.Redirect(Session.Item("ConsolePage"))

LabelError:
    End Sub
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo LabelError

        ' The save has to run before the redirect, because Response.Redirect ends the request and
        ' nothing after it executes.
        SaveDirtyData()

        'redirect to search page
        Response.Redirect("ChangeSearch.aspx")
LabelError:
    End Sub
    Private Sub TasksButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TasksButton.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo LabelError

        SaveDirtyData()

        'redirect to tasks page
        Response.Redirect("ChangeTasks.aspx")

LabelError:
    End Sub
    Private Sub ChangeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeButton.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo LabelError

        SaveDirtyData()

        'redirect to change page
        Response.Redirect("Change.aspx")

LabelError:
    End Sub
    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo LabelError

        SaveDirtyData()

        'redirect to finances page
        Response.Redirect("ChangeFinance.aspx")

LabelError:
    End Sub
    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo LabelError

        SaveDirtyData()

        'redirect to associations page
        Response.Redirect("ChangeAssociations.aspx")

LabelError:
    End Sub
    ''' <summary>
    ''' Goes to the same search page as SearchButton, with the same save step first.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo LabelError

        SaveDirtyData()

        'redirect to change search page
        Response.Redirect("ChangeSearch.aspx")
LabelError:
    End Sub
    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        If Session.Item("Tracing") = "False" Then On Error GoTo LabelError

        SaveDirtyData()

        'set page to return to 
        Session.Remove("OpenChangeRedirect")
        Session.Add("OpenChangeRedirect", "True")
        ' Dropping the stored search-grid page index means the next reader of that key finds
        ' nothing stored.
        Session.Remove("ChangeSearchDatagridPage")
        'redirect to change search page
        Response.Redirect("ChangeSearch.aspx")
LabelError:
    End Sub
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        If Session.Item("Tracing") = "False" Then On Error GoTo LabelError

        ' Setting CurrentPageIndex alone does not change the rows shown; BindData below rebinds
        ' the grid so the new page takes effect.
        DataGrid1.CurrentPageIndex = e.NewPageIndex

        ' The page index is kept in Session so later loads of this page can restore the same grid
        ' page.
        Session.Remove("ChangeApprovalsPageIndex")
        Session.Add("ChangeApprovalsPageIndex", DataGrid1.CurrentPageIndex)
        ' The highlight is a row position within a page. Keeping it would mark the wrong row on
        ' the new page: index 3 on page 0 would highlight the fourth row of page 1.
        Session.Remove("HighlightedChangeApprovalsDatagridID")

        BindData()

LabelError:
    End Sub
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If Session.Item("Tracing") = "False" Then On Error GoTo LabelError

        ' Only the approval ID link command is acted on; any other grid command passes through
        ' doing nothing.
        If e.CommandName = "ApprovalID_Click" Then

            ' DataKeys is indexed by position within the current page, so clicking the third
            ' visible row reads DataKeys(2), which is that row's key.
            Dim sID As String = DataGrid1.DataKeys(e.Item.ItemIndex)

            Session.Remove("RecordLockChangeApprovalID")
            ' The chosen approval ID is passed through Session rather than the URL, so the
            ' reloaded page finds it under "RecordLockChangeApprovalID".
            Session.Add("RecordLockChangeApprovalID", sID)

            Session.Remove("HighlightedChangeApprovalsDatagridID")
            ' The page-relative ItemIndex is stored as the highlight, which is why paging clears
            ' this key.
            Session.Add("HighlightedChangeApprovalsDatagridID", e.Item.ItemIndex)

            ' Redirecting to the same page starts a fresh request, so the page reloads with the
            ' selected approval taken from Session.
            Response.Redirect("ChangeApprovals.aspx")

        End If
LabelError:
    End Sub

End Class
