Public Class AgentLookup
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        Me.ID = "Group"
    End Sub


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When tracing is "False", any error jumps to ErrorTrap and the rest of the method is
        ' skipped silently. Otherwise errors are raised normally.
        If Session("Tracing") = "False" Then On Error GoTo ErrorTrap
        ' Contact logins are sent back to their console before any data is loaded.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then 'Prevent Contacts from accessing this page
            Response.Redirect(Session("ConsolePage"))
        End If

        ' The culture is only applied when a non-zero LCID was stored for this session.
        If (Not IsNothing(Session("LCID")) And Session("LCID") <> 0) Then Session.LCID = Session("LCID")
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        If Not StillLoggedIn() Then Response.Redirect("Login.aspx")
        ' The translated texts are set on the first load only. On postbacks they are kept through
        ' view state.
        If Session("Language") <> "English" And Not Page.IsPostBack Then Translate()
        Dim rs As New ADODB.Recordset

        ' The saved page index must be set before BindData so that the bind renders that page
        ' instead of the first one.
        If Not IsNothing(Session("AgentLookupDatagrid1PageIndex")) Then DataGrid1.CurrentPageIndex = Session("AgentLookupDatagrid1PageIndex")
        Call BindData()
        ' The highlight is applied after binding because SelectedItem only exists once the items
        ' are created. The stored value is a row position within the current page, not a record
        ' key.
        If Not IsNothing(Session("HighlightedGroupID")) Then
            DataGrid1.SelectedIndex = Session("HighlightedGroupID")
            DataGrid1.SelectedItem.BackColor = Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = Drawing.Color.White
        End If
        If Not IsNothing(Session("AgentLookupDatagrid2PageIndex")) Then Datagrid2.CurrentPageIndex = Session("AgentLookupDatagrid2PageIndex")
        Call BindData2()
        If Not IsNothing(Session("HighlightedAgentID")) Then
            Datagrid2.SelectedIndex = Session("HighlightedAgentID")
            Datagrid2.SelectedItem.BackColor = Drawing.Color.Gray
            Datagrid2.SelectedItem.ForeColor = Drawing.Color.White
        End If
