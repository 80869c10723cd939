Imports System.Data.OleDb
Imports ADODB
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class PreDefinedServiceRequestSearch
	Inherits System.Web.UI.Page



	''' <summary>
	''' Asks the business object whether the agent holds the given permission on a module. For LDAP
	''' logins the agent ID is replaced by the login type name itself, so every LDAP agent, and
	''' likewise every LDAP contact, is checked under one shared ID. If an error is trapped before
	''' the result is assigned, the function returns False, so a failed check counts as no
	''' permission.
	''' </summary>
	Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
		If Session("Tracing") = "False" Then
			On Error GoTo ErrorHandler
		End If

		If Session("LoginType") = "LDAP-Agent" Then
			AgentID = "LDAP-Agent"
		End If
		If Session("LoginType") = "LDAP-Contact" Then
			AgentID = "LDAP-Contact"
		End If

		Dim AppBusRules As Object
		AppBusRules = CreateObject("EasyAccess.biz")


		CheckPermissions = AppBusRules.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
		AppBusRules = Nothing
ErrorHandler:

	End Function

	''' <summary>
	''' Disables Incident and SearchButton when the user lacks read permission on Incident.
	''' </summary>
	Function SetLoginView()
		If Session("Tracing") = "False" Then
			On Error GoTo ErrorHandler
		End If

		If Session("LoginType") = "Contact" Then

		End If

		If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
			Incident.Enabled = False
			SearchButton.Enabled = False
		End If
ErrorHandler:

	End Function

	''' <summary>
	''' The new page index is stored in session before rebinding, because BindData re-applies the
	''' stored index after each bind.
	''' </summary>
	Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
		DataGrid1.CurrentPageIndex = e.NewPageIndex
		Session.Remove("PreDefinedServiceRequestSearchDatagridPage")
		Session.Add("PreDefinedServiceRequestSearchDatagridPage", DataGrid1.CurrentPageIndex)
		Call BindData()
	End Sub

	'Column Sorting Routine!!
	Sub SortResults(ByVal sender As Object, ByVal e As DataGridSortCommandEventArgs)
		If Session("Tracing") = "False" Then
			On Error GoTo ErrorHandler
		End If
		' Clicking the column already sorted on flips between Desc and Asc; clicking a different
		' column keeps the current order and only changes the column.
		If Session("PreDefinedServiceRequestSearchSortColumn") = e.SortExpression Then 'Did We Sort On This Column Last? If We Did Reverse The Sort Order
			If Session("PreDefinedServiceRequestSearchSortOrder") = "Desc" Then
				Session.Remove("PreDefinedServiceRequestSearchSortOrder")
				Session.Add("PreDefinedServiceRequestSearchSortOrder", "Asc")
			Else
				Session.Remove("PreDefinedServiceRequestSearchSortOrder")
				Session.Add("PreDefinedServiceRequestSearchSortOrder", "Desc")
			End If
		End If
		Session.Remove("PreDefinedServiceRequestSearchSortColumn")
		Session.Add("PreDefinedServiceRequestSearchSortColumn", e.SortExpression)
		' The column number is removed and re-added only for C2 to C8 and Summary, e.g. C4 stores
		' 2; for C1 it stays unset and BindData falls back to 0. BindData uses the number as an
		' index into DataGrid1.Columns for shading.
		Session.Remove("PreDefinedServiceRequestSearchSortColumnNumber")
		If Session("PreDefinedServiceRequestSearchSortColumn") = "C2" Then
			Session.Add("PreDefinedServiceRequestSearchSortColumnNumber", 0) 'This Code Will Be Used In BindData To Change The BackColor Of Each Cell In The Column Being Sorted On
		End If
		If Session("PreDefinedServiceRequestSearchSortColumn") = "C3" Then
			Session.Add("PreDefinedServiceRequestSearchSortColumnNumber", 1) 'This Code Will Be Used In BindData To Change The BackColor Of Each Cell In The Column Being Sorted On
		End If
		If Session("PreDefinedServiceRequestSearchSortColumn") = "C4" Then
			Session.Add("PreDefinedServiceRequestSearchSortColumnNumber", 2) 'This Code Will Be Used In BindData To Change The BackColor Of Each Cell In The Column Being Sorted On
		End If
		If Session("PreDefinedServiceRequestSearchSortColumn") = "C5" Then
			Session.Add("PreDefinedServiceRequestSearchSortColumnNumber", 3) 'This Code Will Be Used In BindData To Change The BackColor Of Each Cell In The Column Being Sorted On
		End If
		If Session("PreDefinedServiceRequestSearchSortColumn") = "C6" Then
			Session.Add("PreDefinedServiceRequestSearchSortColumnNumber", 4) 'This Code Will Be Used In BindData To Change The BackColor Of Each Cell In The Column Being Sorted On
		End If
		If Session("PreDefinedServiceRequestSearchSortColumn") = "C7" Then
			Session.Add("PreDefinedServiceRequestSearchSortColumnNumber", 5) 'This Code Will Be Used In BindData To Change The BackColor Of Each Cell In The Column Being Sorted On
		End If
		If Session("PreDefinedServiceRequestSearchSortColumn") = "C8" Then
			Session.Add("PreDefinedServiceRequestSearchSortColumnNumber", 6) 'This Code Will Be Used In BindData To Change The BackColor Of Each Cell In The Column Being Sorted On
		End If
		If Session("PreDefinedServiceRequestSearchSortColumn") = "Summary" Then
			Session.Add("PreDefinedServiceRequestSearchSortColumnNumber", 7) 'This Code Will Be Used In BindData To Change The BackColor Of Each Cell In The Column Being Sorted On
		End If
		' BindData rebuilds the grid with the new sort column, order and shading.
		Call BindData()
