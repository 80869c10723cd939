' Administrative page that lists the current record locks in a paged grid, lets an administrator
' delete one lock or all of them through a two-click confirmation, and edits the lock timeout and
' the on/off setting. All data access goes through a late-bound COM business object created by
' ProgID. That object returns ADO recordsets, which BindData copies into a DataSet for DataGrid1.
' State between requests lives in the session: the selected row index and its key, the grid page
' index, and the login and admin flags that Page_Load and the action handlers check. Page_Load
' binds the grid on every request. ASP.NET raises control events after Load, so handlers that
' change data call BindData again to show the result.
Imports System.Drawing
Imports System.Web.UI.WebControls

Public Class recordlocking
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "


    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents DeleteAllRecordLocks As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteRecordLock As System.Web.UI.WebControls.Button
    Protected WithEvents MinutesLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SaveRecordLockConfig As System.Web.UI.WebControls.Button
    Protected WithEvents RecordLockingEnabledLabel As System.Web.UI.WebControls.Label
    Protected WithEvents RecordlockTimeoutLabel As System.Web.UI.WebControls.Label
    Protected WithEvents RecordLockTimeoutInterval As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' No and Yes confirm or cancel a single-lock delete. DeleteRecordLock_Click enables them, and
    ''' both of their handlers disable them again.
    ''' </summary>
    Protected WithEvents No As System.Web.UI.WebControls.Button
    Protected WithEvents Yes As System.Web.UI.WebControls.Button

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    'Header
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents HelpLink As System.Web.UI.WebControls.HyperLink
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents AgentLogin As System.Web.UI.WebControls.Button
    Protected WithEvents Email As System.Web.UI.WebControls.Button
    Protected WithEvents Settings As System.Web.UI.WebControls.Button
    Protected WithEvents Licensing As System.Web.UI.WebControls.Button
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents SystemMessages As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Item index 0 is selected when the stored setting is "TRUE", and index 1 otherwise.
    ''' SaveRecordLockConfig_Click writes "TRUE" only when the selected item's text is "Yes".
    ''' </summary>
    Protected WithEvents RecordLockingEnabled As System.Web.UI.WebControls.RadioButtonList
    ''' <summary>
    ''' AllYes and AllNo do the same job for the delete-all confirmation that
    ''' DeleteAllRecordLocks_Click starts.
    ''' </summary>
    Protected WithEvents AllYes As System.Web.UI.WebControls.Button
    Protected WithEvents AllNo As System.Web.UI.WebControls.Button
    Protected WithEvents AdministratorConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents dbid As System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Runs on every request, first load and postback alike. The gate checks come first, so
    ''' contacts, expired sessions and non-administrators never reach the grid. Next the lock
    ''' settings are loaded once, then the grid is bound with the saved page and highlight restored.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Session.Item("Tracing") = "False" Then
            ' With tracing off, any runtime error jumps to L0 and the rest of the load is skipped
            ' silently. With any other Tracing value, errors are raised normally.
            On Error GoTo L0
        End If

        ' Contact logins are sent back to their own console page rather than shown this
        ' administration page.
        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session.Item("ConsolePage"))
        End If

        If Not IsNothing(Session.Item("LCID")) Then
            ' A stored LCID of 0 counts as unset, so the session keeps its current culture.
            If Session.Item("LCID") <> 0 Then
                Session.LCID = Session.Item("LCID")
            End If
        End If

        ErrorMessage.Text = ""
        ' Any non-null LoggedIn value counts as logged in. A missing value means the session
        ' expired or never logged in.
        If Not Session.Item("LoggedIn") Is Nothing Then
        Else
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If Session.Item("IsAdmin") = False Then
            ' Non-administrators get a client-side VBScript message box written into the
            ' ErrorMessage literal. Exiting here leaves the grid unbound.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You must be an Administrator to view this page. "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' LDAP agents skip the status lookup. For everyone else, a Logged Out status, a missing
        ' row or a trapped lookup error all send the user to the login page.
        If StillLoggedIn() = False And Session.Item("LoginType") <> "LDAP-Agent" Then
            Response.Redirect("Login.aspx")
        End If

        ' Settings are read only on the first request, so values the user typed are not
        ' overwritten by the stored ones on postback.
        If Page.IsPostBack = False Then
            Dim rsAdministrator As New ADODB.Recordset
            Dim obj As Object
            obj = CreateObject("EasyAccess.biz")
            rsAdministrator = obj.getRecordLockConfiguration(Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            ' An empty recordset leaves both controls at their markup defaults.
            If rsAdministrator.EOF Then
            Else
                rsAdministrator.MoveFirst()
                If IsDBNull(rsAdministrator.Fields.Item("LockTimeOut").Value) Then
                Else
                    RecordLockTimeoutInterval.Text = rsAdministrator.Fields.Item("LockTimeout").Value
                End If
                If IsDBNull(rsAdministrator.Fields.Item("RecordLocking").Value) Then
                Else
                    ' The comparison is exact: only "TRUE" selects the first item, and any other
                    ' non-null text selects the second.
                    If rsAdministrator.Fields.Item("RecordLocking").Value = "TRUE" Then
                        RecordLockingEnabled.SelectedIndex = 0
                    Else
                        RecordLockingEnabled.SelectedIndex = 1
                    End If
                End If
            End If
            rsAdministrator.Close()
            obj = Nothing
        End If

        ' Restores the page chosen earlier in this session. DataGrid1_Paged, DataGrid1_Click and
        ' both delete handlers keep this value current.
        If Not IsNothing(Session.Item("RecordLockingPageIndex")) Then
            DataGrid1.CurrentPageIndex = Session.Item("RecordLockingPageIndex")
        End If

        BindData()

        'If the user clicks the highlighted recordlock row while on the record locking page, 
        'highlight the recordlock row again after the page loads for clarity.
        If Not IsNothing(Session.Item("HighlightedRecordLockID")) AndAlso CInt(Session.Item("HighlightedRecordLockID")) < DataGrid1.Items.Count Then
            DataGrid1.SelectedIndex = Session.Item("HighlightedRecordLockID")
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
        End If

L0:
    End Sub

    ''' <summary>
    ''' Page_Load has already bound the old page by the time this event fires, so the grid is bound
    ''' again here with the new index. The highlight is cleared because its row index belonged to
    ''' the previous page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        If Session.Item("IsAdmin") = False Then
            Exit Sub
        End If
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("HighlightedRecordLockID")
        'Added Temporarily to fix navigation bug from Queue/Object Pages to their lists.
        Session.Remove("RecordLockingPageIndex")
        Session.Add("RecordLockingPageIndex", DataGrid1.CurrentPageIndex)
        BindData()
    End Sub

    ''' <summary>
    ''' Only the EAModuleID_Click command, raised by the ID button column that BindData builds, is
    ''' acted on. Any other command name falls through with no effect.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        'Here we work out which button raised the command event.
        'Then we can take appropriate action. Note that the CommandName and CommandArgument associated with the
        'link button can be accessed via e.CommandName and e.CommandArgument
        If e.CommandName = "EAModuleID_Click" Then
            Dim strRecordLockID As String
            'As this is an anchor we need to extract the appropriate piece of data from the 
            'datagrid item in question
            'The command argument contains the index of the item, not associated with the DataKey
            ' We are using the ItemIndex of the DataGrid item to get the index.
            'This is then used to look up the appropriate DataKey 'which is stored as part of the 
            'datagrid as a comma separated string of names - in this case we only have one key....
            strRecordLockID = DataGrid1.DataKeys(e.Item.ItemIndex)
            ' Session keys are case-insensitive, so this is the same entry that Page_Load and the
            ' delete handlers read as HighlightedRecordLockID. The row index drives the highlight,
            ' and the key stored next is what Yes_Click deletes.
            Session.Remove("HighlightedRecordlockID")
            Session.Add("HighlightedRecordlockID", e.Item.ItemIndex)
            Session.Remove("HighlightedRecordLock")
            Session.Add("HighlightedRecordLock", strRecordLockID)
            'Added Temporarily to fix navigation bug from Queue/Object Pages to their lists.
            Session.Remove("RecordLockingPageIndex")
            Session.Add("RecordLockingPageIndex", DataGrid1.CurrentPageIndex)
            ' The redirect starts a fresh request, so Page_Load runs its first-load branch and
            ' re-applies the stored page and highlight. The RecordLockID query value is not read
            ' anywhere in this class.
            Response.Redirect("RecordLocking.aspx?RecordLockID=" & strRecordLockID)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch on each call. It fetches all RecordLock rows (up to 99999,
    ''' ordered by EAModuleID), copies them into a DataSet table and recreates the four columns. It
    ''' then clamps the page index, binds, and updates the labels and delete buttons to match.
    ''' </summary>
    Sub BindData()

        If Session.Item("Tracing") = "False" Then
            On Error GoTo L0
        End If

        ' BindData is also called from event handlers, so it repeats the session check instead of
        ' relying on Page_Load.
        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx")
        End If
        Dim rsRecordLockTest As New ADODB.Recordset
        Dim obj As Object
        obj = CreateObject("EasyAccess.biz")
        rsRecordLockTest = obj.EAGet("RecordLock", "*", "1=1", 99999, "EAModuleID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        Dim rsCount As Object
        ' RecordCount is the total across all pages and supplies the "of N" part of NumFoundLabel.
        rsCount = rsRecordLockTest.RecordCount
        Dim objDataAdapter As New OleDb.OleDbDataAdapter
        Dim objDataSet As New DataSet
        ' This Fill overload copies the ADO recordset's rows into a new table named Results, so
        ' the grid binds to an in-memory copy.
        objDataAdapter.Fill(objDataSet, rsRecordLockTest, "Results")
        ' BindData can run twice in one request (first in Page_Load, then in a paging or delete
        ' handler), so clearing first keeps each column from appearing twice.
        DataGrid1.Columns.Clear()

        'We create a Datagrid ButtonColumn and three BoundColumn objects and set their properties
        'Colum one will be a command column called EAModuleID
        'When the user clicks the recordlock id link button, the page will fire a command click event
        ' that will redirect the page with the appropriate querystring value appended
        Dim btnEAModuleIDCol As New ButtonColumn()
        btnEAModuleIDCol.HeaderText = "ID"
        btnEAModuleIDCol.DataTextField = "EAModuleID"
        ' DataGrid1_Click tests for exactly this command name, so the two must stay the same.
        btnEAModuleIDCol.CommandName = "EAModuleID_Click"
        btnEAModuleIDCol.ItemStyle.ForeColor = Color.Blue
        btnEAModuleIDCol.ItemStyle.Width = Unit.Pixel(50)
        DataGrid1.Columns.Add(btnEAModuleIDCol)

        Dim EAModule As New BoundColumn()
        EAModule.HeaderText = "EAModule"
        EAModule.DataField = "EAModule"
        EAModule.ItemStyle.Width = Unit.Pixel(100)
        DataGrid1.Columns.Add(EAModule)

        Dim btnLockOwnerCol As New BoundColumn()
        btnLockOwnerCol.HeaderText = "Lock Owner"
        btnLockOwnerCol.DataField = "LockOwner"
        btnLockOwnerCol.ItemStyle.Width = Unit.Pixel(100)
        DataGrid1.Columns.Add(btnLockOwnerCol)

        Dim btnLockTimeCol As New BoundColumn()
        btnLockTimeCol.HeaderText = "Lock Time"
        btnLockTimeCol.DataField = "LockTime"
        btnLockTimeCol.ItemStyle.Width = Unit.Pixel(200)
        DataGrid1.Columns.Add(btnLockTimeCol)

        ' If the saved page starts past the last row, the grid goes back to the first page. For
        ' example, with PageSize 20 and 40 rows, index 2 gives 40 >= 40 and resets to 0. An empty
        ' table also ends up on index 0.
        If DataGrid1.CurrentPageIndex * DataGrid1.PageSize >= objDataSet.Tables(0).Rows.Count Then DataGrid1.CurrentPageIndex = 0
        'We bind the data from our dataset to the DataGrid
        DataGrid1.DataSource = objDataSet.Tables(0)
        DataGrid1.DataBind()

        'Here we set values to be displayed above the Datagrid, and enable or disable certain buttons
        'when the datagrid has no values.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
            NumFoundLabel.ForeColor = Color.White
            ' Both delete buttons are disabled when there is nothing to delete, so neither
            ' confirmation can start.
            DeleteAllRecordLocks.Enabled = False
            DeleteRecordLock.Enabled = False
        Else
            PageLabel1.Text = "Viewing Page " & DataGrid1.CurrentPageIndex + 1 & " of " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            Dim itemStartNumber As Integer
            Dim itemEndNumber As Integer
            ' Rows are counted as 20 per page here. Page index 2 gives (3*20)-19 = 41, and with 7
            ' rows shown the end is 41+7-1 = 47, displayed as "41-47 of" the total.
            itemStartNumber = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            itemEndNumber = (itemStartNumber + DataGrid1.Items.Count) - 1
            NumFoundLabel.Text = "Displaying " & itemStartNumber & "-" & itemEndNumber & " of " & rsCount & " Record Locks Found"
            NumFoundLabel.ForeColor = Color.White
            DeleteAllRecordLocks.Enabled = True
            DeleteRecordLock.Enabled = True
        End If
        ' Only the adapter is disposed; the DataSet stays bound as the grid's data source for this
        ' request.
        objDataAdapter.Dispose()
        obj = Nothing
L0:
    End Sub

    ''' <summary>
    ''' These handlers are plain redirects to other administration pages and carry no state.
    ''' </summary>
    Private Sub Agents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Agents.aspx")
    End Sub

    Private Sub Groups_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Groups.aspx")
    End Sub

    Private Sub AgentAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("agentassignments.aspx")
    End Sub

    Private Sub Notifications_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("notifications.aspx")
    End Sub

    Private Sub ServiceLevelAgreements_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("sla.aspx")
    End Sub

    Private Sub RecordLocking_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("recordlocking.aspx")
    End Sub

    Private Sub Licensing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Licensing.Click
        Response.Redirect("licensing.aspx")
    End Sub

    Private Sub Settings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Settings.Click
        Response.Redirect("settings.aspx")
    End Sub

    Private Sub Auditing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("auditing.aspx")
    End Sub

    Private Sub Email_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Email.Click
        Response.Redirect("email.aspx")
    End Sub

    Private Sub Categorizations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Categorization.aspx")
    End Sub

    ''' <summary>
    ''' Second step of the single delete. It removes the RecordLock row whose EAModuleID equals the
    ''' key stored by DataGrid1_Click, then restores the delete button. It rebinds from page 0
    ''' because the saved page and row may no longer exist.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session.Item("IsAdmin") = False Then
            Exit Sub
        End If
        ' The admin check comes before the error trap, so a non-administrator leaves without any
        ' deletion being attempted.
        If Session.Item("Tracing") = "False" Then
            On Error GoTo L0
        End If
        Dim rsRecordLockDelete
        Dim obj As Object
        obj = CreateObject("EasyAccess.biz")
        rsRecordLockDelete = obj.EADelete("RecordLock", "EAModuleID = " & Session.Item("HighlightedRecordLock"), Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        obj = Nothing
        Yes.Enabled = False
        No.Enabled = False
        DeleteRecordLock.Enabled = True
        DeleteRecordLock.Text = "Delete Recordlock"
        'Reset the datagrid index to 0 so pageload works correctly. Otherwise, the page tries to load an index
        'that may not currently exist after a recordlock is deleted. 
        Session.Remove("HighlightedRecordLockID")
        Session.Remove("RecordLockingPageIndex")
        Session.Add("RecordLockingPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        BindData()
L0:
    End Sub

    ''' <summary>
    ''' First step of the two-click delete. A row must already be selected in this session; the
    ''' handler then swaps the button for the Yes/No pair instead of deleting anything.
    ''' </summary>
    Private Sub DeleteRecordLock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteRecordLock.Click
        If IsNothing(Session.Item("HighlightedRecordLockID")) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select a Record Lock to delete."", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
        Else
            Yes.Enabled = True
            No.Enabled = True
            DeleteRecordLock.Enabled = False
            DeleteRecordLock.Text = "Are you sure?"
        End If
    End Sub

    ''' <summary>
    ''' Cancels the single delete and puts the buttons back as they were before
    ''' DeleteRecordLock_Click. The session selection is kept, so the user can try again.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        Yes.Enabled = False
        No.Enabled = False
        DeleteRecordLock.Enabled = True
        DeleteRecordLock.Text = "Delete Recordlock"
        Exit Sub
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' Abandon drops every session value, including LoggedIn, so any later request for this
        ' page is sent to the login page.
        Session.Abandon()
        Response.Redirect("Login.aspx")
L0:
    End Sub

    ''' <summary>
    ''' Looks the login ID up first in Agents and, if no row is found there, in LDAPLogin. It
    ''' returns False for a Logged Out status or when neither table has the ID. A null Status counts
    ''' as logged out for agents but as logged in for LDAP logins. If an error is trapped at L0, the
    ''' function returns its default value, False.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        If Session.Item("Tracing") = "False" Then
            On Error GoTo L0
        End If
        Dim strAgentID As String
        ' Apostrophes are doubled because the ID is placed inside a quoted literal in the query
        ' condition; for example, ab'c becomes ab''c.
        strAgentID = Replace(Session.Item("LoginID"), "'", "''")
        Dim rsAgent As ADODB.Recordset
        Dim obj As Object
        obj = CreateObject("EasyAccess.biz")
        rsAgent = obj.EAGet("Agents", "Status", "AgentID ='" & strAgentID & "'", 1, "AgentID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        ' No agent row was found, so the first recordset is closed and a new object is created to
        ' query the LDAPLogin table with the same escaped ID.
        If rsAgent.EOF Then
            StillLoggedIn = False
            rsAgent.Close()
            obj = Nothing
            obj = CreateObject("EasyAccess.biz")
            rsAgent = obj.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & strAgentID & "'", 1, "LDAPLoginID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If rsAgent.EOF Then
                StillLoggedIn = False
            Else
                If Not IsDBNull(rsAgent.Fields.Item("Status").Value) AndAlso rsAgent.Fields.Item("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            rsAgent.MoveFirst()
            If IsDBNull(rsAgent.Fields.Item("Status").Value) Then
                StillLoggedIn = False
            Else
                If rsAgent.Fields.Item("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        ' Closes whichever recordset is current at this point, either the Agents one or its
        ' LDAPLogin replacement.
        rsAgent.Close()
        obj = Nothing
L0:
    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub
    ''' <summary>
    ''' Sets a session flag and then opens Search.aspx. Calling Remove before Add replaces any
    ''' earlier value for the flag, and the next two handlers use the same pattern.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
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
        ' The destination comes from the session; it is the same value Page_Load uses to send
        ' contact logins away.
        Response.Redirect(Session.Item("ConsolePage"))
    End Sub
    Private Sub AgentLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgentLogin.Click
        Response.Redirect("AgentLogins.aspx")
    End Sub
    Private Sub SystemMessages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SystemMessages.Click
        Response.Redirect("SystemMessages.aspx")
    End Sub

    ''' <summary>
    ''' Validates and saves the two settings. The on/off flag goes in element 0 as "TRUE" or
    ''' "FALSE", and the timeout text goes in element 1 of a three-element array passed to the
    ''' business object. A blank or non-numeric timeout shows a message box and nothing is saved.
    ''' </summary>
    Private Sub SaveRecordLockConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveRecordLockConfig.Click
        Dim strResult As String
        If Session.Item("IsAdmin") = False Then
            Exit Sub
        End If
        If Session.Item("Tracing") = "False" Then
            On Error GoTo L0
        End If
        Dim arrRecordLockConfig(2)
        If RecordLockingEnabled.SelectedItem.Text = "Yes" Then
            arrRecordLockConfig(0) = "TRUE"
        Else
            arrRecordLockConfig(0) = "FALSE"
        End If
        ' Empty text stops the save with a prompt. The IsNumeric test that follows rejects text
        ' such as "ten".
        If IsNothing(RecordLockTimeoutInterval.Text) Or RecordLockTimeoutInterval.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter a Recordlock Timeout Value. "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            If IsNumeric(RecordLockTimeoutInterval.Text) Then
            Else
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Recordlock Timeout value as a whole number in Minutes. "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        ' The timeout is passed as the text the user typed, after the numeric check above.
        arrRecordLockConfig(1) = RecordLockTimeoutInterval.Text
        Dim obj As Object
        obj = CreateObject("EasyAccess.biz")
        strResult = obj.saveRecordLockConfiguration(arrRecordLockConfig, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        obj = Nothing
L0:
    End Sub

    ''' <summary>
    ''' First step of delete-all. Nothing is deleted here; the handler only disables this button and
    ''' enables the AllYes/AllNo pair.
    ''' </summary>
    Private Sub DeleteAllRecordLocks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAllRecordLocks.Click
        DeleteAllRecordLocks.Text = "Are You Sure?"
        DeleteAllRecordLocks.Enabled = False
        AllNo.Enabled = True
        AllYes.Enabled = True
    End Sub

    ''' <summary>
    ''' Deletes every RecordLock row using the always-true condition 1=1, then restores the buttons
    ''' and rebinds from page 0. The highlight is dropped because the row it pointed to no longer
    ''' exists.
    ''' </summary>
    Private Sub AllYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllYes.Click
        If Session.Item("IsAdmin") = False Then
            Exit Sub
        End If
        If Session.Item("Tracing") = "False" Then
            On Error GoTo L0
        End If
        Dim rsRecordLock
        Dim obj As Object
        obj = CreateObject("EasyAccess.biz")
        rsRecordLock = obj.EADelete("RecordLock", "1=1", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        obj = Nothing
        AllYes.Enabled = False
        AllNo.Enabled = False
        DeleteAllRecordLocks.Enabled = True
        DeleteAllRecordLocks.Text = "Delete All Record Locks"
        'Reset the datagrid index to 0 so pageload works correctly. Otherwise, the page tries to load an index
        'that may not currently exist after a recordlock is deleted.
        Session.Remove("HighlightedRecordLockID")
        Session.Remove("RecordLockingPageIndex")
        Session.Add("RecordLockingPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        BindData()
L0:
    End Sub

    ''' <summary>
    ''' Cancels delete-all and restores the button's original label and state without touching any
    ''' data.
    ''' </summary>
    Private Sub AllNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllNo.Click
        AllYes.Enabled = False
        AllNo.Enabled = False
        DeleteAllRecordLocks.Enabled = True
        DeleteAllRecordLocks.Text = "Delete All Record Locks"
    End Sub

    ''' <summary>
    ''' Returns to the administration console through a fixed page name, unlike MainConsole, which
    ''' reads its target from the session.
    ''' </summary>
    Private Sub AdministratorConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
        Response.Redirect("AdministratorConsole.aspx")
    End Sub
End Class
