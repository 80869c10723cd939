Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.Page

Partial Public Class ServiceRequestPurchaseOrderApprovals
    Inherits System.Web.UI.Page


    Protected Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Protected Sub ApprovalStatus_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApprovalStatus.SelectedIndexChanged
        'If TBE_USER has issued the 'Frwd' from TBE_USER_INBOX or clicked against the Link in TBE_USER_ASSIGNMENTS for an Application Form
        'by clicking against his/her 'Sent To Myself' copy of the Form against the Link in TBE_USER_ASSIGNMENTS,
        'then condition are satisfied to the extent that the form's status can be changed to Approve,Reject or Hold.
        'But an additional validation is that the Approver/Member logged in should have logged in into that logintype wold
        'have been the assignee of the form.
        Dim objApplicationBizObject, ValidUserFlag
        If Session("Tracing") = "False" Then On Error GoTo 0
        If Session("IsAdmin") = False Then
            If IndividualApproverRadioButton.Checked = True Then
                If UCase(ApproverName.SelectedItem.Text) <> UCase(Session("LoginID")) Then
                    Me.ApprovalStatus.SelectedIndex = 0
                    Me.ApprovalStatus.SelectedItem.Text = Session("PurchaseOrderApprovalOriginalStatus")
                    Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You are not the Individual Approver, and hence cannot decide this Approval.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If

            If GroupApprovalRadioButton.Checked = True Then
                If IsNothing(ApprovalGroup.SelectedItem) = False Then
                    If Trim(ApprovalGroup.SelectedItem.Text) <> "" Then
                        objApplicationBizObject = CreateObject("EasyAccess.biz")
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
        If ApprovalStatus.SelectedItem.Text = Application.Item(Session("Language") & " Rejected") Then
            RejectionReason.Enabled = True
            RejectionReasonLabel.Enabled = True
        Else
            RejectionReason.Enabled = False
            RejectionReasonLabel.Enabled = False
        End If
    End Sub

End Class
