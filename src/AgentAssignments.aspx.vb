Option Strict Off
Option Explicit On
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic


''' <summary>
''' Provides an administrator page for agent assignment rules: a paged grid lists every rule, and a
''' form creates, edits or deletes one. Page_Load first checks the session: contact logins,
''' timeouts, the admin flag and StillLoggedIn. On a first load it fills the dropdowns, and if the
''' session holds a record ID picked in the grid, it loads that record into the form. Grid
''' selection, paging, clearing and deleting end in a redirect, so session keys carry the chosen
''' record ID, the highlighted row position and the grid page into the next GET. Data access goes
''' through late-bound business objects created by ProgID, and the dbid text box decides whether a
''' save inserts or updates. Most handlers trap errors only when the session's Tracing value is
''' "False"; otherwise errors propagate.
''' </summary>
Public Class AgentAssignment
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Key of the record shown in the form. Empty means a new record: SaveAgentAssignment then
    ''' inserts instead of updating, and DeleteAgentAssignment_Click refuses to start a delete.
    ''' </summary>
    Protected WithEvents dbid As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AssignmentCriteriaLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents UnAssignmentCriteriaLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AssignmentCriteria As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents UnAssignmentCriteria As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AssignmentTypeLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AssignmentType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssignIfNotLoggedInLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AssignIfNotLoggedIn As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssignToGroupLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds either active group names or agent IDs, depending on AssignmentType. Item 0 is a blank
    ''' placeholder that the save validation rejects.
    ''' </summary>
    Protected WithEvents AssignToGroup As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssignmentIDLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AssignmentID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents EnabledLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Enabled As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents ClearAgentAssignmentInfo As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SaveAgentAssignment As Global.System.Web.UI.WebControls.Button
    Protected WithEvents DeleteAgentAssignment As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AgentAssignmentsHelp As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Yes and No are the second step of the delete confirmation and are enabled only while
    ''' DeleteAgentAssignment shows "Are you sure?".
    ''' </summary>
    Protected WithEvents Yes As Global.System.Web.UI.WebControls.Button
    Protected WithEvents No As Global.System.Web.UI.WebControls.Button
    Protected WithEvents About As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Auditing As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Escalations As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Notifications As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AgentAssignments As Global.System.Web.UI.WebControls.Button
    Protected WithEvents GroupAssignments As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Categorizations As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Groups As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Agent As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AdministratorConsole As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Module the rule applies to; its text is also passed to CheckCriteria so the criteria are
    ''' validated against that module.
    ''' </summary>
    Protected WithEvents EAModule As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Receives raw client-side VBScript that pops up a message box, rather than plain text.
    ''' </summary>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton

    ''' <summary>
    ''' Runs InitializeComponent during Init, which only sets the page's ID.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    'The following procedure is required by the Web Form Designer Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ID = "AgentAssignment"
    End Sub

    ''' <summary>
    ''' Every request passes through here, first the session and permission checks, then form
    ''' population and grid binding. Event handlers such as Save and Yes run after this method even
    ''' when it exits early.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With Tracing "False", any runtime error jumps to the empty label at the end, so the rest
        ' of the load is silently skipped. With any other value, the error propagates.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Contact logins are sent back to their console page; the redirect ends this request, so
        ' nothing below runs for them.
        If (Session("LoginType") = "Contact") Or (Session("LoginType") = "LDAP-Contact") Then
            Response.Redirect(Session("ConsolePage"))
        End If

        If Not IsNothing(Session("LCID")) Then
            ' A stored LCID of 0 leaves the session's locale unchanged. Any other value becomes
            ' the locale used for formatting in this session.
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ' Cleared on every request, so a message box set on an earlier request does not appear
        ' again after a postback.
        ErrorMessage.Text = ""

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If Session("IsAdmin") = False Then
            ' The message is a VBScript MsgBox titled with the session's MsgBoxTitle. Exiting here
            ' leaves the grid unbound, which is why the save and delete handlers repeat the admin
            ' check.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You must be an Administrator to view this page.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' StillLoggedIn returns False on an error when tracing is off, which also sends the user
        ' to the login page.
        If StillLoggedIn() = False Then
            Response.Redirect("Login.aspx")
        End If

        ' The module list is built once. On postbacks the items come back from view state, so
        ' Count is at least 1 and this block is skipped.
        If EAModule.Items.Count < 1 Then
            EAModule.Items.Add("")
            EAModule.Items.Add("Incident")
            EAModule.Items.Add("Problem")
            EAModule.Items.Add("KnownError")
            EAModule.Items.Add("Change")
            EAModule.Items.Add("Task")
        End If

        Dim rs As ADODB.Recordset
        Dim Obj As Object
        Dim Obj2 As Object
        Dim rs2 As ADODB.Recordset
        Dim rs3 As ADODB.Recordset

        Dim AssignmentIDToEdit As Object

        ' Dropdown lists are filled only on the first GET. Postbacks keep their items and
        ' selections from view state.
        If Not Page.IsPostBack Then
            ' Target list starts with a " " placeholder followed by active groups other than
            ' Contacts, sorted by name. If no group qualifies, only the placeholder remains.
            If AssignToGroup.Items.Count < 1 Then
                AssignToGroup.Items.Add(" ")
                Obj = CreateObject("EasyAccess.biz")
                rs = Obj.EAGet("Groups", "GroupName", "GroupName <> 'Contacts' and GroupStatus = 'Active'", 9999, "GroupName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If rs.EOF = True Then
                    rs.Close()
                    Obj = Nothing
                Else
                    rs.Sort = "GroupName ASC"
                    rs.MoveFirst()
                    While rs.EOF = False
                        ' Text and value of each item are both the group name, so the saved
                        ' AssignmentGroup is the visible text.
                        AssignToGroup.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("GroupName").Value, rs.Fields("GroupName").Value))
                        rs.MoveNext()
                    End While
                    rs.Close()
                    Obj = Nothing
                End If
            End If

            ' Item order matters. The record loader maps stored values to these indexes (Round
            ' Robin 0, Load Balancing 1, Individual 2; TRUE 0, FALSE 1), and the save code treats
            ' Enabled index 0 as TRUE.
            AssignIfNotLoggedIn.Items.Add("TRUE")
            AssignIfNotLoggedIn.Items.Add("FALSE")
            AssignmentType.Items.Add("Round Robin")
            AssignmentType.Items.Add("Load Balancing")
            AssignmentType.Items.Add("Individual")
            Enabled.SelectedIndex = 0
        End If

        ' DataGrid1_Click sets this key before redirecting, so it is present on the following GET.
        ' Clear and Yes remove it to return the form to an empty state.
        AssignmentIDToEdit = Session("RecordLockAgentAssignmentID")
        ' Loads the chosen record only on a non-postback request, so edits typed into the form are
        ' not overwritten when the form posts back.
        If AssignmentIDToEdit Is Nothing = False And Page.IsPostBack = False Then
            Dim sWhere As String
            ' The key comes from the grid's DataKeys through the session and is placed in the
            ' where clause as is, without quotes.
            sWhere = "AssignmentID = " & AssignmentIDToEdit
            Obj = CreateObject("EasyAccess.biz")
            rs3 = Obj.EAGet("AgentAssignments", "*", sWhere, 200, "AssignmentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs3.EOF = False Then
                AssignmentID.Text = AssignmentIDToEdit
                ' Setting dbid switches a later save from insert to update and allows deletion of
                ' this record.
                dbid.Text = AssignmentIDToEdit
                If IsDBNull(rs3.Fields("AssignmentCriteria").Value) = False Then
                    AssignmentCriteria.Text = rs3.Fields("AssignmentCriteria").Value
                End If
                If IsDBNull(rs3.Fields("UnAssignmentCriteria").Value) = False Then
                    UnAssignmentCriteria.Text = rs3.Fields("UnAssignmentCriteria").Value
                End If
                If IsDBNull(rs3.Fields("AssignmentType").Value) = False Then
                    If rs3.Fields("AssignmentType").Value = "Round Robin" Then
                        AssignmentType.SelectedIndex = 0
                    End If
                    If rs3.Fields("AssignmentType").Value = "Load Balancing" Then
                        AssignmentType.SelectedIndex = 1
                    End If
                    ' An Individual rule targets a single agent, so the target list is refilled
                    ' with all agent IDs, led by the " " placeholder, and relabelled "Agents".
                    If rs3.Fields("AssignmentType").Value = "Individual" Then
                        AssignmentType.SelectedIndex = 2
                        AssignToGroupLabel.Text = "Agents"

                        AssignToGroup.ClearSelection()
                        AssignToGroup.Items.Clear()
                        If AssignToGroup.Items.Count < 1 Then
                            AssignToGroup.Items.Add(" ")
                            Obj2 = CreateObject("EasyAccess.biz")
                            rs2 = Obj2.EAGet("Agents", "AgentID", "1=1", 9999, "AgentID ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
                            If rs2.EOF = True Then
                                rs2.Close()
                                Obj2 = Nothing
                                rs3.Close()
                                ' When no agents exist the method returns here. The remaining
                                ' fields, the grid binding and the row highlight below are not
                                ' processed on this request.
                                Exit Sub
                            Else
                                rs2.Sort = "AgentID ASC"
                                rs2.MoveFirst()
                                While rs2.EOF = False
                                    AssignToGroup.Items.Add(New System.Web.UI.WebControls.ListItem(rs2.Fields("AgentID").Value, rs2.Fields("AgentID").Value))
                                    rs2.MoveNext()
                                End While
                                rs2.Close()
                                Obj2 = Nothing
                            End If
                        End If
                    End If
                End If
                ' A stored value equal to "TRUE" selects index 0; any other non-null value selects
                ' index 1.
                If IsDBNull(rs3.Fields("AssignIfNotLoggedIn").Value) = False Then
                    If UCase((rs3.Fields("AssignIfNotLoggedIn").Value) = "TRUE") Then
                        AssignIfNotLoggedIn.SelectedIndex = 0
                    Else
                        AssignIfNotLoggedIn.SelectedIndex = 1
                    End If
                End If
                If IsDBNull(rs3.Fields("AssignmentGroup").Value) = False Then
                    ' The stored target is shown by relabelling the placeholder at index 0 and
                    ' selecting it, rather than by finding a matching item. A save then writes
                    ' that text back unchanged.
                    AssignToGroup.Items.Item(0).Text = rs3.Fields("AssignmentGroup").Value
                    AssignToGroup.SelectedIndex = 0
                End If
                If IsDBNull(rs3.Fields("Enabled").Value) = False Then
                    ' As with AssignIfNotLoggedIn, a stored "TRUE" selects the first radio option
                    ' and anything else selects the second.
                    If UCase(rs3.Fields("Enabled").Value = "TRUE") Then
                        Enabled.SelectedIndex = 0
                    Else
                        Enabled.SelectedIndex = 1
                    End If
                End If

                If IsDBNull(rs3.Fields("EAModule").Value) = False Then
                    ' The stored module is likewise shown by renaming the first, blank item and
                    ' selecting it.
                    EAModule.SelectedIndex = 0
                    EAModule.SelectedItem.Text = rs3.Fields("EAModule").Value
                End If

            End If
            rs3.Close()
            Obj = Nothing
        End If

        ' The grid is rebuilt on every request, so the page index saved by paging or row selection
        ' is restored before binding.
        If IsNothing(Session("AgentAssignmentsPageIndex")) = False Then
            DataGrid1.CurrentPageIndex = Session("AgentAssignmentsPageIndex")
        End If

        ' Binding runs on first loads and postbacks alike, so the grid always reflects the current
        ' table.
        BindData()

        If IsNothing(Session("HighlightedAgentAssignmentID")) = False Then
            ' This session value holds the row's position on the current page, not an assignment
            ' ID. It is only meaningful together with AgentAssignmentsPageIndex, which is why
            ' paging removes it.
            DataGrid1.SelectedIndex = Session("HighlightedAgentAssignmentID")
            DataGrid1.SelectedItem.BackColor = Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = Drawing.Color.White
            ' A highlighted row means a record is loaded, so the save button is labelled as a
            ' modify.
            SaveAgentAssignment.Text = "Modify Agent Assignment"
        End If

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Stores the new page in the session so Page_Load can restore it. The highlight is dropped
    ''' because the saved row position would point at a different record on the new page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex

        Session.Remove("AgentAssignmentsPageIndex")
        Session.Add("AgentAssignmentsPageIndex", DataGrid1.CurrentPageIndex)

        Session.Remove("HighlightedAgentAssignmentID")

        BindData()
    End Sub

    ''' <summary>
    ''' Only the ID button column's command, whose CommandName is set in BindData, is acted on;
    ''' other grid commands are ignored.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If e.CommandName = "AssignmentID_Click" Then
            Dim Key As String
            ' DataKeys is indexed by the row's position on the current page and yields that row's
            ' assignment ID.
            Key = DataGrid1.DataKeys(e.Item.ItemIndex)

            Session.Remove("HighlightedAgentAssignmentID")
            Session.Add("HighlightedAgentAssignmentID", e.Item.ItemIndex)

            Session.Remove("RecordLockAgentAssignmentID")
            Session.Add("RecordLockAgentAssignmentID", Key)

            Session.Remove("AgentAssignmentsPageIndex")
            Session.Add("AgentAssignmentsPageIndex", DataGrid1.CurrentPageIndex)

            ' Redirecting instead of loading the record here makes Page_Load run as a
            ' non-postback, so its record-loading branch fills the form from the session key.
            Response.Redirect("AgentAssignments.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Fetches every assignment as a DataSet through a separate business object, rebuilds the
    ''' grid's columns in code, binds, and updates the page and count labels. The Save handler calls
    ''' it again so the grid shows a change immediately.
    ''' </summary>
    Sub BindData()
        ' When tracing is off, an error leaves the grid and labels as they were before the call.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx")
        End If

        Dim ds As DataSet = New DataSet()
        Dim Column1 As System.Web.UI.WebControls.BoundColumn
        Dim Column5 As System.Web.UI.WebControls.BoundColumn
        Dim Column6 As System.Web.UI.WebControls.BoundColumn
        Dim Column7 As System.Web.UI.WebControls.ButtonColumn
        Dim Bizobject As Object = CreateObject("BizClass.NET") 'Instantiate a Biz object
        Dim Column2 As System.Web.UI.WebControls.BoundColumn
        Dim Column3 As System.Web.UI.WebControls.BoundColumn
        Dim Column4 As System.Web.UI.WebControls.BoundColumn

        ' This object returns a DataSet, unlike the recordsets returned by "EasyAccess.biz"
        ' elsewhere on this page; rows are ordered by module.
        ds = Bizobject.EAGet("AgentAssignments", "*", "1=1", 99999, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        Dim iItemCount As Object
        ' Total row count across all pages, used in the "of N" part of the result label.
        iItemCount = ds.Tables(0).Rows.Count

        ' Columns are cleared before being added, so repeated calls in one request, such as
        ' Page_Load followed by Save, do not duplicate them.
        DataGrid1.Columns.Clear()

        Column7 = New System.Web.UI.WebControls.ButtonColumn
        Column7.HeaderText = "ID"
        Column7.DataTextField = "AssignmentID"
        ' Must match the CommandName tested in DataGrid1_Click, otherwise clicking an ID no longer
        ' loads the record.
        Column7.CommandName = "AssignmentID_Click"
        Column7.ItemStyle.ForeColor = Drawing.Color.Blue
        Column7.ItemStyle.Width = Web.UI.WebControls.Unit.Pixel(50)
        DataGrid1.Columns.Add(Column7)

        Column6 = New System.Web.UI.WebControls.BoundColumn
        Column6.HeaderText = "EAModule"
        Column6.DataField = "EAModule"
        Column6.ItemStyle.Width = Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(Column6)

        Column1 = New System.Web.UI.WebControls.BoundColumn
        Column1.HeaderText = "Assignment Criteria"
        Column1.DataField = "AssignmentCriteria"
        Column1.ItemStyle.Width = Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(Column1)

        Column4 = New System.Web.UI.WebControls.BoundColumn
        Column4.HeaderText = "UnAssignment Criteria"
        Column4.DataField = "UnAssignmentCriteria"
        Column4.ItemStyle.Width = Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(Column4)

        Column2 = New System.Web.UI.WebControls.BoundColumn
        Column2.HeaderText = "Assignment Type"
        Column2.DataField = "AssignmentType"
        Column2.ItemStyle.Width = Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(Column2)

        Column3 = New System.Web.UI.WebControls.BoundColumn
        Column3.HeaderText = "Assignment Group"
        Column3.DataField = "AssignmentGroup"
        Column3.ItemStyle.Width = Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(Column3)

        Column5 = New System.Web.UI.WebControls.BoundColumn
        Column5.HeaderText = "Enabled"
        Column5.DataField = "Enabled"
        Column5.ItemStyle.Width = Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(Column5)

        DataGrid1.DataSource = ds.Tables(0)
        DataGrid1.DataBind()

        ' With no rows, the grid and page label are hidden and the count label is emptied.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        Else
            ' CurrentPageIndex is zero-based, so 1 is added for display; for example, index 0 of 3
            ' pages shows "Viewing Page 1 of 3".
            PageLabel1.Text = "Viewing Page " & DataGrid1.CurrentPageIndex + 1 & " of " & DataGrid1.PageCount
            PageLabel1.Visible = True
            DataGrid1.Visible = True

            Dim intResultFrom As Integer
            Dim intResultTo As Integer

            ' The formula assumes 20 rows per page. For page index 2 it gives 3 * 20 - 19 = 41,
            ' and with 20 rows shown, intResultTo is 41 + 20 - 1 = 60, giving "41-60".
            intResultFrom = (DataGrid1.CurrentPageIndex + 1) * 20 - (20 - 1)
            intResultTo = intResultFrom + DataGrid1.Items.Count - 1

            NumFoundLabel.Text = "Displaying " & intResultFrom & "-" & intResultTo & " of " & iItemCount & " Agent Assignments Found"
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If

        ds.Dispose()
        Bizobject = Nothing

ErrorHandler:
    End Sub

    Private Sub Agents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Agents.aspx")
    End Sub

    Private Sub Groups_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Groups.Click
        Response.Redirect("Groups.aspx")
    End Sub

    Private Sub GroupAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupAssignments.Click
        Response.Redirect("GroupAssignments.aspx")
    End Sub

    Private Sub AgentAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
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

    Private Sub Categorizations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Categorizations.Click
        Response.Redirect("Categorization.aspx")
    End Sub

    ''' <summary>
    ''' Validates the form, builds a list of "column = 'value'" assignments, then inserts when dbid
    ''' is empty or updates the record whose key dbid holds. Afterwards it rebinds the grid and
    ''' resets the delete confirmation.
    ''' </summary>
    Private Sub SaveAgentAssignment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAgentAssignment.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Repeated here because Page_Load's admin check only stops the load and cannot stop this
        ' handler.
        If Session("IsAdmin") = False Then Exit Sub

        ' A missing selection and a blank module text are both reported with the same message.
        If IsNothing(EAModule.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select the Module "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select the Module "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(AssignmentCriteria.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Assignment Criteria.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' OrElse short-circuits, so Text is read only when an item is selected. The " "
        ' placeholder fails the Trim test and is reported as no target chosen.
        If IsNothing(AssignToGroup.SelectedItem) OrElse Trim(AssignToGroup.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select the Assign To Group.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The business object checks the criteria against the chosen module. If the check throws
        ' with tracing off, CheckCriteria returns False and the criteria are reported as invalid.
        If CheckCriteria(EAModule.SelectedItem.Text, AssignmentCriteria.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Assignment Criteria is invalid. Please use SQL Where clause syntax. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The unassignment criteria are checked even when blank, so whether an empty value passes
        ' is decided by the business object.
        If CheckCriteria(EAModule.SelectedItem.Text, UnAssignmentCriteria.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The UnAssignment Criteria is invalid. Please use SQL Where clause syntax. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Only slots 0 to 6 are filled; the remaining slots stay Nothing.
        Dim FieldNameArray(255)
        ' Single quotes are doubled so the text fits inside a quoted SQL literal; for example,
        ' O'Neil becomes O''Neil.
        FieldNameArray(0) = "AssignmentCriteria = '" & Replace(AssignmentCriteria.Text, "'", "''") & "'"
        ' A blank unassignment criteria is stored as an empty string instead of being left out, so
        ' an update also clears any earlier value.
        If (IsNothing(UnAssignmentCriteria.Text) = False) And (UnAssignmentCriteria.Text <> "") Then
            FieldNameArray(1) = "UnAssignmentCriteria = '" & Replace(UnAssignmentCriteria.Text, "'", "''") & "'"
        Else
            FieldNameArray(1) = "UnAssignmentCriteria = ''"
        End If

        If IsNothing(AssignmentType) = False And AssignmentType.SelectedItem.Text <> " " Then
            FieldNameArray(2) = "AssignmentType = '" & Replace(AssignmentType.SelectedItem.Text, "'", "''") & "'"
        Else
            FieldNameArray(2) = "AssignmentType = ''"
        End If

        If IsNothing(AssignIfNotLoggedIn) = False And AssignIfNotLoggedIn.SelectedItem.Text <> " " Then
            FieldNameArray(3) = "AssignIfNotLoggedIn = '" & Replace(AssignIfNotLoggedIn.SelectedItem.Text, "'", "''") & "'"
        Else
            FieldNameArray(3) = "AssignIfNotLoggedIn = ''"
        End If

        If IsNothing(AssignToGroup) = False And AssignToGroup.SelectedItem.Text <> " " Then
            FieldNameArray(4) = "AssignmentGroup = '" & Replace(AssignToGroup.SelectedItem.Text, "'", "''") & "'"
        Else
            FieldNameArray(4) = "AssignmentGroup = ''"
        End If

        ' The first radio option stands for enabled; every other selection, including none, saves
        ' 'FALSE'.
        If IsNothing(Enabled) = False And Enabled.SelectedIndex = 0 Then
            FieldNameArray(5) = "Enabled = 'TRUE'"
        Else
            FieldNameArray(5) = "Enabled = 'FALSE'"
        End If

        If IsNothing(EAModule.SelectedItem) = False Then
            If EAModule.SelectedItem.Text <> "" Then
                FieldNameArray(6) = "EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'"
            Else
                FieldNameArray(6) = "EAModule = ''"
            End If
        Else
            FieldNameArray(6) = "EAModule = ''"
        End If

        Dim vIDReturned As Object
        Dim Bizobject As Object = CreateObject("EasyAccess.biz")
        Dim sModifier As String
        Dim IDToEditTemp As Object
        Dim lAssignmentID As Long

        ' An empty dbid means a new record. The returned key is written to dbid so a second click
        ' on the same form updates this record instead of inserting another.
        If dbid.Text = "" Then
            vIDReturned = Bizobject.EASave("AgentAssignments", "AssignmentID", FieldNameArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
            dbid.Text = vIDReturned
        Else
            ' The key is parsed as a Long so only a number goes into the where clause. A
            ' non-numeric dbid ends the save with no message.
            If Not Long.TryParse(dbid.Text, lAssignmentID) Then
                Bizobject = Nothing
                Exit Sub
            End If
            IDToEditTemp = dbid.Text
            sModifier = Session("LoginID")
            vIDReturned = Bizobject.EAUpdate(IDToEditTemp, "AgentAssignments", "AssignmentID = " & lAssignmentID, sModifier, FieldNameArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        Bizobject = Nothing

        ' Rebinding after the write makes the grid show the saved row without another request.
        BindData()

        SaveAgentAssignment.Text = "Modify Agent Assignment"
        DeleteAgentAssignment.Enabled = True
        DeleteAgentAssignment.Text = "Delete Agent Assignment"
        No.Enabled = False
        Yes.Enabled = False
        ' Ends the success path so it does not run into the error message below.
        Exit Sub

' Reached only when tracing is off and a step after validation throws.
ErrorHandler:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Agent Assignment could not be saved.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Resets the form and the selection-related session keys, then redirects. The session changes
    ''' carry over to the fresh GET, where Page_Load finds no record key and rebuilds the controls
    ''' from scratch.
    ''' </summary>
    Private Sub ClearAgentAssignmentInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAgentAssignmentInfo.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        dbid.Text = ""
        AssignmentCriteria.Text = ""
        UnAssignmentCriteria.Text = ""
        AssignmentType.Items.Item(0).Text = "Round Robin"
        AssignIfNotLoggedIn.Items.Item(0).Text = ""
        AssignToGroup.Items.Item(0).Text = ""
        AssignToGroupLabel.Text = "Assign To Group"
        AssignmentID.Text = ""
        Enabled.SelectedIndex = 0
        SaveAgentAssignment.Text = "Save Agent Assignment"
        EAModule.SelectedIndex = 0
        EAModule.SelectedItem.Text = ""

        AssignIfNotLoggedIn.Items.Clear()
        AssignIfNotLoggedIn.Items.Add("TRUE")
        AssignIfNotLoggedIn.Items.Add("FALSE")
        AssignmentType.Items.Clear()
        AssignmentType.Items.Add("Round Robin")
        AssignmentType.Items.Add("Load Balancing")
        AssignmentType.Items.Add("Individual")
        Session.Remove("HighlightedAgentAssignmentID")
        Session.Remove("RecordLockAgentAssignmentID")
        Session.Remove("AgentAssignmentsPageIndex")
        ' Returns the grid to the first page on the redirected request.
        Session.Add("AgentAssignmentsPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0

        DeleteAgentAssignment.Enabled = True
        DeleteAgentAssignment.Text = "Delete Agent Assignment"
        No.Enabled = False
        Yes.Enabled = False

        ' With tracing off, an error in any reset step above skips this redirect, leaving the page
        ' as posted.
        Response.Redirect("AgentAssignments.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Second step of the delete confirmation: deletes the record whose key is in dbid, clears the
    ''' form and selection state, and redirects to a fresh, empty page.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("IsAdmin") = False Then Exit Sub

        Dim vOK As Object
        Dim lAssignmentID As Long

        ' An empty or non-numeric dbid ends the handler without deleting or reporting anything.
        If Not Long.TryParse(dbid.Text, lAssignmentID) Then
            Exit Sub
        End If

        Dim Bizobject As Object = CreateObject("EasyAccess.biz")

        ' The result of the delete is not checked; the form is cleared and the page reloaded
        ' either way.
        vOK = Bizobject.EADelete("AgentAssignments", "AssignmentID = " & lAssignmentID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Bizobject = Nothing

        SaveAgentAssignment.Text = "Save Agent Assignment"
        dbid.Text = ""
        AssignmentCriteria.Text = ""
        UnAssignmentCriteria.Text = ""
        AssignmentType.Items.Item(0).Text = "Round Robin"
        AssignIfNotLoggedIn.Items.Item(0).Text = ""
        AssignToGroup.Items.Item(0).Text = ""
        AssignmentID.Text = ""
        Enabled.SelectedIndex = 0
        DeleteAgentAssignment.Text = "Delete Agent Assignment"
        No.Enabled = False
        Yes.Enabled = False
        EAModule.SelectedIndex = 0
        EAModule.SelectedItem.Text = ""
        Session.Remove("HighlightedAgentAssignmentID")
        Session.Remove("RecordLockAgentAssignmentID")
        Session.Remove("AgentAssignmentsPageIndex")
        Session.Add("AgentAssignmentsPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0

        Response.Redirect("AgentAssignments.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Delegates validation of the criteria text to the business object for the given module. With
    ''' tracing off, an error leaves the function at its default of False, so callers treat a failed
    ''' check the same as invalid criteria.
    ''' </summary>
    Function CheckCriteria(ByVal EAModule As String, ByVal Criteria As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim vOK As Boolean
        Dim Bizobject As Object = CreateObject("EasyAccess.biz")

        vOK = Bizobject.CheckCriteria(EAModule, Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckCriteria = vOK
        Bizobject = Nothing

ErrorHandler:
    End Function

    ''' <summary>
    ''' First step of deletion. With a record loaded, it switches the page into confirmation mode
    ''' instead of deleting; Yes then deletes and No backs out.
    ''' </summary>
    Private Sub DeleteAgentAssignment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAgentAssignment.Click
        If dbid.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select an Agent Assignment to delete.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        DeleteAgentAssignment.Text = "Are you sure?"
        DeleteAgentAssignment.Enabled = False
        No.Enabled = True
        Yes.Enabled = True
    End Sub

    ''' <summary>
    ''' Cancels the confirmation by restoring the delete button and disabling Yes and No again.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteAgentAssignment.Text = "Delete Agent Assignment"
        DeleteAgentAssignment.Enabled = True
        No.Enabled = False
        Yes.Enabled = False
    End Sub

    ''' <summary>
    ''' Releases every record lock owned by the user, records a "Logged Out" status, abandons the
    ''' session and returns to the login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' Resume Next lets each logout step run even if an earlier one fails, so the session is
        ' still abandoned when the lock removal or status save throws.
        If Session("Tracing") = "False" Then On Error Resume Next

        Dim vOK As Object
        Dim sSQL As String
        Dim Obj As Object
        sSQL = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'"

        Obj = CreateObject("EasyAccess.biz")
        vOK = Obj.EADelete("RecordLock", sSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Obj = Nothing

        Obj = CreateObject("EasyAccess.biz")
        vOK = Obj.SaveLoginStatus(Session("LoginID"), Session("LoginIDPassword"), "Logged Out", Session.SessionID, Session("LoginType"))
        Obj = Nothing

        Session.Abandon()
        Response.Redirect("Login.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Returns True only when a Status row for the login ID is found and is not "Logged Out". The
    ''' Agents table is checked first and the LDAPLogin table only when no agent row exists.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'This function checks to see if User is still logged in
        Dim UserID As String
        Dim Obj As Object
        Dim rs As ADODB.Recordset

        ' Quotes are doubled because the ID is embedded in a quoted where clause.
        UserID = Replace(Session("LoginID"), "'", "''")
        'See if nonexpired record exists for current user
        Obj = CreateObject("EasyAccess.biz")
        rs = Obj.EAGet("Agents", "Status", "AgentID ='" & UserID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.EOF Then
            StillLoggedIn = False 'User just got kicked off
            rs.Close()
            Obj = Nothing

            Obj = CreateObject("EasyAccess.biz")
            ' An LDAP login counts as logged in unless its Status is exactly "Logged Out". A null
            ' Status here yields True, unlike the Agents check, where a null Status yields False.
            rs = Obj.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & UserID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF Then
                StillLoggedIn = False 'User just got kicked off
            Else
                If Not IsDBNull(rs.Fields("Status").Value) AndAlso rs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True 'User is still logged in
                End If
            End If
        Else
            rs.MoveFirst()
            ' For agents, a null Status is treated as logged out.
            If IsDBNull(rs.Fields("Status").Value) = True Then
                StillLoggedIn = False
            Else
                If rs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True 'User is still logged in
                End If
            End If
        End If
        ' Closes whichever recordset was opened last, the agent one or the LDAP one.
        rs.Close()
        Obj = Nothing

ErrorHandler:
    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Response.Redirect("ChangePassword.aspx")

ErrorHandler:
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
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
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub Agent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Agent.Click
        Response.Redirect("Agents.aspx")
    End Sub

    Private Sub AdministratorConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
        Response.Redirect("AdministratorConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Swaps the target list between agents, for the Individual type, and active groups other than
    ''' Contacts, for any other type. Each list is led by the " " placeholder so the save validation
    ''' catches a missing choice, and the label is changed to match.
    ''' </summary>
    Private Sub AssignmentType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AssignmentType.SelectedIndexChanged
        If IsNothing(AssignmentType) Then
            Exit Sub
        End If

        If AssignmentType.SelectedItem.Text = "Individual" Then
            Dim Obj As Object
            Dim rs As ADODB.Recordset

            AssignToGroup.ClearSelection()
            AssignToGroup.Items.Clear()
            If AssignToGroup.Items.Count < 1 Then
                AssignToGroup.Items.Add(" ")
                Obj = CreateObject("EasyAccess.biz")
                rs = Obj.EAGet("Agents", "AgentID", "1=1", 9999, "AgentID ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' With no agents, the list is left holding only the placeholder and the label
                ' keeps its previous text.
                If rs.EOF = True Then
                    rs.Close()
                    Obj = Nothing
                    Exit Sub
                Else
                    rs.Sort = "AgentID ASC"
                    rs.MoveFirst()
                    While rs.EOF = False
                        AssignToGroup.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("AgentID").Value, rs.Fields("AgentID").Value))
                        rs.MoveNext()
                    End While
                    rs.Close()
                    Obj = Nothing
                    AssignToGroupLabel.Text = "Agents"
                End If
            End If
        Else
            Dim Obj As Object
            Dim rs As ADODB.Recordset

            AssignToGroup.Items.Clear()

            AssignToGroup.Items.Add(" ")

            Obj = CreateObject("EasyAccess.biz")
            rs = Obj.EAGet("Groups", "GroupName", "GroupName <> 'Contacts' and GroupStatus = 'Active'", 9999, "GroupName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' With no qualifying groups, the list keeps only the placeholder and the label still
            ' reads as before, possibly "Agents".
            If rs.EOF = True Then
                rs.Close()
                Obj = Nothing
                Exit Sub
            Else
                rs.Sort = "GroupName ASC"
                rs.MoveFirst()
                While rs.EOF = False
                    AssignToGroup.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("GroupName").Value, rs.Fields("GroupName").Value))
                    rs.MoveNext()
                End While
                rs.Close()
                Obj = Nothing
                AssignToGroupLabel.Text = "Groups"
            End If
        End If
    End Sub
End Class
