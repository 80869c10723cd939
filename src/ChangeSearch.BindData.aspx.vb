Imports System.Web.Mail
Partial Class ChangeSearch
    Inherits System.Web.UI.Page

    Sub BindData()
        ' Errors are swallowed only while tracing is off; with tracing on they are raised so
        ' failures show up during diagnosis.
        If Session("Tracing") = "False" Then On Error GoTo ErrHandler
        Dim Cmd As String
        Dim ds As New DataSet
        Dim i As Integer
        Dim intX As Integer
        Dim intY As Integer
        Dim recordCount As Object
        Dim booFoundSort As Boolean
        Dim itemIndex As Integer
        Dim bizObject As Object
        Dim Col8 As System.Web.UI.WebControls.BoundColumn
        Dim Col7 As System.Web.UI.WebControls.BoundColumn
        Dim Col11 As System.Web.UI.WebControls.BoundColumn
        Dim Col1 As System.Web.UI.WebControls.BoundColumn
        Dim Col2 As System.Web.UI.WebControls.BoundColumn
        Dim Col3 As System.Web.UI.WebControls.BoundColumn
        Dim EditCol As System.Web.UI.WebControls.ButtonColumn
        Dim strItem As String
        Dim strSearchCriteria As String
        Dim varID As Object
        Dim MaxRows As Object
        ' With no saved criteria, the filter "1=2" matches no rows, so a first visit shows an
        ' empty grid; the check further down tells this case apart from a search that found
        ' nothing.
        If Not IsNothing(Session("gbl_ChangeSearchCriteriaString")) Then
            strSearchCriteria = Session("gbl_ChangeSearchCriteriaString")
        Else
            strSearchCriteria = "1=2"
        End If
        ' Each sort default is added only when missing, so a column and order chosen in
        ' SortResults survive later rebinds.
        If IsNothing(Session("ChangeSearchSortOrder")) Then
            Session.Add("ChangeSearchSortOrder", "Desc")
        End If
        If IsNothing(Session("ChangeSearchSortColumn")) Then
            Session.Add("ChangeSearchSortColumn", "ChangeID")
        End If
        If IsNothing(Session("ChangeSearchSortColumnNumber")) Then
            Session.Add("ChangeSearchSortColumnNumber", 0)
        End If
        MaxRows = Session("MaxRows")
        ' A non-admin agent without the Change "Global View" permission sees only change requests
        ' assigned to them, assigned to nobody, or assigned to a group they belong to. Single
        ' quotes in the login ID are doubled so that it stays inside its SQL string literals.
        If (Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent") And Session("IsAdmin") = False And CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Global View", "Change") = False Then 'Private view only
            strSearchCriteria = "(" & strSearchCriteria & ") and ((AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "') or ((AssignedToGroup = '' or AssignedToGroup is Null) and (AssignedTo = '' or AssignedTo is Null)) or (AssignedToGroup in (select GroupName from Groups where GroupID in (Select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))"
        End If
        ' Arguments passed to EAGet, in order: table, columns, filter, row limit taken from
        ' MaxRows, and the ORDER BY text built from the saved sort column and order. For example,
        ' "ChangeID Desc".
        bizObject = CreateObject("BizClass.NET") 'Calls class that processes stored procedures
        ds = bizObject.EAGet("Change", "*", "(" & strSearchCriteria & ") and ChangeID > 0", MaxRows, Session("ChangeSearchSortColumn") & " " & Session("ChangeSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' This counts only the rows returned, so it never exceeds the MaxRows limit passed to
        ' EAGet.
        recordCount = ds.Tables(0).Rows.Count

        ' Columns are cleared before the grid is rebuilt, because BindData runs again on every
        ' sort, page change and refresh; without this, the columns would pile up.
        DataGrid1.Columns.Clear()
        EditCol = New System.Web.UI.WebControls.ButtonColumn()
        ' Header texts are looked up in application state under the session language followed by
        ' the English label.
        EditCol.HeaderText = Application(Session("Language") & " ID")
        EditCol.DataTextField = "ChangeID"
        ' Sort expressions are the names SortResults compares against, so a change here must be
        ' matched there.
        EditCol.SortExpression = "ChangeID"
        ' DataGrid1_Click acts only on this command name.
        EditCol.CommandName = "ChangeID_Click"
        EditCol.ItemStyle.ForeColor = System.Drawing.Color.Blue()
        DataGrid1.Columns.Add(EditCol)
        Col1 = New System.Web.UI.WebControls.BoundColumn()
        Col1.HeaderText = Application(Session("Language") & " ContactID")
        Col1.DataField = "ContactID"
        Col1.SortExpression = "ContactID"

        DataGrid1.Columns.Add(Col1)
        Col2 = New System.Web.UI.WebControls.BoundColumn()
        Col2.HeaderText = Application(Session("Language") & " Phone")
        Col2.DataField = "Phone"
        Col2.SortExpression = "Phone"
        DataGrid1.Columns.Add(Col2)
        Col3 = New System.Web.UI.WebControls.BoundColumn()

        Col3.HeaderText = Application(Session("Language") & " Status")
        Col3.DataField = "Status"
        Col3.SortExpression = "Status"
        DataGrid1.Columns.Add(Col3)

        Col11 = New System.Web.UI.WebControls.BoundColumn()
        Col11.HeaderText = Application(Session("Language") & " Priority")
        Col11.DataField = "Priority"
        Col11.SortExpression = "Priority"
        DataGrid1.Columns.Add(Col11)

        Col7 = New System.Web.UI.WebControls.BoundColumn()
        Col7.HeaderText = Application(Session("Language") & " Assigned To Group")
        Col7.DataField = "AssignedToGroup"
        Col7.SortExpression = "AssignedToGroup"
        DataGrid1.Columns.Add(Col7)

        Col8 = New System.Web.UI.WebControls.BoundColumn()
        Col8.HeaderText = Application(Session("Language") & " Assigned To")
        Col8.DataField = "AssignedTo"
        Col8.SortExpression = "AssignedTo"
        DataGrid1.Columns.Add(Col8)


        ' Summary is given no sort expression, so its header cannot be clicked to sort.
        Dim Col9 As System.Web.UI.WebControls.BoundColumn
        Col9 = New System.Web.UI.WebControls.BoundColumn()
        Col9.HeaderText = Application(Session("Language") & " Summary")
        Col9.DataField = "Summary"
        DataGrid1.Columns.Add(Col9)
        DataGrid1.DataSource = ds.Tables(0)
        ' The page index saved by DataGrid1_Paged is restored before binding.
        If Not IsNothing(Session("ChangeSearchDatagridPage")) Then
            DataGrid1.CurrentPageIndex = Session("ChangeSearchDatagridPage")
        End If
        DataGrid1.DataBind()
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' "1=2" means no search has run yet, so the label stays blank instead of showing the
            ' "not found" message.
            If strSearchCriteria = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No Change Requests found that meet this criteria")
                NumFoundLabel.ForeColor = Drawing.Color.White()
            End If
        Else
            ' This produces text such as "Viewing Page 2 Of 5"; the index is zero-based, so 1 is
            ' added for display.
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Drawing.Color.White()
            DataGrid1.Visible = True
            ' The first row number assumes 20 rows per page. On page index 2, intX = 3*20-19 = 41,
            ' and with 20 items shown, intY = 41+20-1 = 60.
            intX = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            intY = intX + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & intX & "-" & intY & " " & Application(Session("Language") & " Of") & " " & recordCount
            NumFoundLabel.ForeColor = Drawing.Color.White()

        End If
        ' The grid items are already built by DataBind, so the data set can be released here.
        ds.Dispose()
        bizObject = Nothing
        ' This shades the column at the index stored by SortResults (0 by default). The index
        ' selects a position in DataGrid1.Columns, not a column name.
        DataGrid1.Columns(Session("ChangeSearchSortColumnNumber")).HeaderStyle.BackColor = Drawing.Color.Gainsboro()
        DataGrid1.Columns(Session("ChangeSearchSortColumnNumber")).ItemStyle.BackColor = Drawing.Color.Gainsboro()
        ' Cell positions follow the column order built above: 0 is the ID link, 3 is Status and 4
        ' is Priority.
        For itemIndex = 0 To (DataGrid1.Items.Count - 1) 'Turn High Priority change requests red
            If DataGrid1.Items(itemIndex).Cells(4).Text = "1" Then
                DataGrid1.Items(itemIndex).Cells(0).ForeColor = Drawing.Color.Red()
                DataGrid1.Items(itemIndex).Cells(4).ForeColor = Drawing.Color.Red()
                DataGrid1.Items(itemIndex).Cells(4).Font.Bold = True
            End If
            ' This check runs after the priority check, so a closed, cancelled or completed
            ' request drops the red and bold set for priority 1. Status text is compared with the
            ' localised value, not a fixed word.
            If DataGrid1.Items(itemIndex).Cells(3).Text = Application(Session("Language") & " Closed") Or DataGrid1.Items(itemIndex).Cells(3).Text = Application(Session("Language") & " Cancelled") Or DataGrid1.Items(itemIndex).Cells(3).Text = Application(Session("Language") & " Completed") Then
                DataGrid1.Items(itemIndex).ForeColor = Drawing.Color.DimGray()
                DataGrid1.Items(itemIndex).Cells(0).ForeColor = Drawing.Color.DimGray()
                DataGrid1.Items(itemIndex).Cells(4).ForeColor = Drawing.Color.DimGray()
                DataGrid1.Items(itemIndex).Cells(4).Font.Bold = False
            End If
            ' Only the row colour is set here, so cell colours set above for a priority 1 request
            ' stay on those cells.
            If DataGrid1.Items(itemIndex).Cells(3).Text = Application(Session("Language") & " Open") Or DataGrid1.Items(itemIndex).Cells(3).Text = Application(Session("Language") & " New") Then
                DataGrid1.Items(itemIndex).ForeColor = Drawing.Color.DarkGreen()
            End If
        Next
        Exit Sub
ErrHandler:
    End Sub
    ''' <summary>
    ''' The search controls are copied into session and several record keys are cleared;
    ''' DataGrid1_Click calls this just before opening a change. With tracing off, an empty
    ''' drop-down list raises an error at SelectedItem, and the keys after it are left unset.
    ''' </summary>
    Sub GoneOut()
        If Session("Tracing") = "False" Then On Error GoTo ErrHandler
        ' Each key is removed before it is added, so Add never meets an existing entry.
        Session.Remove("GoneOut")
        Session.Add("GoneOut", "True")
        Session.Remove("IncidentId")
        Session.Remove("Priority")
        Session.Add("Priority", Priority.SelectedItem.Text)
        Session.Remove("AssignedTo")
        Session.Add("AssignedTo", AssignedTo.SelectedItem.Text)
        Session.Remove("Company")
        Session.Remove("Contact")
        Session.Remove("AssignToGroup")
        Session.Remove("Status")
        Session.Remove("Sdate")
        Session.Add("Sdate", SDate.Text)
        Session.Remove("Edate")
        Session.Add("Edate", EDate.Text)
        Session.Remove("Advanced")
        Session.Add("Advanced", AdvancedSearchCriteria.Text)
        Session.Remove("SortBy")
        Session.Add("SortBy", SortBy.SelectedIndex)
        Session.Remove("SortOrder")
        Session.Add("SortOrder", SortOrder.SelectedIndex)
        Session.Remove("SaveSrch")
        Session.Add("SaveSrch", SaveSrchCheckBox.Checked)
        Session.Remove("PageNum")
        Session.Add("PageNum", DataGrid1.CurrentPageIndex)
        Exit Sub
ErrHandler:
        Exit Sub
    End Sub
    ''' <summary>
    ''' The session is abandoned before the redirect, so the login page starts with empty session
    ''' state.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrHandler

        Session.Abandon()
        Response.Redirect("Login.aspx")
        Exit Sub
ErrHandler:
        Exit Sub
    End Sub
    ''' <summary>
    ''' The login ID is looked up first among agents and then, if no agent row exists, among LDAP
    ''' logins. A missing row, a null agent status, or a status of "Logged Out" gives False; any
    ''' other status gives True.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrHandler
        Dim Conn As ADODB.Connection
        Dim Cmd As String
        Dim Rs As ADODB.Recordset
        Dim SafeLoginID As String
        SafeLoginID = Replace(Session("LoginID"), "'", "''")

        Dim bizObject As Object
        Dim i As Boolean
        Dim Y As Object
        bizObject = CreateObject("EasyAccess.biz") 'Calls class that processes stored procedures
        ' The row limit is 1, so at most one status row is read.
        Rs = bizObject.EAGet("Agents", "Status", "AgentID ='" & SafeLoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Rs.EOF Then 'If there is not an agent see if it is an ldap user.
            StillLoggedIn = False
            ' The agent recordset is closed before the same variable is reused for the LDAP query.
            Rs.Close()
            bizObject = Nothing

            bizObject = CreateObject("EasyAccess.biz") 'Calls class that processes stored procedures
            Rs = bizObject.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & SafeLoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Rs.EOF Then
                StillLoggedIn = False
            Else
                If Rs("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            Rs.MoveFirst()
            If IsDBNull(Rs("Status").Value) Then
                StillLoggedIn = False
            Else
                If Rs("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        Rs.Close()
        bizObject = Nothing

        Exit Function
' On an error the function returns whatever value was assigned before it, or False if none was.
ErrHandler:
        ' The recordset is closed only if it was created and is still open, so the handler itself
        ' does not raise a new error.
        If Not Rs Is Nothing Then
            If Rs.State = ADODB.ObjectStateEnum.adStateOpen Then Rs.Close()
        End If
        Exit Function
    End Function
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrHandler
        Response.Redirect("ChangePassword.aspx")
        Exit Sub
ErrHandler:
        Exit Sub
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrHandler
        ' SaveDirtyData is called before every navigation away from this page.
        SaveDirtyData()

        Response.Redirect("ChangeProfile.aspx")
        Exit Sub
ErrHandler:
        Exit Sub
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrHandler
        SaveDirtyData()
        ' The console page to return to is read from session rather than fixed here.
        Response.Redirect(Session("ConsolePage"))
        Exit Sub
ErrHandler:
        Exit Sub
    End Sub
    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Change.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrHandler
        SaveDirtyData()
        ' Change.aspx is opened directly, without a record ID being set in session here.
        Response.Redirect("Change.aspx")
        Exit Sub
ErrHandler:
        Exit Sub
    End Sub

    Private Sub SaveDirtyData()

    End Sub

    Private Sub Approvals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Approvals.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrHandler
        SaveDirtyData()

        ' The approvals page is opened after the same save step as the other navigation buttons.
        Response.Redirect("ChangeApprovals.aspx")
        Exit Sub
ErrHandler:
        Exit Sub
    End Sub

End Class
