' Sets the captions of this worklog page's controls from translated strings held in application
' state, and sets English tooltips on the worklog entry fields. Each caption's key joins the
' session's language name, a space and the English caption. Both methods depend on
' Session("Language") being set before they run.
Imports System.Web.UI.WebControls
Imports System.Math
Imports System.Web.UI
Partial Public Class ChangeWorklog
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Tooltips are set only when the session language is exactly "English". For any other
    ''' language, or none, the tooltips stay as the markup defines them.
    ''' </summary>
    Private Sub LoadToolTip()
        If Session("Language") = "English" Then
            WorklogDuration.ToolTip = "Please enter the time spent performing the work described in the Worklog"
            WorklogDate.ToolTip = "Please enter the date the work was performed"
        End If

    End Sub
    Private Sub Translate()
        ' For example, a session language of "French" looks up the key "French Change Worklogs".
        ' If no such key exists, Application.Item returns Nothing and the label shows no text.
        WorklogLabel.Text = Application.Item(Session("Language") & " Change Worklogs")
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        ChangeButton.Text = Application.Item(Session("Language") & " Change")
        ImpactedAreas.Text = Application.Item(Session("Language") & " Impacted Areas")
        TasksButton.Text = Application.Item(Session("Language") & " Tasks")
        ApprovalsButton.Text = Application.Item(Session("Language") & " Approvals")
        AttachmentsButton.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        AuditButton.Text = Application.Item(Session("Language") & " Audit")
        Worklogs.Text = Application.Item(Session("Language") & " Worklogs")
        Finances.Text = Application.Item(Session("Language") & " Finances")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        ChangeConsole.Text = Application.Item(Session("Language") & " Change Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        MyChangeRequests.Text = Application.Item(Session("Language") & " My Change Requests")
        MyPendingApprovals.Text = Application.Item(Session("Language") & " My Pending Approvals")
        ' Keys follow the wording on screen rather than the control names: ChangeSettings reads
        ' "Change My Profile" here.
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        NewChangeRequest.Text = Application.Item(Session("Language") & " New Change Request")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        ' The add button takes the "Save" caption, not an "Add" one.
        AddWorklog.Text = Application.Item(Session("Language") & " Save")
        ClearWorklog.Text = Application.Item(Session("Language") & " Clear")
        DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        No.Text = Application.Item(Session("Language") & " No")
        CommentLabel.Text = Application.Item(Session("Language") & " Comments")
        WorkLogDateLabel.Text = Application.Item(Session("Language") & " Date")
        DurationLabel1.Text = Application.Item(Session("Language") & " Duration")
        ' Attributes is captioned with the "Request Fields" entry.
        Attributes.Text = Application.Item(Session("Language") & " Request Fields")

    End Sub
End Class
