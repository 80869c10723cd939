Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.Page

Partial Public Class ServiceRequestPurchaseOrderApprovals
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Leaves the page straight for the help console; nothing on the form is saved first.
    ''' </summary>
    Protected Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Runs on each change of the status list. For a non-admin login it checks that the user may
    ''' decide this approval, and on refusal puts the list back and stops; otherwise it unlocks the
    ''' rejection reason only for a rejected status.
    ''' </summary>
    Protected Sub ApprovalStatus_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApprovalStatus.SelectedIndexChanged
        'If TBE_USER has issued the 'Frwd' from TBE_USER_INBOX or clicked against the Link in TBE_USER_ASSIGNMENTS for an Application Form
        'by clicking against his/her 'Sent To Myself' copy of the Form against the Link in TBE_USER_ASSIGNMENTS,
        'then condition are satisfied to the extent that the form's status can be changed to Approve,Reject or Hold.
        'But an additional validation is that the Approver/Member logged in should have logged in into that logintype wold
        'have been the assignee of the form.
        Dim objApplicationBizObject, ValidUserFlag
        ' On Error GoTo 0 turns trapping off, so with tracing "False" an error in this handler
        ' still reaches the page instead of being swallowed.
        If Session("Tracing") = "False" Then On Error GoTo 0
        If Session("IsAdmin") = False Then
            If IndividualApproverRadioButton.Checked = True Then
                ' The comparison is case-insensitive, so a login of "abc" matches an approver
                ' listed as "ABC".
                If UCase(ApproverName.SelectedItem.Text) <> UCase(Session("LoginID")) Then
                    ' Index 0 is the blank entry FillList puts first; its text is overwritten with
                    ' the status Page_Load stored, so the list shows the old status again without
                    ' reading the database.
                    Me.ApprovalStatus.SelectedIndex = 0
                    Me.ApprovalStatus.SelectedItem.Text = Session("PurchaseOrderApprovalOriginalStatus")
                    Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You are not the Individual Approver, and hence cannot decide this Approval.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If

            If GroupApprovalRadioButton.Checked = True Then
                ' The group check runs only when a non-blank group is selected; with no group
                ' chosen the change is let through.
                If IsNothing(ApprovalGroup.SelectedItem) = False Then
                    If Trim(ApprovalGroup.SelectedItem.Text) <> "" Then
                        objApplicationBizObject = CreateObject("EasyAccess.biz")
                        ' The business object decides whether the login belongs to the named
                        ' group; a False result refuses the change the same way as the individual
                        ' check.
                        ValidUserFlag = objApplicationBizObject.CheckAgentInGroup(Session("LoginID"), Me.ApprovalGroup.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
                        objApplicationBizObject = Nothing
                        If ValidUserFlag = False Then
                            Me.ApprovalStatus.SelectedIndex = 0
                            Me.ApprovalStatus.SelectedItem.Text = Session("PurchaseOrderApprovalOriginalStatus")
                            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You are not in the Approval Group, and hence cannot decide this Approval.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If
        ' The test is against the translated label from Application, so for other languages the
        ' list text must equal that translation for the reason field to unlock.
        If ApprovalStatus.SelectedItem.Text = Application.Item(Session("Language") & " Rejected") Then
            RejectionReason.Enabled = True
            RejectionReasonLabel.Enabled = True
        Else
            RejectionReason.Enabled = False
            RejectionReasonLabel.Enabled = False
        End If
    End Sub

    ' No file of this page had a Load handler: this fills the lists, loads the approval chosen in the grid (Session
    ' RecordLockPurchaseOrderApprovalID) and binds the order's approvals, as Translate, BindData and the handlers expect.
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' PageError is an empty label, so any trapped error ends the load quietly with the
        ' controls as set so far.
        If Session("Tracing") = "False" Then On Error GoTo PageError
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
            Exit Sub
        End If
        ' The label carries a script that pops a message box; blanking it on each request stops a
        ' message from an earlier postback, kept in view state, from showing again.
        ErrorMessage.Text = ""
        ' Lists and fields are filled only on the first request; on postbacks they come back from
        ' view state, which keeps the user's selections.
        If Not Page.IsPostBack Then
            If Session("Language") <> "English" Then Translate()
            WorklogLabel.Text = Application(Session("Language") & " PurchaseOrder Approvals") & " " & Session("RecordLockPurchaseOrderID")
            Dim oBiz As Object = CreateObject("EasyAccess.biz")
            Dim rs As ADODB.Recordset
            ' Each list gets FillList's blank first entry; the EAGet calls share one argument
            ' order: table, column list, filter, 9999, sort order, then the login type, login ID
            ' and session ID.
            FillList(ApprovalStatus, oBiz.getStatusList("Approval", Session("LoginType"), Session("LoginID"), Session.SessionID), "Status")
            FillList(ApprovalPhase, oBiz.EAGet("Phase", "Phase", "EAModule='Approval'", 9999, "PhaseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), "Phase")
            FillList(ApproverName, oBiz.EAGet("Agents", "AgentID", "1=1", 9999, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), "AgentID")
            FillList(ApprovalGroup, oBiz.EAGet("Groups", "GroupName", "1=1", 9999, "GroupName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), "GroupName")
            FillList(RejectionReason, oBiz.EAGet("RejectionReason", "RejectionReason", "EAModule='Approval'", 9999, "RejectionReasonID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), "RejectionReason")
            ' Sequence is fixed at 1 to 10; SelectText below adds a stored value outside that
            ' range so it still shows.
            Sequence.Items.Clear()
            For i As Integer = 1 To 10
                Sequence.Items.Add(CStr(i))
            Next
            Yes.Enabled = False
            No.Enabled = False
            DeleteApproval.Enabled = False
            RejectionReason.Enabled = False
            ' Dropping the stored original status means a new approval has none, which the status
            ' checks in SaveApproval_Click and the status handler read.
            Session.Remove("PurchaseOrderApprovalOriginalStatus")
            ' IsNumeric guards the CLng in the filter, and the EAModule condition loads only a
            ' purchase-order approval for this ID.
            If IsNumeric(Session("RecordLockPurchaseOrderApprovalID")) Then
                rs = oBiz.EAGet("Approval", "*", "ApprovalID = " & CLng(Session("RecordLockPurchaseOrderApprovalID")) & " And EAModule = 'PurchaseOrder'", 1, "ApprovalID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' With no matching row the form stays blank and DBID stays empty, so the next save
                ' inserts a new approval.
                If Not rs.EOF Then
                    DBID.Text = rs.Fields("ApprovalID").Value
                    WorklogLabel.Text = Application(Session("Language") & " Approval") & " " & DBID.Text & Application(Session("Language") & " For PurchaseOrder") & " " & Session("RecordLockPurchaseOrderID")
                    ' Appending "" turns a DBNull field into an empty string, which the Text
                    ' properties and SelectText accept.
                    Comments.Text = rs.Fields("Comments").Value & ""
                    ApprovalDeadline.Text = rs.Fields("ApprovalDeadline").Value & ""
                    DecisionDate.Text = rs.Fields("DecisionDate").Value & ""
                    ActualApprover.Text = rs.Fields("DecidedBy").Value & ""
                    SelectText(Sequence, rs.Fields("Sequence").Value & "")
                    SelectText(ApprovalStatus, rs.Fields("Status").Value & "")
                    SelectText(ApprovalPhase, rs.Fields("Phase").Value & "")
                    SelectText(ApproverName, rs.Fields("ApproverName").Value & "")
                    SelectText(ApprovalGroup, rs.Fields("ApprovalGroup").Value & "")
                    SelectText(RejectionReason, rs.Fields("RejectionReason").Value & "")
                    ' Any ApprovalType other than exactly "Individual", null included, is shown as
                    ' a group approval.
                    IndividualApproverRadioButton.Checked = (rs.Fields("ApprovalType").Value & "" = "Individual")
                    GroupApprovalRadioButton.Checked = Not IndividualApproverRadioButton.Checked
                    ApproverName.Enabled = IndividualApproverRadioButton.Checked
                    ApprovalGroup.Enabled = GroupApprovalRadioButton.Checked
                    ' The stored status text itself is tested, so a record saved as "Rejected"
                    ' opens with the reason list unlocked.
                    RejectionReason.Enabled = (ApprovalStatus.SelectedItem.Text = "Rejected")
                    ' Kept in the session so a later save can tell whether the status changed to
                    ' Approved or Rejected, and so the status handler can restore it.
                    Session.Add("PurchaseOrderApprovalOriginalStatus", ApprovalStatus.SelectedItem.Text)
                    DeleteApproval.Enabled = True
                    SaveApproval.Text = Application(Session("Language") & " Modify")
                End If
                rs.Close()
            End If
            oBiz = Nothing
        End If
        ' The grid is rebound on every request, postbacks included, so it reflects the latest
        ' saves.
        BindData()
        ' The stored row index is applied only if it is numeric and inside the grid; for example 3
        ' highlights the fourth row when there are five rows and is skipped when there are three.
        If IsNumeric(Session("HighlightedPurchaseOrderApprovalsDatagridID")) AndAlso DataGrid1.Items.Count > CInt(Session("HighlightedPurchaseOrderApprovalsDatagridID")) Then
            DataGrid1.SelectedIndex = Session("HighlightedPurchaseOrderApprovalsDatagridID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
        End If
        Exit Sub
PageError:
    End Sub

    ' A blank first entry, then the named field of every row.
    Private Sub FillList(ByVal List As DropDownList, ByVal rs As ADODB.Recordset, ByVal FieldName As String)
        List.Items.Clear()
        List.Items.Add(" ")
        While Not rs.EOF
            ' Null values are skipped, so a list can hold fewer items than the rows plus the
            ' blank.
            If Not IsDBNull(rs.Fields(FieldName).Value) Then List.Items.Add(rs.Fields(FieldName).Value)
            rs.MoveNext()
        End While
        ' The recordset is closed here, so each caller must pass a fresh one and not read it
        ' afterwards.
        rs.Close()
    End Sub

    ''' <summary>
    ''' Selects the item whose text matches exactly, adding it at the end first if it is missing;
    ''' blank or whitespace text leaves the current selection alone.
    ''' </summary>
    Private Sub SelectText(ByVal List As DropDownList, ByVal Text As String)
        If Trim(Text) = "" Then Exit Sub
        If List.Items.FindByText(Text) Is Nothing Then List.Items.Add(Text)
        List.ClearSelection()
        List.Items.FindByText(Text).Selected = True
    End Sub
End Class
