' Renders an administrator-only grid of agent logins and lets an administrator force the selected
' agent's status to "Logged Out". Page_Load checks the session, then restores the saved page index
' and highlighted row around BindData, which rebuilds the grid columns on every call. Grid paging
' and row clicks store their state in session keys. Page_Load reads those keys back on the next
' request. The remaining handlers mostly redirect to other pages.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing.Color
Imports System.Drawing
Imports ADODB

Partial Class agentlogins
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When the session's Tracing value is "False", any runtime error jumps to CheckPoint and
        ' the page ends silently; otherwise errors propagate normally.
        If Session("Tracing") = "False" Then On Error GoTo CheckPoint
        ' Contact-type logins never see this page and are sent back to their own console.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' A stored LCID of zero is skipped, so the session keeps its current locale.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        ErrorMessage.Text = ""
        ' A missing LoggedIn value is treated as an expired session.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' Non-administrators get a client-side message box and the method stops before any data is
        ' bound.
        If Session("IsAdmin") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You must be an Administrator to view this page. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Confirms against the database that this login has not been marked "Logged Out" since
        ' signing in.
        If StillLoggedIn() = False Then
            Response.Redirect("Login.aspx")
        End If
        ' The page index must be restored before BindData, because DataBind builds items for the
        ' current page only.
        If Not IsNothing(Session("AgentLoginsPageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("AgentLoginsPageIndex")
        End If
        BindData()
        ' The stored value is an item index within the current page, not a database key. It is set
        ' after BindData because SelectedItem exists only once items are built.
        If Not IsNothing(Session("HighlightedAgentLoginID")) Then
            DataGrid1.SelectedIndex = Session("HighlightedAgentLoginID")
            DataGrid1.SelectedItem.BackColor = Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = Drawing.Color.White
        End If
CheckPoint:
    End Sub

    ''' <summary>
    ''' Records the new page in session so later requests reopen it. The highlight is cleared
    ''' because its item index would point at a different row on another page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("AgentLoginsPageIndex")
        Session.Add("AgentLoginsPageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedAgentLoginID")
        BindData()
    End Sub

    ''' <summary>
    ''' Only the "AgentID_Click" command acts. It saves the clicked row's data key, its item index
    ''' and the current page, then reloads the page so Page_Load can restore the same page and
    ''' highlight.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If e.CommandName = "AgentID_Click" Then
            ' DataKeys holds the key field value of each row on the current page, looked up by
            ' item index.
            Dim RecIDEncrypt As String = DataGrid1.DataKeys.Item(e.Item.ItemIndex)
            Session.Remove("HighlightedAgentLoginID")
            Session.Add("HighlightedAgentLoginID", e.Item.ItemIndex)
            Session.Remove("SelectedAgentID")
            Session.Add("SelectedAgentID", RecIDEncrypt)
            Session.Remove("AgentLoginsPageIndex")
            Session.Add("AgentLoginsPageIndex", DataGrid1.CurrentPageIndex)
            Response.Redirect("AgentLogins.aspx?AgentID=" & RecIDEncrypt)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch on every call. Columns are added in code, so they are cleared
    ''' first to avoid duplicates across postbacks.
    ''' </summary>
    Public Sub BindData()
        If Session("Tracing") = "False" Then On Error GoTo CheckPoint
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx")
        End If
        If Session("IsAdmin") = False Then
            Exit Sub
        End If
        'Create a dataset
        Dim DS As New DataSet

        'Instantiate the biz object
        Dim EA As Object = CreateObject("BizClass.NET")
        ' The "1=1" filter selects every agent, capped at 99999 rows and sorted by AgentID; the
        ' session's login type, ID and session ID are passed along with the query.
        With EA

            'Lets get some records!
            'Passing the following parameters:
            '1) Table(s) to SELECT from
            '2) Field names to include in the SELECT
            '3) WHERE clause
            '4) Max # of records to retrieve
            '5) ORDER BY
            DS = .EAGet("Agents", "AgentID, Status, SessionTime", "1=1", 99999, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        ' FoundRecordCount is the total across all pages. DataGrid1.Items.Count, used below,
        ' counts only the rows on the current page.
        Dim FoundRecordCount As Integer = DS.Tables(0).Rows.Count
        'Grid reset
        DataGrid1.Columns.Clear()
        'Set new grid layouts
        Dim LinkColumn As New ButtonColumn
        LinkColumn.HeaderText = "ID"
        LinkColumn.DataTextField = "AgentID"
        ' This command name is what DataGrid1_Click checks for.
        LinkColumn.CommandName = "AgentID_Click"
        LinkColumn.ItemStyle.ForeColor = Color.Blue
        LinkColumn.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(200)
        DataGrid1.Columns.Add(LinkColumn)

        Dim boundcolumn As New BoundColumn
        boundcolumn.HeaderText = "Status"
        boundcolumn.DataField = "Status"
        boundcolumn.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(100)
        DataGrid1.Columns.Add(boundcolumn)

        Dim LabelColumn3 As New BoundColumn
        LabelColumn3.HeaderText = "Session Time"
        LabelColumn3.DataField = "SessionTime"
        LabelColumn3.ItemStyle.Width = System.Web.UI.WebControls.Unit.Pixel(200)
        DataGrid1.Columns.Add(LabelColumn3)

        'Re-bind the sorted data to the grid
        DataGrid1.DataSource = DS.Tables(0)
        DataGrid1.DataBind()
        ' An empty result hides both the grid and the page label.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
            NumFoundLabel.ForeColor = Drawing.Color.White
        Else
            PageLabel1.Text = "Viewing Page " & DataGrid1.CurrentPageIndex + 1 & " of " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Drawing.Color.White
            DataGrid1.Visible = True
            ' Assumes 20 rows per page. For example, on the third page (index 2) with 7 items:
            ' Page = 3*20-19 = 41 and LastRecord = 41+7-1 = 47.
            Dim Page As Integer = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
            Dim LastRecord As Integer = Page + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = "Displaying " & Page & "-" & LastRecord & " of " & FoundRecordCount & " Agents Found"
            NumFoundLabel.ForeColor = Drawing.Color.White
        End If
        DS.Dispose()
        EA = Nothing
CheckPoint:
    End Sub


    Private Sub AgentLogins_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AgentLogin.Click
        Response.Redirect("agentlogins.aspx")
    End Sub

    Private Sub RecordLocking_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RecordLocking.Click
        Response.Redirect("recordlocking.aspx")
    End Sub

    Private Sub Licensing_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Licensing.Click
        Response.Redirect("licensing.aspx")
    End Sub

    Private Sub Settings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Settings.Click
        Response.Redirect("settings.aspx")
    End Sub

    Private Sub Email_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Email.Click
        Response.Redirect("email.aspx")
    End Sub

    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo CheckPoint
        ' Clearing the session makes the LoggedIn check fail on any later page.
        Session.Abandon()
        Response.Redirect("Login.aspx")
CheckPoint:
    End Sub

    ''' <summary>
    ''' Needs an administrator and an agent chosen through the grid first. Page_Load has already
    ''' bound the grid in this postback, so BindData is called again afterwards to show the new
    ''' status.
    ''' </summary>
    Private Sub LogAgentOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LogAgentOut.Click
        If Session("Tracing") = "False" Then On Error GoTo CheckPoint
        If Session("IsAdmin") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You must be an Administrator to view this page. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If IsNothing(Session("SelectedAgentID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select an Agent to Log Out. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Single quotes are doubled before the ID reaches the data layer.
        Dim SQLAgentID As String = Replace(Session("SelectedAgentID"), "'", "''")
        Dim EA As Object = CreateObject("EasyAccess.biz")
        EA.SaveAgentStatus(SQLAgentID, "Logged Out", Session("LoginType"), Session("LoginID"), Session.SessionID)
        EA = Nothing
        BindData()
CheckPoint:
    End Sub

    ''' <summary>
    ''' Returns True only when the current login's row exists with a non-null status other than
    ''' "Logged Out". The Agents table is checked first and LDAPLogin is the fallback. If an error
    ''' is trapped, the function ends with its default False, which sends Page_Load to the login
    ''' page.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo CheckPoint
        Dim AgentID As String = Replace(Session("LoginID"), "'", "''")
        Dim EA As Object = CreateObject("EasyAccess.biz")
        ' The ID is concatenated into the WHERE clause, so its quotes were doubled above.
        Dim rs As ADODB.Recordset = EA.EAGet("Agents", "Status", "AgentID ='" & AgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' EOF means no Agents row matched, so the LDAPLogin table is tried instead.
        If rs.EOF Then
            'Must be an  LDAP Agent
            StillLoggedIn = False
            rs.Close()
            EA = Nothing
            EA = CreateObject("EasyAccess.biz")
            rs = EA.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & AgentID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF Then
                StillLoggedIn = False
            Else
                ' AndAlso keeps a DBNull status from being compared to a string.
                If Not IsDBNull(rs.Fields("Status").Value) AndAlso rs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            rs.MoveFirst()
            If IsDBNull(rs.Fields("Status").Value) Then
                'Must be logged out
                StillLoggedIn = False
            ElseIf rs.Fields("Status").Value = "Logged Out" Then
                'Must be logged out
                StillLoggedIn = False
            Else
                'Must be logged in
                StillLoggedIn = True
            End If
        End If
        ' Closes whichever recordset was opened last in either branch.
        rs.Close()
        EA = Nothing
CheckPoint:
    End Function

    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    ''' <summary>
    ''' Sets a session flag that Search.aspx may read, then goes to that page.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Same pattern as LinkButton2_Click, but with the Priority1Redirect flag.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' The destination depends on the login's session, not a fixed page.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub SystemMessages_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SystemMessages.Click
        Response.Redirect("SystemMessages.aspx")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Translation.aspx")
    End Sub

    Private Sub AdministratorConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
        Response.Redirect("AdministratorConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
