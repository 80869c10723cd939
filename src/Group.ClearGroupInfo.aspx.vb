' The Group page's navigation buttons each redirect to a sibling page. A reset button blanks the
' group editing form and drops the group-related session keys. It also reloads the licensed module
' list through a late-bound business object and then returns to Groups.aspx. The delete button
' checks the selection, refuses the protected groups and then arms a Yes/No confirmation. In both
' larger handlers, errors are trapped only when the Tracing session value is "False".
Imports System.Data.SqlClient

Partial Public Class Group
    Inherits System.Web.UI.Page

    Private Sub Agents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Agents.aspx")
    End Sub

    Private Sub Categorizations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Categorizations.Click
        Response.Redirect("Categorization.aspx")
    End Sub

    Private Sub GroupAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupAssignments.Click
        Response.Redirect("GroupAssignments.aspx")
    End Sub

    Private Sub AgentAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgentAssignments.Click
        Response.Redirect("agentassignments.aspx")
    End Sub

    Private Sub Notifications_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Notifications.Click
        Response.Redirect("notifications.aspx")
    End Sub

    Private Sub Escalations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Escalations.Click
        Response.Redirect("escalations.aspx")
    End Sub

    Private Sub ServiceLevelAgreements_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("sla.aspx")
    End Sub

    Private Sub Auditing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Auditing.Click
        Response.Redirect("auditing.aspx")
    End Sub

    Private Sub ClearGroupInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearGroupInfo.Click
        ' When Tracing is exactly "False", any runtime error jumps to WrapItUp and the handler
        ' ends quietly; otherwise errors are raised normally.
        If Session("Tracing") = "False" Then On Error GoTo WrapItUp
        ' Sessions without a login are sent to the login page before any form state is touched.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx")

        SelectAgent.ClearSelection()
        dbid.Text = ""
        Submitter.Text = ""
        CreateDate.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedDate.Text = ""
        GroupStatus.SelectedItem.Text = " "
        GroupPermissions.Items.Clear()
        GroupMembers.Items.Clear()
        SelectModule.Items.Clear()
        SelectPermission.Items.Clear()
        GroupName.Text = ""
        GroupComments.Text = ""
        dbid.Text = ""
        SaveGroup.Text = "Save Group"
        GroupPermissions.Enabled = False
        GroupPermissionsLabel.Enabled = False
        GroupMembers.Enabled = False
        GroupMembersLabel.Enabled = False
        SelectModule.Enabled = False
        SelectModuleLabel.Enabled = False
        SelectPermission.Enabled = False
        SelectAgent.Enabled = False
        SelectAgentLabel.Enabled = False
        AddPermissiontoGroup.Enabled = False
        DeletePermissionfromGroup.Enabled = False
        AddAgenttoGroup.Enabled = False
        DeleteAgentFromGroup.Enabled = False
        DeleteGroup.Enabled = False
        PrintGroupInfo.Enabled = False
        GroupName.ReadOnly = False
        DeleteGroup.Enabled = False
        YesDeletePermission.Enabled = False
        NoDeletePermission.Enabled = False

        ' Removes the record-lock entry for the group so it does not carry over to the blank form.
        Session.Remove("RecordLockGroupName")

        ' SelectModule was emptied just above, so this condition always holds and the module list
        ' is rebuilt on every clear.
        If SelectModule.Items.Count < 1 Then
            Dim rs As New ADODB.Recordset

            ' The blank first entry gives the list an empty default choice ahead of the module
            ' names.
            SelectModule.Items.Add(" ")
            Dim ob
            ob = CreateObject("EasyAccess.biz")
            ' Only modules whose Status is 'Licensed' are requested, sorted ascending, and the
            ' session's login type, login ID and session ID are passed along.
            rs = ob.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' MoveFirst is skipped on an empty recordset, where ADO would raise an error; in that
            ' case the loop adds nothing and only the blank entry remains.
            If rs.EOF() = False Then rs.MoveFirst()
            Do Until rs.EOF() = True
                SelectModule.Items.Add(rs.Fields("EAModule").Value)
                rs.MoveNext()
            Loop
            rs.Close()
            ob = Nothing
        End If

        ' Paging goes back to the first page in both the session and the grid, so the reloaded
        ' list starts at page 0.
        Session.Remove("HighlightedGroupID")
        Session.Remove("GroupsPageIndex")
        Session.Add("GroupsPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        ' This restores the delete buttons to their first captions and disables every Yes/No pair,
        ' cancelling any pending confirmation; DeleteGroup ends up enabled even though it was
        ' disabled above.
        DeleteGroup.Text = "Delete Group"
        DeleteGroup.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        DeleteAgentFromGroup.Enabled = True
        DeleteAgentFromGroup.Text = "Remove LoginID from Group"
        Yesdeleteagent.Enabled = False
        Nodeleteagent.Enabled = False
        DeletePermissionfromGroup.Enabled = True
        DeletePermissionfromGroup.Text = "Delete Permission from Group"
        YesDeletePermission.Enabled = False
        NoDeletePermission.Enabled = False
        Session.Remove("GroupSearchCriteria")
        ' Session changes made above persist into the freshly requested Groups.aspx.
        Response.Redirect("Groups.aspx")
WrapItUp:
    End Sub

    Private Sub DeleteGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteGroup.Click
        If Session("Tracing") = "False" Then On Error GoTo WrapItUp

        ' An empty dbid means no group record is loaded on the form.
        If dbid.Text = "" Then
            ' The message is delivered as a client-side VBScript MsgBox written into the
            ' ErrorMessage label and titled from the session.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" Please select a Group to delete. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

            Exit Sub
        End If

        ' The protected groups are matched by exact, case-sensitive comparison with the
        ' highlighted group name kept in the session.
        If Session("HighlightedGroupName") = "Administrators" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You cannot delete the Administrators Group.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Session("HighlightedGroupName") = "Contacts" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" You cannot delete the Contacts Group. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Session("HighlightedGroupName") = "Agents" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You cannot delete the Agents Group. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The first click only arms the deletion: the button shows a prompt and is disabled, and
        ' the Yes and No buttons become clickable.
        DeleteGroup.Text = "Are you sure?"
        DeleteGroup.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
        DeleteGroup.Enabled = False
WrapItUp:
    End Sub

End Class
