Imports Microsoft.VisualBasic
Imports System

Imports System.Web
Imports System.Web.UI.WebControls

Partial Public Class TaskSearch
	Inherits System.Web.UI.Page

	''' <summary>
	''' Handles the TaskID button column. If this session's results were fetched before the
	''' application's TaskDBTimestamp and CurrentSession is not TaskSubmitterSessionID, the grid is
	''' rebound, the session timestamp renewed and the click dropped. Otherwise the form state is
	''' saved, the row's key is stored as the task to try to lock, and the browser goes to
	''' Task.aspx.
	''' </summary>
	Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)

		Dim TimeStamp As Date
		TimeStamp = Application("TaskDBTimestamp")

		If Not e.CommandName = "taskID_Click" Then Exit Sub
		' DateDiff in seconds, measured from the application stamp to the session stamp, is
		' negative when the session's results are older.
		If DateDiff("s", TimeStamp, Session("TaskSearchResultsTimestamp")) < 0 Then
			If Not CurrentSession.Equals(Application("TaskSubmitterSessionID")) Then
				BindData()
				Session.Remove("TaskSearchResultsTimestamp")
				Session.Add("TaskSearchResultsTimestamp", Now())
				NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
				Exit Sub
			End If
		End If

		GoneOut()

		' DataKeys is indexed by the clicked row's position on the current page, which yields that
		' row's key value.
		Dim taskID As String = DataGrid1.DataKeys.Item(e.Item.ItemIndex)
		ClearDirtyData()
		Session.Remove("RecordLockTaskIDTryAndGetLock")
		Session.Add("RecordLockTaskIDTryAndGetLock", taskID)
		Response.Redirect ("Task.aspx")

	End Sub

	''' <summary>
	''' Runs the search stored in session and rebuilds the grid. Missing or blank criteria become
	''' "1=2", which returns no rows. The sort column, direction and shaded column number default to
	''' TaskID, Desc and 0 when they are absent.
	''' </summary>
	Sub BindData()

		If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

		Dim myDataSet As New DataSet
		Dim myFoundCount As Object
		Dim myContactIDColumn As BoundColumn
		Dim myPhoneColumn As BoundColumn
		Dim myStatusColumn1 As BoundColumn
		Dim myPriorityColumn As BoundColumn
		Dim myImplementorGroupColumn As BoundColumn
		Dim myImplementorColumn As BoundColumn
		Dim mySummaryColumn As BoundColumn

		Dim SearchCriteria As String

		If Not IsNothing(Session("gbl_TaskSearchCriteriaString")) Then
			SearchCriteria = Session("gbl_TaskSearchCriteriaString")
		Else
			SearchCriteria = "1=2"
		End If

		If Trim(SearchCriteria) = "" Then SearchCriteria = "1=2"

		Dim myMaxRows As Object
		myMaxRows = Session("MaxRows")

		If IsNothing(Session("TaskSearchSortOrder")) Then
			Session.Add("TaskSearchSortOrder", "Desc")
		End If

		If IsNothing(Session("TaskSearchSortColumn")) Then
			Session.Add("TaskSearchSortColumn", "TaskID")
		End If

		If IsNothing(Session("TaskSearchSortColumnNumber")) Then
			Session.Add("TaskSearchSortColumnNumber", 0)
		End If

		' Non-admin agents without Global View on "Change" see only three kinds of task: those
		' assigned to them, those with neither an assignee nor a group, and those whose group they
		' belong to. The user criteria are parenthesized so this condition applies to all of them.
		If ((Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent") And Session("IsAdmin") = False) _
			And Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Global View", "Change") Then
			SearchCriteria = "(" & SearchCriteria & ") and ((AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "') " _
				& "or ((AssignedToGroup = '' or AssignedToGroup is Null) and (AssignedTo = '' or AssignedTo is Null)) " _
				& "or (AssignedToGroup in (select GroupName from Groups where GroupID in " _
				& "(Select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))"
		End If

		Dim bizCOM As Object

		bizCOM = CreateObject("BizClass.NET")

		' TaskID > 0 is always added. The order string is the column followed by the direction,
		' such as "TaskID Desc", and MaxRows is passed as the row limit.
		myDataSet = bizCOM.EAGet("Task", "*", "(" & SearchCriteria & ") And TaskID > 0", myMaxRows, Session("TaskSearchSortColumn") & " " & Session("TaskSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)

		myFoundCount = myDataSet.Tables(0).Rows.Count
		' Columns are cleared and recreated on every bind, so repeated binds do not duplicate
		' them.
		DataGrid1.Columns.Clear()

		'Add a ButtonColumn
		Dim newColumn5 As New ButtonColumn()
		newColumn5.HeaderText = (Application.Item(Session("Language") & " ID"))
		newColumn5.DataTextField = "TaskID" ' Bind the DataField to this column (which displays as a Button)
		newColumn5.SortExpression = "TaskID" ' Specify the sortExpression
		' This CommandName is the value DataGrid1_Click checks before it acts.
		newColumn5.CommandName = "taskID_Click"
		newColumn5.ItemStyle.ForeColor = System.Drawing.Color.Blue 'make it look like a link
		DataGrid1.Columns.Add(newColumn5)


		myContactIDColumn = New BoundColumn
		myContactIDColumn.HeaderText = (Application.Item(Session("Language") & " ContactID"))
		myContactIDColumn.DataField = ("ContactID")
		myContactIDColumn.SortExpression = "ContactID"
		DataGrid1.Columns.Add(myContactIDColumn)


		myPhoneColumn = New BoundColumn
		myPhoneColumn.HeaderText = (Application.Item(Session("Language") & " Phone"))
		myPhoneColumn.DataField = ("Phone")
		myPhoneColumn.SortExpression = "Phone"
		DataGrid1.Columns.Add(myPhoneColumn)


		myStatusColumn1 = New BoundColumn
		myStatusColumn1.HeaderText = (Application.Item(Session("Language") & " Status"))
		myStatusColumn1.DataField = ("Status")
		myStatusColumn1.SortExpression = "Status"
		DataGrid1.Columns.Add(myStatusColumn1)


		myPriorityColumn = New BoundColumn
		myPriorityColumn.HeaderText = (Application.Item(Session("Language") & " Priority"))
		myPriorityColumn.DataField = ("Priority")
		myPriorityColumn.SortExpression = "Priority"
		DataGrid1.Columns.Add(myPriorityColumn)

	
		myImplementorGroupColumn = New BoundColumn
		myImplementorGroupColumn.HeaderText = (Application.Item(Session("Language") & " Implementor Group"))
		myImplementorGroupColumn.DataField = ("ImplementorGroup")
		myImplementorGroupColumn.SortExpression = "ImplementorGroup"
		DataGrid1.Columns.Add(myImplementorGroupColumn)


		myImplementorColumn = New BoundColumn
		myImplementorColumn.HeaderText = (Application.Item(Session("Language") & " Implementor"))
		myImplementorColumn.DataField = ("Implementor")
		myImplementorColumn.SortExpression = "Implementor"
		DataGrid1.Columns.Add(myImplementorColumn)

		mySummaryColumn = New BoundColumn
		mySummaryColumn.HeaderText = (Application.Item(Session("Language") & " Summary"))
		mySummaryColumn.DataField = ("Summary")
		DataGrid1.Columns.Add(mySummaryColumn)

		If Not IsNothing(Session("TaskSearchDatagridPage")) Then
			' The stored page is applied before DataBind so the bind renders that page.
			DataGrid1.CurrentPageIndex = Session("TaskSearchDatagridPage")
		End If

		DataGrid1.DataSource = myDataSet.Tables(0)
		DataGrid1.DataBind()
		' When no rows come back, the stored page is reset so the next bind does not start from a
		' stale page.
		If myFoundCount = 0 Then
			'User clicked on Reload page number left as reduced page count when loading new set of results
			Session.Remove("TaskSearchDatagridPage")
			Session.Add("TaskSearchDatagridPage", 0)
		End If

		If DataGrid1.Items.Count = 0 Then
			PageLabel1.Visible = False
			DataGrid1.Visible = False
			' Criteria that begin with "1=2" mean no search has run yet, so the "No Search
			' Results" text is not shown.
			If Left(Session("gbl_TaskSearchCriteriaString"), 3) = "1=2" Then
				NumFoundLabel.Text = ""
			Else
				NumFoundLabel.Text = (Application.Item(Session("Language") & " No Search Results"))
				NumFoundLabel.ForeColor = System.Drawing.Color.White
			End If
		Else

			PageLabel1.Text = (Application.Item(Session("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount)
			PageLabel1.Visible = True
			PageLabel1.ForeColor = System.Drawing.Color.White
			DataGrid1.Visible = True

			' Rows are numbered at 20 per page. Page index 1 starts at 21, and with 7 items on
			' that page the label reads 21-27.
			Dim fromCount As Integer = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
			Dim toCount As Integer = fromCount + DataGrid1.Items.Count - 1
			NumFoundLabel.Text = (Application.Item(Session("Language") & " Displaying") & " " & fromCount & "-" & toCount & " " & Application.Item(Session("Language") & " Of") & " " & myFoundCount)

			NumFoundLabel.ForeColor = System.Drawing.Color.White
		End If

		myDataSet.Dispose()
		bizCOM = Nothing

		' Shades the column whose number was stored by SortResults, or column 0 by default.
		DataGrid1.Columns(Session("TaskSearchSortColumnNumber")).HeaderStyle.BackColor = System.Drawing.Color.Gainsboro
		DataGrid1.Columns(Session("TaskSearchSortColumnNumber")).ItemStyle.BackColor = System.Drawing.Color.Gainsboro

		Dim rowCounter As Integer
		For rowCounter = 0 To DataGrid1.Items.Count - 1
			' Cell 4 is Priority. A value of exactly "1" turns the ID and the priority red and
			' makes the priority bold.
			If DataGrid1.Items(rowCounter).Cells(4).Text = "1" Then
				DataGrid1.Items(rowCounter).Cells(0).ForeColor = System.Drawing.Color.Red
				DataGrid1.Items(rowCounter).Cells(4).ForeColor = System.Drawing.Color.Red
				DataGrid1.Items(rowCounter).Cells(4).Font.Bold = True
			End If
			' Cell 3 is Status, compared with the localized words. Closed and Cancelled rows turn
			' dim gray, overriding the red priority marking, while Open and New rows turn dark
			' green.
			If DataGrid1.Items(rowCounter).Cells(3).Text = (Application.Item(Session("Language") & " Closed")) Or DataGrid1.Items(rowCounter).Cells(3).Text = (Application.Item(Session("Language") & " Cancelled")) Then 'status column
				DataGrid1.Items(rowCounter).ForeColor = System.Drawing.Color.DimGray
				DataGrid1.Items(rowCounter).Cells(0).ForeColor = System.Drawing.Color.DimGray
				DataGrid1.Items(rowCounter).Cells(4).ForeColor = System.Drawing.Color.DimGray
				DataGrid1.Items(rowCounter).Cells(4).Font.Bold = False
			Else
				If DataGrid1.Items(rowCounter).Cells(3).Text = (Application.Item(Session("Language") & " Open")) Or DataGrid1.Items(rowCounter).Cells(3).Text = (Application.Item(Session("Language") & " New")) Then 'status column
					DataGrid1.Items(rowCounter).ForeColor = System.Drawing.Color.DarkGreen
				End If
			End If

		Next

		' Leaving here skips the error label. A trapped error also just leaves, with no message.
		Exit Sub

ErrorHandler:
		Exit Sub

	End Sub

	''' <summary>
	''' Copies the current search form state into session before leaving for a task: priority,
	''' implementor, dates, advanced text, sort choices, the save checkbox and the page. It also
	''' clears several other keys. Priority and Implementor are read through SelectedItem without a
	''' null check.
	''' </summary>
	Sub GoneOut()

		'can't do second time if first time triggered Doesn't seem to matter though
		'Must have already cleaned up variables from First time.

		Session.Remove("GoneOut")
		Session.Add("GoneOut", "True")

		' Define Session Variables
		Session.Remove("IncidentId")
		Session.Remove("Priority")
		Session.Add("Priority", Priority.SelectedItem.Value)

		Session.Remove("AssignedTo")
		Session.Add("AssignedTo", Implementor.SelectedItem.Value)

		Session.Remove("Company")
		Session.Remove("Contact")
		Session.Remove("ImplementorGroup")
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

	End Sub

	Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click
		If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

		' SaveDirtyData is called before Session.Abandon, while the session's values are still
		' available.
		SaveDirtyData()

		Session.Abandon()
		Response.Redirect("Login.aspx")

ErrorHandler:
		Exit Sub

	End Sub

	''' <summary>
	''' Looks up the login status for the session's LoginID, first in Agents and then in LDAPLogin
	''' when no agent row exists. It returns False when no row is found or the status is "Logged
	''' Out". A null status counts as logged out for an agent but as logged in for an LDAP login.
	''' </summary>
	Public Function StillLoggedIn() As Boolean

		If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

		Dim LoginID As String
		LoginID = Replace(Session("LoginID"), "'", "''")

		Dim objCOM As Object
		objCOM = CreateObject("EasyAccess.biz")
		Dim myDataSet As ADODB.Recordset

		myDataSet = objCOM.EAGet("Agents" _
					 , "Status", "AgentID ='" & LoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

		If myDataSet.EOF Then 'this is not a web user, so check windows login in LDAP, just in case
			StillLoggedIn = False
			myDataSet.Close()
			objCOM = Nothing
			' A fresh business object is created for the second lookup.
			objCOM = CreateObject("EasyAccess.biz")
			myDataSet = objCOM.EAGet("LDAPLogin" _
					 , "Status", "LDAPLoginID ='" & LoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			If myDataSet.EOF Then 'no login at all
				StillLoggedIn = False
			Else
				If Not IsDBNull(myDataSet.Fields("Status").Value) AndAlso myDataSet.Fields("Status").Value = "Logged Out" Then
					StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
		Else
			myDataSet.MoveFirst()
			If IsDBNull(myDataSet.Fields("Status").Value) Then
				StillLoggedIn = False
			Else
				If myDataSet.Fields("Status").Value = "Logged Out" Then
					StillLoggedIn = False
				Else
					StillLoggedIn = True
				End If
			End If
		End If

		myDataSet.Close()
		objCOM = Nothing

ErrorHandler:
		' The label is also reached on the normal path, after the recordset has already been
		' closed. The state test keeps it from being closed twice.
		If Not myDataSet Is Nothing AndAlso myDataSet.State <> ADODB.ObjectStateEnum.adStateClosed Then myDataSet.Close()
		Exit Function

	End Function

End Class
