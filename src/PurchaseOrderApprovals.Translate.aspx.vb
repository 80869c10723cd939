' Sets the localized captions, navigation, logout, grid paging and row selection for the purchase
' order approvals page. Captions are read from Application entries keyed by the session's language
' plus a space and a term. Paging and row selection keep their state in session keys (page index,
' highlighted row, selected approval ID), then either rebind the grid or redirect back to this
' page. When the session's Tracing value is "False", handlers swallow runtime errors through On
' Error; otherwise errors propagate.
Imports System
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Security.Cryptography
Imports System.Web.Mail
Imports System.Net.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web
Imports System.Collections.CollectionBase
Imports System.Web.UI.HtmlControls
Imports System.Math


Partial Class PurchaseOrderApprovals
    Inherits System.Web.UI.Page


#Region "Language Translation Code - Replaces Language Specific Terms to Custom Fields Including Settings Terminology Fields"
    Private Sub Translate()
        ' The error handler is installed only when Tracing holds exactly "False"; any other value
        ' lets errors surface to the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' For a language value of "English", the key looked up is "English PurchaseOrder
        ' Approvals".
        WorklogLabel.Text = Application.Item(Session("Language") & " PurchaseOrder Approvals")
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        ' Several captions do not follow control names: Audit shows Approvals, Attachments shows
        ' Worklog, and WorklogButton shows Purchase Orders.
        IncidentButton.Text = Application.Item(Session("Language") & " PurchaseOrder")
        Audit.Text = Application.Item(Session("Language") & " Approvals")
        Attachments.Text = Application.Item(Session("Language") & " Worklog")
        WorklogButton.Text = Application.Item(Session("Language") & " Purchase Orders")
        Associations.Text = Application.Item(Session("Language") & " Attachments")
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
        ' This replaces the Attachments caption set earlier, so the Associations button reads
        ' Preview Order, matching its handler that opens the preview page.
        Associations.Text = Application.Item(Session("Language") & " Preview Order")

' Reached either by finishing every assignment or by a jump on error, in which case all captions
' after the failing line keep their previous text.
ErrorHandler:

    End Sub
#End Region

#Region "Log Out Sub - Abandons the Session when the Log Out Button is clicked - This will force the user back to the login page where they must log back in - Secures the Site from unwanted Log Ins due to user neglegance"
    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click
        On Error GoTo ErrorHandler
        ' Abandon discards all session values at the end of this request, so the login page starts
        ' with a fresh session.
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorHandler:
    End Sub
#End Region

#Region "Server Clock Function"
    Function GetServerTime() As DateTime
        On Error GoTo ErrorHandler
        ' The object is created late-bound from the ProgID by COM, and its GetServerTime member is
        ' resolved at run time.
        Dim ServerObject As Object = Microsoft.VisualBasic.Interaction.CreateObject("EasyAccess.biz", "")
        GetServerTime = ServerObject.GetServerTime
        ServerObject = Nothing

' If creation or the call fails, execution jumps here and the function returns the default
' DateTime value.
ErrorHandler:
    End Function
#End Region

#Region "Main Console Button Click - Returns user to their assigned main console"
    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' ConsolePage must already be in session; there is no error handler, so a failed redirect
        ' surfaces as an exception.
        Response.Redirect(Session.Item("ConsolePage"))
    End Sub
#End Region

#Region "Worklog Button Click - Sends user to the Purchase Order Line Items page"
    ''' <summary>
    ''' This button is captioned Worklog and leads to the line items page.
    ''' </summary>
    Private Sub Attachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attachments.Click
        Response.Redirect("PurchaseOrderLineItems.aspx")
    End Sub
#End Region

#Region "Purchase Order Button Click - Returns user to their Purchase Order Page"
    ''' <summary>
    ''' This button is captioned PurchaseOrder by Translate.
    ''' </summary>
    Private Sub IncidentButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IncidentButton.Click
        Response.Redirect("PurchaseOrder.aspx")
    End Sub
#End Region

#Region "Preview Order Button Click - Sends user to the Purchase Order Preview page"
    Private Sub Associations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Associations.Click
        Response.Redirect("PurchaseOrderPreview.aspx")
    End Sub
#End Region

#Region "Change Profile Button Click - Sends user to the Change Profile page"
    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub
#End Region

#Region "Datagrid Paging Code - Handles the paging functions and retains the filter and sorting values across page changes"
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' The new index must be set before BindData so the rebind renders the requested page.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' Remove then Add replaces any earlier value, keeping the page index for later requests in
        ' this session.
        Session.Remove("PurchaseOrderApprovalsPageIndex")
        Session.Add("PurchaseOrderApprovalsPageIndex", DataGrid1.CurrentPageIndex)
        ' The stored row index is relative to a page, so it is dropped; otherwise the same
        ' position on the new page would be highlighted.
        Session.Remove("HighlightedPurchaseOrderApprovalsDatagridID")
        BindData()

ErrorHandler:
    End Sub

#End Region

    ''' <summary>
    ''' There is no Handles clause, so this runs only when attached to the grid's item command
    ''' elsewhere.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Any other command name is ignored.
        If e.CommandName = "ApprovalID_Click" Then
            ' DataKeys is indexed by the clicked row's position on the current page, giving that
            ' row's approval key as a string.
            Dim PurchaseOrderApprovalID As String = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("RecordLockPurchaseOrderApprovalID")
            Session.Add("RecordLockPurchaseOrderApprovalID", PurchaseOrderApprovalID)

            Session.Remove("HighlightedPurchaseOrderApprovalsDatagridID")
            ' Saving the row index lets the next load highlight the chosen row; paging clears it
            ' again.
            Session.Add("HighlightedPurchaseOrderApprovalsDatagridID", e.Item.ItemIndex)

            ' Reloads this page as a new request, which then finds the chosen approval ID and row
            ' index in session.
            Response.Redirect("PurchaseOrderApprovals.aspx")
        End If

ErrorHandler:

    End Sub

End Class
