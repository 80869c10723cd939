' Runs the group-administration page: removing a permission from a group in two steps, a paged
' grid of groups, a login-status check and navigation links. DeletePermissionfromGroup_Click
' checks the selected "Type - Module" list entry and turns its own button into a confirmation
' prompt. YesDeletePermission_Click then deletes the permission and reloads the list, while
' NoDeletePermission_Click only restores the buttons. BindData fills DataGrid1 from a
' business-layer COM object, and grid clicks and page changes store the page index and highlighted
' row in session state for later requests. Messages reach the browser as VBScript MsgBox blocks
' whose text passes through VbsString.
Imports System.Drawing
Imports System.Web.UI.WebControls

Partial Class Group
    Inherits System.Web.UI.Page

#Region "Permisions from groups"
    ''' <summary>
    ''' First step of the delete: it checks the selection and that the group really has the
    ''' permission, then disables itself and enables the Yes/No buttons so the user must confirm.
    ''' </summary>
    Private Sub DeletePermissionfromGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeletePermissionfromGroup.Click

        ' The handler is installed only when tracing is off. With tracing on, runtime errors
        ' propagate instead of being swallowed by the empty label at the end.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandlerWithoutTrace
        End If

        ' While a confirmation is pending, the button's text is the prompt, so a repeated click
        ' does nothing.
        If DeletePermissionfromGroup.Text = "Are you Sure?" Then
            Exit Sub
        End If

        ' The list's first entry is a single space placeholder (added when the list is reloaded),
        ' so choosing it means nothing was picked.
        If GroupPermissions.SelectedItem.Text = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">" & "MsgBox ""Please select a Group Permission.  "", vbInformation, """ & VbsString(Session("MsgBoxTitle")) & """" & "</script>"
            Exit Sub
        End If


        Dim dbidx, permissiontype, permissionmodule As Object

        dbidx = dbid.Text
        ' Example "Read - Incidents": InStr finds " -" at position 5, Left keeps "Read " and Trim
        ' leaves "Read". Without a dash InStr returns 0 and the type becomes an empty string.
        permissiontype = Trim(Left$(GroupPermissions.SelectedItem.Text, InStr(GroupPermissions.SelectedItem.Text, " -")))  'Found the dash, strip out everything from the first dash then trim blankspaces
        ' Same example: length 16 minus dash position 5 minus 2 gives 9, so Right keeps
        ' "Incidents", the text after " - ".
        permissionmodule = Right$(GroupPermissions.SelectedItem.Text, Len(GroupPermissions.SelectedItem.Text) - InStr(GroupPermissions.SelectedItem.Text, " - ") - 2)  'trim out the type, dash, and 2 blank spaces then use the rest

        ' dbid holds the current group's id; an empty box means no group is loaded on the form.
        If IsNothing(dbidx) Or dbidx = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">" & "MsgBox ""Please select or create a Group before delete permissions from the Group. "", vbInformation, """ & VbsString(Session("MsgBoxTitle")) & """" & "</script>"
            Exit Sub
        End If

        If IsNothing(permissionmodule) Or permissionmodule = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">" & "MsgBox ""Please select a Module for this Permission. "", vbInformation, """ & VbsString(Session("MsgBoxTitle")) & """" & "</script>"
            Exit Sub
        End If

        If IsNothing(permissiontype) Or permissiontype = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">" & "MsgBox ""Please select a Permission type.  "", vbInformation, """ & VbsString(Session("MsgBoxTitle")) & """" & "</script>"
            Exit Sub
        End If

        'setup code to access the data-layer
        Dim objbiz = CreateObject("EasyAccess.biz")
        'setup temp variables to extract data
        Dim success
        ' The current session's login type, login id and session id go with every business-layer
        ' call, here and below.
        success = objbiz.checkGroupPermissionExists(dbidx, permissiontype, permissionmodule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        'CheckGroupPermissionExists returns "true" or "false" 
        'now see if the Permission is attached to the Group
        If success = False Then
            ' Clearing both selectors means a refused delete leaves no module or permission still
            ' chosen on the form.
            Me.SelectModule.ClearSelection()
            Me.SelectPermission.ClearSelection()
            ErrorMessage.Text = "<script language=""vbscript"">" & "MsgBox ""This Group does not have " & VbsString(permissiontype) & " permission. Please check the Group Permission list.  "", vbInformation, """ & VbsString(Session("MsgBoxTitle")) & """" & "</script>"
            Exit Sub
        End If

        DeletePermissionfromGroup.Text = "Are you Sure?"
        DeletePermissionfromGroup.Enabled = False
        YesDeletePermission.Enabled = True
        NoDeletePermission.Enabled = True

        Exit Sub
ErrorHandlerWithoutTrace:



    End Sub

    ''' <summary>
    ''' Second step: deletes the confirmed permission, rebuilds the permission list from the data
    ''' layer and puts the buttons back in their normal state.
    ''' </summary>
    Private Sub YesDeletePermission_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YesDeletePermission.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandlerWithoutTrace
        End If

        Dim rs As New ADODB.Recordset
        Dim args(3), dbidx, permissiontype, permissionmodule As Object

        'setup temp variables to extract data
        dbidx = dbid.Text
        ' Re-parses the selected entry the same way as the first step, so the selection must not
        ' have changed between the two clicks.
        permissiontype = Trim(Left(GroupPermissions.SelectedItem.Text, InStr(GroupPermissions.SelectedItem.Text, " -")))  'Found the dash, strip out everything from the first dash then trim blankspaces
        permissionmodule = Right(GroupPermissions.SelectedItem.Text, Len(GroupPermissions.SelectedItem.Text) - InStr(GroupPermissions.SelectedItem.Text, " - ") - 2)  'trim out the type, dash, and 2 blank spaces then use the rest

        'setup vars
        args(0) = dbidx
        ' The delete call takes the group id, type and module packed into one array, in that
        ' order.
        args(1) = permissiontype
        args(2) = permissionmodule
        'setup code to access the data-layer
        Dim objbiz As Object
        objbiz = CreateObject("EasyAccess.biz")
        'call stored procedure to delete permission from group
        Call objbiz.deleteGroupPermission(args, Session("LoginType"), Session("LoginID"), Session.SessionID)
        'put the data in the listbox
        Me.GroupPermissions.ClearSelection()
        ' The list was just emptied, so the count test below always passes and the list is always
        ' refilled.
        Me.GroupPermissions.Items.Clear()

        If Me.GroupPermissions.Items.Count < 1 Then
            ' Restores the blank placeholder as the first entry, which the first step treats as
            ' "nothing selected".
            Me.GroupPermissions.Items.Add(" ")  'have to add blank space
            objbiz = CreateObject("EasyAccess.biz")
            rs = objbiz.getGroupPermissions(dbidx, Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rs.EOF Then
                rs.MoveFirst()
                Do While Not rs.EOF     'Checks for EOF-end of file
                    ' Builds each entry as "Type - Module", the exact format the parsing in both
                    ' steps takes apart again.
                    Me.GroupPermissions.Items.Add(New ListItem(rs.Fields("PermissionType").Value & " - " & rs.Fields("EAModule").Value))  'this is what gets put in the drop down box so user can see
                    rs.MoveNext()   'move to next record
                Loop
            End If
            rs.Close()
            objbiz = Nothing
        End If

        Me.SelectModule.ClearSelection()
        Me.SelectPermission.ClearSelection()

        DeletePermissionfromGroup.Text = "Delete Permission From Group"
        DeletePermissionfromGroup.Enabled = True
        YesDeletePermission.Enabled = False
        NoDeletePermission.Enabled = False

        Exit Sub
ErrorHandlerWithoutTrace:
        ' Any failure after the handler is installed lands here. The user is told, and the buttons
        ' are reset so the form does not stay stuck in the confirmation state.
        ErrorMessage.Text = "<script language=""vbscript"">" & "MsgBox ""The permission could not be deleted from the Group.  "", vbInformation, """ & VbsString(Session("MsgBoxTitle")) & """" & "</script>"
        DeletePermissionfromGroup.Text = "Delete Permission From Group"
        DeletePermissionfromGroup.Enabled = True
        YesDeletePermission.Enabled = False
        NoDeletePermission.Enabled = False

    End Sub

    ''' <summary>
    ''' Cancels the confirmation by restoring the same button state the successful path ends with;
    ''' no data is touched.
    ''' </summary>
    Private Sub NoDeletePermission_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoDeletePermission.Click

        DeletePermissionfromGroup.Text = "Delete Permission From Group"
        DeletePermissionfromGroup.Enabled = True
        YesDeletePermission.Enabled = False
        NoDeletePermission.Enabled = False

    End Sub

#End Region

    ''' <summary>
    ''' Prepares text for use inside a double-quoted VBScript string literal. Quotes are doubled,
    ''' and "&lt;", CR and LF are moved out of the literal as Chr() concatenations. Example: x&lt;y
    ''' becomes x" &amp; Chr(60) &amp; "y, which inside the surrounding quotes reads "x" &amp;
    ''' Chr(60) &amp; "y". Keeping "&lt;" out of the literal means the message text cannot form a
    ''' tag such as the closing script tag.
    ''' </summary>
    Private Function VbsString(ByVal value As Object) As String
        Dim s As String = Convert.ToString(value)
        s = s.Replace("""", """""")
        s = s.Replace("<", """ & Chr(60) & """)
        s = s.Replace(vbCr, """ & Chr(13) & """)
        s = s.Replace(vbLf, """ & Chr(10) & """)
        Return s
    End Function

    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        ' The new page index is also saved in session state. The highlighted row is cleared
        ' because row indexes refer to positions on the page being left.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("GroupsPageIndex")
        Session.Add("GroupsPageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedGroupID")
        Session.Remove("HighlightedGroupName")
        BindData()

    End Sub

    ''' <summary>
    ''' Responds only to the GroupName button column's command. It records the clicked row's data
    ''' key as the highlighted and record-lock group name, and the row's position within the page as
    ''' HighlightedGroupID, then reloads Groups.aspx.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If e.CommandName = "GroupName_Click" Then
            Dim ID As String

            'move the GroupName from the datagrid to the form
            'grab the value from the datagrid for the given row
            ID = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedGroupName")
            Session.Add("HighlightedGroupName", ID)

            'highlight the selected link
            Session.Remove("HighlightedGroupID")
            Session.Add("HighlightedGroupID", e.Item.ItemIndex)
            Session.Remove("RecordLockGroupName")
            Session.Add("RecordLockGroupName", ID)

            Session.Remove("GroupsPageIndex")
            Session.Add("GroupsPageIndex", DataGrid1.CurrentPageIndex)

            ' Response.Redirect ends the current response here, so the session values must already
            ' be set.
            Response.Redirect("Groups.aspx")
            Exit Sub

        End If

    End Sub

    ''' <summary>
    ''' Reloads DataGrid1 from the stored search criteria and updates the page and count labels.
    ''' </summary>
    Sub BindData()

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandlerWithoutTrace
        End If

        Dim rs As New ADODB.Recordset
        Dim adapter As System.Data.OleDb.OleDbDataAdapter
        Dim dataset As DataSet

        Dim myDataGridColumn As System.Web.UI.WebControls.BoundColumn
        Dim myDataGridColumn1 As System.Web.UI.WebControls.BoundColumn
        Dim myDataGridColumn2 As System.Web.UI.WebControls.BoundColumn
        Dim myDataGridButtonColumn As System.Web.UI.WebControls.ButtonColumn

        Dim RecCount As Object
        Dim StartRec As Integer
        Dim EndRec As Integer

        'Null checks.  Get data from session variables if they exist
        If IsNothing(Session("GroupSearchCriteria")) Then
            ' "1=1" is true for every row, so with no saved criteria every group is listed.
            Session.Add("GroupSearchCriteria", "1=1")
        End If

        Dim objbiz = CreateObject("EasyAccess.biz")
        ' The session's search criteria string is passed into the query as is.
        rs = objbiz.EAGet("Groups", "*", Session("GroupSearchCriteria"), 99999, "GroupName", Session("LoginType"), Session("LoginID"), Session.SessionID)
        RecCount = rs.RecordCount

        adapter = New System.Data.OleDb.OleDbDataAdapter
        dataset = New DataSet
        ' The OleDb adapter copies the ADO recordset into a DataTable named "Results" so the grid
        ' can bind to it.
        adapter.Fill(dataset, rs, "Results")

        ' Columns are rebuilt on every bind, so clearing them first stops repeated binds from
        ' adding duplicate columns.
        DataGrid1.Columns.Clear()

        myDataGridButtonColumn = New System.Web.UI.WebControls.ButtonColumn
        myDataGridButtonColumn.HeaderText = "GroupName"
        myDataGridButtonColumn.DataTextField = "GroupName"
        ' This command name is the value DataGrid1_Click checks to tell a group-name click from
        ' other commands.
        myDataGridButtonColumn.CommandName = "GroupName_Click"
        myDataGridButtonColumn.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(myDataGridButtonColumn)

        myDataGridColumn = New System.Web.UI.WebControls.BoundColumn
        myDataGridColumn.HeaderText = "GroupComment"
        myDataGridColumn.DataField = "GroupComment"
        DataGrid1.Columns.Add(myDataGridColumn)

        myDataGridColumn2 = New System.Web.UI.WebControls.BoundColumn
        myDataGridColumn2.HeaderText = "GroupStatus"
        myDataGridColumn2.DataField = "GroupStatus"
        DataGrid1.Columns.Add(myDataGridColumn2)

        myDataGridColumn1 = New System.Web.UI.WebControls.BoundColumn
        myDataGridColumn1.HeaderText = "GroupID"
        myDataGridColumn1.DataField = "GroupID"
        DataGrid1.Columns.Add(myDataGridColumn1)

        DataGrid1.DataSource = dataset.Tables(0)
        DataGrid1.DataBind()

        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' A stored search string starting with "1=2" matches nothing, and in that case the
            ' "not found" text is suppressed.
            If (Left(Session("gbl_SearchCriteriaString"), 3)) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = "No Groups found that meet this criteria"
                NumFoundLabel.ForeColor = Color.White
            End If
        Else

            PageLabel1.Text = "Viewing Page " & DataGrid1.CurrentPageIndex + 1 & " of " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True

            ' Assumes 20 rows per page. Page index 2 gives 3*20-19 = 41, and with 7 rows on that
            ' page EndRec is 47, shown as "Displaying 41-47 of N".
            StartRec = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            EndRec = StartRec + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = "Displaying " & StartRec & "-" & EndRec & " of " & RecCount & " Groups Found"
            NumFoundLabel.ForeColor = Color.White

        End If
        adapter.Dispose()
        objbiz = Nothing

        Exit Sub
ErrorHandlerWithoutTrace:

    End Sub


    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandlerWithoutTrace
        End If
        ' The session is abandoned before redirecting, so the login page starts without the old
        ' session values.
        Session.Abandon()
        Response.Redirect("Login.aspx")
        Exit Sub
ErrorHandlerWithoutTrace:
    End Sub

    ''' <summary>
    ''' Looks up the login id as an agent first and, if no agent row exists, as an LDAP login. It
    ''' returns False when no row is found or the status is "Logged Out". A null status counts as
    ''' logged out for agents but as logged in for LDAP logins. If an error jumps to the handler
    ''' before any assignment, the Boolean result stays at its default of False.
    ''' </summary>
    Function StillLoggedIn() As Boolean

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandlerWithoutTrace
        End If

        Dim rs As ADODB.Recordset
        ' Doubling apostrophes keeps the id from ending the quoted literal in the filter strings
        ' below.
        Dim LoginID As String = Replace(Session("LoginID"), "'", "''")

        'Retrieves Agent record from database
        Dim objbiz = CreateObject("EasyAccess.biz")
        rs = objbiz.EAGet("Agents", "Status", "AgentID ='" & LoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        'if the agent exists then they will be found
        If rs.EOF Then

            'if the agent is not an Agent then check if the agent is a LDAP agent
            StillLoggedIn = False
            ' The agent recordset is closed here because rs is about to be replaced. The close at
            ' the end then applies to the LDAP recordset.
            rs.Close()
            objbiz = Nothing

            'Retrieves Agent record from database
            objbiz = CreateObject("EasyAccess.biz")
            rs = objbiz.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & LoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            'if the agent exists then they will be found
            If rs.EOF Then
                StillLoggedIn = False
            Else
                'if the user is found then this will get their Login Status
                If Not IsDBNull(rs.Fields("Status").Value) AndAlso rs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            'if the agent is found then this will get their Login Status
            rs.MoveFirst()
            If IsDBNull(rs.Fields("Status").Value) Then
                StillLoggedIn = False
            ElseIf rs.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        End If
        rs.Close()
        objbiz = Nothing


        Exit Function
ErrorHandlerWithoutTrace:

    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        ' Each navigation link sets a "True" flag in session state just before redirecting, for
        ' the target page to read.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect("Console.aspx")
    End Sub

    Private Sub Agent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Agent.Click
        Response.Redirect("Agents.aspx")
    End Sub

End Class