ErrorTrap:
    End Sub
    Private Sub Translate()
        ' Application keys are the language name, a space, then the English text. For example,
        ' "Spanish" gives the key "Spanish Logout".
        MainConsole.Text = Application(Session("Language") & " Main Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        LinkButton2.Text = Application(Session("Language") & " My Open Incidents")
        LinkButton1.Text = Application(Session("Language") & " Priority 1 Incidents")
        Linkbutton3.Text = Application(Session("Language") & " Incident Console")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        StartNewIncident.Text = Application(Session("Language") & " Start New Incident")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        Logout.Text = Application(Session("Language") & " Logout")
        Label1.Text = Application(Session("Language") & " Agent Lookup")
        AssignAnalyst.Text = Application(Session("Language") & " Assign Agent to Incident")
    End Sub
    Private Sub Agents_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("Agents.aspx")
    End Sub
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex 'The new page we are requesting
        Session.Remove("AgentLookupDatagrid1PageIndex") 'This code keeps track of the page number if the user navigates away from this page and comes back.
        Session.Add("AgentLookupDatagrid1PageIndex", DataGrid1.CurrentPageIndex)
        ' The highlighted row is a position on the old page, so it is dropped when the page
        ' changes. Removing the group name also makes BindData2 exit on later loads until a group
        ' is picked again.
        Session.Remove("HighlightedGroupID")
        Session.Remove("HighlightedGroupName")
        Call BindData() 'Rebind to show the requested page
    End Sub

    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If e.CommandName = "GroupName_Click" Then
            Dim SelectedGroupName As String = DataGrid1.DataKeys(e.Item.ItemIndex)
            ' The agent highlight is cleared because the agent grid will list a different group's
            ' members.
            Session.Remove("HighlightedAgentID") 'These lines of code keep track of the group the user selects from the Datagrid and highlights it. Highlighting is how the user knows which Group they have selected.
            Session.Remove("AgentLookupDatagrid2PageIndex")
            Session.Remove("RecordLockAgentID")
            Session.Remove("HighlightedGroupName")
            Session.Add("HighlightedGroupName", SelectedGroupName)
            Session.Remove("HighlightedGroupID")
            Session.Add("HighlightedGroupID", e.Item.ItemIndex)
            Session.Remove("RecordLockGroupName") 'These lines of code are used to place a record lock on the Group that is currently being viewed.
            Session.Add("RecordLockGroupName", SelectedGroupName)
            Session.Remove("AgentLookupDatagrid1PageIndex") 'This code keeps track of the Datagrid 1 page number before reloading the page.
            Session.Add("AgentLookupDatagrid1PageIndex", DataGrid1.CurrentPageIndex)
            ' Redirecting to this same page rebuilds both grids from the session values just
            ' stored, so the new group's members are shown.
            Response.Redirect("AgentLookup.aspx")
        End If
        If e.CommandName = "AgentID_Click" Then
            Dim SelectedAgentName As String = Datagrid2.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedAgentID") 'These two lines of code keep track of the agent the user selects from the Datagrid and highlights it.
            Session.Add("HighlightedAgentID", e.Item.ItemIndex)
            Session.Remove("RecordLockAgentID") 'These lines of code are used to place a record lock on the agent that has been currently selected to be viewed.
            Session.Add("RecordLockAgentID", SelectedAgentName)
            Session.Remove("AgentLookupDatagrid2PageIndex") 'This code keeps track of the Datagrid 2 page number before reloading the page.
            Session.Add("AgentLookupDatagrid2PageIndex", Datagrid2.CurrentPageIndex)
            Response.Redirect("AgentLookup.aspx")
        End If
        If e.CommandName = "ManagerID_Click" Then
            Dim SelectedManagerName As String = Datagrid2.DataKeys(e.Item.ItemIndex)
            Session.Remove("RecordLockAgentID") 'These lines of code are used to place a record lock on the manager that has been selected to be viewed.
            ' Cells(5) is the hidden Manager bound column, counting Name 0, AgentID 1, PhoneNumber
            ' 2, Location 3, Status 4, hidden Manager 5 and the Manager button 6. Reordering the
            ' columns in BindData2 changes which value is stored here.
            Session.Add("RecordLockAgentID", e.Item.Cells(5).Text)
            Response.Redirect("Agents.aspx")
        End If
    End Sub
    Sub BindData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorTrap

        Dim ds As New DataSet
        Dim NumRows As Object
        Dim FirstRecord As Integer
        Dim LastRecord As Integer
        Dim BizObject As Object
        BizObject = CreateObject("BizClass.NET")

        ' Up to 99999 groups are fetched, sorted by name. The Contacts group is left out; with no
        ' wildcards, Like matches the exact name only.
        ds = BizObject.EAGet("Groups", "*", "GroupName Not Like 'Contacts'", 99999, "GroupName", Session("LoginType"), Session("LoginID"), Session.SessionID)
        NumRows = ds.Tables(0).Rows.Count

        ' Columns are rebuilt on every call, and BindData can run twice in one request (Page_Load,
        ' then DataGrid1_Paged). Without the clear, the GroupName column would appear twice.
        DataGrid1.Columns.Clear()

        ' CREATES A BUTTON COLUMN
        Dim column1 As New ButtonColumn
        column1.HeaderText = "GroupName"
        column1.DataTextField = "GroupName"
        column1.CommandName = "GroupName_Click"
        column1.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(column1)

        DataGrid1.DataSource = ds.Tables(0)
        DataGrid1.DataBind()
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False

            ' When the saved search criteria starts with "1=2", the not-found message is left
            ' blank.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = "No Groups found that meet this criteria"

                NumFoundLabel.ForeColor = System.Drawing.Color.Red
            End If
        Else
            PageLabel1.Text = "Please Select a Group:"
            PageLabel1.Visible = True
            DataGrid1.Visible = True
            ' This assumes 40 rows a page. Page index 2 gives record 81, and with 15 items shown,
            ' LastRecord is 95.
            FirstRecord = ((DataGrid1.CurrentPageIndex + 1) * 40) - 39
            LastRecord = FirstRecord + DataGrid1.Items.Count - 1
        End If

        ds.Dispose() 'Manual dispose, otherwise memory is not released until GC
        BizObject = Nothing 'Manual dispose, otherwise memory is not released until GC
ErrorTrap:
    End Sub
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorTrap
        ' The session is abandoned before the redirect, so the login page starts with no session
        ' values.
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorTrap:
    End Sub
    Function StillLoggedIn() As Boolean
        ' If an error is trapped here, the function returns its default of False, so Page_Load
        ' sends the user to Login.aspx.
        If Session("Tracing") = "False" Then On Error GoTo ErrorTrap
        Dim rs As ADODB.Recordset
        ' Single quotes are doubled because the ID is placed inside a quoted filter, e.g. ab'c
        ' becomes ab''c.
        Dim ThisLoginID As String = Replace(Session("LoginID"), "'", "''")
        Dim BizObject As Object

        BizObject = CreateObject("EasyAccess.Biz")
        rs = BizObject.EAGet("Agents", "Status", "AgentID ='" & ThisLoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' The agent is looked up in Agents first and then in LDAPLogin. Any status other than
        ' "Logged Out" counts as logged in, and a null status in Agents counts as logged out.
        If rs.EOF Then
            StillLoggedIn = False
            rs.Close()
            BizObject = Nothing
            BizObject = CreateObject("EasyAccess.biz")

            rs = BizObject.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & ThisLoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF Then
                StillLoggedIn = False
            ElseIf Not IsDBNull(rs.Fields("Status").Value) AndAlso rs.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        Else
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
        BizObject = Nothing
ErrorTrap:
    End Function
    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub
    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        On Error GoTo ErrorTrap
        Response.Redirect("ChangePassword.aspx")
ErrorTrap:
    End Sub
    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        ' Both redirect flags are set explicitly so a value left from an earlier visit does not
        ' change what Search.aspx shows. The stored search page is cleared so the list starts at
        ' the first page.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")
    End Sub
    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Response.Redirect("Search.aspx")
    End Sub
    Private Sub StartNewIncident_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub
    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub
    Private Sub Agent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Agent.Click
        Response.Redirect("Agents.aspx")
    End Sub
    Private Sub Datagrid2_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid2.PageIndexChanged
        Datagrid2.CurrentPageIndex = e.NewPageIndex 'The new page we are requesting
        Session.Remove("AgentLookupDatagrid2PageIndex") 'This code keeps track of the page number if the user navigates away from this page and comes back.
        Session.Add("AgentLookupDatagrid2PageIndex", Datagrid2.CurrentPageIndex)
        Session.Remove("HighlightedAgentID")
        Call BindData2() 'Rebind to show the requested page
    End Sub
    Public Sub Datagrid2_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If e.CommandName = "AgentID_Click" Then
            Dim SelectedAgentName As String = Datagrid2.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedAgentID") 'These two lines of code keep track of the agent the user selects from the Datagrid and highlights it.
            Session.Add("HighlightedAgentID", e.Item.ItemIndex) ' the row, as Page_Load reads it
            Session.Remove("RecordLockAgentID") 'These lines of code are used to place a record lock on the agent that has been currently selected to be viewed.
            Session.Add("RecordLockAgentID", SelectedAgentName)
            Session.Remove("AgentLookupDatagrid2PageIndex") 'This code keeps track of the Datagrid 2 page number before reloading the page.
            Session.Add("AgentLookupDatagrid2PageIndex", Datagrid2.CurrentPageIndex)
            Response.Redirect("AgentLookup.aspx")
        End If
    End Sub
    Sub BindData2()
        If Session("Tracing") = "False" Then On Error GoTo ErrorTrap

        Dim ds As New DataSet
        Dim NumRows As Object
        Dim FirstRecord As Integer
        Dim LastRecord As Integer
        Dim BizObject As Object

        ' With no group selected, the agent grid is left unbound and hidden messages are not
        ' changed.
        If IsNothing(Session("HighlightedGroupName")) Then Exit Sub

        BizObject = CreateObject("BizClass.NET")

        ' The group name is quoted the same way before it goes into the nested filter.
        ds = BizObject.EAGet("Agents", "*", "AgentID in (Select AgentID from GroupMembers where GroupID in (Select GroupID from Groups where GroupName = '" & Replace(Session("HighlightedGroupName"), "'", "''") & "'))", 99999, "AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
        NumRows = ds.Tables(0).Rows.Count

        ' Same reason as in BindData: clearing stops duplicate columns when Page_Load and
        ' Datagrid2_Paged both bind in one request.
        Datagrid2.Columns.Clear()
        Dim choice1 As New BoundColumn
        choice1.HeaderText = "Name"
        choice1.DataField = "Name"

        Datagrid2.Columns.Add(choice1)

        Dim choice2 As New ButtonColumn
        choice2.HeaderText = "AgentID"
        choice2.DataTextField = "AgentID"
        choice2.CommandName = "AgentID_Click"
        choice2.ItemStyle.ForeColor = System.Drawing.Color.Blue
        Datagrid2.Columns.Add(choice2)

        Dim choice4 As New BoundColumn
        choice4.HeaderText = "PhoneNumber"
        choice4.DataField = "PhoneNumber"
        Datagrid2.Columns.Add(choice4)

        Dim choice6 As New BoundColumn
        choice6.HeaderText = "Location"
        choice6.DataField = "Location"
        Datagrid2.Columns.Add(choice6)

        Dim choice5 As New BoundColumn
        choice5.HeaderText = "Status"
        choice5.DataField = "AgentStatus"
        Datagrid2.Columns.Add(choice5)

        Dim choice3 As New BoundColumn
        choice3.HeaderText = "Manager"
        choice3.DataField = "Manager"
        choice3.Visible = False
        Datagrid2.Columns.Add(choice3)
        Dim choice7 As New ButtonColumn
        choice7.HeaderText = "Manager"
        choice7.DataTextField = "Manager"
        choice7.Text = "Manager"
        choice7.CommandName = "ManagerID_Click"
        choice7.ItemStyle.ForeColor = System.Drawing.Color.Blue
        Datagrid2.Columns.Add(choice7)

        Datagrid2.DataSource = ds.Tables(0)
        Datagrid2.DataBind()
        If Datagrid2.Items.Count = 0 Then
            PageLabel2.Visible = False
            Datagrid2.Visible = False
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumfoundLabel2.Text = ""
            Else
                NumfoundLabel2.Text = "No Agents belong to this Group."
                NumfoundLabel2.ForeColor = System.Drawing.Color.White
            End If
        Else
            ' "+" is evaluated before "&", so index 0 of 3 pages reads "Viewing Page 1 of 3".
            PageLabel2.Text = "Viewing Page " & Datagrid2.CurrentPageIndex + 1 & " of " & Datagrid2.PageCount
            PageLabel2.Visible = True
            PageLabel2.ForeColor = System.Drawing.Color.White
            Datagrid2.Visible = True
            FirstRecord = ((Datagrid2.CurrentPageIndex + 1) * 40) - 39
            LastRecord = FirstRecord + Datagrid2.Items.Count - 1
            NumfoundLabel2.Text = "Displaying " & Session("RecordLockGroupName") & " Members."
            NumfoundLabel2.ForeColor = System.Drawing.Color.White
        End If

        ds.Dispose() 'Manual dispose, otherwise memory is not released until GC
        BizObject = Nothing 'Manual dispose, otherwise memory is not released until GC
ErrorTrap:
    End Sub
    Private Sub AssignAnalyst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignAnalyst.Click
        Session.Remove("IncidentAssignedTo")
        Session.Remove("IncidentAssignedToGroup")
        ' This passes the selected agent and group to the incident page. If none was selected,
        ' these session values are Nothing.
        Session.Add("IncidentAssignedTo", Session("RecordLockAgentID"))
        Session.Add("IncidentAssignedToGroup", Session("RecordLockGroupName"))
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub Linkbutton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton3.Click
        Response.Redirect("IncidentConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
