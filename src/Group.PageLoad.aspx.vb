Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Group
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request. It turns away contacts, logged-out users and non-administrators, and
    ''' fills each drop-down only while it is empty. On the first request after a grid row was
    ''' clicked, it also loads that group's record, permissions, members and candidate agents.
    ''' Finally it restores the grid's page and highlighted row and rebinds the grid.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' With tracing off, any runtime error jumps to L0 at the end, so the rest of the load is
        ' skipped silently. With tracing on, errors propagate.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        ' Contact logins, plain or LDAP, are sent to the console page stored in the session
        ' instead of this administration page.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(CStr(Session("ConsolePage")))
        End If

        ' A stored locale of 0 is ignored. Any other value becomes the session locale, which
        ' governs how dates such as CreateDate are turned into text further down.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = CInt(Session("LCID"))
            End If
        End If

        ' The label carries the client-side MsgBox script, so it is emptied first and only a
        ' message set during this request is rendered.
        ErrorMessage.Text = ""

        ' The LoggedIn key is checked before StillLoggedIn, which reads LoginID and LoginType from
        ' the session to query the database.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        ' A non-administrator gets only the message. The method returns before any list is filled
        ' or the grid is bound.
        If Session("IsAdmin") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You must be an Administrator to view this page.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' This is a database check of the agent's stored Status, so a session that was logged out
        ' elsewhere is sent back to the login page.
        If Not StillLoggedIn() Then
            Response.Redirect("Login.aspx")
        End If

        Agent.ToolTip = "Click here to manage your Agents"
        Categorizations.ToolTip = "Click here to manage your Categorizations"
        GroupAssignments.ToolTip = "Click here to manage your Group Assignments"
        AgentAssignments.ToolTip = "Click here to manage your Agent Assignments"
        Notifications.ToolTip = "Click here to manage your Notifications"
        Escalations.ToolTip = "Click here to manage your Escalations"
        Auditing.ToolTip = "Click here to manage your Audit Fields"
        GroupName.ToolTip = "Please enter in your Group Name"
        GroupNameLabel.ToolTip = "Please enter in your Group Name"
        GroupStatus.ToolTip = "Please select the status of your Group"
        GroupStatusLabel.ToolTip = "Please select the status of your Group"
        GroupComments.ToolTip = "Please enter in your Comments"
        GroupCommentsLabel.ToolTip = "Please enter in your Comments"
        GroupPermissions.ToolTip = "This displays your current Group Permissions"
        GroupPermissionsLabel.ToolTip = "This displays your current Group Permissions"
        GroupMembers.ToolTip = "This displays your current Group Members"
        GroupMembersLabel.ToolTip = "This displays your current Group Members"
        SelectAgent.ToolTip = "Please select an Agent"
        SelectAgentLabel.ToolTip = "Please select an Agent"
        SelectModule.ToolTip = "Please select a Module"
        SelectModuleLabel.ToolTip = "Please select a Module"
        SelectPermission.ToolTip = "Please select a Permission Type"
        SaveGroup.ToolTip = "Click here to save your Group"
        ClearGroupInfo.ToolTip = "Click here to clear the Group Information"
        DeleteGroup.ToolTip = "Click here to delete your Group"
        AddAgenttoGroup.ToolTip = "Click here to add an Agent to the Group"
        DeleteAgentFromGroup.ToolTip = "Click here to delete an Agent from the Group"
        AddPermissiontoGroup.ToolTip = "Click here to add a Permission to the Group"
        DeletePermissionfromGroup.ToolTip = "Click here to delete a Permission from the Group"

        Dim strWhere As String
        Dim rcdSet As New ADODB.Recordset()
        Dim obj As Object
        Dim impCats As Object
        Dim oldselected As Object

        ' Agents come first, sorted by AgentID on the recordset itself, followed by a divider item
        ' and then the contacts. The single-space placeholder keeps the list unselected at the
        ' start.
        If SelectAgent.Items.Count < 1 Then
            SelectAgent.Items.Add(" ")
            obj = CreateObject("EasyAccess.biz")
            rcdSet = obj.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rcdSet.EOF Then
                rcdSet.Close()
                obj = Nothing
                Exit Sub
            End If
            rcdSet.Sort = "AgentID ASC"
            rcdSet.MoveFirst()
            While Not rcdSet.EOF
                SelectAgent.Items.Add(New ListItem(CStr(rcdSet.Fields("AgentID").Value), CStr(rcdSet.Fields("AgentID").Value)))
                rcdSet.MoveNext()
            End While
            rcdSet.Close()
            obj = Nothing

            'get list of contacts
            SelectAgent.Items.Add("*** Contacts *** ")
            ' The "1=1" criteria matches every contact, but at most 200 are fetched, ordered by
            ' ContactID.
            obj = CreateObject("EasyAccess.biz")
            rcdSet = obj.EAGet("Contact", "ContactID", "1=1", 200, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rcdSet.EOF Then
                rcdSet.Close()
                obj = Nothing
                GoTo NoContacts ' no contacts yet: go on filling the form
            End If
            rcdSet.MoveFirst()
            While Not rcdSet.EOF
                SelectAgent.Items.Add(New ListItem(CStr(rcdSet.Fields("ContactID").Value), CStr(rcdSet.Fields("ContactID").Value)))
                rcdSet.MoveNext()
            End While
            rcdSet.Close()
            obj = Nothing
NoContacts:
        End If

        ' The stored status is later written over the placeholder's text in Items(0), not
        ' selected. A group stored as "Active" therefore shows "Active", "Active", "Inactive".
        If GroupStatus.Items.Count < 1 Then
            GroupStatus.Items.Add(" ")
            GroupStatus.Items.Add("Active")
            GroupStatus.Items.Add("Inactive")
        End If

        If SelectModule.Items.Count < 1 Then
            SelectModule.Items.Add(" ")
            SelectModule.Items.Add("Incident")
            SelectModule.Items.Add("Change")
            SelectModule.Items.Add("Asset")
            SelectModule.Items.Add("Project")
            SelectModule.Items.Add("Contact")
            SelectModule.Items.Add("SLA")
            SelectModule.Items.Add("Requisition")
            SelectModule.Items.Add("Administration")
            SelectModule.Items.Add("Whiteboard")
        End If

        ' The permission types come from the database. Two fixed types are appended after them, so
        ' they always sit at the end of the list.
        If SelectPermission.Items.Count < 1 Then
            SelectPermission.Items.Add(" ")
            obj = CreateObject("EasyAccess.biz")
            rcdSet = obj.getPermissionTypes(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rcdSet.EOF Then
                rcdSet.Close()
                obj = Nothing
                Exit Sub
            End If
            rcdSet.MoveFirst()
            While Not rcdSet.EOF
                SelectPermission.Items.Add(New ListItem(CStr(rcdSet.Fields("PermissionType").Value), CStr(rcdSet.Fields("PermissionType").Value)))
                rcdSet.MoveNext()
            End While
            rcdSet.Close()
            obj = Nothing
            SelectPermission.Items.Add("Global View")
            SelectPermission.Items.Add("Force Common Request")
        End If

        ' The manager choices come from getGroupMembers called with the fixed argument 2. The same
        ' call is used further down with the loaded group's ID.
        If GroupManager.Items.Count < 1 Then
            GroupManager.Items.Add(" ")
            obj = CreateObject("EasyAccess.biz")
            rcdSet = obj.getGroupMembers(2, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' MoveFirst is skipped on an empty recordset because ADO raises an error when moving
            ' in one. The While loop then simply does not run.
            If Not rcdSet.EOF Then
                rcdSet.MoveFirst()
            End If
            While Not rcdSet.EOF
                GroupManager.Items.Add(New ListItem(CStr(rcdSet.Fields("AgentID").Value)))
                rcdSet.MoveNext()
            End While
            rcdSet.Close()
            obj = Nothing
        End If

        ' Only the placeholder is added here. The lead choices are the loaded group's members,
        ' appended further down.
        If GroupLead.Items.Count < 1 Then
            GroupLead.Items.Add(" ")
        End If

        ' DataGrid1_Click stores the clicked group's name under this key before redirecting, so
        ' its presence means a group was chosen in the grid.
        oldselected = Session("RecordLockGroupName")

        ' The record is loaded only on a first request and not on postbacks, so values a user has
        ' typed into the form are not overwritten by the stored ones.
        If Not oldselected Is Nothing And Page.IsPostBack = False Then
            If Session("Tracing") = "False" Then
                On Error GoTo L0
            Else
                ' With tracing on, this clears any active handler so errors while loading the
                ' record propagate.
                On Error GoTo 0
            End If
            ' Single quotes are doubled because the name sits inside a quoted SQL literal. "Bob's
            ' Team" gives GroupName = 'Bob''s Team'.
            strWhere = "GroupName = '" & Replace(CStr(oldselected), "'", "''") & "'"
            obj = CreateObject("EasyAccess.biz")
            rcdSet = obj.EAGet("Groups", "*", strWhere, 200, "GroupID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Only the first matching row is read. A null column leaves its control as it was.
            If Not rcdSet.EOF Then

                If Not IsDBNull(rcdSet.Fields("GroupName").Value) Then
                    GroupName.Text = rcdSet.Fields("GroupName").Value
                End If

                If Not IsDBNull(rcdSet.Fields("GroupComment").Value) Then
                    GroupComments.Text = rcdSet.Fields("GroupComment").Value
                End If

                If Not IsDBNull(rcdSet.Fields("GroupStatus").Value) Then
                    GroupStatus.Items(0).Text = rcdSet.Fields("GroupStatus").Value
                End If

                If Not IsDBNull(rcdSet.Fields("GroupID").Value) Then
                    ' dbid holds the GroupID. The permission handlers and the member queries below
                    ' read it back from this control.
                    dbid.Text = rcdSet.Fields("GroupID").Value
                End If

                If Not IsDBNull(rcdSet.Fields("Manager").Value) Then
                    ' Like the status, the stored manager and lead replace the placeholder's text
                    ' at index 0.
                    GroupManager.Items(0).Text = rcdSet.Fields("Manager").Value
                End If

                If Not IsDBNull(rcdSet.Fields("GroupLead").Value) Then
                    GroupLead.Items(0).Text = rcdSet.Fields("GroupLead").Value
                End If

                If Not IsDBNull(rcdSet.Fields("CreateDate").Value) Then
                    CreateDate.Text = rcdSet.Fields("CreateDate").Value
                End If

                If Not IsDBNull(rcdSet.Fields("Submitter").Value) Then
                    Submitter.Text = rcdSet.Fields("Submitter").Value
                End If

                If Not IsDBNull(rcdSet.Fields("LastModifiedBy").Value) Then
                    LastModifiedBy.Text = rcdSet.Fields("LastModifiedBy").Value
                End If

                If Not IsDBNull(rcdSet.Fields("LastModifiedDate").Value) Then
                    LastModifiedDate.Text = rcdSet.Fields("LastModifiedDate").Value
                End If


            End If
            rcdSet.Close()
            obj = Nothing

            GroupPermissions.ClearSelection()
            GroupPermissions.Items.Clear()
            ' impCats carries the GroupID into both the permission lookup and the member lookup.
            impCats = dbid.Text
            If GroupPermissions.Items.Count < 1 Then
                GroupPermissions.Items.Add(" ")
                obj = CreateObject("EasyAccess.biz")
                rcdSet = obj.getGroupPermissions(impCats, Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rcdSet.EOF Then
                    rcdSet.MoveFirst()
                End If
                While Not rcdSet.EOF
                    GroupPermissions.Items.Add(New ListItem(CStr(rcdSet.Fields("PermissionType").Value & " - " & rcdSet.Fields("EAModule").Value)))
                    rcdSet.MoveNext()
                End While
                rcdSet.Close()
                obj = Nothing
            End If

            If GroupMembers.Items.Count < 1 Then
                GroupMembers.Items.Add(" ")
                obj = CreateObject("EasyAccess.biz")
                rcdSet = obj.getGroupMembers(impCats, Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rcdSet.EOF Then
                    rcdSet.MoveFirst()
                End If
                While Not rcdSet.EOF
                    ' Each member goes into both lists, so only members of the loaded group can be
                    ' chosen as its lead.
                    GroupMembers.Items.Add(New ListItem(CStr(rcdSet.Fields("AgentID").Value)))
                    GroupLead.Items.Add(New ListItem(CStr(rcdSet.Fields("AgentID").Value)))
                    rcdSet.MoveNext()
                End While
                rcdSet.Close()
                obj = Nothing
            End If

            ' The picker is rebuilt to offer only agents and contacts that are not yet members.
            ' The GroupID is spliced unquoted into the subquery, so with ID 7 the criteria reads
            ' "AgentID Not In (Select AgentID from GroupMembers where GroupID = 7)".
            SelectAgent.Items.Clear()
            SelectAgent.Items.Add(" ")
            obj = CreateObject("EasyAccess.biz")
            rcdSet = obj.EAGet("Agents", "AgentID", " AgentID Not In (Select AgentID from GroupMembers where GroupID = " & dbid.Text & ")", 2048, " AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rcdSet.EOF Then
                rcdSet.Sort = "AgentID ASC"
                rcdSet.MoveFirst()
                While Not rcdSet.EOF
                    SelectAgent.Items.Add(New ListItem(CStr(rcdSet.Fields("AgentID").Value), CStr(rcdSet.Fields("AgentID").Value)))
                    rcdSet.MoveNext()
                End While
            End If
            rcdSet.Close()
            obj = Nothing

            'get list of contacts
            SelectAgent.Items.Add(" ")
            SelectAgent.Items.Add("*** Contacts ***")
            SelectAgent.Items.Add(" ")
            obj = CreateObject("EasyAccess.biz")
            ' Contacts are checked against the AgentID column of GroupMembers, so a contact added
            ' to a group is stored there under its ContactID.
            rcdSet = obj.EAGet("Contact", "ContactID", " ContactID Not In (Select AgentID as ContactID from GroupMembers where GroupID = " & dbid.Text & ")", 2048, " ContactID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rcdSet.EOF Then
                rcdSet.Sort = "ContactID ASC"
                rcdSet.MoveFirst()
                While Not rcdSet.EOF
                    SelectAgent.Items.Add(New ListItem(CStr(rcdSet.Fields("ContactID").Value), CStr(rcdSet.Fields("ContactID").Value)))
                    rcdSet.MoveNext()
                End While
            End If
            rcdSet.Close()
            obj = Nothing

            If GroupName.Text = "Contacts" Then
                If SelectAgent.Items.Count < 1 Then
                    obj = CreateObject("EasyAccess.biz")
                    rcdSet = obj.getGroupMembers(impCats, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not rcdSet.EOF Then
                        rcdSet.MoveFirst()
                    End If
                    While Not rcdSet.EOF
                        SelectAgent.Items.Add(New ListItem(CStr(rcdSet.Fields("AgentID").Value)))
                        rcdSet.MoveNext()
                    End While
                    rcdSet.Close()
                    obj = Nothing
                End If
            End If

            If SelectAgent.Items.Count < 1 Then
                obj = CreateObject("EasyAccess.biz")
                rcdSet = obj.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
                rcdSet.Sort = "AgentID ASC"
                If Not rcdSet.EOF Then
                    rcdSet.MoveFirst()
                End If
                While Not rcdSet.EOF
                    SelectAgent.Items.Add(New ListItem(CStr(rcdSet.Fields("AgentID").Value), CStr(rcdSet.Fields("AgentID").Value)))
                    rcdSet.MoveNext()
                End While
                rcdSet.Close()
                obj = Nothing
            End If

            ' These controls need a loaded group, since every add and delete action uses dbid.
            GroupMembers.Enabled = True
            GroupMembersLabel.Enabled = True
            GroupPermissions.Enabled = True
            GroupPermissionsLabel.Enabled = True
            SelectAgent.Enabled = True
            SelectAgentLabel.Enabled = True
            SelectModule.Enabled = True
            SelectModuleLabel.Enabled = True
            SelectPermission.Enabled = True
            AddPermissiontoGroup.Enabled = True
            DeletePermissionfromGroup.Enabled = True
            PrintGroupInfo.Enabled = True
            AddAgenttoGroup.Enabled = True
            DeleteAgentFromGroup.Enabled = True
            GroupManager.Enabled = True
            GroupManagerLabel.Enabled = True
            GroupLead.Enabled = True
            GroupLeadLabel.Enabled = True

            ' Both of these group names are protected: the name cannot be edited and the delete
            ' button is disabled.
            If GroupName.Text = "Administrators" Or GroupName.Text = "Contacts" Then
                GroupName.ReadOnly = True
                DeleteGroup.Enabled = False
            Else
                GroupName.ReadOnly = False
                DeleteGroup.Enabled = True
            End If

        End If

        ' The page stored by paging or by a row click is applied before BindData, so DataBind
        ' renders that page and not the first one.
        If Not IsNothing(Session("GroupsPageIndex")) Then
            Datagrid1.CurrentPageIndex = CInt(Session("GroupsPageIndex"))
        End If

        BindData()

        If Not IsNothing(Session("HighlightedGroupID")) Then
            ' HighlightedGroupID is a row index within the stored page, which is why it is applied
            ' only after the page index has been restored and the grid rebound.
            Datagrid1.SelectedIndex = CInt(Session("HighlightedGroupID"))
            Datagrid1.SelectedItem.BackColor = Drawing.Color.Gray
            Datagrid1.SelectedItem.ForeColor = Drawing.Color.White
            SaveGroup.Text = "Modify Group"
            PrintGroupInfo.Enabled = True
        End If

' L0 is the end of the method, so an error caught here leaves the page as far as it had been
' built.
L0:
    End Sub
End Class
