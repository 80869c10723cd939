Partial Public Class ChangeApprovals
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Records a rejection on the loaded approval. It needs a chosen reason, stamps the current
    ''' login as decider, and sends five column assignments to EAUpdate for that approval ID. It
    ''' then shows the decision time and locks the reason list.
    ''' </summary>
    Private Sub Reject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        Dim rejectionReasons As New ADODB.Recordset

        ' Only slots 0 to 4 are filled below. The other 251 stay Nothing, and the whole array goes
        ' to EAUpdate.
        Dim MyValueKeysArray(255) As Object
        Dim DBConnectionString As String
        Dim oApproval, oAgent, bizObject, ContainerID, result As Object
        Dim MyDateTime As String
        Dim MyApprovalID As Long

        ' The blank entry the loader adds first also counts as no reason, since it trims to "".
        ' The message key is the language plus the phrase, so Language "X" looks up "X Please
        ' select a Rejection Reason." and the text is rendered inside a VBScript MsgBox.
        If Trim(RejectionReason.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a Rejection Reason.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The list is filled only when it is empty. It gets a blank entry first, then every reason
        ' stored for the Approval module in RejectionReasonID order.
        If RejectionReason.Items.Count < 1 Then

            RejectionReason.Items.Add(" ")

            bizObject = CreateObject("EasyAccess.biz")
            rejectionReasons = bizObject.eaget("RejectionReason", "RejectionReason", "EAModule='Approval'", 9999, "RejectionReasonID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' On an empty result the move is skipped and the loop below adds nothing, which leaves
            ' only the blank entry.
            If Not rejectionReasons.EOF Then
                rejectionReasons.MoveFirst()
            End If

            While Not rejectionReasons.EOF
                RejectionReason.Items.Add(rejectionReasons.Fields("RejectionReason").Value)
                rejectionReasons.MoveNext()
            End While

            rejectionReasons.Close()
            bizObject = Nothing

        End If

        ActualApprover.Text = Session("LoginID")

        '---------------------
        'Dirty Trick to avoid white in date-time stamp
        MyDateTime = ""
        ' Now is read once so every part comes from the same instant. Reading it per part could
        ' mix two different seconds across a rollover.
        Dim dtNow As Date = Now
        ' Parts are joined without zero padding and without the culture's date format, so 9 hours,
        ' 7 minutes and 4 seconds become 9:7:4.
        MyDateTime = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
        '----------------------
        MyValueKeysArray(0) = "LastModifiedBy = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"
        ' LastModifiedDate and DecisionDate take the same string, so both columns carry one
        ' identical stamp.
        MyValueKeysArray(1) = "LastModifiedDate = '" & Trim(MyDateTime) & "'"
        MyValueKeysArray(2) = "DecidedBy = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"
        MyValueKeysArray(3) = "DecisionDate = '" & Trim(MyDateTime) & "'"
        ' Single quotes are doubled so the text stays inside its SQL literal: Can't becomes
        ' Can''t.
        MyValueKeysArray(4) = "RejectionReason = '" & Replace(RejectionReason.SelectedItem.Text, "'", "''") & "'"

        ' NumberStyles.Integer accepts surrounding spaces and a sign but no separators. So " 42 "
        ' gives 42, while "4,2" or an empty DBID ends the click with no update, after
        ' ActualApprover has already been set.
        If Not Long.TryParse(Trim(DBID.Text), System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, MyApprovalID) Then
            Exit Sub
        End If

        DBConnectionString = Session("LoginID")
        ' With ID 42 the filter reads "ApprovalID = 42", built from the parsed number rather than
        ' the raw text.
        ContainerID = "ApprovalID = " & MyApprovalID.ToString(System.Globalization.CultureInfo.InvariantCulture)
        ' oApproval carries the untrimmed DBID text, unlike the filter.
        oApproval = DBID.Text

        '----------------
        oAgent = CreateObject("EasyAccess.biz")
        ' The arguments go in this order: the DBID text, the table, the ID filter, the login ID
        ' held in DBConnectionString, the assignments, then login type, login ID and session ID.
        result = oAgent.EAUpdate(oApproval, "Approval", ContainerID, DBConnectionString, MyValueKeysArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oAgent = Nothing
        '----------------------------------

        DecisionDate.Text = Trim(MyDateTime)

        ' Disabling the list after the update keeps the recorded reason from being changed on this
        ' render.
        RejectionReason.Enabled = False

' When errors are trapped, a failure at any step lands here and skips every later step, including
' the DecisionDate display and the list lock.
PROC_ERR:
    End Sub

    ''' <summary>
    ''' Drops the saved approval entries instead of saving them, and sets StartNewChange to "True"
    ''' before leaving for Change.aspx.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        ClearDirtyData()

        Session.Remove("StartNewChange")
        Session.Add("StartNewChange", "True")


        Response.Redirect("Change.aspx")

PROC_ERR:
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        ' Saved first because Response.Redirect ends the response, and nothing after it runs.
        SaveDirtyData()

        Response.Redirect("ChangePassword.aspx")

PROC_ERR:
    End Sub

    Private Sub ChangeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeProfile.Click
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        SaveDirtyData()

        Response.Redirect("ChangeProfile.aspx")

