' Handles two button clicks on a group-management page: removing a selected member from the group,
' and adding a module permission to the group. Both handlers read the group ID from the dbid text
' box and create a late-bound business COM object. Every call to that object passes the session's
' LoginType, LoginID and SessionID. The ADODB recordsets it returns are copied into the page's
' list controls. When Session("Tracing") is "False", errors jump to a handler that writes a
' client-side VBScript MsgBox into the ErrorMessage control.
Option Strict Off
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.EventArgs

Partial Public Class Group
    Inherits System.Web.UI.Page


#Region "Page Events"

    ''' <summary>
    ''' Removes the agent selected in GroupMembers and then rebuilds GroupMembers. SelectAgent is
    ''' rebuilt as a blank, the agents not in the group, a blank, a header line, a blank, and then
    ''' the contacts not in the group. The Yes/No pair is then disabled and DeleteAgentFromGroup is
    ''' restored.
    ''' </summary>
    Private Sub Yesdeleteagent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yesdeleteagent.Click

        ' For any other Tracing value no handler is installed, so runtime errors surface as
        ' ordinary exceptions instead of the message box.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler    'Invoke Error Handler only when Debug turned off
        End If

        ' Object(2) gives three slots, 0 to 2; only 0 and 1 are filled, so memberArgs(2) is passed as
        ' Nothing.
        Dim memberArgs As Object() = New Object(2) {}
        Dim RS As New ADODB.Recordset
        Dim gid As Object
        Dim AgentID As Object
        Dim obj

        gid = dbid.Text
        ' Single quotes are doubled before the value is passed on, so O'Neil becomes O''Neil.
        AgentID = Replace(GroupMembers.SelectedItem.Value, "'", "''")

        memberArgs(0) = gid
        memberArgs(1) = AgentID

        obj = CreateObject("EasyAccess.biz")
        obj.deleteGroupMember(memberArgs, Session("LoginType"), Session("LoginID"), Session.SessionID)

        'Reload the GroupMembers List still.

        GroupMembers.Items.Clear()
        ' Items was cleared just above, so the count is 0 and this block runs on every click, with
        ' a blank as the first entry.
        If GroupMembers.Items.Count < 1 Then
            GroupMembers.Items.Add(" ")
            obj = CreateObject("EasyAccess.biz")
            RS = obj.getGroupMembers(gid, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' When no members remain, EOF is already true, the loop is skipped, and the list holds
            ' only the blank.
            If Not RS.EOF Then RS.MoveFirst()
            Do Until RS.EOF
                GroupMembers.Items.Add(New ListItem(RS.Fields("AgentID").Value))
                RS.MoveNext()
            Loop
            RS.Close()
            obj = Nothing
        End If

        'Reload Select an Agent to Add into this group - DropDown list still.
        SelectAgent.ClearSelection()

        ' ClearSelection keeps the items, so both branches below add entries only when SelectAgent
        ' is already empty.
        If GroupName.Text = "Contacts" Then
            If SelectAgent.Items.Count < 1 Then
                SelectAgent.Items.Add(" ")
                obj = CreateObject("EasyAccess.biz")
                RS = obj.getGroupMembers(gid, Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not RS.EOF Then RS.MoveFirst()
                Do Until RS.EOF
                    SelectAgent.Items.Add(New ListItem(RS.Fields("AgentID").Value))
                    RS.MoveNext()
                Loop
                RS.Close()
                obj = Nothing
            End If
        End If

        If Not GroupName.Text = "Contacts" Then
            If SelectAgent.Items.Count < 1 Then
                SelectAgent.Items.Add(" ")
                obj = CreateObject("EasyAccess.biz")
                RS = obj.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
                RS.Sort = "AgentID ASC"
                If Not RS.EOF Then RS.MoveFirst()
                Do Until RS.EOF
                    SelectAgent.Items.Add(New ListItem(RS.Fields("Name").Value, RS.Fields("AgentID").Value))
                    RS.MoveNext()
                Loop
            End If
        End If
        ' Whatever the two branches above added is discarded here, and the list is rebuilt from
        ' the two EAGet queries below.
        SelectAgent.ClearSelection()
        SelectAgent.Items.Clear()
        SelectAgent.Items.Add(" ")

        'New Method to make Add Agent List so the Contacts would show up after we delete third agent.

        obj = CreateObject("EasyAccess.biz")
        ' Val turns the dbid text into a number for the subquery. For example, "12" and "12abc"
        ' both give 12, and an empty box gives 0.
        RS = obj.EAGet(
            "Agents",
            "AgentID",
            " AgentID Not In (Select AgentID from GroupMembers where GroupID = " & Val(dbid.Text) & ")",
            2048, " AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' With no agent left to add, the agent rows are skipped and the contacts are still listed.
        If Not RS.EOF Then
            ' The sort is applied to the returned recordset before it is walked. Both the text and
            ' the value of each item are the AgentID, not the Name shown in the getAgentList
            ' branch.
            RS.Sort = "AgentID ASC"
            RS.MoveFirst()
            Do Until RS.EOF
                SelectAgent.Items.Add(New ListItem(RS.Fields("AgentID").Value, RS.Fields("AgentID").Value))
                RS.MoveNext()
            Loop
        End If
        ' Close runs whether or not any rows were returned.
        RS.Close()
        obj = Nothing
        'add an Empty Line between Agents and Contacts
        SelectAgent.Items.Add(" ")
        'add a Header for the Contacts that follow.
        SelectAgent.Items.Add("*** Contacts ***")
        SelectAgent.Items.Add(" ")

        'add the Contacts as well.
        obj = CreateObject("EasyAccess.biz")
        ' The subquery aliases AgentID as ContactID, so contacts already stored in GroupMembers'
        ' AgentID column are left out.
        RS = obj.EAGet(
            "Contact",
            "ContactID",
            " ContactID Not In (Select AgentID as ContactID from GroupMembers where GroupID = " & Val(dbid.Text) & ")",
            2048, " ContactID", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not RS.EOF Then
            RS.Sort = "ContactID ASC"
            RS.MoveFirst()
            Do Until RS.EOF
                SelectAgent.Items.Add(New ListItem(RS.Fields("ContactID").Value, RS.Fields("ContactID").Value))
                RS.MoveNext()
            Loop
        End If
        RS.Close()
        obj = Nothing
        'disable the "Yes" button so it won't be clicked more than once.
        Yesdeleteagent.Enabled = False

        ' Restoring DeleteAgentFromGroup with its label lets the user start another removal.
        Nodeleteagent.Enabled = False
        DeleteAgentFromGroup.Text = "Delete Agent from Group"
        DeleteAgentFromGroup.Enabled = True

        ' Exit Sub keeps the success path from falling into ErrorHandler.
        Exit Sub

ErrorHandler:
        ' The script goes into ErrorMessage's text and runs in the browser, with its title taken
        ' from Session("MsgBoxTitle").
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""There was an error adding the permission to this Group.  You Do not have Access to perform this Function."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

        Exit Sub
    End Sub

    ''' <summary>
    ''' Checks that a group, a module and a permission type are chosen and that the pair is not
    ''' already on the group. It then saves the permission, clears both selections and reloads
    ''' GroupPermissions.
    ''' </summary>
    Private Sub AddPermissiontoGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPermissiontoGroup.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler    'Invoke Error Handler only when Debug turned off
        End If

        ' Object(3) gives four slots, 0 to 3; only 0 to 2 are filled, so permissionArgs(3) is
        ' passed as Nothing.
        Dim permissionArgs As Object() = New Object(3) {}
        Dim RS As New ADODB.Recordset
        Dim obj As Object
        Dim gid As Object
        Dim Permission As Object
        Dim Permissions As Object
        Dim Module_ID As Object

        gid = dbid.Text
        ' The display Text of the selected item is used, not its Value.
        Permission = SelectPermission.SelectedItem.Text
        Module_ID = SelectModule.SelectedItem.Text

        'check if no group Selected.
        If IsNothing(gid) Or gid = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please choose or create a group before adding permissions to the Group.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'check if no module Selected
        If IsNothing(Module_ID) Or Module_ID = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please choose a Module for this permission. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'check if no permission Selected
        If IsNothing(Permission) Or Permission = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please choose a Permisstion Type. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        obj = CreateObject("EasyAccess.biz")
        Permissions = obj.checkGroupPermissionExists(gid, Permission, Module_ID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing
        ' The duplicate check is a separate round-trip made before saveGroupPermission.
        If Permissions = True Then
            'Group Permission already exists
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This Module Permission Type already exists for this Group.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'build the array to pass to saveGroupPermission.
        permissionArgs(0) = gid
        permissionArgs(1) = Permission
        permissionArgs(2) = Module_ID

        obj = CreateObject("EasyAccess.biz")
        obj.saveGroupPermission(permissionArgs, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing

        'clear the SelectPermission and SelectModule Lists so you don't get duplicates Added into the List again.
        SelectModule.ClearSelection()
        SelectPermission.ClearSelection()

        'load the permissions list.

        GroupPermissions.Items.Clear()
        If GroupPermissions.Items.Count < 1 Then
            GroupPermissions.Items.Add(" ")
            obj = CreateObject("EasyAccess.biz")
            RS = obj.getGroupPermissions(gid, Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RS.EOF Then RS.MoveFirst()
            Do Until RS.EOF
                ' Each item shows the type, then the module, so "Read" and "Reports" appear as
                ' "Read - Reports".
                GroupPermissions.Items.Add(New ListItem(RS.Fields("PermissionType").Value & " - " & RS.Fields("EAModule").Value))
                RS.MoveNext()
            Loop
            RS.Close()
            obj = Nothing
        End If

        ' Exit Sub skips ErrorHandler on success.
        Exit Sub

ErrorHandler:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""There was an error adding the permission to this Group.  You Do not have Access to perform this Function."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

        Exit Sub
    End Sub

#End Region

End Class
