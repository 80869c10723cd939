' Navigation and list display for the impacted areas of the change currently held in the session.
' Most toolbar handlers save pending edits through SaveDirtyData and then redirect to a sibling
' page. BindData reads the impacted areas for Session("RecordLockChangeID") and builds the grid's
' columns at runtime. Clicking a row's ID stores that ID and the row position in the session and
' reloads this page, and paging stores the page index the same way. When Session("Tracing") is
' "False", an error jumps to the routine's closing label, so the routine stops quietly and a
' function returns its default value.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class ChangeImpactedAreas
	Inherits System.Web.UI.Page

	Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
		' With tracing off, any failure skips to the end and the function returns False, so a
		' failed check denies permission.
		If Session("Tracing") = "False" Then On Error GoTo errorhandler

		' LDAP logins have no individual agent record, so the check runs against the login type
		' itself as the agent ID.
		If Session("LoginType") = "LDAP-Agent" Then
			AgentID = "LDAP-Agent"
		End If
		If Session("LoginType") = "LDAP-Contact" Then
			AgentID = "LDAP-Contact"
		End If

		Dim EasyAccess = CreateObject("EasyAccess.biz")
		CheckPermissions = EasyAccess.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
		EasyAccess = Nothing

' The label is also reached after a normal run; it just falls through to End Function.
errorhandler:
	End Function

	Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
		If Session("Tracing") = "False" Then On Error GoTo errorhandler

		' The session is abandoned before the redirect so the login page starts with empty session
		' state.
		Session.Abandon()
		Response.Redirect("Login.aspx")

errorhandler:
	End Sub

	Function StillLoggedIn() As Boolean
		If Session("Tracing") = "False" Then On Error GoTo errorhandler

		' Single quotes are doubled so the ID stays inside the quoted filter literal, e.g. O'Neil
		' becomes O''Neil.
		Dim LoginID As String = Replace(Session("LoginID"), "'", "''")

		Dim EasyAccess = CreateObject("EasyAccess.biz")
		' Agents is looked up first, and the LDAPLogin table is searched only when no agent row
		' matches.
		Dim ObjRS As ADODB.Recordset = EasyAccess.EAGet("Agents", "Status", "AgentID ='" & LoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
		If ObjRS.EOF Then
			StillLoggedIn = False
			ObjRS.Close()
			EasyAccess = Nothing
			' A fresh business object is created for the second lookup after the first one is
			' released.
			EasyAccess = CreateObject("EasyAccess.biz")
			ObjRS = EasyAccess.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & LoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If ObjRS.EOF Then
				StillLoggedIn = False
			Else
				' AndAlso keeps DBNull from being compared; in this branch a null status counts as
				' logged in, whereas a null agent status counts as logged out.
				If Not IsDBNull(ObjRS.Fields("Status").Value) AndAlso ObjRS.Fields("Status").Value = "Logged Out" Then
					StillLoggedIn = False
				Else
					StillLoggedIn = True
				End If
			End If
		Else
			ObjRS.MoveFirst()
			If IsDBNull(ObjRS.Fields("Status").Value) Then
				StillLoggedIn = False
			Else
				If ObjRS.Fields("Status").Value = "Logged Out" Then
					StillLoggedIn = False
				Else
					StillLoggedIn = True
				End If
			End If
		End If
		' Closes whichever recordset is current, the agent one or the LDAP one.
		ObjRS.Close()
		EasyAccess = Nothing

errorhandler:
	End Function

	Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
		If Session("Tracing") = "False" Then On Error GoTo errorhandler

		' Pending edits are saved before leaving so they are not lost when the next page loads.
		SaveDirtyData()
		Response.Redirect("ChangeProfile.aspx")

errorhandler:
	End Sub

	Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
		If Session("Tracing") = "False" Then On Error GoTo errorhandler

		SaveDirtyData()
		Response.Redirect("ChangePassword.aspx")

errorhandler:
	End Sub

	Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
		If Session("Tracing") = "False" Then On Error GoTo errorhandler

		SaveDirtyData()
		' The destination is taken from the session rather than fixed, so it depends on what was
		' stored there at login.
		Response.Redirect(Session("ConsolePage"))

errorhandler:
	End Sub

	Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
		If Session("Tracing") = "False" Then On Error GoTo errorhandler

		SaveDirtyData()
		Response.Redirect("ChangeWorklog.aspx")

errorhandler:
	End Sub

	Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachmentsButton.Click
		If Session("Tracing") = "False" Then On Error GoTo errorhandler

		SaveDirtyData()
		Response.Redirect("ChangeAttachments.aspx")

errorhandler:
	End Sub

	Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
		If Session("Tracing") = "False" Then On Error GoTo errorhandler

		SaveDirtyData()
		Response.Redirect("ChangeAssociations.aspx")

errorhandler:
	End Sub

	Private Sub ChangeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeButton.Click
		If Session("Tracing") = "False" Then On Error GoTo errorhandler

		SaveDirtyData()
		Response.Redirect("Change.aspx")

errorhandler:
	End Sub

	Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
		If Session("Tracing") = "False" Then On Error GoTo errorhandler

		SaveDirtyData()
		Response.Redirect("ChangeFinance.aspx")

errorhandler:
	End Sub

	Private Sub ApprovalsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApprovalsButton.Click
		If Session("Tracing") = "False" Then On Error GoTo errorhandler

		SaveDirtyData()
		Response.Redirect("ChangeApprovals.aspx")

errorhandler:
	End Sub

	Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
		' The new index is kept in the session so later requests can reopen the same page.
		DataGrid1.CurrentPageIndex = e.NewPageIndex
		Session.Remove("ChangeImpactedAreasPageIndex")
		Session.Add("ChangeImpactedAreasPageIndex", DataGrid1.CurrentPageIndex)
		' The highlight is cleared because it holds a row position on the previous page and would
		' point at the wrong row.
		Session.Remove("HighlightedChangeImpactedAreasDatagridID")
		BindData()
	End Sub

	Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)

		If Session("Tracing") = "False" Then On Error GoTo errorhandler


		If e.CommandName = "ImpactedAreaID_Click" Then
			' DataKeys is indexed by the clicked row's position on the current page to get that
			' row's key.
			Dim ID As String = DataGrid1.DataKeys(e.Item.ItemIndex)
			Session.Remove("RecordLockChangeImpactedAreaID")
			Session.Add("RecordLockChangeImpactedAreaID", ID)
			Session.Remove("HighlightedChangeImpactedAreasDatagridID")
			' ItemIndex is relative to the current page, matching how the highlight is cleared on
			' paging.
			Session.Add("HighlightedChangeImpactedAreasDatagridID", e.Item.ItemIndex)
			' Reloading this page lets it pick up the newly stored impacted area ID.
			Response.Redirect("ChangeImpactedAreas.aspx")
		End If


