' Shows a paged grid of purchase order approvals, translates the page's captions into the session
' language, and redirects to the related purchase order pages. Session state ties the handlers
' together: "Language" picks the translation keys, "Tracing" decides whether errors are swallowed,
' and the grid handlers store the page index, the chosen approval key and the highlighted row
' index. Paging rebinds the grid in place. Picking an approval stores its key and row, then
' redirects back to this page.
Option Strict Off
Option Explicit On
Imports Biz.PurchaseOrderApproval
Imports Biz.Common
Imports Biz.PurchaseOrder
Imports Biz.Group
Imports Biz.Site
Imports Biz.GroupView
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Partial Public Class ServiceRequestPurchaseOrderApprovals
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each caption comes from Application state under the session language, a space and an English
    ''' phrase, so a language of "French" reads the key "French Search". A missing key yields
    ''' Nothing, which leaves the control's text empty.
    ''' </summary>
    Private Sub Translate()
        ' When Tracing is "False", any error jumps to the end of the method and the remaining
        ' captions stay unset; any other value lets errors surface.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
' The keys are bound to specific controls here, not to the control names, so renaming a control
' must keep its key.
WorklogLabel.Text = Application.Item(Session("Language") & " PurchaseOrder Approvals")
SearchButton.Text = Application.Item(Session("Language") & " Search")
IncidentButton.Text = Application.Item(Session("Language") & " PurchaseOrder")
Audit.Text = Application.Item(Session("Language") & " Approvals")
Attachments.Text = Application.Item(Session("Language") & " Worklog")
WorklogButton.Text = Application.Item(Session("Language") & " Purchase Orders")
Me.Associations.Text = Application.Item(Session("Language") & " Attachments")
Knowledgebasebutton.Text = Application.Item(Session("Language") & " Associations")
MainConsole.Text = Application.Item(Session("Language") & " Main Console")
Linkbutton4.Text = Application.Item(Session("Language") & " Requisition Console")
HelpLink.Text = Application.Item(Session("Language") & " Help")
LinkButton2.Text = Application.Item(Session("Language") & " My Requisitions")
ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
LinkButton1.Text = Application.Item(Session("Language") & " My Pending Requisitions")
Logout.Text = Application.Item(Session("Language") & " Logout")
SaveApproval.Text = Application.Item(Session("Language") & " Save")
ClearApproval.Text = Application.Item(Session("Language") & " Clear")
DeleteApproval.Text = Application.Item(Session("Language") & " Delete")
Yes.Text = Application.Item(Session("Language") & " Yes")
No.Text = Application.Item(Session("Language") & " No")
LinkButton3.Text = Application.Item(Session("Language") & " Start New Requisition")
CommentsLabel.Text = Application.Item(Session("Language") & " Description")
Label1.Text = Application.Item(Session("Language") & " Deadline")
ApprovalStatusLabel.Text = Application.Item(Session("Language") & " Approval Status")
SequenceLabel.Text = Application.Item(Session("Language") & " Sequence")
RejectionReasonLabel.Text = Application.Item(Session("Language") & " Rejection Reason")
ApprovalInformationLabel.Text = Application.Item(Session("Language") & " Approval Information")
ApproverNameLabel.Text = Application.Item(Session("Language") & " Approver Name")
ApprovalGroupLabel.Text = Application.Item(Session("Language") & " Approval Group")
ApprovalPhaseLabel.Text = Application.Item(Session("Language") & " Decision Information")
ActualApproverLabel.Text = Application.Item(Session("Language") & " Decision Maker")
Label2.Text = Application.Item(Session("Language") & " Descision Date")
Label1.Text = Application.Item(Session("Language") & " Deadline")
IndividualApproverRadioButton.Text = Application.Item(Session("Language") & " Individual Approver")
GroupApprovalRadioButton.Text = Application.Item(Session("Language") & " Group Approval")
ApprovalPhaseLabel.Text = Application.Item(Session("Language") & " Decision Information")
ErrorHandler:
    End Sub
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
' Session.Abandon runs before the redirect, so the login page starts with no leftover session
' values; any error from either call is swallowed.
On Error GoTo ErrorHandler
Call Session.Abandon()
Call Response.Redirect("Login.aspx")
ErrorHandler:
End Sub
    ''' <summary>
    ''' Option Strict Off allows this late-bound COM call by ProgID. On any failure the function
    ''' returns the default Date value instead of raising an error.
    ''' </summary>
    Public Function GetServerTime() As Date
    On Error GoTo exception
        Dim bizObject As Object
        bizObject = CreateObject("EasyAccess.biz")
        GetServerTime = bizObject.GetServerTime
        bizObject = Nothing
        Exit Function
exception:

    End Function
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The console target is whatever page the session holds under "ConsolePage".
        Call Response.Redirect(Session("ConsolePage"))
    End Sub
    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        Call Response.Redirect("ServiceRequestPurchaseOrderLineItems.aspx")
    End Sub
    Private Sub IncidentButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentButton.Click
        Call Response.Redirect("ServiceRequestPurchaseOrder.aspx")
    End Sub
    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        Call Response.Redirect("ServiceRequestPurchaseOrderPreview.aspx")
    End Sub
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
' Paging follows the same Tracing rule as Translate.
If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
DataGrid1.CurrentPageIndex = e.NewPageIndex
' Remove followed by Add replaces the value, so the new page index survives later requests.
Session.Remove("PurchaseOrderApprovalsPageIndex")
Session.Add("PurchaseOrderApprovalsPageIndex", DataGrid1.CurrentPageIndex)
' The highlight is cleared because a row index from one page would mark a different record on
' another page.
Session.Remove("HighlightedRequsitionApprovalsDatagridID")
BindData()
ErrorHandler:
End Sub

    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim temp As String
' Only the approval ID link command is acted on; any other grid command is ignored.
If e.CommandName = "ApprovalID_Click" Then
' ItemIndex is the row's position on the current page, so the third visible row reads DataKeys(2).
temp = DataGrid1.DataKeys(e.Item.ItemIndex)
Session.Remove("RecordLockPurchaseOrderApprovalID")
Session.Add("RecordLockPurchaseOrderApprovalID", temp)
Session.Remove("HighlightedPurchaseOrderApprovalsDatagridID")
Session.Add("HighlightedPurchaseOrderApprovalsDatagridID", e.Item.ItemIndex)
' Redirecting to the same page starts a fresh request with the selection held in session.
Response.Redirect("ServiceRequestPurchaseOrderApprovals.aspx")
End If
ErrorHandler:
End Sub

End Class