ErrorHandler:

	End Sub

	''' <summary>
	''' Opens the clicked ID in PreDefinedServiceRequest.aspx, after checking that the listed
	''' results are not older than the application's last Incident reload.
	''' </summary>
	Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
		Dim ApplicationIncidentTimestamp As Date = CType(Application("IncidentDBTimestamp"), Date)		'Date/Time When Application Last Retrieved Incident Table From Database
		If e.CommandName = "IncidentID_Click" Then
			' DateDiff is negative when the session's results are older than the application's
			' timestamp, e.g. results 5 seconds before the reload give -5. Then, unless this
			' session made the submit, the grid is rebound, the timestamp is reset and the user is
			' asked to pick again.
			If DateDiff(DateInterval.Second, ApplicationIncidentTimestamp, CType(Session("IncidentSearchResultsTimestamp"), Date)) < 0 Then
				If Not CurrentSession.Equals(Application("IncidentSubmitterSessionID")) Then
					Call BindData()
					Session.Remove("IncidentSearchResultsTimestamp")
					Session.Add("IncidentSearchResultsTimestamp", Now())
					NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
					Exit Sub
				End If
			End If
				' GoneOut saves the form first; the record key comes from DataKeys at the clicked
				' row's index.
				Call GoneOut()
				Dim IncidentListID As String = CType(DataGrid1.DataKeys(e.Item.ItemIndex), String)
				Call ClearDirtyData()
				Session.Remove("RecordLockPreDefinedServiceRequestID")
				Session.Add("RecordLockPreDefinedServiceRequestID", IncidentListID)
				Session.Remove("RecordLockPreDefinedServiceRequestIDTryAndGetLock")
				Session.Add("RecordLockPreDefinedServiceRequestIDTryAndGetLock", IncidentListID)
				Session.Remove("RecordLockPreDefinedServiceRequestType")
				' Cell 0 holds the C1 type label of the row, such as 'Change Request', and it is
				' passed on as the record type.
				Session.Add("RecordLockPreDefinedServiceRequestType", e.Item.Cells(0).Text)
				' Response.Redirect ends the current response, so nothing runs after it.
				Response.Redirect("PreDefinedServiceRequest.aspx")
		End If
	End Sub

	''' <summary>
	''' Queries Incident, Change and Requisition rows in one UNION using the session criteria, then
	''' rebuilds the grid columns, binds them and updates the page and count labels. Each table gets
	''' its own copy of the criteria with column names rewritten for that table, and every branch
	''' returns the same aliases C1 to C8 and Summary.
	''' </summary>
	Sub BindData()
		If Session("Tracing") = "False" Then
			On Error GoTo ErrorHandler
		End If
		Dim Dataset1 As DataSet = New DataSet
		' All three copies start from the same session string, which is Nothing after a clear.
		Dim Criteria As String = CStr(Session("gbl_IncidentSearchCriteriaString"))
		Dim ChangeSearchCriteriaString As String = CStr(Session("gbl_IncidentSearchCriteriaString"))
		Dim RequisitionSearchCriteriaString As String = CStr(Session("gbl_IncidentSearchCriteriaString"))
		Dim MaxRows As Object = Session("MaxRows")
		Dim SortByField As Object = Session("gbl_IncidentSortByField")
		Dim SortByOrder As Object = Session("gbl_IncidentSortByOrder")

		If Len(Trim(SortByField)) = 0 Then SortByField = "Incident "
		If Len(Trim(SortByOrder)) = 0 Then SortByField = "Desc "


		' Defaults are added once, so the sort keys read later in this method exist: order Desc,
		' column C2, column number 0.
		If IsNothing(Session("PreDefinedServiceRequestSearchSortOrder")) Then 'Have To Add A Default Sort Order
			Session.Add("PreDefinedServiceRequestSearchSortOrder", "Desc")
		End If
		If IsNothing(Session("PreDefinedServiceRequestSearchSortColumn")) Then 'Have To Add A Default Sort Column
			Session.Add("PreDefinedServiceRequestSearchSortColumn", "C2")
		End If
		If IsNothing(Session("PreDefinedServiceRequestSearchSortColumnNumber")) Then 'Have To Add A Default Sort Column Number
			Session.Add("PreDefinedServiceRequestSearchSortColumnNumber", 0)
		End If

		Dim AppBusRules As Object
		AppBusRules = CreateObject("BizClass.NET")

		Dim RSData As Object
		' Incident rows are limited to IncidentID < 1 and Inbound 'ServiceRequest'; in every
		' branch Summary is cast to varchar and cut to 512 characters.
		RSData = "'Incident Request' as C1, IncidentID as C2, Product as C3, Version as C4, Platform as C5, DB as C6, AssignedToGroup as C7, AssignedTo as C8, Left(Cast(Summary as varchar(512)), 512)  as Summary from Incident where IncidentID < 1 and Inbound = 'ServiceRequest' and (" & Criteria & ")"

		' An empty or missing criterion still yields a valid filter, "ChangeID < 0".
		If Not IsNothing(ChangeSearchCriteriaString) Then
			If Len(ChangeSearchCriteriaString) < 1 Then
				ChangeSearchCriteriaString = "ChangeID < 0"
			Else
				ChangeSearchCriteriaString = ChangeSearchCriteriaString & " and ChangeID < 0"
			End If
		Else
			ChangeSearchCriteriaString = "ChangeID < 0"
		End If

		' The rewrites are plain substring swaps over the whole string, e.g. "IncidentID = -42 And
		' Product = 'X' and ChangeID < 0" becomes "ChangeID = -42 And Tier1 = 'X' and ChangeID <
		' 0". Only the exact text "DB = " is renamed to Tier4.
		ChangeSearchCriteriaString = Replace(ChangeSearchCriteriaString, "Product", "Tier1")
		ChangeSearchCriteriaString = Replace(ChangeSearchCriteriaString, "Version", "Tier2")
		ChangeSearchCriteriaString = Replace(ChangeSearchCriteriaString, "Platform", "Tier3")
		ChangeSearchCriteriaString = Replace(ChangeSearchCriteriaString, "DB = ", "Tier4 = ")
		ChangeSearchCriteriaString = Replace(ChangeSearchCriteriaString, "IncidentID", "ChangeID")

		RSData = RSData & " Union select 'Change Request' as C1, ChangeID as C2, Tier1 as C3, Tier2 as C4, Tier3 as C5, Tier4 as C6, AssignedToGroup as C7, AssignedTo as C8, Left(Cast(Summary as varchar(512)), 512)  as Summary from Change where (" & ChangeSearchCriteriaString & ")"

		' Requisition criteria follow the same pattern, but only IncidentID is renamed; Product,
		' Version and Platform keep their names, and C6 comes from Status.
		If Not IsNothing(RequisitionSearchCriteriaString) Then
			If Len(RequisitionSearchCriteriaString) < 1 Then
				RequisitionSearchCriteriaString = "RequisitionID < 0"
			Else
				RequisitionSearchCriteriaString = RequisitionSearchCriteriaString & " and RequisitionID < 0"
			End If
		Else
			RequisitionSearchCriteriaString = "RequisitionID < 0"
		End If

		RequisitionSearchCriteriaString = Replace(RequisitionSearchCriteriaString, "IncidentID", "RequisitionID")

		' This last select list has no FROM; the table name and its criteria are passed separately
		' to EAGet below.
		RSData = RSData & " Union select 'Requisition Request' as C1, RequisitionID as C2, Product as C3, Version as C4, Platform as C5, Status as C6, AssignedToGroup as C7, AssignedTo as C8, Left(Cast(Summary as varchar(512)), 512)  as Summary "
		' Only known aliases reach the ORDER BY; rows are ordered by type C1 first, then by the
		' chosen column and direction.
		Dim SortColumn As String = SortColumnOrDefault(Session("PreDefinedServiceRequestSearchSortColumn"))
		' Any stored order other than "Asc" sorts descending.
		Dim SortOrder As String = "Desc"
		If CStr(Session("PreDefinedServiceRequestSearchSortOrder")) = "Asc" Then
			SortOrder = "Asc"
		End If
		Dataset1 = AppBusRules.EAGet("Requisition", RSData, RequisitionSearchCriteriaString, MaxRows, "C1, " & SortColumn & " " & SortOrder, Session("LoginType"), Session("LoginID"), Session.SessionID)

		'-------------------------------------------------------
		'The following code is specific to the return dataset.
		'Adjust the code as necessary for your query
		'-------------------------------------------------------
		Dim NumberOfRows As Object = Dataset1.Tables(0).Rows.Count
		' Columns are rebuilt on every bind, giving indexes 0 (Type, C1) through 8 (Summary); the
		' Summary column has no SortExpression.
		DataGrid1.Columns.Clear()

		Dim ServiceRequestSearchResultsTypeColumn As BoundColumn
		ServiceRequestSearchResultsTypeColumn = New BoundColumn
		ServiceRequestSearchResultsTypeColumn.HeaderText = "Type"
		ServiceRequestSearchResultsTypeColumn.DataField = "C1"
		ServiceRequestSearchResultsTypeColumn.SortExpression = "C1"
		DataGrid1.Columns.Add(ServiceRequestSearchResultsTypeColumn)

		' The ID column is a button column; its clicks arrive in DataGrid1_Click with CommandName
		' "IncidentID_Click".
		Dim ServiceRequestSearchResultsIncidentIDColumn As ButtonColumn
		ServiceRequestSearchResultsIncidentIDColumn = New ButtonColumn
		ServiceRequestSearchResultsIncidentIDColumn.HeaderText = Application.Item(Session("Language") & " ID")
		ServiceRequestSearchResultsIncidentIDColumn.DataTextField = "C2"
		ServiceRequestSearchResultsIncidentIDColumn.CommandName = "IncidentID_Click"
		ServiceRequestSearchResultsIncidentIDColumn.SortExpression = "C2"
		ServiceRequestSearchResultsIncidentIDColumn.ItemStyle.ForeColor = Color.Blue
		DataGrid1.Columns.Add(ServiceRequestSearchResultsIncidentIDColumn)

		Dim ServiceRequestSearchResultsTier1Column As BoundColumn
		ServiceRequestSearchResultsTier1Column = New BoundColumn
		ServiceRequestSearchResultsTier1Column.HeaderText = "Tier 1"
		ServiceRequestSearchResultsTier1Column.DataField = "C3"
		ServiceRequestSearchResultsTier1Column.SortExpression = "C3"
		DataGrid1.Columns.Add(ServiceRequestSearchResultsTier1Column)

		Dim ServiceRequestSearchResultsTier2Column As BoundColumn
		ServiceRequestSearchResultsTier2Column = New BoundColumn
		ServiceRequestSearchResultsTier2Column.HeaderText = "Tier 2"
		ServiceRequestSearchResultsTier2Column.DataField = "C4"
		ServiceRequestSearchResultsTier2Column.SortExpression = "C4"
		DataGrid1.Columns.Add(ServiceRequestSearchResultsTier2Column)

		Dim ServiceRequestSearchResultsTier3Column As BoundColumn
		ServiceRequestSearchResultsTier3Column = New BoundColumn
		ServiceRequestSearchResultsTier3Column.HeaderText = "Tier 3"
		ServiceRequestSearchResultsTier3Column.DataField = "C5"
		ServiceRequestSearchResultsTier3Column.SortExpression = "C5"
		DataGrid1.Columns.Add(ServiceRequestSearchResultsTier3Column)

		Dim ServiceRequestSearchResultsTier4Column As BoundColumn
		ServiceRequestSearchResultsTier4Column = New BoundColumn
		ServiceRequestSearchResultsTier4Column.HeaderText = "Tier 4"
		ServiceRequestSearchResultsTier4Column.DataField = "C6"
		ServiceRequestSearchResultsTier4Column.SortExpression = "C6"
		DataGrid1.Columns.Add(ServiceRequestSearchResultsTier4Column)

		Dim ServiceRequestSearchResultsAssignedToGroupColumn As BoundColumn
		ServiceRequestSearchResultsAssignedToGroupColumn = New BoundColumn
		ServiceRequestSearchResultsAssignedToGroupColumn.HeaderText = "AssignedTo Group"
		ServiceRequestSearchResultsAssignedToGroupColumn.DataField = "C7"
		ServiceRequestSearchResultsAssignedToGroupColumn.SortExpression = "C7"
		DataGrid1.Columns.Add(ServiceRequestSearchResultsAssignedToGroupColumn)

		Dim ServiceRequestSearchResultsAssignedToPersonColumn As BoundColumn
		ServiceRequestSearchResultsAssignedToPersonColumn = New BoundColumn
		ServiceRequestSearchResultsAssignedToPersonColumn.HeaderText = Application.Item(Session("Language") & " Assigned To")
		ServiceRequestSearchResultsAssignedToPersonColumn.DataField = "C8"
		ServiceRequestSearchResultsAssignedToPersonColumn.SortExpression = "C8"
		DataGrid1.Columns.Add(ServiceRequestSearchResultsAssignedToPersonColumn)

		Dim ServiceRequestSearchResultsSummaryColumn As BoundColumn
		ServiceRequestSearchResultsSummaryColumn = New BoundColumn
		ServiceRequestSearchResultsSummaryColumn.HeaderText = Application.Item(Session("Language") & " Summary") & "..."
		ServiceRequestSearchResultsSummaryColumn.DataField = "Summary"
		DataGrid1.Columns.Add(ServiceRequestSearchResultsSummaryColumn)

		DataGrid1.DataSource = Dataset1.Tables(0)
		DataGrid1.DataBind()

		' With no rows, both the grid and the page label are hidden; criteria starting "1=2" leave
		' the count label blank instead of showing "No Search Results".
		If DataGrid1.Items.Count = 0 Then
			PageLabel1.Visible = False
			DataGrid1.Visible = False
			If Left(CStr(Session("gbl_IncidentSearchCriteriaString")), 3) = "1=2" Then
				NumFoundLabel.Text = ""
			Else
				NumFoundLabel.Text = Application.Item(Session("Language") & " No Search Results")
				NumFoundLabel.ForeColor = Color.White
			End If
		Else
			PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
			PageLabel1.Visible = True
			PageLabel1.ForeColor = Color.White
			DataGrid1.Visible = True


			' The range assumes 20 rows per page: on page index 2, Offset = 3 × 20 − 19 = 41, and
			' 20 shown rows give "41-60" of the total row count.
			Dim Offset As Integer = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
			Dim NumberDisplayed As Integer = (Offset + DataGrid1.Items.Count) - 1
			NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & Offset & "-" & NumberDisplayed & " " & Application.Item(Session("Language") & " Of") & " " & NumberOfRows
			NumFoundLabel.ForeColor = Color.White
		End If

		Dataset1.Dispose()
		AppBusRules = Nothing

		' The stored page index is applied after DataBind, so it takes effect on the next bind.
		If Not IsNothing(Session("PreDefinedServiceRequestSearchDatagridPage")) Then
			DataGrid1.CurrentPageIndex = CType(Session("PreDefinedServiceRequestSearchDatagridPage"), Integer)
		End If

		' The column at the stored index, 0 by default, gets a Gainsboro header and cells.
		DataGrid1.Columns(CType(Session("PreDefinedServiceRequestSearchSortColumnNumber"), Integer)).HeaderStyle.BackColor = Color.Gainsboro 'Change The BackColor Of The Column Header Which Is Being Sorted
		DataGrid1.Columns(CType(Session("PreDefinedServiceRequestSearchSortColumnNumber"), Integer)).ItemStyle.BackColor = Color.Gainsboro 'Change The BackColor Of Each Cell In The Column Being Sorted On
