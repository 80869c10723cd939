Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class RequisitionApprovals
    Inherits System.Web.UI.Page

    Protected Sub HelpLink_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Protected Sub ApprovalStatus_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApprovalStatus.SelectedIndexChanged
        Dim bizObject As Object
        ' Errors jump to ErrorHandler only when Tracing is "False"; otherwise they propagate. The
        ' handler just ends the Sub, so a failure also skips the rejection-reason update.
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session.Item("IsAdmin") = False Then
            If IndividualApproverRadioButton.Checked = True Then
                ' The login comparison ignores case.
                If UCase(ApproverName.SelectedItem.Text) <> UCase(Session.Item("LoginID")) Then
                    ' The index is reset before the text is changed so that the original status
                    ' text goes onto the first item.
                    ApprovalStatus.SelectedIndex = 0
                    ApprovalStatus.SelectedItem.Text = Session.Item("RequisitionApprovalOriginalStatus")
                    ' The message comes from Application, keyed by language plus this English
                    ' text, and shows as a VBScript MsgBox.
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You are not the Individual Approver, and hence cannot decide this Approval.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If

            If GroupApprovalRadioButton.Checked = True Then
                ' With no group selected, or a blank group name, the membership check is skipped
                ' and the change stands.
                If Not IsNothing(ApprovalGroup.SelectedItem) Then
                    If Trim(ApprovalGroup.SelectedItem.Text) <> "" Then
                        bizObject = CreateObject("EasyAccess.biz")
                        Dim GroupCheckResult = bizObject.CheckAgentInGroup(Session.Item("LoginID"), ApprovalGroup.SelectedItem.Text, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                        bizObject = Nothing
                        If GroupCheckResult = False Then
                            ApprovalStatus.SelectedIndex = 0
                            ApprovalStatus.SelectedItem.Text = Session.Item("RequisitionApprovalOriginalStatus")
                            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You are not in the Approval Group, and hence cannot decide this Approval.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
                            Exit Sub
                        End If
                    End If
                End If
            End If

        End If

        ' Both Rejected and the selected text are looked up per language.
        If ApprovalStatus.SelectedItem.Text = Application.Item(Session.Item("Language") & " Rejected") Then
            RejectionReason.Enabled = True
            RejectionReasonLabel.Enabled = True
        Else
            RejectionReason.Enabled = False
            RejectionReasonLabel.Enabled = False
        End If

ErrorHandler:
    End Sub
End Class
