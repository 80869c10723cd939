Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic.DateAndTime

Partial Class IncidentApprovals
    Inherits System.Web.UI.Page

'**Toolbar
'**



Private Sub Reject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    ' Event to Update the individual ApprovalRecord when the Approver clicks the "Reject" button.
    If Session("Tracing") = "False" Then On Error GoTo errorhandler
    ' Values holds the column assignments for EAUpdate in the same "Column = 'value'" form that
    ' Approve_Click uses.
    Dim Values(255), DetailsCollection, ReturnFromEAUpdate
    Dim Originator As String
    Dim ColumnName
    Dim NewDate As String
    Dim ds As DataSet
    Dim mycomponent
    '******* code added to display message and populate rejection reasons if none are avaiable
    If Trim(RejectionReason.SelectedItem.Text) = "" Then
        ' The message is sent as a client-side VBScript MsgBox block placed in ErrorMessage, and
        ' the handler returns before any update.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select a Rejection Reason.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Exit Sub
    End If

    ' Reasons are loaded only into an empty list. A blank item goes in first so index 0 stays
    ' empty, followed by every RejectionReason row for module 'Approval' in ascending id order, up
    ' to 9999 rows.
    If RejectionReason.Items.Count < 1 Then 'check to see if status values have already been added.
        RejectionReason.Items.Add(" ")
        mycomponent = CreateObject("BizClass.NET")
        ds = mycomponent.EAGet("RejectionReason", "RejectionReason", "EAModule='Approval'", 9999, "RejectionReasonID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        For Each DataRow1 As DataRow In ds.Tables(0).Rows
            RejectionReason.Items.Add(DataRow1.Item("RejectionReason").ToString)
        Next
        ds.Dispose()
        mycomponent = Nothing
    End If

    ActualApprover.Text = Session("LoginID")
    NewDate = ""
    Dim dtNow As Date = System.DateTime.Now
    ' This uses the same unpadded year-month-day hour:minute:second format as Approve_Click.
    NewDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
    Values(0) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
    Values(1) = "LastModifiedDate = '" & Trim(NewDate) & "'"
    Values(2) = "DecidedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
    Values(3) = "DecisionDate = '" & Trim(NewDate) & "'"
    ' The fifth assignment records the chosen reason text with its quotes doubled, so "can't" is
    ' stored through 'can''t'.
    Values(4) = "RejectionReason = '" & Replace(RejectionReason.SelectedItem.Text, "'", "''") & "'"

    Originator = Session("LoginID")
    ' As in Approve_Click, Val turns non-numeric DBID text into 0 in the filter.
    ColumnName = "ApprovalID = " & Val(DBID.Text)
    DetailsCollection = DBID.Text

    mycomponent = CreateObject("BizClass.NET")

    ' The return value is kept, but the code below runs whatever it holds.
    ReturnFromEAUpdate = mycomponent.EAUpdate(DetailsCollection, "Approval", ColumnName, Originator, Values, Session("LoginType"), Session("LoginID"), Session.SessionID)
    mycomponent = Nothing

    DecisionDate.Text = Trim(NewDate)
    ' The reason list is locked once the rejection is written. The Exit Sub keeps normal flow away
    ' from the error label.
    RejectionReason.Enabled = False
    Exit Sub
errorhandler:
End Sub


''' <summary>
''' Clears this page's saved form and record lock id, sets StartNewIncident to "True" and then opens
''' Incident.aspx.
''' </summary>
Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
    If Session("Tracing") = "False" Then On Error GoTo errorhandler

    'Clears data stored for Incidents page
    ClearDirtyData()
    ' The flag is removed and added again so the key holds the new value.
    Session.Remove("StartNewIncident")
    Session.Add("StartNewIncident", "True")

    'Redirect to a blank Incidents page
    Response.Redirect("Incident.aspx")

errorhandler:
End Sub


''' <summary>
''' The form is saved before the redirect so RestoreDirtyData can put the entries back when the user
''' returns.
''' </summary>
Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
    If Session("Tracing") = "False" Then On Error GoTo errorhandler

    'Saves data stored for Incidents page
    SaveDirtyData()

    'Redirect to ChangePassword page
    Response.Redirect("ChangePassword.aspx")

errorhandler:
End Sub


Private Sub ChangeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeProfile.Click
    If Session("Tracing") = "False" Then On Error GoTo errorhandler

    'Saves data stored for Incidents page
    SaveDirtyData()

    'Redirect to ChangeProfile page
    Response.Redirect("ChangeProfile.aspx")

errorhandler:
End Sub

''' <summary>
''' The two radio buttons are kept exclusive in code. Checking one unchecks the other and enables
''' only the matching dropdown and label. Clearing one checks the other.
''' </summary>
Private Sub IndividualApprover_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IndividualApprover.CheckedChanged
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
End Sub

''' <summary>
''' This mirrors IndividualApprover_CheckedChanged, so either button leaves the pair in the same
''' consistent state.
''' </summary>
Private Sub GroupApproval_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupApproval.CheckedChanged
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
End Sub

''' <summary>
''' A status change is allowed only for the assigned approver. When the check fails, the first list
''' item is selected and renamed to the status held in Session("IncidentApprovalOriginalStatus"),
''' and a message box is emitted.
''' </summary>
Private Sub ApprovalStatus_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApprovalStatus.SelectedIndexChanged
    If Session("Tracing") = "False" Then On Error GoTo errorhandler
    ' Event to enable/disable appropriate fields when the Status Value changes.
    Dim ds As DataSet
    Dim mycomponent
    '****** Following code for Individual Approver check
    If IndividualApprover.Checked = True Then
        ' The comparison ignores case, so "abc" and "ABC" count as the same login.
        If UCase(ApproverName.SelectedItem.Text) <> UCase(Session("LoginID")) Then
            ApprovalStatus.SelectedIndex = 0
            ApprovalStatus.SelectedItem.Text = Session("IncidentApprovalOriginalStatus")
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You are not the Individual Approver, and hence cannot decide this Approval.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
    End If

    '****** Following code for Group Approval check
    If GroupApproval.Checked = True Then
        ' When no group is selected, the membership check is skipped and the status change stands.
        If Not IsNothing(ApprovalGroup.SelectedItem) Then
            mycomponent = CreateObject("BizClass.NET")
            ' A row comes back only when the login id is a member of the group whose name matches
            ' the selected text. Quotes in both values are doubled.
            ds = mycomponent.EASelect("Select GroupMembers.AgentID From GroupMembers, Groups Where GroupMembers.AgentID='" & Replace(Session("LoginID"), "'", "''") & "' And Groups.GroupName = '" & Replace(ApprovalGroup.SelectedItem.Text, "'", "''") & "' And GroupMembers.GroupID = Groups.GroupID")
            If ds.Tables(0).Rows.Count = 0 Then
                ApprovalStatus.SelectedIndex = 0
                ApprovalStatus.SelectedItem.Text = Session("IncidentApprovalOriginalStatus")
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You are not in the Approval Group, and hence cannot decide this Approval.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            ds.Dispose()
            mycomponent = Nothing
        End If
    End If

    ' The reason list is enabled only when the selected text equals the caption stored under the
    ' key of Language plus " Rejected", for example "English Rejected".
    If ApprovalStatus.SelectedItem.Text = Application(Session("Language") & " Rejected") Then
        RejectionReason.Enabled = True
        RejectionReasonLabel.Enabled = True
    Else
        RejectionReason.Enabled = False
        RejectionReasonLabel.Enabled = False
    End If
    Exit Sub
errorhandler:

End Sub

''' <summary>
''' Cancels the two-step delete by restoring the Delete caption and button states, then reloads the
''' page.
''' </summary>
Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
    If Session("Tracing") = "False" Then On Error GoTo errorhandler
    Yes.Enabled = False
    No.Enabled = False
    DeleteApproval.Text = Application(Session("Language") & " Delete")
    DeleteApproval.Enabled = False
    Response.Redirect("IncidentApprovals.aspx")

errorhandler:
End Sub

#Region " Code for IncidentConsole, IncidentButton and HelpLink Toolbar Buttons "

''' <summary>
''' This redirect does not call SaveDirtyData, so unsaved entries are not stored before leaving.
''' </summary>
Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
    Response.Redirect("IncidentConsole.aspx")
End Sub

''' <summary>
''' This and the toolbar handlers below save the form first, so a return to this page can restore
''' it.
''' </summary>
Private Sub IncidentButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentButton.Click
    If Session("Tracing") = "False" Then On Error GoTo errorhandler

    'Saves data stored for this page
    SaveDirtyData()

    'Redirect to Incident Form page
    Response.Redirect("Incident.aspx")

errorhandler:
End Sub


Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
    If Session("Tracing") = "False" Then On Error GoTo errorhandler

    'Saves data stored for this page
    SaveDirtyData()

    'Redirect to Incident Impacted Areas page
    Response.Redirect("IncidentImpactedAreas.aspx")

errorhandler:
End Sub

Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
    If Session("Tracing") = "False" Then On Error GoTo errorhandler

    'Saves data stored for this page
    SaveDirtyData()

    'Redirect to Worklogs page
    Response.Redirect("Worklog.aspx")

errorhandler:
End Sub

Private Sub Resolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolution.Click
    If Session("Tracing") = "False" Then On Error GoTo errorhandler

    'Saves data stored for this page
    SaveDirtyData()

    'Redirect to Resolution page
    Response.Redirect("IncidentResolution.aspx")

errorhandler:
End Sub

Private Sub Attach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attach.Click
    If Session("Tracing") = "False" Then On Error GoTo errorhandler

    'Saves data stored for this page
    SaveDirtyData()

    'Redirect to Attachments Form page
    Response.Redirect("Attachments.aspx")

errorhandler:
End Sub


Private Sub IncidentAssociations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentAssociations.Click
    If Session("Tracing") = "False" Then On Error GoTo errorhandler

    'Saves data stored for this page
    SaveDirtyData()

    'Redirect to Incident Associations page
    Response.Redirect("IncidentAssociations.aspx")

errorhandler:
End Sub


Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
    If Session("Tracing") = "False" Then On Error GoTo errorhandler

    'Saves data stored for this page
    SaveDirtyData()

    'Redirect to the Audit page
    Response.Redirect("Audit.aspx")

errorhandler:
End Sub


''' <summary>
''' Like IncidentConsole_Click, this leaves without saving the form.
''' </summary>
Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
    'Redirect to Attributes page
    Response.Redirect("IncidentAttributes.aspx")
End Sub

''' <summary>
''' Reloads this page without saving, so RestoreDirtyData can only use entries stored earlier.
''' </summary>
Private Sub IncidentApprovalsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentApprovalsButton.Click
    Response.Redirect("IncidentApprovals.aspx")
End Sub

''' <summary>
''' The help page opens without the form being saved.
''' </summary>
Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
    'Redirect to Help page
    Response.Redirect("HelpConsole.aspx")
End Sub

#End Region

End Class
