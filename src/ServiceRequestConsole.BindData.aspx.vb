' Builds and shows the service request console grid for the current session user. BindData reads
' the search mode, login type and login ID from Session, composes a UNION column list over
' Incident, Requisition and Change (or a column list over Approval), and passes it with a WHERE
' text, row limit and sort order to EAGet on a late-bound BizClass.NET object. It then rebuilds
' every DataGrid1 column in code, binds the first returned table, fills the paging and count
' labels, shades the sort column and colours rows by priority and status text. The sort column,
' sort order, sort column number and page index live in Session between calls and must agree with
' the fixed column layout built here.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Security
Imports System.Drawing
Partial Public Class ServiceRequestConsole
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each call clears and rebuilds all grid columns, so it can run again on the same page without
    ''' duplicating them.
    ''' </summary>
    Sub BindData()
      ' Session("Tracing") acts as a three-way switch: "True" writes a trace entry, "False" turns
      ' on trapping to Err_Handler, and any other value does neither, so run-time errors then
      ' propagate to the caller.
      If Session("Tracing") = "True" Then Trace.Write("ServiceRequestConsole Start BindData -" & Now())
		If Session("Tracing") = "False" Then On Error GoTo Err_Handler
	Dim resultsDataSet As DataSet = New DataSet
	Dim RequestTypeHeader As String
	Dim RequestHeader As String
	Dim StatusHeader As String
	Dim PriorityHeader As String
	Dim StartDateHeader As String
	Dim PhoneHeader As String
	Dim AssignedToHeader As String
	Dim ObjectSQL As String
	Dim WhereClause As String
	Dim TempCol As BoundColumn
        Dim TotalColumns As Integer
	Dim TempControl As ButtonColumn
	Dim obj
	' The row limit from Session is passed to EAGet in the three request modes; the approvals mode
	' passes 9999 instead.
	Dim MaxRows = Session("MaxRows")
        Dim ColTempCol As BoundColumn
        Dim ColumnText As String

	Dim SortByField = Session("gbl_SortByField") 'Session value that stores the sortby field
	Dim SortByOrder = Session("gbl_SortByOrder") 'Session value that stores the sortby order

                ' Sort defaults are set only when absent: descending on C5, the date column, and
                ' column number 5, which is the index the C5 column gets below (request type 0,
                ' hidden ID 1, ID button 2, C3 at 3, C4 at 4, C5 at 5).
                If IsNothing(Session("ServiceRequestConsoleSearchSortOrder")) Then
                    Session.Add("ServiceRequestConsoleSearchSortOrder", "Desc")
                End If

                If IsNothing(Session("ServiceRequestConsoleSearchSortColumn")) Then
                    Session.Add("ServiceRequestConsoleSearchSortColumn", "C5")
                End If

                If IsNothing(Session("ServiceRequestConsoleSearchSortColumnNumber")) Then
                    Session.Add("ServiceRequestConsoleSearchSortColumnNumber", 5)
                End If

		' obj is declared without a type, so EAGet is resolved at run time on this COM-created
		' object.
		obj = CreateObject("BizClass.NET")

        ' Incidents mode lists only items that are still open for the user.
        If Session("ConsoleSearchCriteria") = "Incidents" Then

			' Contacts, plain or LDAP, see rows where they are the ContactID; every other login
			' type sees rows assigned to it. LoginID has each single quote doubled so it stays
			' inside the SQL string literal.
			If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
				' Every UNION branch aliases its columns C1 to C8 in the same order, so the parts
				' line up and the grid binds by alias; C8 is the summary cut to 512 characters.
				' The text starts with the column list and carries no leading SELECT.
				ObjectSQL = "'Incident Request' as C1, IncidentID as C2, Status as C3, Priority as C4, cast(StartDate as datetime) as C5, ContactPhone as C6, " & _
				"AssignedTo as C7,  Left(Cast(Summary as varchar(512)), 512) as C8 from Incident where (IncidentID > 0 " & _
                    " And ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' and Status <> 'Closed' And Status <> 'Resolved' and IncidentID > 0) "
				ObjectSQL = ObjectSQL & " Union select 'Requisition Request' as C1, RequisitionID as C2, Status as C3, Priority as C4, cast(CreateDate as datetime) as C5, ContactPhone as C6, " & _
				"AssignedTo as C7,  Left(Cast(Summary as varchar(512)), 512) as C8 " & _
					"from Requisition where (RequisitionID > 0 " & _
					" And ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' and Status <> 'Closed' And Status <> 'Resolved') "
			Else
				' In this branch requisitions are excluded when Completed or Cancelled, whereas
				' the contact branch above excludes Closed or Resolved.
				ObjectSQL = "'Incident Request' as C1, IncidentID as C2, Status as C3, Priority as C4, cast(StartDate as DateTime) as C5, ContactPhone as C6, " & _
						"AssignedTo as C7, Left(Cast(Summary as varchar(512)), 512) as C8 from Incident where IncidentID > 0 " & _
					" And AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' and Status <> 'Closed' And Status <> 'Resolved' and IncidentID > 0"
				ObjectSQL = ObjectSQL & " Union select 'Requisition Request' as C1, RequisitionID as C2, Status as C3, Priority as C4, Cast(CreateDate as DateTime) as C5, " & _
						"ContactPhone as C6, AssignedTo as C7,  Left(Cast(Summary as varchar(512)), 512) as C8 " & _
					"from Requisition where (RequisitionID > 0 " & _
					" And AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' and Status <> 'Completed' And Status <> 'Cancelled')"
            End If
            ' The Change branch ends with its column list only, with no FROM or WHERE; the
            ' "Change" name and WhereClause are handed to EAGet as separate arguments.
            ObjectSQL = ObjectSQL & " Union select 'Change Request' as C1, ChangeID as C2, Status as C3, " & _
                    "Priority as C4, cast(CreateDate as DateTime) as C5, Phone as C6, AssignedTo as C7,  Left(Cast(Summary as varchar(512)), 512) as C8 "

            ' Each label is looked up in Application under the language name plus a space and a
            ' key. Each header variable holds the label of the column it heads below:
            ' RequestTypeHeader gets the "Request" text for the C2 button, RequestHeader gets
            ' "Status" for C3, StatusHeader "Priority" for C4, and so on through AssignedToHeader
            ' with "Summary" for C8.
            ColumnText = Application.Item(Session("Language") & " Request Type")
            RequestTypeHeader = Application.Item(Session("Language") & " Request")
            RequestHeader = Application.Item(Session("Language") & " Status")
            StatusHeader = Application.Item(Session("Language") & " Priority")
            PriorityHeader = Application.Item(Session("Language") & " Start Date")
            StartDateHeader = Application.Item(Session("Language") & " Phone")
            PhoneHeader = Application.Item(Session("Language") & " Assigned To")
            AssignedToHeader = Application.Item(Session("Language") & " Summary")

            ' Change rows are limited to ones not Closed or Resolved with a positive ChangeID, and
            ' the ownership test is appended next.
            WhereClause = "Status <> 'Closed' And Status <> 'Resolved' and ChangeID > 0"
			If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
				If Len(WhereClause) < 1 Then
                    WhereClause = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' and "
                Else
                    WhereClause = WhereClause & " And ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'"
                End If
			Else
                WhereClause = WhereClause & " And AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "'"
            End If
            ' Arguments are the module name, the column list, the filter, the row limit, the order
            ' text built from the sort Session values (with the defaults, "C5 Desc"), then login
            ' type, login ID and session ID.
            resultsDataSet = obj.EAGet("Change", ObjectSQL, WhereClause, MaxRows, Session("ServiceRequestConsoleSearchSortColumn") & " " & Session("ServiceRequestConsoleSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        ' AllIncidents mode applies no status filter, so closed and resolved items the user owns
        ' are listed too.
        If Session("ConsoleSearchCriteria") = "AllIncidents" Then

			If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
				ObjectSQL = "'Incident Request' as C1, IncidentID as C2, Status as C3, Priority as C4, cast(StartDate as DateTime) as C5,  ContactPhone as C6, " & _
						"AssignedTo as C7,  Left(Cast(Summary as varchar(512)), 512) as C8 from Incident where IncidentID > 0 " & _
						" And ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' "
				' For contacts the requisition date column C5 comes from StartDate, while the
				' agent branch below uses CreateDate.
				ObjectSQL = ObjectSQL & " Union select 'Requisition Request' as C1, RequisitionID as C2, Status as C3, Priority as C4, " & _
                    " cast(StartDate as DateTime) as C5, " & _
						"ContactPhone as C6, AssignedTo as C7,  Left(Cast(Summary as varchar(512)), 512)  as C8 " & _
					"from Requisition where (RequisitionID > 0 " & _
					" And ContactID = '" & Replace(Session("LoginID"), "'", "''") & "') "
			Else
				ObjectSQL = "'Incident Request' as C1, IncidentID as C2, Status as C3, Priority as C4, cast(StartDate  as DateTime) as C5, ContactPhone as C6, " & _
						" AssignedTo as C7,  Left(Cast(Summary as varchar(512)), 512) as C8 from Incident where IncidentID > 0 " & _
					" And AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' "
				ObjectSQL = ObjectSQL & " Union select 'Requisition Request' as C1, RequisitionID as C2, Status as C3, Priority as C4, " & _
						"cast(CreateDate as DateTime) as C5, ContactPhone as C6, AssignedTo as C7,  Left(Cast(Summary as varchar(512)), 512) as C8 " & _
					"from Requisition where (RequisitionID > 0 " & _
					" And AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "') "
            End If
            ' Only the Change summary column carries an explicit collation in this mode.
            ObjectSQL = ObjectSQL & " Union select 'Change Request' as C1, ChangeID as C2, Status as C3, Priority as C4, cast(CreateDate as DateTime) as C5, " & _
                    "Phone as C6, AssignedTo as C7,  Left(Cast(Summary as varchar(512)), 512)COLLATE Latin1_General_CI_AI  as C8 "
            ColumnText = Application.Item(Session("Language") & " Request Type")
            RequestTypeHeader = Application.Item(Session("Language") & " RequestID")
            RequestHeader = Application.Item(Session("Language") & " Status")
            StatusHeader = Application.Item(Session("Language") & " Priority")
            PriorityHeader = Application.Item(Session("Language") & " Start Date")
            StartDateHeader = Application.Item(Session("Language") & " Phone")
            PhoneHeader = Application.Item(Session("Language") & " Assigned To")
            AssignedToHeader = Application.Item(Session("Language") & " Summary")

            ' Starting with "1=1 " lets the ownership test always be appended with " And "; the
            ' ChangeID > 0 test is added in the EAGet call.
            WhereClause = "1=1 "
			If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
				If Len(WhereClause) < 1 Then
                    WhereClause = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'"
                Else
                    WhereClause = WhereClause & "  And ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'"
                End If
			Else
                WhereClause = WhereClause & " And AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "'"
            End If
            resultsDataSet = obj.EAGet("Change", ObjectSQL, WhereClause & " And ChangeID > 0", MaxRows, Session("ServiceRequestConsoleSearchSortColumn") & " " & Session("ServiceRequestConsoleSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        ' AllCompanies mode lists open items belonging to the user's company as well as the user's
        ' own items.
        If Session("ConsoleSearchCriteria") = "AllCompanies" Then
            'Use the company of an LDAP contact if one is known
			If Session("LoginType") = "LDAP-Contact" And Not IsNothing(Session("LDAPContactCompany")) Then
				' An LDAP contact whose company is held in Session is matched on that company name
				' directly, or on its own ContactID.
				ObjectSQL = "'Incident Request' as C1, IncidentID as C2, Status as C3, Priority as C4, Cast(StartDate as DateTime) as C5, " & _
						"ContactPhone as C6, AssignedTo as C7,  Left(Cast(Summary as varchar(512)), 512)  as C8 from Incident where IncidentID > 0 " & _
					" And (CompanyName = '" & Replace(Session("LDAPContactCompany"), "'", "''") & "' or  ContactID = '" & Replace(Session("LoginID"), "'", "''") & "') and Status <> 'Closed' And Status <> 'Resolved'"
				ObjectSQL = ObjectSQL & " Union select 'Requisition Request' as C1, RequisitionID as C2, Status as C3, Priority as C4, Cast(StartDate as DateTime) as C5, " & _
						"ContactPhone as C6, AssignedTo as C7,  Left(Cast(Summary as varchar(512)), 512)  as C8 " & _
					"from Requisition where (RequisitionID > 0 " & _
                    " And (CompanyName = '" & Replace(Session("LDAPContactCompany"), "'", "''") & "' or  ContactID = '" & Replace(Session("LoginID"), "'", "''") & "') and Status <> 'Closed' And Status <> 'Resolved') " 'Retreive all Company information
            Else
                ' Otherwise the company is found through the Contact row for LoginID. Here
                ' requisitions are excluded when Completed or Cancelled, unlike the LDAP branch,
                ' which excludes Closed or Resolved.
                ObjectSQL = "'Incident Request' as C1, IncidentID as C2, Status as C3, Priority as C4, Cast(StartDate as DateTime) as C5, " & _
                        "ContactPhone as C6, AssignedTo as C7,  Left(Cast(Summary as varchar(512)), 512) as C8 from Incident where IncidentID > 0 " & _
                        " And (CompanyName in (Select CompanyName from Company where CompanyName in (Select CompanyName from Contact where ContactID = '" & Replace(Session("LoginID"), "'", "''") & "')) or ContactID = '" & Replace(Session("LoginID"), "'", "''") & "') and Status <> 'Closed' And Status <> 'Resolved'"
                ObjectSQL = ObjectSQL & " Union select 'Requisition Request' as C1, RequisitionID as C2, Status as C3, Priority as C4, Cast(CreateDate as DateTime) as C5, " & _
                        "ContactPhone as C6, AssignedTo as C7,  Left(Cast(Summary as varchar(512)), 512) as C8 " & _
                    "from Requisition where (RequisitionID > 0 " & _
                    " And (CompanyName in (Select CompanyName from Company where CompanyName in (Select CompanyName from Contact where ContactID = '" & Replace(Session("LoginID"), "'", "''") & "')) or ContactID = '" & Replace(Session("LoginID"), "'", "''") & "') and Status <> 'Completed' And Status <> 'Cancelled') " 'Retreive all Company information
            End If
            ObjectSQL = ObjectSQL & " Union select 'Change Request' as C1, ChangeID as C2, Status as C3, Priority as C4, Cast(CreateDate as DateTime) as C5, Phone as C6, " & _
                    "AssignedTo as C7,  Left(Cast(Summary as varchar(512)), 512) as C8 "

            ColumnText = Application.Item(Session("Language") & " Request Type")
            RequestTypeHeader = Application.Item(Session("Language") & " Request")
            RequestHeader = Application.Item(Session("Language") & " Status")
            StatusHeader = Application.Item(Session("Language") & " Priority")
            PriorityHeader = Application.Item(Session("Language") & " Start Date")
            StartDateHeader = Application.Item(Session("Language") & " Phone")
            PhoneHeader = Application.Item(Session("Language") & " Assigned To")
            AssignedToHeader = Application.Item(Session("Language") & " Summary")
            'Use the company of an LDAP contact if one is known
            If Session("LoginType") = "LDAP-Contact" And Not IsNothing(Session("LDAPContactCompany")) Then
                ' The company name held for the LDAP contact is used directly, and closed or
                ' resolved changes are excluded.
                WhereClause = "(Company = '" & Replace(Session("LDAPContactCompany"), "'", "''") & "' or (ContactID = '" & Replace(Session("LoginID"), "'", "''") & "')) and Status <> 'Closed' And Status <> 'Resolved'"
            Else
                ' The Change filter tests a Company column, while the Incident and Requisition
                ' parts test CompanyName.
                WhereClause = "(Company in (Select CompanyName from Company where CompanyName in (Select CompanyName from Contact where ContactID = '" & Replace(Session("LoginID"), "'", "''") & "')) or (ContactID = '" & Replace(Session("LoginID"), "'", "''") & "')) and Status <> 'Closed' And Status <> 'Resolved'" 'Retreive all Company information
            End If
            ' ChangeID > 0 is appended here for both company branches.
            resultsDataSet = obj.EAGet("Change", ObjectSQL, WhereClause & " And ChangeID > 0", MaxRows, Session("ServiceRequestConsoleSearchSortColumn") & " " & Session("ServiceRequestConsoleSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        ' Approvals mode reuses the aliases C1 to C8 for approval fields; C7 and C8 are constant
        ' texts that become the captions of the approve and reject buttons.
        If Session("ConsoleSearchCriteria") = "ShowMyApprovals" Then
            ObjectSQL = "EAModule + ' Request' as C1, EAModuleID as C2, Cast(Comments as nvarchar(1024)) as C3, " & _
                "ApprovalType as C4, ApprovalDeadline as C5, ApprovalID as C6, 'Approve?' as C7, 'Reject?' as C8 "
            ColumnText = Application.Item(Session("Language") & " EAModule")
            RequestTypeHeader = Application.Item(Session("Language") & " ID")
            RequestHeader = Application.Item(Session("Language") & " Comments")
            StatusHeader = Application.Item(Session("Language") & " ApprovalType")
            PriorityHeader = Application.Item(Session("Language") & " Approval Deadline")
            StartDateHeader = Application.Item(Session("Language") & " Approval ID")
            PhoneHeader = Application.Item(Session("Language") & " Approve?")
            AssignedToHeader = Application.Item(Session("Language") & " Reject?")

            ' Pending approvals for the four listed modules are selected when the user is the
            ' named individual approver, or when the approval group matches a group that has
            ' LoginID among its members via Groups and GroupMembers.
            WhereClause = "(EAModule = 'Change' or EAModule = 'Incident' or EAModule = 'Requisition' or EAModule = 'PurchaseOrder') And " & _
				"Status <> 'Approved' and Status <> 'Rejected' and ((ApprovalType = 'Individual' and ApproverName = '" & Replace(Session("LoginID"), "'", "''") & "') or " & _
				"((ApprovalType = 'Group' and ApprovalGroup in (Select GroupName from Groups where GroupID in " & _
				"(Select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))))"

            ' A fixed limit of 9999 rows is used here instead of the Session MaxRows.
            resultsDataSet = obj.EAGet("Approval", ObjectSQL, WhereClause, 9999, Session("ServiceRequestConsoleSearchSortColumn") & " " & Session("ServiceRequestConsoleSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        'We've got the DataTable now.
        TotalColumns = resultsDataSet.Tables(0).Rows.Count()
               ' TotalColumns, set just above, is the row count of the first table. If no search
               ' mode matched, the DataSet was never filled and has no tables, so reading
               ' Tables(0) raises an error that Err_Handler catches when trapping is on.
               DataGrid1.Columns.Clear()

                'Create new Bound column and add it as fisrt column of datagrid
                ColTempCol = New BoundColumn
                ' Column 0 reads its header straight from Application rather than from a header
                ' variable.
                ColTempCol.HeaderText = Application.Item(Session("Language") & " Request Type")
                ColTempCol.DataField = "C1"
                ColTempCol.Visible = True
                ColTempCol.SortExpression = "C1"
                DataGrid1.Columns.Add(ColTempCol)

		'Create object for columns
		TempCol = New BoundColumn
        ' Column 1 holds C2 but is hidden, so the ID appears only through the button column added
        ' next.
        TempCol.HeaderText = Application.Item(Session("Language") & " ID")
        TempCol.DataField = "C2"
        TempCol.SortExpression = "C2"
        TempCol.Visible = False
		DataGrid1.Columns.Add(TempCol)

		' Column 2 shows the C2 value as a button whose clicks raise the grid's item command with
		' the name "C1_Click".
		TempControl = New ButtonColumn
		TempControl.HeaderText = RequestTypeHeader
        TempControl.DataTextField = "C2"
        TempControl.SortExpression = "C2"
        TempControl.CommandName = "C1_Click"
		TempControl.ItemStyle.ForeColor = Color.Blue
		DataGrid1.Columns.Add(TempControl)

		'Create object for columns status
		TempCol = New BoundColumn
		TempCol.HeaderText = RequestHeader
		TempCol.DataField = "C3"
        TempCol.SortExpression = "C3"
		DataGrid1.Columns.Add(TempCol)

		'Create object for columns priority
		TempCol = New BoundColumn
		TempCol.HeaderText = StatusHeader
		TempCol.DataField = "C4"
        TempCol.SortExpression = "C4"
		DataGrid1.Columns.Add(TempCol)

		'Create object for columns startdate
		TempCol = New BoundColumn
		TempCol.HeaderText = PriorityHeader
		TempCol.DataField = "C5"
        TempCol.SortExpression = "C5"
		DataGrid1.Columns.Add(TempCol)

		' Both branches add three more columns, giving nine in total at indices 0 to 8, so a
		' stored sort column number keeps pointing at the same slot. In approvals mode the
		' approval ID in C6 is hidden and C7 and C8 become buttons with the commands "C7_Click"
		' and "C8_Click".
		If Session("ConsoleSearchCriteria") <> "ShowMyApprovals" Then
			TempCol = New BoundColumn
            TempCol.HeaderText = StartDateHeader
			TempCol.DataField = "C6"
            TempCol.SortExpression = "C6"
			DataGrid1.Columns.Add(TempCol)

			TempCol = New BoundColumn
            TempCol.HeaderText = PhoneHeader
			TempCol.DataField = "C7"
            TempCol.SortExpression = "C7"
			DataGrid1.Columns.Add(TempCol)

			TempCol = New BoundColumn
            TempCol.HeaderText = AssignedToHeader
			TempCol.DataField = "C8"
            TempCol.SortExpression = "C8"
			DataGrid1.Columns.Add(TempCol)
		Else
			TempCol = New BoundColumn
            TempCol.HeaderText = StartDateHeader
			TempCol.DataField = "C6"
            TempCol.SortExpression = "C6"
            TempCol.Visible = False
			DataGrid1.Columns.Add(TempCol)

			TempControl = New ButtonColumn
			TempControl.HeaderText = PhoneHeader
			TempControl.DataTextField = "C7"
			TempControl.CommandName = "C7_Click"
			TempControl.ItemStyle.ForeColor = Color.Blue
			DataGrid1.Columns.Add(TempControl)

			TempControl = New ButtonColumn
			TempControl.HeaderText = AssignedToHeader
			TempControl.DataTextField = "C8"
			TempControl.CommandName = "C8_Click"
			TempControl.ItemStyle.ForeColor = Color.Blue
			DataGrid1.Columns.Add(TempControl)
		End If

		'Bind Grid with Data Source
		If Not IsNothing(Session("ServiceRequestConsolePageIndex")) Then DataGrid1.CurrentPageIndex = Session("ServiceRequestConsolePageIndex")
		' A stored page index past the last page moves the grid to the last page that has rows.
		If DataGrid1.CurrentPageIndex * DataGrid1.PageSize >= CInt(TotalColumns) Then
		    ' With PageSize 20, 45 rows and a stored index of 3: 3*20 = 60 is at least 45, so the
		    ' index becomes (45-1)\20 = 2. With zero rows, (0-1)\20 truncates to 0. The Session
		    ' page index itself is left unchanged.
		    DataGrid1.CurrentPageIndex = Math.Max(0, (CInt(TotalColumns) - 1) \ DataGrid1.PageSize)
		End If
		' The grid binds the first table returned by EAGet; its rows must carry the aliases C1 to
		' C8 used by the columns.
		DataGrid1.DataSource = resultsDataSet.Tables(0)
        DataGrid1.DataBind()

		'If no records found then show label - " No Records Found"
		If DataGrid1.Items.Count = 0 Then
			' An empty result hides both the grid and the page label.
			PageLabel1.Visible = False
			DataGrid1.Visible = False
			' A search criteria string starting "1=2" marks a load that shows no search results,
			' so the label is left blank instead of showing the no-results text.
			If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
				NumFoundLabel.Text = "" 'This is done to look nice when we load the page but not show search results.
			Else
				NumFoundLabel.Text = Application.Item(Session("Language") & " No Search Results")
				NumFoundLabel.ForeColor = Color.White
			End If
		Else
			'If records found then show label - ReqName (Total Number of records)
			PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
			PageLabel1.Visible = True
			PageLabel1.ForeColor = Color.White
			DataGrid1.Visible = True

			Dim RecordStartNumber As Integer
			Dim RecordEndNumber As Integer

			' Record numbers assume 20 rows per page: page index 2 gives 3*20-19 = 41, and with 20
			' items on that page the end is 41+20-1 = 60.
			RecordStartNumber = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
			RecordEndNumber = RecordStartNumber + DataGrid1.Items.Count - 1

			NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & RecordStartNumber & "-" & RecordEndNumber & " " & Application.Item(Session("Language") & " Of") & " " & TotalColumns
			NumFoundLabel.ForeColor = Color.White
		End If

        ' The grid items are already created by DataBind, so disposing the DataSet here does not
        ' affect the rows shown.
        resultsDataSet.Dispose()
		obj = Nothing
        ' The Session sort column number is used directly as a column index, so it must lie in 0
        ' to 8; the default of 5 shades the C5 date column.
        DataGrid1.Columns(Session("ServiceRequestConsoleSearchSortColumnNumber")).HeaderStyle.BackColor = Color.Gainsboro
        DataGrid1.Columns(Session("ServiceRequestConsoleSearchSortColumnNumber")).ItemStyle.BackColor = Color.Gainsboro

        'Bold and color the Open requests in the grid
        Dim Count As Integer
        ' Cell indices follow the column layout: cell 0 is the request type, cell 3 is C3 and cell
        ' 4 is C4. In the request modes C4 is the priority, and "1" turns it red and bold. The
        ' checks run in order: priority first, then grey for Closed or Cancelled, then green for
        ' Open or New. Status text is compared with the localized Application labels, so a match
        ' needs the stored status to equal that label. In approvals mode cells 3 and 4 hold
        ' comments and approval type.
        For Count = 0 To DataGrid1.Items.Count - 1
            If DataGrid1.Items(Count).Cells(4).Text = "1" Then 'This really points to overdue
                DataGrid1.Items(Count).Cells(0).ForeColor = Color.Red
                DataGrid1.Items(Count).Cells(4).ForeColor = Color.Red
                DataGrid1.Items(Count).Cells(4).Font.Bold = True
            End If
            'Gray out those that are Closed or Cancelled
            If DataGrid1.Items(Count).Cells(3).Text = Application.Item(Session("Language") & " Closed") Or DataGrid1.Items(Count).Cells(3).Text = Application.Item(Session("Language") & " Cancelled") Then
                ' Grey also clears the bold set above, so a closed item with priority "1" is not
                ' emphasized.
                DataGrid1.Items(Count).ForeColor = Color.DimGray
                DataGrid1.Items(Count).Cells(0).ForeColor = Color.DimGray
                DataGrid1.Items(Count).Cells(4).ForeColor = Color.DimGray
                DataGrid1.Items(Count).Cells(4).Font.Bold = False
            End If
            'Color New Requests
            If DataGrid1.Items(Count).Cells(3).Text = Application.Item(Session("Language") & " Open") Or DataGrid1.Items(Count).Cells(3).Text = Application.Item(Session("Language") & " New") Then
                ' Only the row colour is set here, so cells 0 and 4 keep any colour set on them
                ' earlier.
                DataGrid1.Items(Count).ForeColor = Color.DarkGreen
            End If
        Next
        ' Exit Sub keeps the normal path from running into the error handler below.
        Exit Sub
' Trapped errors resume here, show the error and end the method.
Err_Handler:
        ' The handler hides the grid and page label and puts the error description in
        ' NumFoundLabel in white, matching the other status messages.
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = Err.Description
        NumFoundLabel.ForeColor = Color.White
    End Sub
End Class
