Partial Public Class PurchaseOrderApprovals
    Inherits System.Web.UI.Page

    Protected Sub HelpLink_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Protected Sub ApprovalStatus_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApprovalStatus.SelectedIndexChanged

        If Session("Tracing") = "False" Then
            ' Errors are trapped only when tracing is off; any error then jumps to the end label
            ' and skips the rejection-reason toggle below.
            On Error GoTo NoIRQERR
        End If

        Dim CheckAgentInGroup As Object
        Dim CheckSuccess As Object


        ' Administrators skip both checks; if both boxes are ticked, both must pass.
        If Session("IsAdmin") = False Then


            If IndividualApproverRadioButton.Checked = True Then
                ' Case-insensitive comparison.
                If UCase(ApproverName.SelectedItem.Text) <> UCase(Session("LoginID")) Then
                    ' Reverting puts the first entry back and relabels it with the saved original
                    ' status, so the refused change looks undone.
                    ApprovalStatus.SelectedIndex = 0
                    ApprovalStatus.SelectedItem.Text = Session("PurchaseOrderApprovalOriginalStatus")
                    ' The message is looked up in Application state under the language prefix plus
                    ' the English sentence, and shown as a client-side VBScript MsgBox.
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You are not the Individual Approver, and hence cannot decide this Approval.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If

            End If
            If GroupApprovalRadioButton.Checked = True Then
                ' With no group selected, or a blank one, the membership check is skipped and the
                ' change goes ahead.
                If Not (IsNothing(ApprovalGroup.SelectedItem)) Then
                    If Trim(ApprovalGroup.SelectedItem.Text) <> "" Then

                        ' A new COM object is created for each check and released right after.
                        CheckAgentInGroup = CreateObject("EasyAccess.biz")
                        CheckSuccess = CheckAgentInGroup.CheckAgentInGroup(Session("LoginID"), ApprovalGroup.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
                        CheckAgentInGroup = Nothing

                        If CheckSuccess = False Then
                            ApprovalStatus.SelectedIndex = 0
                            ApprovalStatus.SelectedItem.Text = Session("PurchaseOrderApprovalOriginalStatus")
                            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You are not in the Approval Group, and hence cannot decide this Approval.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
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

NoIRQERR:

    End Sub

    Protected Sub Knowledgebasebutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Knowledgebasebutton.Click
        Response.Redirect("PurchaseOrderAssociations.aspx")
    End Sub


End Class