ErrorHandler:
	End Sub

	''' <summary>
	''' Returns the column alias only when it is one of C1 to C8 or Summary; anything else,
	''' including Nothing (which CStr turns into ""), yields "C2".
	''' </summary>
	Private Function SortColumnOrDefault(ByVal Column As Object) As String
		Select Case CStr(Column)
			Case "C1", "C2", "C3", "C4", "C5", "C6", "C7", "C8", "Summary"
				Return CStr(Column)
		End Select
		Return "C2"
	End Function

	''' <summary>
	''' Copies the current form values, the SaveSrch state and the grid page into session and sets
	''' GoneOut to "True". It is called after a quick search builds its criteria and before a record
	''' is opened.
	''' </summary>
	Sub GoneOut()
		If Session("Tracing") = "False" Then
			On Error GoTo ErrorHandler
		End If
		Session.Remove("GoneOut")
		Session.Add("GoneOut", "True")
		Session.Remove("IncidentId")
		Session.Add("IncidentID", IncidentID.Text)
		Session.Remove("Priority")
		Session.Add("Priority", Priority.SelectedItem.Value)
		Session.Remove("AssignedTo")
		Session.Add("AssignedTo", AssignedTo.SelectedItem.Value)
		Session.Remove("AssignToGroup")
		Session.Add("AssignToGroup", AssignToGroup.SelectedItem.Value)
		Session.Remove("Status")
		Session.Add("Status", Statusdropdownlist.SelectedItem.Value)
		Session.Remove("Advanced")
		Session.Add("Advanced", AdvancedSearchCriteria.Text)
		Session.Remove("SaveSrch")
		Session.Add("SaveSrch", SaveSrchCheckBox.Checked)
		Session.Remove("PageNum")
		Session.Add("PageNum", DataGrid1.CurrentPageIndex)
		Session.Remove("PreSavedCriteria")
		Session.Add("PreSavedCriteria", PreSavedCriteria.SelectedItem.Text)
		Session.Remove("PreDefinedServiceRequestSearchDatagridPage")
		Session.Add("PreDefinedServiceRequestSearchDatagridPage", DataGrid1.CurrentPageIndex)
' With Tracing "False", an error stops the copying here and leaves later keys unchanged.
ErrorHandler:
	End Sub


End Class
