''' <summary>
''' Admin page that maintains the list of audited fields. An administrator picks a licensed module
''' and then one of that module's table columns, and adds the pair to the AuditFields table; a row
''' can also be chosen in the grid and deleted. Page_Load gates access, fills the module and column
''' lists, restores the grid page and highlight from session, and then calls BindData, which every
''' add, delete and page change also calls to rebuild the grid. Selection travels through session
''' keys: a grid click stores the row index, page index and record key, then redirects back here so
''' Page_Load can reapply them. When Session("Tracing") is "False", most handlers jump to a label
''' that ends them, so errors either end quietly or appear as a message box.
''' </summary>
Public Class auditing
	Inherits System.Web.UI.Page

	''' <summary>
	''' Disabled until a grid row is chosen; Page_Load enables it whenever
	''' Session("RecordLockAuditID") is set, and delete and paging switch it off again.
	''' </summary>
	Protected WithEvents DeleteAuditField As Global.System.Web.UI.WebControls.Button
	Protected WithEvents SelectFieldToAuditLabel As Global.System.Web.UI.WebControls.Label
	Protected WithEvents SelectFieldToAuditButton As Global.System.Web.UI.WebControls.Button
	Protected WithEvents AuditHelpLabel As Global.System.Web.UI.WebControls.Label
	''' <summary>
	''' Column names of the chosen module's table, headed by a blank entry that the add handler
	''' rejects.
	''' </summary>
	Protected WithEvents SelectFieldtoAudit As Global.System.Web.UI.WebControls.DropDownList
	Protected WithEvents About As Global.System.Web.UI.WebControls.LinkButton
	Protected WithEvents SiteFeedback As Global.System.Web.UI.WebControls.LinkButton
	Protected WithEvents StartNewIncident As Global.System.Web.UI.WebControls.LinkButton
	Protected WithEvents LinkButton2 As Global.System.Web.UI.WebControls.LinkButton
	Protected WithEvents LinkButton1 As Global.System.Web.UI.WebControls.LinkButton
	Protected WithEvents FrequentlyAsked As Global.System.Web.UI.WebControls.LinkButton
	Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton
	Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton
	Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button
	Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton
	Protected WithEvents Auditing As Global.System.Web.UI.WebControls.Button
	Protected WithEvents Escalations As Global.System.Web.UI.WebControls.Button
	Protected WithEvents Notifications As Global.System.Web.UI.WebControls.Button
	Protected WithEvents AgentAssignments As Global.System.Web.UI.WebControls.Button
	Protected WithEvents GroupAssignments As Global.System.Web.UI.WebControls.Button
	Protected WithEvents Categorizations As Global.System.Web.UI.WebControls.Button
	Protected WithEvents Groups As Global.System.Web.UI.WebControls.Button
	Protected WithEvents Agent As Global.System.Web.UI.WebControls.Button
	''' <summary>
	''' Licensed modules headed by a blank entry; items are added only while the list is empty, so
	''' later requests skip the fill.
	''' </summary>
	Protected WithEvents EAModule As Global.System.Web.UI.WebControls.DropDownList
	Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
	''' <summary>
	''' Its columns are built in code by BindData; the first one raises the AuditID_Click command.
	''' </summary>
	Protected WithEvents DataGrid1 As Global.System.Web.UI.WebControls.DataGrid
	Protected WithEvents NumFoundLabel As Global.System.Web.UI.WebControls.Label
	Protected WithEvents PageLabel1 As Global.System.Web.UI.WebControls.Label
	Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button
	Protected WithEvents AdministratorConsole As Global.System.Web.UI.WebControls.LinkButton
	Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton
	Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.ID = "Auditting"
	End Sub

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
	End Sub

	''' <summary>
	''' Runs on every request, including postbacks and the redirect that follows a grid click, so
	''' the session-driven page index, highlight and delete state are reapplied each time.
	''' </summary>
	Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		'Put user code to initialize the page here

		If Session("Tracing") = "False" Then
			' With tracing off, any error below jumps to ErrorHandler and the load ends silently;
			' otherwise errors propagate as normal.
			On Error GoTo ErrorHandler
		End If

		' Contact logins are sent back to their own console page before any admin checks.
		If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
			Response.Redirect(Session("ConsolePage"))
		End If

		Dim oConn As Object

		If Not IsNothing(Session("LCID")) Then
			' A stored LCID of 0 is skipped, leaving the session's existing locale.
			If Session("LCID") <> 0 Then
				Session.LCID = CInt(Session("LCID"))
			End If
		End If

		If Session("LoggedIn") Is Nothing Then
			Response.Redirect("Login.aspx?SessionTimeout=True")
		End If

		'Only allow EAHD admins to view this page.
		If Session("IsAdmin") = False Then
			' Non-admins get a client-side message, and the rest of the load, including grid
			' binding, is skipped.
			Response.Write("<script language=""vbscript"">MsgBox(""You must be an EasyAccessHelpDesk Administrator to view this page."")</script>")
			Exit Sub
		End If

		' And does not short-circuit, so StillLoggedIn queries the database even for LDAP-Agent
		' logins, which then stay on the page whatever it returns.
		If Not StillLoggedIn() And Session("LoginType") <> "LDAP-Agent" Then
			Response.Redirect("Login.aspx")
		End If

		'********************Deterimebn Modules Installed
		Dim oRst As ADODB.Recordset
		' Fills the module list only when it has no items; once filled, this block is skipped so
		' entries are not added twice.
		If EAModule.Items.Count < 1 Then
			'add blank entry before date entered
			EAModule.Items.Add(" ")

			oConn = CreateObject("EasyAccess.biz")
			' Up to 100 licensed modules, sorted by name, are appended after the blank entry.
			oRst = oConn.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If Not oRst.EOF Then
				oRst.MoveFirst()
			End If
			While Not oRst.EOF
				EAModule.Items.Add(oRst.Fields("EAModule").Value)

				oRst.MoveNext()
			End While

			oRst.Close()

			oConn = Nothing
		End If

		' On a first request the blank first entry is the selected module, so this branch is
		' normally skipped and the field list fills only when EAModule_SelectedIndexChanged runs.
		If Not Page.IsPostBack Then
			'See if they selected a Module to Audit
			If Trim(EAModule.SelectedItem.Text) <> "" Then
				'Create object
				oConn = CreateObject("EasyAccess.biz")

				'Get the Field Listing
				oRst = oConn.EASPGet("sp_columns '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
				' sp_columns returns one row per column of the named table; sorting the recordset
				' puts the names in A-Z order.
				oRst.Sort = "COLUMN_NAME Asc"

				SelectFieldtoAudit.Items.Add(" ")
				While Not oRst.EOF
					SelectFieldtoAudit.Items.Add(oRst.Fields("COLUMN_NAME").Value)

					oRst.MoveNext()
				End While

				oRst.Close()
				oConn = Nothing
			End If
		End If

		'Set the Datagrid Page Index if they campe back to this page
		If Not IsNothing(Session("AuditingPageIndex")) Then
			' The saved index is the one last set by paging, a grid click, an add or a delete.
			DataGrid1.CurrentPageIndex = CInt(Session("AuditingPageIndex"))
		End If

		' Binding must come before the highlight below, since SelectedItem only exists once the
		' rows are bound.
		BindData()

		'Highlight Selected record if set
		If Not IsNothing(Session("HighlightedAuditID")) Then
			' The stored value is the row's position within its page, not the audit ID; clicking
			' the third row stores 2, which selects the third row of the restored page.
			DataGrid1.SelectedIndex = CInt(Session("HighlightedAuditID"))
			DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
			DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
		End If

		'**********************Enable or Disable The Delete Button Based On User Selection
		If Not IsNothing(Session("RecordLockAuditID")) Then
			'Enable The Delete Button
			DeleteAuditField.Enabled = True
		End If

		Exit Sub

' Errors in Page_Load end it without any message, unlike the add and delete handlers.
ErrorHandler:
		Exit Sub
	End Sub

	Private Sub Agents_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Response.Redirect("Agents.aspx")
	End Sub

	Private Sub Groups_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Groups.Click
		Response.Redirect("Groups.aspx")
	End Sub

	Private Sub GroupAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupAssignments.Click
		Response.Redirect("GroupAssignments.aspx")
	End Sub

	Private Sub AgentAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgentAssignments.Click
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

	Private Sub Auditing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Response.Redirect("auditing.aspx")
	End Sub

	''' <summary>
	''' Deletes the audit row whose FieldAuditID was saved by DataGrid1_Click, then returns the grid
	''' to page 1 and clears the selection keys so the same key is not reused.
	''' </summary>
	Private Sub DeleteAuditField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAuditField.Click

		If Session("Tracing") = "False" Then
			On Error GoTo ErrorHandler
		End If

		If Session("LoggedIn") Is Nothing Then
			Response.Redirect("Login.aspx")
		End If

		' Non-admins are ignored here; Page_Load has already shown them the message.
		If Session("IsAdmin") = False Then
			Exit Sub
		End If

		Dim lngReteurnVal As Object

		Dim oRst As New ADODB.Recordset

		Dim bizObject As Object

		' The session key is used as a numeric FieldAuditID and concatenated into the delete
		' condition without quotes.
		bizObject = CreateObject("EasyAccess.biz")

		'Delete the selected Audit field
		lngReteurnVal = bizObject.EADelete("AuditFields", "FieldAuditID = " & Session("RecordLockAuditID"), Session("LoginType"), Session("LoginID"), Session.SessionID)

		bizObject = Nothing

		'Reset the Datagrid 
		Session.Remove("AuditingPageIndex")
		' Remove then Add replaces the saved page index; page 0 is stored because the deleted row
		' may have been the only one on a later page.
		Session.Add("AuditingPageIndex", 0)
		DataGrid1.CurrentPageIndex = 0

		BindData()

		'Disable The Delete Button
		DeleteAuditField.Enabled = False

		'********************************Clear Recordlocks
		Session.Remove("HighlightedAuditID")
		Session.Remove("RecordLockAuditID")

		Exit Sub

ErrorHandler:
		' ThreadAbortException comes from Response.Redirect ending the request and is not shown;
		' other errors become a VBScript MsgBox, with double quotes doubled and CR/LF turned into
		' spaces so the message stays a valid one-line string literal.
		If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then Response.Write("<script language=""vbscript"">MsgBox(""" & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """)</script>")
		Exit Sub
	End Sub

	''' <summary>
	''' Validates the field and module choices, rejects a pair already audited, saves the new pair,
	''' and shows the first grid page with no highlight.
	''' </summary>
	Private Sub SelectFieldToAuditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectFieldToAuditButton.Click

		If Session("Tracing") = "False" Then
			On Error GoTo ErrorHandler
		End If

		If Session("LoggedIn") Is Nothing Then
			Response.Redirect("Login.aspx")
		End If

		If Session("IsAdmin") = False Then
			Exit Sub
		End If

		'Adds the Selected Field to the audit list
		'Check to make sure the have selected a field
		If SelectFieldtoAudit.SelectedItem Is Nothing Then
			' Nothing is selected only when the list has no items, as before any module has been
			' chosen.
			Response.Write("<script language=""vbscript"">MsgBox(""Please select a Field to add to the Audit list."")</script>")
			Exit Sub
		End If

		'Check that the selected Field is not blank
		If Trim(SelectFieldtoAudit.SelectedItem.Text) = "" Then
			Response.Write("<script language=""vbscript"">MsgBox(""Please select a Field to add to the Audit list."")</script>")
			Exit Sub
		End If

		'Check that the have selected the Module to audit
		If Trim(EAModule.SelectedItem.Text) = "" Then
			' A blank module can still arrive with a filled field list, because choosing the blank
			' entry does not clear the fields loaded for the previous module.
			Response.Write("<script language=""vbscript"">MsgBox(""Please select the Module to Audit."")</script>")
			Exit Sub
		End If

		Dim lngReteurnVal As Object

		Dim oRst As New ADODB.Recordset

		Dim bizObject As Object
		bizObject = CreateObject("EasyAccess.biz")


		' Duplicate check: asks for at most 2 FieldAuditID values matching the same field and
		' module, and any row at all means the pair is already audited; single quotes are doubled
		' so names containing them stay inside the SQL literal.
		oRst = bizObject.EAGet("AuditFields", "FieldAuditID", "AuditField = '" & Replace(SelectFieldtoAudit.SelectedItem.Text, "'", "''") & "' And EAModule = '" & Replace(Trim(EAModule.SelectedItem.Text), "'", "''") & "'", 2, "FieldAuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

		If Not oRst.EOF Then
			oRst.Close()
			bizObject = Nothing
			'If the field already exist in the listing, Clear the Field Controls and Return
			Response.Write("<script language=""vbscript"">MsgBox(""This field is already being Audited. Please select another Field."")</script>")
			Exit Sub
		Else
			oRst.Close()
			bizObject = Nothing
		End If

		' Each element is a column = 'value' expression; only the first two of the 256 slots are
		' filled, and EASave receives them with the table and key column names.
		Dim strWhere(255) As Object

		strWhere(0) = "AuditField = '" & Replace(SelectFieldtoAudit.SelectedItem.Text, "'", "''") & "'"
		strWhere(1) = "EAModule = '" & Replace(Trim(EAModule.SelectedItem.Text), "'", "''") & "'"

		'add the field.
		bizObject = CreateObject("EasyAccess.biz")
		lngReteurnVal = bizObject.EASave("AuditFields", "FieldAuditID", strWhere, Session("LoginType"), Session("LoginID"), Session.SessionID)
		bizObject = Nothing

		'Set the Datagrid Page Index if they campe back to this page
		Session.Remove("AuditingPageIndex")
		Session.Add("AuditingPageIndex", 0)
		' Page 0 is shown because where the new row lands in the module, field descending order is
		' not worked out here.
		DataGrid1.CurrentPageIndex = 0

		BindData()

		'********************************Remove the Highlighted Listing ID
		Session.Remove("HighlightedAuditID")

		Exit Sub

ErrorHandler:
		If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then Response.Write("<script language=""vbscript"">MsgBox(""" & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """)</script>")
		Exit Sub
	End Sub

	''' <summary>
	''' Abandoning the session first means Login.aspx is reached with none of this page's session
	''' keys left.
	''' </summary>
	Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

		If Session("Tracing") = "False" Then
			On Error GoTo ErrorHandler
		End If

		Session.Abandon()
		Response.Redirect("Login.aspx")

		Exit Sub

ErrorHandler:
		Exit Sub
	End Sub

	''' <summary>
	''' Looks up the login's status row in Agents first, then in LDAPLogin if no agent matches. A
	''' missing row or a status of "Logged Out" gives False; a null status gives False for agents
	''' but True for LDAP logins. If an error is trapped, the function exits with its default value
	''' of False.
	''' </summary>
	Function StillLoggedIn() As Boolean

		If Session("Tracing") = "False" Then
			On Error GoTo ErrorHandler
		End If

		Dim myStr As String
		' Single quotes are doubled so the ID fits inside the quoted condition.
		myStr = Replace(Session("LoginID"), "'", "''")

		Dim bizObject As Object
		Dim oRst As ADODB.Recordset

		bizObject = CreateObject("EasyAccess.biz")
		oRst = bizObject.EAGet("Agents", "Status", "AgentID ='" & myStr & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
		If oRst.EOF Then
			StillLoggedIn = False

			oRst.Close()
			bizObject = Nothing

			' A fresh object is created for the second lookup after the first recordset was
			' closed.
			bizObject = CreateObject("EasyAccess.biz")
			oRst = bizObject.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & myStr & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

			If oRst.EOF Then
				StillLoggedIn = False
			ElseIf Not IsDBNull(oRst.Fields("Status").Value) AndAlso oRst.Fields("Status").Value = "Logged Out" Then
				StillLoggedIn = False
			Else
				StillLoggedIn = True
			End If
		Else
			oRst.MoveFirst()
			If IsDBNull(oRst.Fields("Status").Value) Then
				StillLoggedIn = False
			ElseIf oRst.Fields("Status").Value = "Logged Out" Then
				StillLoggedIn = False
			Else
				StillLoggedIn = True
			End If
		End If

		' Closes whichever recordset was opened last, either the agent one or the LDAP one.
		oRst.Close()
		bizObject = Nothing

		Exit Function

ErrorHandler:
		Exit Function
	End Function

	Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
		Response.Redirect("ChangeProfile.aspx")
	End Sub

	Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

		If Session("Tracing") = "False" Then
			On Error GoTo ErrorHandler
		End If

		Response.Redirect("ChangePassword.aspx")

		Exit Sub

ErrorHandler:
		Exit Sub
	End Sub

	''' <summary>
	''' Replaces the OpenIncidentRedirect session flag with "True" before going to Search.aspx.
	''' </summary>
	Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
		Session.Remove("OpenIncidentRedirect")
		Session.Add("OpenIncidentRedirect", "True")
		Response.Redirect("Search.aspx")
	End Sub

	''' <summary>
	''' Replaces the Priority1Redirect session flag with "True" before going to Search.aspx.
	''' </summary>
	Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
		Session.Remove("Priority1Redirect")
		Session.Add("Priority1Redirect", "True")
		Response.Redirect("Search.aspx")
	End Sub

	''' <summary>
	''' Replaces the StartNewIncident session flag with "True" before going to Incident.aspx.
	''' </summary>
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

	Private Sub Categorizations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Categorizations.Click
		Response.Redirect("Categorization.aspx")
	End Sub

	''' <summary>
	''' Stores the new page in session so later requests restore it; the highlight and delete button
	''' are cleared because a row index from the old page would point at a different row on the new
	''' one.
	''' </summary>
	Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
		DataGrid1.CurrentPageIndex = e.NewPageIndex

		'Set the Datagrid Page Index if they campe back to this page
		Session.Remove("AuditingPageIndex")
		Session.Add("AuditingPageIndex", DataGrid1.CurrentPageIndex)

		'********************************Remove the Highlighted Listing ID
		Session.Remove("HighlightedAuditID")

		'********************************Disbale The Delete Button
		DeleteAuditField.Enabled = False

		BindData()
	End Sub

	''' <summary>
	''' Handles the ID column's AuditID_Click command: saves the clicked row's index, the current
	''' page and the row's data key in session, then redirects to this page so Page_Load highlights
	''' the row and enables Delete.
	''' </summary>
	Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

		If e.CommandName = "AuditID_Click" Then

			Dim strAuditID As String

			' DataKeys is indexed by the row's position on the current page, so the key matches
			' the clicked row.
			strAuditID = DataGrid1.DataKeys(e.Item.ItemIndex)

			'********************************Remove a Highlighted Record ID if exist
			Session.Remove("HighlightedAuditID")

			'********************************Set a Session Varible with the selected Listing
			Session.Add("HighlightedAuditID", e.Item.ItemIndex)

			'********************************Remove the saved Page Index
			Session.Remove("AuditingPageIndex")

			'********************************Set a Session Varible with the current Page Index
			Session.Add("AuditingPageIndex", DataGrid1.CurrentPageIndex)

			'********************************Remove the selected Audit ID
			Session.Remove("RecordLockAuditID")

			'********************************Set a Session Varible with the selected Audit ID
			Session.Add("RecordLockAuditID", strAuditID)

			Response.Redirect("Auditing.aspx")
		End If


	End Sub

	''' <summary>
	''' Rebuilds the grid on each call: fetches up to 9999 audit rows ordered by module and then
	''' field descending, recreates the three columns, binds, and updates the page and count labels;
	''' Page_Load, paging, add and delete all call it.
	''' </summary>
	Sub BindData()

		If Session("Tracing") = "False" Then
			On Error GoTo ErrorHandler
		End If

		Dim strwhere As String
		Dim lngMaxRows As Object
		Dim EASearch As Object
		Dim gbl_SortByField As Object
		Dim gbl_SortByOrder As Object
		Dim lngRowCount As Object
		Dim BoundColumn As System.Web.UI.WebControls.BoundColumn
		Dim oDataSet As New DataSet
		Dim BCNEW As System.Web.UI.WebControls.ButtonColumn
		Dim sRecords As Integer
		Dim eRecords As Integer

		strwhere = "1=1"
		lngMaxRows = Session("MaxRows")
		gbl_SortByField = Session("gbl_SortByField")
		gbl_SortByOrder = Session("gbl_SortByOrder")

		EASearch = CreateObject("BizClass.NET")
		' This lookup uses a different business object, which returns a DataSet whose table 0
		' holds the rows.
		oDataSet = EASearch.EAGet("AuditFields", "FieldAuditID, AuditField, EAModule", strwhere, 9999, "EAModule, AuditField Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
		lngRowCount = oDataSet.Tables(0).Rows.Count

		' Columns are cleared first because they are added in code; without this, each call would
		' append another set.
		DataGrid1.Columns.Clear()

		'Print the ROWS IN THE RESULT SET
		BCNEW = New System.Web.UI.WebControls.ButtonColumn()
		BCNEW.HeaderText = "ID"
		BCNEW.DataTextField = "FieldAuditID"
		BCNEW.CommandName = "AuditID_Click"
		BCNEW.ItemStyle.ForeColor = System.Drawing.Color.Blue
		DataGrid1.Columns.Add(BCNEW)

		BoundColumn = New System.Web.UI.WebControls.BoundColumn()
		BoundColumn.HeaderText = "Module"
		BoundColumn.DataField = "EAModule"
		DataGrid1.Columns.Add(BoundColumn)

		BoundColumn = New System.Web.UI.WebControls.BoundColumn()
		BoundColumn.HeaderText = "Field"
		BoundColumn.DataField = "AuditField"
		DataGrid1.Columns.Add(BoundColumn)

		DataGrid1.DataSource = oDataSet.Tables(0)
		DataGrid1.DataBind()

		If DataGrid1.Items.Count = 0 Then
			PageLabel1.Visible = False
			DataGrid1.Visible = False

			' An empty grid shows no count text when the saved search criteria start with "1=2";
			' otherwise it reports that none were found.
			If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
				NumFoundLabel.Text = ""
			Else
				NumFoundLabel.Text = "No Audit Fields found. "
				NumFoundLabel.ForeColor = System.Drawing.Color.White
			End If
		Else
			' CurrentPageIndex is 0-based, hence the + 1.
			PageLabel1.Text = "Viewing Page " & (DataGrid1.CurrentPageIndex + 1) & " of " & DataGrid1.PageCount
			PageLabel1.Visible = True
			PageLabel1.ForeColor = System.Drawing.Color.White
			DataGrid1.Visible = True

			' Assumes 20 rows per page: on page index 2 with 7 rows shown, sRecords = 3 * 20 - 19
			' = 41 and eRecords = 41 + 7 - 1 = 47, giving "Displaying 41-47 of" the total.
			sRecords = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
			eRecords = sRecords + DataGrid1.Items.Count - 1

			NumFoundLabel.Text = "Displaying " & sRecords & "-" & eRecords & " of " & lngRowCount & "  Audit fields Found"
			NumFoundLabel.ForeColor = System.Drawing.Color.White
		End If

		oDataSet.Dispose()
		EASearch = Nothing

		Exit Sub

ErrorHandler:
		Exit Sub
	End Sub

	''' <summary>
	''' Reloads the field list for the new module, clearing the old columns first; choosing the
	''' blank entry leaves the previous list in place.
	''' </summary>
	Private Sub EAModule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EAModule.SelectedIndexChanged

		If Session("Tracing") = "False" Then
			On Error GoTo ErrorHandler
		End If

		Dim oRst As New ADODB.Recordset

		'Now get the Table field listing
		If Trim(EAModule.SelectedItem.Text) <> "" Then
			'Create object
			Dim bizObject As Object
			bizObject = CreateObject("EasyAccess.biz")

			'Get the Field Listing
			oRst = bizObject.EASPGet("sp_columns '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
			oRst.Sort = "COLUMN_NAME Asc"

			SelectFieldtoAudit.Items.Clear()
			SelectFieldtoAudit.Items.Add(" ")

			While Not oRst.EOF
				SelectFieldtoAudit.Items.Add(oRst.Fields("COLUMN_NAME").Value)

				oRst.MoveNext()
			End While

			oRst.Close()
			bizObject = Nothing
		End If

		Exit Sub

ErrorHandler:
		Exit Sub
	End Sub

	Private Sub AdministratorConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
		Response.Redirect("AdministratorConsole.aspx")
	End Sub

	Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
		Response.Redirect("HelpConsole.aspx")
	End Sub
End Class
