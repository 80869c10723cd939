' Agent maintenance page code that handles the navigation buttons, clears the agent form, and
' starts agent deletion. Each navigation handler redirects to another admin page. The clear
' handler blanks every field, drops the agent-related session state and reloads Agents.aspx. The
' delete handler arms a confirmation step instead of deleting right away.
Partial Public Class Agents
    Inherits System.Web.UI.Page

    Private Sub Groups_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Groups.Click
        Response.Redirect("Groups.aspx")
    End Sub

    Private Sub GroupAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupAssignments.Click
        Response.Redirect("GroupAssignments.aspx")
    End Sub

    Private Sub Categorizations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Categorizations.Click
        Response.Redirect("Categorization.aspx")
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
    ''' <summary>
    ''' Unlike the other navigation handlers, this one has no Handles clause, so it runs only if it
    ''' is wired up elsewhere.
    ''' </summary>
    Private Sub ServiceLevelAgreements_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("sla.aspx")
    End Sub

    Private Sub Auditing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Auditing.Click
        Response.Redirect("auditing.aspx")
    End Sub

    Private Sub ClearAgentInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAgentInfo.Click
        ' Errors are trapped only when tracing is off. With tracing on, any failure propagates
        ' instead of jumping to Err.
        If Session("Tracing") = "False" Then
            On Error GoTo Err
        End If
        Availability.ClearSelection()
        ' Dropdowns are not emptied. Only the text of their first item is blanked. Here the
        ' selection then moves to index 1, not 0.
        Availability.Items(0).Text = ""
        Availability.SelectedIndex = 1
        NotificationMethod.ClearSelection()
        LoginID.Text = ""
        dbid.Text = ""
        AgentName.Text = ""
        CreateDate.Text = ""
        AgentEmail.Text = ""
        Phone.Text = ""
        Manager.Items(0).Text = ""
        Location.Text = ""
        ' The password is cleared through its rendered value attribute rather than through its
        ' Text property.
        Password.Attributes.Item("value") = ""
        NotificationMethod.Items(0).Text = " "
        ' The group and permission lists lose all their items. The other list controls keep their
        ' items.
        AgentGroupList.Items.Clear()
        AgentPermissions.Items.Clear()
        AssignmentCount.Text = ""
        dbid.Text = ""
        ' With no agent loaded, the delete and print buttons are disabled, and the save button
        ' reverts to its plain caption.
        DeleteAgent.Enabled = False
        PrintAgentInfo.Enabled = False
        SaveAgent.Text = "Save Agent"
        TempPassword.Text = ""
        CorporateEmail.Text = ""
        ACD.Text = ""
        PagerNumber.Text = ""
        CostCenter.Items(0).Text = " "
        FaxNumber.Text = ""
        MobileNumber.Text = ""
        MailStation.Text = ""
        AssignmentAvailability.Items(0).Text = " "
        VIP.Items(0).Text = " "
        ProfileStatus.Items(0).Text = ""
        WebAccess.Text = ""
        CorporateID.Text = ""
        NickName.Text = ""
        JobTitle.Text = ""
        LastName.Text = ""
        MiddleName.Text = ""
        FirstName.Text = ""
        HumanResourceManager.Items(0).Text = ""
        BackupAgentID.Items(0).Text = ""
        DefaultConsole.Items(0).Text = ""
        DefaultGroup.Items(0).Text = ""
        DefaultLanguage.Items(0).Text = ""
        DefaultLanguage.SelectedIndex = 0
        StartDate.Text = ""
        Workstation.Text = ""
        Country.Items(0).Text = ""
        Zip.Text = ""
        State.Items(0).Text = ""
        City.Text = ""
        Address.Text = ""
        Title.Text = ""
        SLA.Items(0).Text = ""
        Department.Items(0).Text = ""
        Organization.Items(0).Text = ""
        SiteDropDown.Items(0).Text = ""
        BusinessUnit.Items(0).Text = ""
        Company.Items(0).Text = ""
        Submitter.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedDate.Text = ""
        CreateDate.Text = ""
        ' Drops the highlighted-agent and record-lock keys, so the reloaded page carries no
        ' reference to the cleared agent.
        Session.Remove("HighlightedAgentID")
        Session.Remove("RecordLockAgentID")
        'Ensures user is returned to first page in search results datagrid
        Session.Remove("AgentsPageIndex")
        Session.Add("AgentsPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("AgentSearchCriteria")
        Response.Redirect("Agents.aspx")
' Trapped errors land here and skip any remaining clearing steps and the redirect.
Err:
    End Sub 'ClearAgentInfo_Click

    Private Sub DeleteAgent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAgent.Click
        ' An empty dbid means no agent is loaded. The warning is sent as a client-side VBScript
        ' MsgBox injected into the ErrorMessage label, titled from session.
        If dbid.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select an Agent to delete.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            ' First click of a two-step delete: the button becomes a prompt, Yes and No are
            ' enabled, and the button is disabled so it cannot be pressed again before an answer.
            DeleteAgent.Text = "Are you sure?"
            Yes.Enabled = True
            No.Enabled = True
            DeleteAgent.Enabled = False
        End If
    End Sub 'DeleteAgent_Click

End Class
