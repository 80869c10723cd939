' Code-behind for the quick-ticket page, which lists stored quick-ticket incidents in a paged grid
' and lets an agent open one as the base for a new incident or, as an admin, delete one. Page_Load
' checks the session, login and read permission, then calls PopulateTable, which calls BindData to
' fetch rows through the business COM object and rebuild the grid columns. Selection, paging and a
' pending delete are carried across requests in session keys such as QuickTicketDatagridPage,
' HighlightedQuickTicketID and RecordLockQuickTicketID. Grid commands and the Yes and No buttons
' redirect back to this page, so Page_Load replays that session state on each request.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO.Path
Imports System.Security.AccessControl
Imports System.Web.Mail
Imports system.Configuration
Imports EAEmail
Imports System.Data.OleDb
Imports System.Data
Imports System.Data.SqlClient
Imports ADODB

Public Class QuickTicket
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Runs before Load and only calls the designer's InitializeComponent, which is empty here.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Each request runs this sequence: reject contacts, apply the locale, check the session and
    ''' login, check read permission, restore grid paging, translate labels, bind the grid, set
    ''' button states, then restore the highlighted row.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' When Tracing is "False", any runtime error jumps to the label at the end and the page
        ' renders what was built so far; otherwise errors surface normally.
        If Session("Tracing") = "False" Then
            On Error GoTo errorhandler
        End If

        ' Contact logins never see quick tickets and are sent straight to their console page.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        'NOTE:  LCID ONLY WORKS IN WINDOWS 2000 or WH2K3
        'BECAUSE LOCALE_IDEFAULTANSICODEPAGE IS NOT SUPPORTED
        'IN NT (LANG=437 for LCID=# on NT).

        If Not IsNothing(Session("LCID")) And Session("LCID") <> 0 Then
            ' Session.LCID sets the culture used to format dates and numbers for this session;
            ' zero or missing leaves the server default.
            Session.LCID = CInt(Session("LCID"))
        End If

        ErrorMessage.Text = ""

        ' A missing LoggedIn key means the session expired, so the login page is told to show a
        ' timeout.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' And does not short-circuit, so StillLoggedIn is called for every login type, but only
        ' non-LDAP-Agent logins are redirected on a false result.
        If Not StillLoggedIn() And Session("LoginType") <> "LDAP-Agent" Then
            Response.Redirect("Login.aspx")
        End If

        ' Single quotes in the login ID are doubled before the permission lookup.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' The page index must be restored before PopulateTable binds the grid, or the first page
        ' would be rendered instead of the one the user paged to.
        If Not IsNothing(Session("QuickTicketDatagridPage")) Then
            DataGrid1.CurrentPageIndex = Session("QuickTicketDatagridPage")
        End If

        ' English labels come from the markup; other languages are looked up in Application state.
        If Session("Language") <> "English" Then
            Translate()
        End If

        PopulateTable()
        SetLoginView()

        ' The referrer is kept only on the first GET, so postbacks and self-redirects do not
        ' overwrite the page the user came from.
        If Me.Page.IsPostBack = False And Not Request.UrlReferrer Is Nothing Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        ' HighlightedQuickTicketID holds a row index within the current page, set by the
        ' Delete_Click command; the highlighted row is shown gray on white and the delete button
        ' becomes available.
        If Not IsNothing(Session("HighlightedQuickTicketID")) Then
            DataGrid1.SelectedIndex = Session("HighlightedQuickTicketID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
            DeletePreSavedCriteria.Enabled = True
        End If

errorhandler:
    End Sub
    ''' <summary>
    ''' Each label is read from Application state under the key formed by the session language, a
    ''' space and the English label, such as the language name followed by " Search".
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application(Session("Language") & " Quick Ticket")
        Incident.Text = Application(Session("Language") & " Incident")
        Worklog.Text = Application(Session("Language") & " Worklogs")
        Attachments.Text = Application(Session("Language") & " Attachments")
        IncidentAssociations.Text = Application(Session("Language") & " Associations")
        Audit.Text = Application(Session("Language") & " Audit")
        StartNewIncident.Text = Application(Session("Language") & " Start New Incident")
        MainConsole.Text = Application(Session("Language") & " Main Console")
        IncidentConsole.Text = Application(Session("Language") & " Incident Console")
        StartNewIncident.Text = Application(Session("Language") & " Clear Incident")
        HelpLink.Text = Application(Session("Language") & " Help")
        LinkButton2.Text = Application(Session("Language") & " My Open Incidents")
        LinkButton1.Text = Application(Session("Language") & " Priority 1 Incidents")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        Knowledgebase.Text = Application(Session("Language") & " Search Knowledgebase")
        Logout.Text = Application(Session("Language") & " Logout")
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete")
        Yes.Text = Application(Session("Language") & " Yes")
        No.Text = Application(Session("Language") & " No")
        ClearButton.Text = Application(Session("Language") & " Clear")
        SearchButton.Text = Application(Session("Language") & " Search")
    End Sub
#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region
    ''' <summary>
    ''' Checks read permission again, converts long sort-order words to the short forms, then binds
    ''' the grid.
    ''' </summary>
    Sub PopulateTable()
        If Session("Tracing") = "False" Then
            On Error GoTo errorhandler
        End If
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ' Writes a client-side VBScript MsgBox into the error label so the browser shows the
            ' permission message on load.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have Incident Read Permissions.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' gbl_SortByOrder is rewritten in place, so "Ascending" becomes "Asc" and "Descending"
        ' becomes "Desc"; any other value is left unchanged.
        If Session("gbl_SortByOrder") = "Ascending" Then
            Session.Remove("gbl_SortByOrder")
            Session.Add("gbl_SortByOrder", "Asc")
        End If
        If Session("gbl_SortByOrder") = "Descending" Then
            Session.Remove("gbl_SortByOrder")
            Session.Add("gbl_SortByOrder", "Desc")
        End If
        BindData()
      
errorhandler:
    End Sub
    Private Sub Incident_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Incident.Click
        Response.Redirect("Incident.aspx")
    End Sub
    Private Sub WhiteBoard_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("Whiteboard.aspx")
    End Sub
    ''' <summary>
    ''' Returns False by default, so a failed call with Tracing "False" jumps to the label and
    ''' denies access.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo errorhandler
        End If
        CheckPermissions = False
        ' LDAP logins are checked under the login type name rather than the individual ID, so
        ' every LDAP agent shares one permission set.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        Dim objBiz
        objBiz = CreateObject("EasyAccess.biz")
        ' The business object makes the decision; the session login type, ID and session ID are
        ' passed along with the request.
        CheckPermissions = objBiz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = Nothing
errorhandler:
    End Function
    ''' <summary>
    ''' Sets which navigation buttons are usable: search and incident need read permission, and the
    ''' worklog, attachment, audit and association buttons need an incident locked in session.
    ''' </summary>
    Function SetLoginView()
        If Session("Tracing") = "False" Then
            On Error GoTo errorhandler
        End If
        If Session("LoginType") = "Contact" Then
        End If
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            Me.Incident.Enabled = False
            SearchButton.Enabled = False
        End If
        ' RecordLockIncidentID is set once an incident has been locked for editing; without it the
        ' pages below would have no incident to show.
        If Session("RecordLockIncidentID") Is Nothing Then
            Me.Worklog.Enabled = False
            Attachments.Enabled = False
            Me.Audit.Enabled = False
            Me.IncidentAssociations.Enabled = False
        Else
            Me.Worklog.Enabled = True
            Attachments.Enabled = True
            Me.Audit.Enabled = True
            Me.IncidentAssociations.Enabled = True
        End If

errorhandler:
    End Function
    ''' <summary>
    ''' Saves the new page index in session, drops the highlight, cancels any pending delete
    ''' confirmation and rebinds.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("QuickTicketDatagridPage")
        Session.Add("QuickTicketDatagridPage", DataGrid1.CurrentPageIndex)


        ' The highlight is a row index on the old page, so it would mark the wrong row after
        ' paging.
        If Not IsNothing(Session("HighlightedQuickTicketID")) Then
            Session.Remove("HighlightedQuickTicketID")

        End If

        ' A visible "Are you sure?" prompt refers to a row on the old page, so the confirmation is
        ' withdrawn along with the stored ID.
        If DeletePreSavedCriteria.Text = Application(Session("Language") & " Are you sure?") Then
            DeletePreSavedCriteria.Enabled = False
            DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Quick Ticket")
            Yes.Enabled = False
            No.Enabled = False
            Session.Remove("RecordLockQuickTicketID")
        End If

        BindData()
    End Sub

    ''' <summary>
    ''' Handles both button columns created in BindData; the command name set there picks the
    ''' branch, and DataKeys gives the incident ID of the clicked row.
    ''' </summary>
    Sub DataGrid1_Click(ByVal Sender As Object, ByVal E As DataGridCommandEventArgs)
        Dim QuickTicketID As String
        If E.CommandName = "IncidentID_Click" Then
            QuickTicketID = DataGrid1.DataKeys(E.Item.ItemIndex)
            ' Clears incident data left over from the previous incident so the quick ticket's
            ' values load clean.
            ClearDirtyData()

            Session.Remove("RecordLockIncidentIDTryAndGetLock")
            ' The incident page reads this key to try to take the record lock on the chosen ID;
            ' the old IncidentLocked flag is dropped so it rechecks.
            Session.Add("RecordLockIncidentIDTryAndGetLock", QuickTicketID)
            Session.Remove("IncidentLocked")

            ' Worklog highlights belong to the previous incident and would otherwise carry over.
            Session.Remove("HighlightedWorklogEntry")
            Session.Remove("HighlightedWorklogDate")
            Session.Remove("HighlightedWorklogDuration")
            Session.Remove("HighlightedWorklog")
            Session.Remove("RecordLockWorklogID")

            Session.Remove("Priority1Redirect")
            Session.Remove("OpenIncidentRedirect")
            ' The QuickTicket flag and the cleared redirect flags tell the incident page how it
            ' was reached.
            Session.Add("QuickTicket", True)
            Response.Redirect("Incident.aspx")

        End If
        ' A delete click only marks the row and its ID in session; the self-redirect lets
        ' Page_Load highlight it and enable the delete button, and Yes_Click does the delete.
        If E.CommandName = "Delete_Click" Then
            QuickTicketID = DataGrid1.DataKeys(E.Item.ItemIndex)
            Session.Remove("HighlightedQuickTicketID")
            Session.Add("HighlightedQuickTicketID", E.Item.ItemIndex)
            Session.Remove("RecordLockQuickTicketID")
            Session.Add("RecordLockQuickTicketID", QuickTicketID)
            Session.Remove("QuickTicketPageIndex")
            Session.Add("QuickTicketPageIndex", DataGrid1.CurrentPageIndex)

            Response.Redirect("QuickTicket.aspx")


        End If
    End Sub
    ''' <summary>
    ''' Builds the grid from scratch on each call: fetches quick-ticket rows, copies them into a
    ''' DataSet, recreates the columns and binds, then updates the page and count labels.
    ''' </summary>
    Sub BindData()
        If Session("Tracing") = "False" Then
            On Error GoTo errorhandler
        End If
        Dim strSQL As String
        Dim objBizX As Object
        Dim recBiz As New ADODB.Recordset
        Dim maxRows As Object
        Dim sortByField As Object
        Dim sortByOrder As Object
        Dim numRows As Object
        Dim MyColumnO1 As BoundColumn
        Dim MyColumnO2 As BoundColumn
        Dim MyColumnO3 As BoundColumn
        Dim MyColumnO4 As BoundColumn
        Dim MyColumnO5 As BoundColumn
        Dim MyColumnO8 As BoundColumn
        strSQL = Session("gbl_SearchCriteriaString")
        maxRows = Session("MaxRows")
        sortByField = Session("gbl_SortByField")
        sortByOrder = Session("gbl_SortByOrder")

        ' Quick tickets are incident rows with negative IDs that are not service requests; this
        ' filter is what is sent to EAGet.
        strSQL = "IncidentID < 0 and (Inbound <> 'ServiceRequest' or Inbound is Null)"

        objBizX = CreateObject("EasyAccess.Biz")
        ' EAGet takes the table, column list, filter, row limit and order, and returns an ADODB
        ' recordset; Contact joins first and last name, and C1 is the constant text "Delete" for
        ' the admin button column.
        recBiz = objBizX.EAGet("Incident", "IncidentID, CompanyName, FirstName + ' ' + LastName as Contact, Status, Priority, Product, Version, Platform, DB, StartDate, AssignedToGroup, Summary, 'Delete' as C1", strSQL, maxRows, "IncidentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' The count is read before sorting and is the total shown in the "Of" label.
        numRows = recBiz.RecordCount
        ' Rows are fetched by ID but shown in Product order.
        recBiz.Sort = "Product Asc"

        Dim myAdapter As New OleDbDataAdapter
        Dim myDataSet As New DataSet
        ' OleDbDataAdapter.Fill can read an ADO recordset, copying it into a DataTable named
        ' "Results".
        myAdapter.Fill(myDataSet, recBiz, "Results")
        ' Columns are cleared first because this method runs on every request and would otherwise
        ' duplicate them.
        DataGrid1.Columns.Clear()

        ' The Summary column is a link button whose command opens the quick ticket through
        ' DataGrid1_Click.
        Dim myBoundColumn As New System.Web.UI.WebControls.ButtonColumn
        myBoundColumn.HeaderText = Application(Session("Language") & " Summary")
        myBoundColumn.DataTextField = "Summary"
        myBoundColumn.CommandName = "IncidentID_Click"
        myBoundColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(myBoundColumn)

        ' The four tier columns show Product, Version, Platform and DB under the headings Tier 1
        ' to Tier 4.
        MyColumnO3 = New BoundColumn
        MyColumnO3.HeaderText = Application(Session("Language") & " Tier 1")
        MyColumnO3.DataField = "Product"
        DataGrid1.Columns.Add(MyColumnO3)

        MyColumnO1 = New BoundColumn
        MyColumnO1.HeaderText = Application(Session("Language") & " Tier 2")
        MyColumnO1.DataField = "Version"
        DataGrid1.Columns.Add(MyColumnO1)

        MyColumnO4 = New BoundColumn
        MyColumnO4.HeaderText = Application(Session("Language") & " Tier 3")
        MyColumnO4.DataField = "Platform"
        DataGrid1.Columns.Add(MyColumnO4)

        MyColumnO2 = New BoundColumn
        MyColumnO2.HeaderText = Application(Session("Language") & " Tier 4")
        MyColumnO2.DataField = "DB"
        DataGrid1.Columns.Add(MyColumnO2)

        MyColumnO8 = New BoundColumn
        MyColumnO8.HeaderText = Application(Session("Language") & " Assigned To Group")
        MyColumnO8.DataField = "AssignedToGroup"
        DataGrid1.Columns.Add(MyColumnO8)

        MyColumnO5 = New BoundColumn
        MyColumnO5.HeaderText = Application(Session("Language") & " Priority")
        MyColumnO5.DataField = "Priority"
        DataGrid1.Columns.Add(MyColumnO5)

        ' Only admins get the delete column, so the Delete_Click command can only come from an
        ' admin's grid.
        If Session("IsAdmin") = True Then
            Dim MyColumnOD As New ButtonColumn
            MyColumnOD.HeaderText = Application(Session("Language") & " Delete?")
            MyColumnOD.DataTextField = "C1"
            MyColumnOD.CommandName = "Delete_Click"
            MyColumnOD.ItemStyle.ForeColor = System.Drawing.Color.Blue
            DataGrid1.Columns.Add(MyColumnOD)
        End If

        'set datagrid datasource to the DataSet just created (myDataSet) 
        DataGrid1.DataSource = myDataSet.Tables(0)
        DataGrid1.DataBind()
        ' With no rows the grid and page label are hidden; criteria starting with "1=2" mean no
        ' search was run, so no "No Search Results" text is shown.
        If DataGrid1.Items.Count = 0 Then
            Me.PageLabel1.Visible = False
            Me.DataGrid1.Visible = False
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                Me.NumFoundLabel.Text = ""
            Else
                Me.NumFoundLabel.Text = Application(Session("Language") & " No Search Results")
                Me.NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            ' The page number is one-based for display: index 0 of 3 pages reads "1 Of 3".
            Me.PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            Me.PageLabel1.Visible = True
            Me.PageLabel1.ForeColor = System.Drawing.Color.White
            Me.DataGrid1.Visible = True
            Dim DB_SO As Integer
            Dim DB_EO As Integer
            ' The first row number assumes 20 rows per page: on index 2 it is 3*20-19 = 41, and
            ' with 15 rows shown the last is 41+15-1 = 55, giving "41-55".
            DB_SO = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            DB_EO = DB_SO + DataGrid1.Items.Count - 1
            Me.NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & DB_SO & "-" & DB_EO & " " & Application(Session("Language") & " Of") & " " & numRows
            Me.NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If
        myAdapter.Dispose()
        objBizX = Nothing
        ' The page index is set again from session after binding so the grid keeps the saved page
        ' for later events in this request.
        If Not IsNothing(Session("QuickTicketDatagridPage")) Then
            DataGrid1.CurrentPageIndex = Session("QuickTicketDatagridPage")
        End If
errorhandler:
    End Sub

    ''' <summary>
    ''' Releases every record lock owned by this login, records the agent as logged out, ends the
    ''' session and returns to login.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click
        Dim objBiz As Object
        If Session("Tracing") = "False" Then
            ' Resume Next lets each step run even if an earlier one fails, so the session is still
            ' abandoned.
            On Error Resume Next
        End If
        Dim strSQL As String
        ' Quotes are doubled because the login ID is placed inside a quoted SQL literal.
        strSQL = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'"
        objBiz = CreateObject("EasyAccess.Biz")
        objBiz.EADelete("RecordLock", strSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = Nothing
        'Log Out
        objBiz = CreateObject("EasyAccess.Biz")
        objBiz.SaveAgentStatus(Replace(Session("LoginID"), "'", "''"), "Logged Out", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = Nothing
        Session.Abandon()
        Response.Redirect("Login.aspx")
errorhandler:

    End Sub
    ''' <summary>
    ''' Checks the stored status of this login: the Agents table first, then LDAPLogin if there is
    ''' no agent row; a missing row or "Logged Out" means False.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        Dim myQueryString As String
        If Session("Tracing") = "False" Then
            On Error GoTo errorhandler
        End If
        StillLoggedIn = False

        myQueryString = Replace(Session("LoginID"), "'", "''")
        Dim objBiz As Object
        Dim rsBiz As ADODB.Recordset
        objBiz = CreateObject("EasyAccess.biz")
        rsBiz = objBiz.EAGet("Agents", "Status", "AgentID ='" & myQueryString & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rsBiz.EOF Then
            StillLoggedIn = False

            rsBiz.Close()
            objBiz = Nothing
            objBiz = CreateObject("EasyAccess.biz")
            rsBiz = objBiz.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & myQueryString & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsBiz.EOF Then
                StillLoggedIn = False
            Else
                ' For LDAP rows a null status counts as logged in, because only a non-null "Logged
                ' Out" gives False.
                If Not IsDBNull(rsBiz.Fields("Status").Value) AndAlso rsBiz.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            rsBiz.MoveFirst()
            ' For agent rows a null status counts as logged out, unlike the LDAP branch.
            If IsDBNull(rsBiz.Fields("Status").Value) = True Then
                StillLoggedIn = False
            Else
                ' Any status other than "Logged Out" counts as logged in.
                If rsBiz.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        rsBiz.Close()
        objBiz = Nothing
errorhandler:

    End Function
    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        ' Unlike most handlers, errors here always go to the label regardless of Tracing.
        On Error GoTo errorhandler
       
        Response.Redirect("ChangePassword.aspx")
errorhandler:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    ''' <summary>
    ''' Sets the open-incidents flag and clears the priority-one flag so the search page runs just
    ''' that preset.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' The reverse of LinkButton2_Click: sets the priority-one flag and clears the open-incidents
    ''' flag.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' The incident page reads StartNewIncident to start a blank incident instead of loading a
    ''' locked one.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub
    Private Sub SiteFeedback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SiteFeedback.Click
        Response.Redirect("Company.aspx")
    End Sub
    Private Sub FrequentlyAsked_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FrequentlyAsked.Click
        Response.Redirect("Contact.aspx")
    End Sub

    Private Sub Worklog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Worklog.Click
        Response.Redirect("Worklog.aspx")
    End Sub
    Private Sub Attachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attachments.Click
        Response.Redirect("Attachments.aspx")
    End Sub
    Private Sub Audit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Audit.Click
        Response.Redirect("Audit.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub
    ''' <summary>
    ''' Clears incident data held by the business class; any error is ignored so opening a quick
    ''' ticket is never blocked by it.
    ''' </summary>
    Public Sub ClearDirtyData()

        On Error Resume Next
        Dim objBiz As New bizClass
        objBiz.ClearIncidentDirtyData()
        objBiz = Nothing
    End Sub
    ''' <summary>
    ''' Copies the current incident's four tier values into the knowledgebase search keys; each key
    ''' is removed first so a tier missing on the incident does not keep an older value.
    ''' </summary>
    Private Sub Knowledgebase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Knowledgebase.Click

        Session.Remove("KBSearchTier1")
        If Not IsNothing(Session("IncidentProduct")) Then
            Session.Add("KBSearchTier1", Session("IncidentProduct"))
        End If
        Session.Remove("KBSearchTier2")
        If Not IsNothing(Session("IncidentVersion")) Then
            Session.Add("KBSearchTier2", Session("IncidentVersion"))
        End If
        Session.Remove("KBSearchTier3")
        If Not IsNothing(Session("IncidentPlatform")) Then
            Session.Add("KBSearchTier3", Session("IncidentPlatform"))
        End If
        Session.Remove("KBSearchTier4")
        If Not IsNothing(Session("IncidentDatabase")) Then
            Session.Add("KBSearchTier4", Session("IncidentDatabase"))
        End If
        ' KBIncidentSearch tells the search page it was opened from an incident.
        Session.Remove("KBIncidentSearch")
        Session.Add("KBIncidentSearch", "True")

        Response.Redirect("KnowledgebaseSearch.aspx")
    End Sub

    ''' <summary>
    ''' First step of a two-step delete: the button turns into an "Are you sure?" prompt and Yes and
    ''' No become clickable.
    ''' </summary>
    Private Sub DeletePreSavedCriteria_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeletePreSavedCriteria.Click
        DeletePreSavedCriteria.Enabled = False
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Are you sure?")
        Yes.Enabled = True
        No.Enabled = True
    End Sub

    ''' <summary>
    ''' Confirms the delete: removes the incident row whose ID is in RecordLockQuickTicketID, resets
    ''' selection and paging to the first page, and reloads the page.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click
        Dim myReturn As String
        Dim objBiz As Object
        Dim strSQL As String
        Dim agCriteria As New ADODB.Recordset
        If Session("Tracing") = "False" Then
            On Error GoTo errorhandler
        End If
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Quick Ticket")
        Yes.Enabled = False
        No.Enabled = False
        objBiz = CreateObject("EasyAccess.Biz")
        ' The ID comes from session, set by the grid's Delete_Click command; no delete runs
        ' without that step first.
        myReturn = objBiz.EADelete("Incident", "IncidentID = " & Session("RecordLockQuickTicketID"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = Nothing
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Quick Ticket")
        Yes.Enabled = False
        No.Enabled = False
        Session.Remove("RecordLockQuickTicketID")
        Session.Remove("HighlightedQuickTicketID")
        Session.Remove("QuickTicketDatagridPage")
        ' Page 0 is stored because the deleted row may have been the last on its page.
        Session.Add("QuickTicketDatagridPage", 0)
        DataGrid1.CurrentPageIndex = 0

        Response.Redirect("QuickTicket.aspx")

errorhandler:
    End Sub

    ''' <summary>
    ''' Cancels the confirmation and restores the delete button; the selected row stays in session.
    ''' </summary>
    Private Sub No_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles No.Click
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Quick Ticket")
        Yes.Enabled = False
        No.Enabled = False


    End Sub

    ''' <summary>
    ''' Drops the selected row, pending delete and saved page, then reloads so the grid starts again
    ''' at page one with nothing highlighted.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        Session.Remove("RecordLockQuickTicketID")
        Session.Remove("HighlightedQuickTicketID")
        Session.Remove("QuickTicketDatagridPage")
        DataGrid1.CurrentPageIndex = 0
        Yes.Enabled = False
        No.Enabled = False
        DeletePreSavedCriteria.Enabled = False
        Response.Redirect("QuickTicket.aspx")
    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        Response.Redirect("IncidentConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click

        Response.Redirect("HelpConsole.aspx")

    End Sub
End Class