errorhandler:

	End Sub

	Sub BindData() ' Used
		If Session("Tracing") = "False" Then On Error GoTo errorhandler


		Dim objDataSet As New DataSet
		' With no change loaded there is nothing to filter by, so the grid is left untouched.
		If IsNothing(Session("RecordLockChangeID")) Then
			Exit Sub
		End If
		' The change ID is concatenated unquoted, so it must be numeric for the filter to parse.
		Dim strSearch As String = "EAModule='Change' AND EAModuleID = " & Session("RecordLockChangeID")
		Dim intRows As Object = Session("MaxRows")
		' Get Dataset
		Dim BizClass = CreateObject("BizClass.NET")
		' Columns are aliased C1 to C9, and ImpactedAreaID is selected twice (C1 and C6); at most
		' 9999 rows are returned and paged on the web server.
		objDataSet = BizClass.EAGet("ImpactedArea", _
			"ImpactedAreaID as C1, Company as C2, BusinessUnit as C3, Site as C7,  Organization as C8, Department as C9, Status as C4, Description as C5, ImpactedAreaID as C6", _
			 strSearch, _
			 9999, _
			"ImpactedAreaID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
		' This total covers every page and feeds the "of N" part of the count label.
		Dim DynamicRowCount As Object = objDataSet.Tables(0).Rows.Count
		'======================================================================================
		'Dynamically create the datagrid
		DataGrid1.Columns.Clear()
		' Displayed order is ID, Company, Business Unit, Site, Organization, Department, Status,
		' Description, then a hidden ID; variable names do not match data fields (C4 shows C9, C5
		' shows C4).
		Dim C1 As New ButtonColumn
		' Header text is looked up in Application("Item") by the session language followed by the
		' English phrase.
		C1.HeaderText = Application("Item")(Session("Language") & " ID")
		C1.DataTextField = "C1"
		C1.CommandName = "ImpactedAreaID_Click"
		C1.ItemStyle.ForeColor = System.Drawing.Color.Blue
		DataGrid1.Columns.Add(C1)
		Dim C2 As New BoundColumn
		C2.HeaderText = Application("Item")(Session("Language") & " Company")
		C2.DataField = "C2"
		DataGrid1.Columns.Add(C2)
		Dim C3 As New BoundColumn
		C3.HeaderText = Application("Item")(Session("Language") & " Business Unit")
		C3.DataField = "C3"
		DataGrid1.Columns.Add(C3)
		Dim C7 As New BoundColumn
		C7.HeaderText = Application("Item")(Session("Language") & " Site")
		C7.DataField = "C7"
		DataGrid1.Columns.Add(C7)
		Dim C8 As New BoundColumn
		C8.HeaderText = Application("Item")(Session("Language") & " Organization")
		C8.DataField = "C8"
		DataGrid1.Columns.Add(C8)
		Dim C4 As New BoundColumn
		C4.HeaderText = Application("Item")(Session("Language") & " Department")
		C4.DataField = "C9"
		DataGrid1.Columns.Add(C4)
		Dim C5 As New BoundColumn
		C5.HeaderText = Application("Item")(Session("Language") & " Status")
		C5.DataField = "C4"
		DataGrid1.Columns.Add(C5)
		Dim C6 As New BoundColumn
		C6.HeaderText = Application("Item")(Session("Language") & " Description")
		C6.DataField = "C5"
		DataGrid1.Columns.Add(C6)
		Dim C9 As New BoundColumn
		C9.HeaderText = Application("Item")(Session("Language") & " ID")
		C9.DataField = "C6"
		' The hidden column keeps the ID in each row without showing it twice.
		C9.Visible = False
		DataGrid1.Columns.Add(C9)
		'======================================================================================

		DataGrid1.DataSource = objDataSet.Tables(0)
		DataGrid1.DataBind()
		' Items.Count counts only rows on the current page, so zero means the whole result is
		' empty.
		If DataGrid1.Items.Count = 0 Then
			PageLabel1.Visible = False
			DataGrid1.Visible = False
			' A criteria string beginning "1=2" is an always-false search, so no "none found"
			' message is shown.
			If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
				NumFoundLabel.Text = ""
			Else
				NumFoundLabel.Text = Application("Item")(Session("Language") & " No Impacted Areas found that meet this criteria")
				NumFoundLabel.ForeColor = Drawing.Color.White
			End If
		Else
			' CurrentPageIndex is zero-based, hence the +1 for display.
			PageLabel1.Text = Application("Item")(Session("Language") & " Viewing Page") & " " & CType(DataGrid1.CurrentPageIndex + 1, String) & " " & Application("Item")(Session("Language") & " Of") & " " & CType(DataGrid1.PageCount, String)
			PageLabel1.Visible = True
			PageLabel1.ForeColor = Drawing.Color.White
			DataGrid1.Visible = True
			' Assumes ten rows per page: page index 2 gives 3*10-9 = 21, and with 4 rows on that
			' page the upper bound is 21+4-1 = 24, showing "21-24 of 24".
			Dim NumberOfRecordsBase1 As Integer = ((DataGrid1.CurrentPageIndex + 1) * 10) - 9
			Dim NumberOfRecordsUpper As Integer = (NumberOfRecordsBase1 + DataGrid1.Items.Count) - 1
			NumFoundLabel.Text = Application("Item")(Session("Language") & " Displaying") & " " & NumberOfRecordsBase1 & "-" & NumberOfRecordsUpper & " " & Application("Item")(Session("Language") & " Of") & " " & CType(DynamicRowCount, String)
			NumFoundLabel.ForeColor = Drawing.Color.White
		End If
		objDataSet.Dispose()
		BizClass = Nothing

errorhandler:
	End Sub

	''' <summary>
	''' Unlike the other navigation handlers, this one has no Handles clause and does not call
	''' SaveDirtyData.
	''' </summary>
	Private Sub Whiteboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Response.Redirect("ChangeWorklog.aspx")
	End Sub
	Private Sub ChangeConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeConsole.Click
		If Session("Tracing") = "False" Then On Error GoTo errorhandler

		SaveDirtyData()
		Response.Redirect("ChangeConsole.aspx")

errorhandler:
	End Sub

	Private Sub TasksButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TasksButton.Click
		If Session("Tracing") = "False" Then On Error GoTo errorhandler

		SaveDirtyData()
		Response.Redirect("ChangeTasks.aspx")

errorhandler:
	End Sub

	Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
		If Session("Tracing") = "False" Then On Error GoTo errorhandler

		SaveDirtyData()
		Response.Redirect("ChangeAudit.aspx")

errorhandler:
	End Sub

	Private Sub NewChangeRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewChangeRequest.Click
		If Session("Tracing") = "False" Then On Error GoTo errorhandler

		' Pending edits are discarded rather than saved, since a new change request starts from
		' scratch.
		ClearDirtyData()
		' Remove then Add replaces any earlier value of the flag.
		Session.Remove("StartNewChange")
		Session.Add("StartNewChange", "True")
		Response.Redirect("Change.aspx")

errorhandler:
	End Sub

	Private Sub ClearImpactedArea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearImpactedArea.Click
		If Session("Tracing") = "False" Then On Error GoTo errorhandler

		' A missing LoggedIn entry means the session has expired, so the user is sent to login
		' with the timeout flag instead of clearing fields.
		If Session("LoggedIn") Is Nothing Then
			Response.Redirect("Login.aspx?SessionTimeout=True")
		End If
		ClearDirtyData()
		ClearFields()

errorhandler:
	End Sub

End Class