PROC_ERR:
    End Sub

    ''' <summary>
    ''' Keeps the two radio buttons exclusive. Unchecking one checks the other, and only the list
    ''' and label that match the checked button stay enabled. GroupApproval_CheckedChanged mirrors
    ''' this, so a change here needs the same change there.
    ''' </summary>
    Private Sub IndividualApprover_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IndividualApprover.CheckedChanged
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        If IndividualApprover.Checked = True Then
            GroupApproval.Checked = False
            ApprovalGroup.Enabled = False
            ApprovalGroupLabel.Enabled = False
            ApproverName.Enabled = True
            ApproverNameLabel.Enabled = True
        Else
            GroupApproval.Checked = True
            ApprovalGroup.Enabled = True
            ApprovalGroupLabel.Enabled = True
            ApproverName.Enabled = False
            ApproverNameLabel.Enabled = False
        End If

PROC_ERR:
    End Sub

    Private Sub GroupApproval_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupApproval.CheckedChanged
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        If GroupApproval.Checked = True Then
            IndividualApprover.Checked = False
            ApprovalGroup.Enabled = True
            ApprovalGroupLabel.Enabled = True
            ApproverName.Enabled = False
            ApproverNameLabel.Enabled = False
        Else
            IndividualApprover.Checked = True
            ApprovalGroup.Enabled = False
            ApprovalGroupLabel.Enabled = False
            ApproverName.Enabled = True
            ApproverNameLabel.Enabled = True
        End If

PROC_ERR:
    End Sub

    ''' <summary>
    ''' For non-admins, a status pick is refused unless the user is the individual approver or
    ''' belongs to the approval group, and a refused pick is put back to the original status. Any
    ''' pick that is not refused then enables the rejection reason only for the Rejected status.
    ''' </summary>
    Private Sub ApprovalStatus_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApprovalStatus.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        Dim MyApproverName As String
        Dim bizObject, result As Object

        If Session("IsAdmin") = False Then

            If IndividualApprover.Checked = True Then

                ' Both sides are upper-cased, so a login of "ab1" matches an approver listed as
                ' "AB1".
                MyApproverName = UCase(ApproverName.SelectedItem.Text)

                If MyApproverName <> UCase(Session("LoginID")) Then

                    '-----------------------
                    ApprovalStatus.SelectedIndex = 0
                    ' Index 0 is set first, then the index of the original status text. When that
                    ' text is not in the list, IndexOf gives -1.
                    ApprovalStatus.SelectedIndex = ApprovalStatus.Items.IndexOf(ApprovalStatus.Items.FindByText(CStr(Session("ChangeApprovalOriginalStatus"))))

                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You are not the Individual Approver, and hence cannot decide this Approval.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub

                End If
            End If

            If GroupApproval.Checked = True Then

                ' With no group selected or a blank group name, the membership check is skipped
                ' and the pick goes through.
                If Not IsNothing(ApprovalGroup.SelectedItem) Then

                    If Not Trim(ApprovalGroup.SelectedItem.Text) = "" Then

                        bizObject = CreateObject("EasyAccess.biz")
                        result = bizObject.CheckAgentInGroup(Session("LoginID"), ApprovalGroup.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
                        bizObject = Nothing

                        If (result = False) Then
                            '-----------------------
                            ApprovalStatus.SelectedIndex = 0
                            ApprovalStatus.SelectedIndex = ApprovalStatus.Items.IndexOf(ApprovalStatus.Items.FindByText(CStr(Session("ChangeApprovalOriginalStatus"))))
                            '-----------------------
                            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You are not in the Approval Group, and hence cannot decide this Approval.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                            Exit Sub
                        End If
                    End If

                End If
            End If

        End If

        ' The status text is compared with the localized label, so with Language "X" it is matched
        ' against the value stored under "X Rejected".
        If ApprovalStatus.SelectedItem.Text = Application.Item(Session("Language") & " Rejected") Then
            RejectionReason.Enabled = True
            RejectionReasonLabel.Enabled = True
        Else
            RejectionReason.Enabled = False
            RejectionReasonLabel.Enabled = False
        End If


PROC_ERR:
    End Sub

    ''' <summary>
    ''' Cancels the delete confirmation: the prompt text goes back to the localized Delete label and
    ''' all three buttons are disabled before the page reloads.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        Yes.Enabled = False
        No.Enabled = False
        DeleteApproval.Text = Application.Item(Session("Language") & " Delete")
        DeleteApproval.Enabled = False

        Response.Redirect("ChangeApprovals.aspx")

PROC_ERR:
    End Sub

    ''' <summary>
    ''' Has no Tracing guard, so errors here always surface.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click

        Response.Redirect("HelpConsole.aspx")

    End Sub

    Protected Sub ApproverName_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ApproverName.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

PROC_ERR:
    End Sub

    Protected Sub ApprovalGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ApprovalGroup.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        'Allow through only if he/she is the Change Approver
        If Session("IsChangeApprover") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You are not the Approver, and hence cannot modify this Approval.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

PROC_ERR:
    End Sub

    ''' <summary>
    ''' Uses the same save-then-redirect order as the other navigation clicks, here to
    ''' ChangeAttributes.aspx.
    ''' </summary>
    Protected Sub Attributes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Attributes.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        SaveDirtyData()

        Response.Redirect("ChangeAttributes.aspx")

PROC_ERR:
    End Sub
End Class
