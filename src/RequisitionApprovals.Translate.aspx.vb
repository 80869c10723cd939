' Localizes this approvals page's captions and handles its navigation links, logout and the
' approvals grid's paging and row selection. Grid events keep their state in Session (page index,
' highlighted row, selected approval ID), and then either rebind the grid or reload this same page
' so that it reads the selection from Session. Most handlers drop errors through On Error GoTo.
' Translate, paging and row selection do so only when Session("Tracing") equals "False".
Imports System
Imports System.ComponentModel
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports EasyAccess
Imports System.Web.Mail
Imports FreeTextBoxControls
Imports System.Drawing.Color

Partial Public Class RequisitionApprovals
	Inherits System.Web.UI.Page

	''' <summary>
	''' Each caption is looked up in Application state under the session language, a space and an
	''' English phrase. For example, language "French" reads key "French Search". Several captions
	''' do not match their control's name; for example, Attachments shows "Worklog" and Associations
	''' shows "Attachments".
	''' </summary>
	Private Sub Translate()
		' With tracing "False", the first failing lookup jumps to the end and leaves all later
		' captions untranslated. With any other value, the error surfaces.
		If Session("Tracing") = "False" Then
			On Error GoTo NextSub
		End If
		WorklogLabel.text = Application(Session("Language") & " Requisition Approvals")
		SearchButton.text = Application(Session("Language") & " Search")
		IncidentButton.text = Application(Session("Language") & " Requisition")
		Audit.text = Application(Session("Language") & " Approvals")
		Attachments.text = Application(Session("Language") & " Worklog")
		WorklogButton.text = Application(Session("Language") & " Purchase Orders")
		Associations.text = Application(Session("Language") & " Attachments")
		Knowledgebasebutton.text = Application(Session("Language") & " Associations")
		MainConsole.Text = Application(Session("Language") & " Main Console")
		Linkbutton4.Text = Application(Session("Language") & " Requisition Console")
		HelpLink.Text = Application(Session("Language") & " Help")
		LinkButton2.Text = Application(Session("Language") & " My Requisitions")
		ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
		ChangePassword.Text = Application(Session("Language") & " Change My Password")
		LinkButton1.Text = Application(Session("Language") & " My Pending Requisitions")
		Logout.Text = Application(Session("Language") & " Logout")
		SaveApproval.Text = Application(Session("Language") & " Save")
		ClearApproval.Text = Application(Session("Language") & " Clear")
		DeleteApproval.Text = Application(Session("Language") & " Delete")
		Yes.Text = Application(Session("Language") & " Yes")
		No.Text = Application(Session("Language") & " No")
		LinkButton3.Text = Application(Session("Language") & " Start New Requisition")
		CommentsLabel.text = Application(Session("Language") & " Description")
		Label1.text = Application(Session("Language") & " Deadline")
		ApprovalStatusLabel.text = Application(Session("Language") & " Approval Status")
		SequenceLabel.Text = Application(Session("Language") & " Sequence")
		RejectionReasonLabel.text = Application(Session("Language") & " Rejection Reason")
		ApprovalInformationLabel.Text = Application(Session("Language") & " Approval Information")
		ApproverNameLabel.Text = Application(Session("Language") & " Approver Name")
		ApprovalGroupLabel.Text = Application(Session("Language") & " Approval Group")
		ApprovalPhaseLabel.Text = Application(Session("Language") & " Decision Information")
		ActualApproverLabel.Text = Application(Session("Language") & " Decision Maker")
		Label2.text = Application(Session("Language") & " Descision Date")
		Label1.text = Application(Session("Language") & " Deadline")
		IndividualApproverRadioButton.Text = Application(Session("Language") & " Individual Approver")
		GroupApprovalRadioButton.Text = Application(Session("Language") & " Group Approval")
		ApprovalPhaseLabel.Text = Application(Session("Language") & " Decision Information")
NextSub:
	End Sub
	Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
		' Any error raised while abandoning the session or redirecting is swallowed. The session
		' is abandoned before the redirect, so the login page starts without this user's session
		' values.
		On Error GoTo NextStep
		Session.Abandon()
		Response.Redirect("Login.aspx")
NextStep:
	End Sub
	''' <summary>
	''' The date comes from a late-bound object created by ProgID. If creation or the call fails,
	''' the function returns the default Date value (midnight, 1/1/0001).
	''' </summary>
	Public Function GetServerTime() As Date
		On Error GoTo NextSub
		Dim bizObject As Object = CreateObject("EasyAccess.biz")
		GetServerTime = bizObject.GetServerTime
		bizObject = Nothing
NextSub:
	End Function
	''' <summary>
	''' The target is whatever page path the session holds under "ConsolePage".
	''' </summary>
	Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
		Response.Redirect(Session("ConsolePage"))
	End Sub
	Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
		Response.Redirect("RequisitionWorklog.aspx")
	End Sub
	Private Sub Knowledgebasebutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Knowledgebasebutton.Click
		Response.Redirect("RequisitionAssociations.aspx")
	End Sub
	Private Sub IncidentButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentButton.Click
		Response.Redirect("Requisition.aspx")
	End Sub
	Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
		Response.Redirect("PurchaseOrderContract.aspx")
	End Sub
	Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
		Response.Redirect("RequisitionAttachments.aspx")
	End Sub
	Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
		Response.Redirect("ChangeProfile.aspx")
	End Sub
	''' <summary>
	''' The new index is stored in Session so that later loads of the page can reopen the same grid
	''' page. The highlight is cleared because its stored row index belongs to the page being left.
	''' BindData is needed so the grid shows the rows of the new page.
	''' </summary>
	Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
		If Session("Tracing") = "False" Then
			On Error GoTo NextStep
		End If
		DataGrid1.CurrentPageIndex = e.NewPageIndex
		Session.Remove("RequisitionApprovalsPageIndex")
		Session.Add("RequisitionApprovalsPageIndex", DataGrid1.CurrentPageIndex)
		Session.Remove("HighlightedRequisitionApprovalsDatagridID")
		BindData()
NextStep:
	End Sub
	''' <summary>
	''' Only the "ApprovalID_Click" command is handled, and any other command name does nothing. The
	''' approval's key comes from DataKeys at the clicked row's position. The highlight stores that
	''' zero-based position within the current grid page; for example, clicking the third visible
	''' row stores 2. Both values go into Session before the redirect, because the reloaded page
	''' starts fresh and can only find the selection there.
	''' </summary>
	Public Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
		If Session("Tracing") = "False" Then
			On Error GoTo NextStep
		End If
		If e.CommandName = "ApprovalID_Click" Then
			Dim ItemID As String = DataGrid1.DataKeys(e.Item.ItemIndex)
			Session.Remove("RecordLockRequisitionApprovalID")
			Session.Add("RecordLockRequisitionApprovalID", ItemID)
			Session.Remove("HighlightedRequisitionApprovalsDatagridID")
			Session.Add("HighlightedRequisitionApprovalsDatagridID", e.Item.ItemIndex)
			Response.Redirect("RequisitionApprovals.aspx")
		End If
NextStep:
	End Sub
End Class
