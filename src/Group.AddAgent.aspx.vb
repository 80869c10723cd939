Imports ADODB
Imports System.Web.UI.WebControls

Partial Class Group
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles deleting the loaded group, adding an agent or contact to it, and starting or
    ''' cancelling the removal of a member. The loaded group is whatever ID sits in dbid.Text, and
    ''' an empty dbid means no group is loaded. Removal is a two-step confirm: the first click
    ''' changes the button caption to "Are you sure?" and enables a Yes/No pair, and the No handlers
    ''' put the buttons back. Yes_Click deletes the group, resets the form and redirects to
    ''' Groups.aspx. Every data call goes through a new EasyAccess.biz object and passes the
    ''' session's login type, login ID and session ID. Failures reach the user as a client-side
    ''' VBScript MsgBox written into ErrorMessage.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' The handler is set here whatever Tracing holds, so errors in this method always jump to
        ' ErrorHandler.
        On Error GoTo ErrorHandler
        Dim ErrorSource As String
        Dim recordset1 As New ADODB.Recordset
        If Session("LoggedIn") Is Nothing Then
            ' Response.Redirect ends the request by raising ThreadAbortException, which lands in
            ' ErrorHandler. The handler leaves out its message for that exception.
            Response.Redirect("Login.aspx")
        End If

        ' An empty dbid means no group is loaded, so there is nothing to delete.
        If dbid.Text = "" Or IsNothing(dbid.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select a Gropu to delete. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The string is converted for the numeric comparison, so group ID 1 is refused with the
        ' Administrator Group message.
        If dbid.Text = 1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You are not allowed to delete the Administrator Group. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Dim GroupIDToDelete As Integer
        ' Assigning the text to an Integer converts it. Text that is not numeric raises an error
        ' and shows the "could not be deleted" message.
        GroupIDToDelete = dbid.Text
        Dim bizObject As Object
        bizObject = CreateObject("EasyAccess.biz")
        bizObject.deleteGroup(GroupIDToDelete, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        SelectAgent.ClearSelection()
        ' This overwrites the text of the selected status item. It does not change which item is
        ' selected.
        GroupStatus.SelectedItem.Text = " "
        GroupPermissions.ClearSelection()
        GroupMembers.ClearSelection()
        SelectModule.ClearSelection()
        SelectPermission.ClearSelection()
        GroupLead.ClearSelection()
        GroupManager.ClearSelection()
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
        GroupName.ReadOnly = False

        DeleteGroup.Enabled = False

        PrintGroupInfo.Enabled = False
        Session.Remove("RecordLockGroupName")

        ' The module list is refilled only when it is empty, with a blank first entry so that no
        ' module is preselected.
        If SelectModule.Items.Count < 1 Then
            SelectModule.Items.Add(" ")

            Dim as2 As Object
            as2 = CreateObject("EasyAccess.biz")
            recordset1 = as2.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not recordset1.EOF Then
                recordset1.MoveFirst()
            End If

            Do Until recordset1.EOF
                SelectModule.Items.Add(recordset1.Fields("EAModule").Value)
                recordset1.MoveNext()
            Loop
            recordset1.Close()
            as2 = Nothing
        End If

        DeleteGroup.Text = "Delete Group"
        SaveGroup.Text = "Save Group"
        Yes.Enabled = False
        No.Enabled = False
        DeleteGroup.Enabled = False
        PrintGroupInfo.Enabled = False

        ' The paging is reset in both the session and the grid, so Groups.aspx opens on its first
        ' page with nothing highlighted.
        Session.Remove("HighlightedGroupID")
        Session.Remove("GroupsPageIndex")
        Session.Add("GroupsPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0

        Response.Redirect("Groups.aspx")
        Exit Sub

ErrorHandler:
        ' The ThreadAbortException raised by the redirect is not reported as a failed delete.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Group could not be deleted. "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        Exit Sub

    End Sub

    ''' <summary>
    ''' Cancels a pending group delete by restoring the caption and re-enabling DeleteGroup.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteGroup.Text = "Delete Group"
        Yes.Enabled = False
        No.Enabled = False
        DeleteGroup.Enabled = True
    End Sub

    Private Sub AddAgenttoGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAgenttoGroup.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        On Error GoTo ErrorHandler
        Dim ErrorSource As String
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx")
        End If

        Dim strSQL As String
        Dim groupID As Object
        Dim recordset1 As New ADODB.Recordset
        If dbid.Text = "" Or IsNothing(dbid.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please choose or create a group before assigning Agents to the Group. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The blank entries and the "*** Contacts ***" heading are separators in the list, not IDs
        ' that can be chosen.
        If IsNothing(SelectAgent.SelectedItem) OrElse SelectAgent.SelectedItem.Text = " " OrElse SelectAgent.SelectedItem.Text = "*** Contacts ***" Then

            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please choose an Agent.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        strSQL = SelectAgent.SelectedItem.Text
        Dim insRec(2) As Object
        ' Converting to Integer and back normalises the ID, so " 07" becomes "7". Text that is not
        ' numeric raises an error here.
        insRec(0) = CStr(CInt(dbid.Text))
        ' Single quotes are doubled before saving, so O'Neil is stored through the value O''Neil.
        ' Only the first two of the array's three slots are filled.
        insRec(1) = Replace(SelectAgent.SelectedItem.Text, "'", "''")

        Dim bizObject As Object
        Dim m_exists As Object
        bizObject = CreateObject("EasyAccess.biz")
        ' The duplicate check runs before the save, so an agent who is already a member is never
        ' inserted twice.
        m_exists = bizObject.checkAgentMemberExists(Replace(SelectAgent.SelectedItem.Text, "'", "''"), insRec(0), Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        If m_exists Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This Agent is already a member of the Group. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        bizObject = CreateObject("EasyAccess.biz")
        bizObject.saveGroupMember(insRec, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        groupID = insRec(0)
        GroupMembers.Items.Clear()
        ' GroupMembers was just cleared, so this branch always runs and rebuilds the member list
        ' after every add.
        If GroupMembers.Items.Count < 1 Then
            GroupMembers.Items.Add(" ")

            Dim as2 As Object
            as2 = CreateObject("EasyAccess.biz")
            recordset1 = as2.getGroupMembers(groupID, Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not recordset1.EOF Then
                recordset1.MoveFirst()
                Do Until recordset1.EOF
                    ' Each item is built from text alone, so its Value is the same AgentID.
                    GroupMembers.Items.Add(New ListItem(recordset1.Fields("AgentID").Value))
                    recordset1.MoveNext()
                Loop
            End If
            recordset1.Close()
            as2 = Nothing
        End If


        ' The picker is rebuilt so that it offers only IDs that are not yet members of this group.
        SelectAgent.ClearSelection()
        SelectAgent.Items.Clear()
        SelectAgent.Items.Add(" ")

        'Add Agent IDs in the table "Agents" to the Select Agent drop down list.
        Dim agentsBizObject As Object
        agentsBizObject = CreateObject("EasyAccess.biz")
        ' Val makes the group ID numeric inside the subquery, so "12" becomes 12 and text that is
        ' not numeric becomes 0.
        recordset1 = agentsBizObject.EAGet("Agents", "AgentID", " AgentID Not In (Select AgentID from GroupMembers where GroupID = " & Val(dbid.Text) & ")", 2048, " AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If recordset1.EOF Then
            recordset1.Close()
            agentsBizObject = Nothing
        Else
            ' The recordset is sorted ascending by AgentID before its rows are added.
            recordset1.Sort = "AgentID ASC"
            recordset1.MoveFirst()
            Do Until recordset1.EOF
                SelectAgent.Items.Add(New ListItem(recordset1.Fields("AgentID").Value, recordset1.Fields("AgentID").Value))
                recordset1.MoveNext()
            Loop
            recordset1.Close()
            agentsBizObject = Nothing
        End If

        ' Agents come first. A blank entry, the Contacts heading and another blank entry then
        ' separate them from the contacts listed below.
        SelectAgent.Items.Add(" ")
        SelectAgent.Items.Add("*** Contacts ***")
        SelectAgent.Items.Add(" ")

        'Add Agent IDs in the table "Contact" to the Select Agent drop down list.
        Dim contactsBizObject As Object
        contactsBizObject = CreateObject("EasyAccess.biz")
        ' Contacts are excluded by comparing ContactID with the AgentID column of GroupMembers,
        ' since both kinds of member are stored there.
        recordset1 = contactsBizObject.EAGet("Contact", "ContactID", " ContactID Not In (Select AgentID as ContactID from GroupMembers where GroupID = " & Val(dbid.Text) & ")", 2048, " ContactID", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not recordset1.EOF Then
            recordset1.Sort = "ContactID ASC"
            recordset1.MoveFirst()
            Do Until recordset1.EOF
                SelectAgent.Items.Add(New ListItem(recordset1.Fields("ContactID").Value, recordset1.Fields("ContactID").Value))
                recordset1.MoveNext()
            Loop
        End If
        ' The recordset is closed whether or not any contacts came back.
        recordset1.Close()
        contactsBizObject = Nothing
        Exit Sub

ErrorHandler:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Agent could not be added to the Group. "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        Exit Sub

    End Sub

    Private Sub DeleteAgentFromGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAgentFromGroup.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        On Error GoTo ErrorHandler
        Dim aGroupID, anAgentID As Object
        Dim recordset1 As New ADODB.Recordset
        Dim m_exists As Boolean

        If IsNothing(GroupMembers.SelectedItem) OrElse GroupMembers.SelectedItem.Text = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please choose an Agent to delete from the Group Members drop down list. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The group ID is normalised the same way as in AddAgenttoGroup_Click, so the existence
        ' check receives the same form.
        aGroupID = CStr(CInt(dbid.Text))
        anAgentID = Replace(GroupMembers.SelectedItem.Value, "'", "''")

        Dim checkAgentMemberExists As Object
        checkAgentMemberExists = CreateObject("EasyAccess.biz")
        m_exists = checkAgentMemberExists.checkAgentMemberExists(anAgentID, aGroupID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        checkAgentMemberExists = Nothing 'release the memory

        ' The Boolean is compared with the string "False". When the selected member is not found
        ' in the group, no confirmation is started.
        If m_exists = "False" Then
            SelectAgent.ClearSelection()
            Exit Sub
        End If

        ' This is only the first step: it disables this button and enables Yesdeleteagent and
        ' Nodeleteagent, and it removes nothing itself.
        DeleteAgentFromGroup.Text = "Are you sure?"
        Yesdeleteagent.Enabled = True
        DeleteAgentFromGroup.Enabled = False
        Nodeleteagent.Enabled = True

        Exit Sub

ErrorHandler:
        ' Any error here, including a dbid that is not numeric, shows this message instead of
        ' being raised.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Unable to check the selected Group Member. Please choose an Agent from the Group Members drop down list. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Exit Sub

    End Sub

    ''' <summary>
    ''' Cancels a pending member removal and restores the button caption.
    ''' </summary>
    Private Sub Nodeleteagent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Nodeleteagent.Click
        Yesdeleteagent.Enabled = False
        Nodeleteagent.Enabled = False
        DeleteAgentFromGroup.Enabled = True
        DeleteAgentFromGroup.Text = "Delete Agent From Group"
    End Sub

End Class
