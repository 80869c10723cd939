' Builds the agent console's activity grid from session state: the ConsoleSearchCriteria session
' value picks one of three query modes, a late-bound business object runs the query, and the
' grid's columns are rebuilt in code before the stored page index is clamped and the data bound.
' Each mode aliases its output columns C1, C2 and so on. The grid columns, sort expressions and
' the status colouring loop then address the data by those aliases or by cell position, so a
' query, its column order and the colouring must change together. Sort column, sort direction,
' sort column number and page index come from the session and are defaulted here when absent.
Imports System.Data.OleDb
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports System.Web.UI.WebControls

Partial Public Class AgentConsole
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rebuilds and binds DataGrid1 for the current session mode, then sets the paging and count
    ''' labels, shades the sort column and colours rows by priority and status.
    ''' </summary>
    Sub BindData()
        ' Untyped row count of the bound result. It drives the page clamp and the "of N" total in
        ' NumFoundLabel; it comes from the DataSet rows in the incident modes and from RecordCount
        ' in the union modes.
        Dim intCount
        ' Only when tracing is the string "False" does a runtime error jump to L0, silently
        ' skipping the rest of the method and leaving the grid as far as it got; otherwise errors
        ' propagate to the page.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' Stays an empty DataSet in the union modes and is disposed at the end whichever mode ran.
        Dim ds As New DataSet()
        ' Header texts for the incident modes, looked up from Application under the session
        ' language prefix; they start empty so any label a branch does not set yields a blank
        ' header.
        Dim IncidentLabel, ContactLabel, PriorityLabel As String
        Dim StartDateLabel, PhoneLabel As String
        Dim StatusLabel, SummaryLabel As String
        Dim CompanyLabel, GroupLabel As String
        Dim strSQLs As String = ""
        IncidentLabel = ""
        ContactLabel = ""
        PriorityLabel = ""
        StartDateLabel = ""
        PhoneLabel = ""
        StatusLabel = ""
        SummaryLabel = ""
        CompanyLabel = ""
        GroupLabel = ""
        Dim t As Integer
        ' The recordset, adapter and results DataSet are used only by the two union modes, which
        ' receive an ADODB recordset rather than a DataSet.
        Dim rstResults As New ADODB.Recordset()
        Dim recordsetAdapter As New OleDbDataAdapter()
        Dim resultsDataSet As New DataSet()

        Dim pageSize, sField, sOrder
        pageSize = Session("MaxRows")
        sField = Session("gbl_SortByField")
        sOrder = Session("gbl_SortByOrder")

        ' Defaults on first use: descending order on alias C1, with column 0 (the ID button
        ' column) shaded as the sort column.
        If IsNothing(Session("AgentConsoleSortOrder")) Then
            Session.Add("AgentConsoleSortOrder", "Desc")
        End If
        If IsNothing(Session("AgentConsoleSortColumn")) Then
            Session.Add("AgentConsoleSortColumn", "C1")
        End If
        If IsNothing(Session("AgentConsoleSortColumnNumber")) Then
            Session.Add("AgentConsoleSortColumnNumber", 0)
        End If


        ' Restores the page the user last viewed; it may exceed the new result size and is clamped
        ' after the columns are built.
        If Not IsNothing(Session("AgentConsolePageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("AgentConsolePageIndex")
        End If
        Dim eaObjectEasyAdmin
        ' Created from a ProgID with late binding, so EAGet's signature and return type are
        ' checked only at run time.
        eaObjectEasyAdmin = CreateObject("BizClass.NET")

        ' Incident-only mode covers every criteria value other than the two union modes; inside it
        ' only "Incidents" and "My Groups Open Incidents" issue a query.
        If Session("ConsoleSearchCriteria") <> "AllActivities" And Session("ConsoleSearchCriteria") <> "UnAssigned Activities" Then
            If Session("ConsoleSearchCriteria") = "Incidents" Then
                ' Summary is cast to nvarchar(4000) and contact first and last names are joined
                ' with a space, so every alias is a plain sortable value.
                Dim strSQLFieldsIncident As String = "IncidentID as C1, FirstName + ' ' + LastName as C2, Priority as C3, StartDate as C4, ContactPhone as C5, Status as C6, Cast(Summary as nvarchar(4000)) as C7, CompanyName as C8 "
                IncidentLabel = Application(Session("Language") & " IncidentID")
                ContactLabel = Application(Session("Language") & " Contact")
                PriorityLabel = Application(Session("Language") & " Priority")
                StartDateLabel = Application(Session("Language") & " Start Date")
                PhoneLabel = Application(Session("Language") & " Phone")
                StatusLabel = Application(Session("Language") & " Status")
                SummaryLabel = Application(Session("Language") & " Summary")
                CompanyLabel = Application(Session("Language") & " Company")

                ' Single quotes in the login ID are doubled so the value stays inside its SQL
                ' string literal; the same Replace is repeated at every place the login ID is
                ' embedded below.
                Dim sWhere As String = "IncidentID > 0 And Status <> 'Closed' And Status <> 'Resolved' And AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "'"

                ' The sort argument is alias plus direction, for example "C1 Desc" with the
                ' defaults, so sort columns are always named by alias.
                ds = eaObjectEasyAdmin.EAGet("Incident", strSQLFieldsIncident, sWhere, 9999, Session("AgentConsoleSortColumn") & " " & Session("AgentConsoleSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            If Session("ConsoleSearchCriteria") = "My Groups Open Incidents" Then
                Dim strSQLFieldsIncident As String = "IncidentID as C1, FirstName + ' ' + LastName as C2, Priority as C3, StartDate as C4, ContactPhone as C5, Status as C6,  Cast(Summary as nvarchar(4000)) as C7, CompanyName as C8, AssignedTo as C9"
                IncidentLabel = Application(Session("Language") & " IncidentID")
                ContactLabel = Application(Session("Language") & " Contact")
                PriorityLabel = Application(Session("Language") & " Priority")
                StartDateLabel = Application(Session("Language") & " Start Date")
                PhoneLabel = Application(Session("Language") & " Phone")
                StatusLabel = Application(Session("Language") & " Status")
                SummaryLabel = Application(Session("Language") & " Summary")
                CompanyLabel = Application(Session("Language") & " Company")
                GroupLabel = Application(Session("Language") & " Assigned To")

                ' Picks open incidents whose AssignedToGroup is the name of any group in which the
                ' agent has a GroupMembers row, whoever the individual assignee is.
                Dim sWhere As String = "IncidentID > 0 and Status <> 'Closed' And Status <> 'Resolved' And AssignedToGroup in (select GroupName from Groups where GroupID In (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))"

                ds = eaObjectEasyAdmin.EAGet("Incident", strSQLFieldsIncident, sWhere, 9999, Session("AgentConsoleSortColumn") & " " & Session("AgentConsoleSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)

            End If

            ' Rows.Count of the first table is the full result size before paging, not the size of
            ' one page.
            intCount = ds.Tables(0).Rows.Count()
            ' Columns are cleared and added again on every bind, so their order here fixes the
            ' cell indexes: 0 ID, 1 company, 2 contact, 3 status, 4 priority, which the colouring
            ' loop relies on.
            DataGrid1.Columns.Clear()

            Dim dbcB0 As New ButtonColumn()
            dbcB0.HeaderText = IncidentLabel
            dbcB0.DataTextField = "C1"
            ' Item clicks raise the grid's item command with this name, distinct from
            ' ActivityItemID_Click in the union modes.
            dbcB0.CommandName = "C1_Click"
            dbcB0.SortExpression = "C1"
            dbcB0.ItemStyle.ForeColor = Drawing.Color.Blue
            dbcB0.ItemStyle.Width = Unit.Pixel(8)
            DataGrid1.Columns.Add(dbcB0)

            Dim dbc3 As New BoundColumn()
            dbc3.HeaderText = CompanyLabel
            dbc3.DataField = "C8"
            dbc3.SortExpression = "C8"
            DataGrid1.Columns.Add(dbc3)

            Dim dbc1 As New BoundColumn()
            dbc1.HeaderText = ContactLabel
            dbc1.DataField = "C2"
            dbc1.SortExpression = "C2"
            DataGrid1.Columns.Add(dbc1)

            Dim dbc0 As New BoundColumn()
            dbc0.HeaderText = StatusLabel
            dbc0.DataField = "C6"
            dbc0.SortExpression = "C6"
            DataGrid1.Columns.Add(dbc0)

            Dim dbc5 As New BoundColumn()
            dbc5.HeaderText = PriorityLabel
            dbc5.DataField = "C3"
            dbc5.SortExpression = "C3"
            DataGrid1.Columns.Add(dbc5)

            Dim dbc4 As New BoundColumn()
            dbc4.HeaderText = StartDateLabel
            dbc4.DataField = "C4"
            dbc4.SortExpression = "C4"
            DataGrid1.Columns.Add(dbc4)

            Dim dbc6 As New BoundColumn()
            dbc6.HeaderText = PhoneLabel
            dbc6.DataField = "C5"
            dbc6.SortExpression = "C5"
            DataGrid1.Columns.Add(dbc6)

            ' The Assigned To column is added only in groups mode and sits before Summary, so it
            ' moves the summary cell but leaves cells 3 and 4 unchanged.
            If Session("ConsoleSearchCriteria") = "My Groups Open Incidents" Then
                Dim dbcGroup As New BoundColumn()
                dbcGroup.HeaderText = GroupLabel
                dbcGroup.DataField = "C9"
                dbcGroup.SortExpression = "C9"
                dbcGroup.ItemStyle.Width = Unit.Pixel(70)
                DataGrid1.Columns.Add(dbcGroup)
            End If


            Dim dbc2 As New BoundColumn()
            dbc2.HeaderText = SummaryLabel
            dbc2.DataField = "C7"
            dbc2.SortExpression = "C7"
            DataGrid1.Columns.Add(dbc2)
            ' A stored page index past the last page moves the grid to the last page that has rows.
            If DataGrid1.CurrentPageIndex * DataGrid1.PageSize >= CInt(intCount) Then DataGrid1.CurrentPageIndex = Math.Max(0, (CInt(intCount) - 1) \ DataGrid1.PageSize)
            ' The grid pages the whole table itself; with PageSize 20 and 45 rows it shows rows 41
            ' to 45 on page index 2.
            DataGrid1.DataSource = ds.Tables(0)
            DataGrid1.DataBind()

        End If 'Incidents only

        'all Activities
        If Session("ConsoleSearchCriteria") = "AllActivities" Then

            ' The fields argument opens with a full Change select and chains UNIONs for Incident,
            ' Problem, KnownError and Requisition. It ends with a Task column list that has no
            ' FROM; the "Task" table argument and the where argument, which carries its own
            ' trailing UNION for ProjectItem, complete the statement.
            strSQLs = "Change.ChangeID as C1, Cast(Change.Summary as nvarchar(4000)) As C2, 'Change' as C3, Change.ContactID as C4, Change.Priority as C5, Change.Status as C6, Change.Sequence as C7, Change.Company as C8 from Change where (Change.AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' and Change.Status <> 'Cancelled' and Change.Status <> 'Closed' and Change.Status <> 'Completed' and Change.Status <> 'Resolved' and Change.ChangeID > 0) "
            ' Every UNION branch must keep the same eight aliases in the same order; C3 is a
            ' literal item type name that the grid shows in its Item Type column.
            strSQLs = strSQLs & " union select Incident.IncidentID as C1, Cast(Incident.Summary as nvarchar(400)) As C2, 'Incident' as C3, Incident.ContactID as C4, Incident.Priority as C5, Incident.Status as C6, Incident.Sequence as C7, Incident.CompanyName as C8 from Incident where (Incident.AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' And Incident.IncidentID > 0 and Incident.Status <> 'Closed' and Incident.Status <> 'Resolved' and Incident.IncidentID > 0) "
            strSQLs = strSQLs & " union select Problem.ProblemID as C1, Cast(Problem.Summary as nvarchar(4000)) As C2, 'Problem' as C3, Problem.ContactID as C4, Problem.Priority as C5, Problem.Status as C6, Problem.Sequence as C7, Problem.CompanyName as C8 from Problem where (Problem.AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' and Problem.Status <> 'Closed' and Problem.Status <> 'Resolved' and Problem.ProblemID > 0)  "
            strSQLs = strSQLs & " union select KnownError.KnownErrorID as C1, Cast(KnownError.Summary as nvarchar(4000)) As C2, 'KnownError' as C3, KnownError.ContactID as C4, KnownError.Priority as C5, KnownError.Status as C6, KnownError.Sequence as C7, KnownError.CompanyName as C8 from KnownError where (KnownError.AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' and KnownError.Status <> 'Closed' and KnownError.Status <> 'Resolved' and KnownError.KnownErrorID > 0) "
            ' Requisition supplies an empty string as C7 where the other item types supply a
            ' Sequence column, so the union keeps the same column count.
            strSQLs = strSQLs & " union select Requisition.RequisitionID as C1, Cast(Requisition.Summary as nvarchar(4000)) As C2, 'Requisition' as C3, Requisition.ContactID as C4, Requisition.Priority as C5, Requisition.Status as C6, '' as C7, Requisition.CompanyName as C8 from Requisition where (Requisition.AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' and Requisition.Status <> 'Completed' and Requisition.Status <> 'Cancelled' and Requisition.RequisitionID > 0) "
            strSQLs = strSQLs & " union select Task.TaskID as C1, Cast(Task.Summary as nvarchar(4000)) as C2, 'Task' as C3, Task.ContactID as C4, Task.Priority as C5, Task.Status as C6, Task.Sequence as C7, Task.Company as C8 "
            ' A second COM object replaces the first for the union queries.
            eaObjectEasyAdmin = CreateObject("EasyAccess.biz")
            ' For ProjectItem the assignee itself fills C4, the ContactID slot, and the item name
            ' fills C2.
            Dim rsResults = eaObjectEasyAdmin.EAGet("Task", strSQLs, " (Task.Implementor = '" & Replace(Session("LoginID"), "'", "''") & "' and Task.Status <> 'Closed' and Task.Status <> 'Completed' and Task.Status <> 'Cancelled' and Task.TaskID > 0) union select ProjectItem.ProjectItemID as C1, ProjectItem.ItemName as C2, 'ProjectItem' as C3, ProjectItem.AssignedTo as C4, ProjectItem.Priority as C5, ProjectItem.Status as C6, ProjectItem.Sequence as C7, ProjectItem.Company as C8 from ProjectItem where (ProjectItem.AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' and ProjectItem.Status <> 'Completed' and ProjectItem.Status <> 'Cancelled' and ProjectItem.ProjectItemID > 0)", 9999, Session("AgentConsoleSortColumn") & " " & Session("AgentConsoleSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)

            rstResults = rsResults
            ' RecordCount gives the full row total used for the page clamp and the "of N" label.
            intCount = rstResults.RecordCount
            ' OleDbDataAdapter.Fill copies the ADODB recordset into a table named "Results", which
            ' is the DataSet's only table and is bound as Tables(0).
            recordsetAdapter.Fill(resultsDataSet, rstResults, "Results")

            DataGrid1.Columns.Clear()

            ' Union-mode cell order: 0 ID, 1 type, 2 contact, 3 company, 4 status (C6), 5 priority
            ' (C5), 6 summary; the colouring loop reads cells 4 and 5.
            Dim dbcB0 As New ButtonColumn()
            dbcB0.HeaderText = Application(Session("Language") & " Item ID")
            dbcB0.DataTextField = "C1"
            dbcB0.CommandName = "ActivityItemID_Click"
            dbcB0.SortExpression = "C1"
            dbcB0.ItemStyle.ForeColor = Drawing.Color.Blue
            DataGrid1.Columns.Add(dbcB0)

            Dim dbcB1 As New BoundColumn()
            dbcB1.HeaderText = Application(Session("Language") & " Item Type")
            dbcB1.DataField = "C3"
            dbcB1.SortExpression = "C3"
            DataGrid1.Columns.Add(dbcB1)

            Dim dbcB2 As New BoundColumn()
            dbcB2.HeaderText = Application(Session("Language") & " ContactID")
            dbcB2.DataField = "C4"
            dbcB2.SortExpression = "C4"
            DataGrid1.Columns.Add(dbcB2)

            Dim dbcB5 As New BoundColumn()
            dbcB5.HeaderText = Application(Session("Language") & " Company")
            dbcB5.DataField = "C8"
            dbcB5.SortExpression = "C8"
            DataGrid1.Columns.Add(dbcB5)

            Dim dbcB3 As New BoundColumn()
            dbcB3.HeaderText = Application(Session("Language") & " Status")
            dbcB3.DataField = "C6"
            dbcB3.SortExpression = "C6"
            DataGrid1.Columns.Add(dbcB3)

            Dim dbcB4 As New BoundColumn()
            dbcB4.HeaderText = Application(Session("Language") & " Priority")
            dbcB4.DataField = "C5"
            dbcB4.SortExpression = "C5"
            DataGrid1.Columns.Add(dbcB4)

            Dim dbcB6 As New BoundColumn()
            dbcB6.HeaderText = Application(Session("Language") & " Item Name / Summary")
            dbcB6.DataField = "C2"
            dbcB6.SortExpression = "C2"
            DataGrid1.Columns.Add(dbcB6)
            ' Example with PageSize 20: 45 rows and stored index 3 gives 60 >= 45, so the index
            ' becomes 44 \ 20 = 2. With 0 rows the index becomes Max(0, -1 \ 20) = 0.
            If DataGrid1.CurrentPageIndex * DataGrid1.PageSize >= CInt(intCount) Then DataGrid1.CurrentPageIndex = Math.Max(0, (CInt(intCount) - 1) \ DataGrid1.PageSize)
            DataGrid1.DataSource = resultsDataSet.Tables(0)
            DataGrid1.DataBind()

        End If 'endif all activities

        'UnAssigned Activities
        If Session("ConsoleSearchCriteria") = "UnAssigned Activities" Then


            ' In this mode the aliases change meaning: C5 is status, C6 is a create or start date,
            ' and C9 is priority. An item qualifies when it has no individual assignee and its
            ' group is empty or is one of the agent's groups.
            strSQLs = "Change.ChangeID as C1, Cast(Change.Summary as nvarchar(4000)) As C2, 'Change' as C3, Change.ContactID as C4, Change.Status as C5, Change.CreateDate as C6, Change.Sequence as C7, Change.Company as C8, Change.Priority as C9 from Change where ( Change.AssignedTo ='' or Change.AssignedTo is Null ) and (Change.Status <> 'Cancelled' and Change.Status <> 'Closed' and Change.Status <> 'Completed' and Change.ChangeID > 0) and ((AssignedTo is Null or AssignedTo = '') or AssignedToGroup in ( Select GroupName from Groups where GroupID in (Select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))) "
            strSQLs = strSQLs & " union select Incident.IncidentID as C1, Cast(Incident.Summary as nvarchar(400)) As C2, 'Incident' as C3, Incident.ContactID as C4, Incident.Status as C5, Incident.StartDate as C6, Incident.Sequence as C7, Incident.CompanyName as C8, Incident.Priority as C9 from Incident where ( (Incident.AssignedTo ='' or Incident.AssignedTo is Null ) And Incident.IncidentID > 0 and Incident.Status <> 'Closed' and Incident.Status <> 'Resolved' and Incident.IncidentID > 0) and ((AssignedToGroup is Null or AssignedToGroup = '') or AssignedToGroup in ( Select GroupName from Groups where GroupID in (Select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))"
            strSQLs = strSQLs & " union select Problem.ProblemID as C1, Cast(Problem.Summary as nvarchar(4000)) As C2, 'Problem' as C3, Problem.ContactID as C4, Problem.Status as C5, Problem.CreateDate as C6, Problem.Sequence as C7, Problem.CompanyName as C8, Problem.Priority as C9 from Problem where (Problem.AssignedTo ='' or Problem.AssignedTo is Null ) and Problem.Status <> 'Closed' and Problem.Status <> 'Resolved' and Problem.ProblemID > 0  and ((AssignedToGroup is Null or AssignedToGroup = '') or AssignedToGroup in ( Select GroupName from Groups where GroupID in (Select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))) "
            strSQLs = strSQLs & " union select KnownError.KnownErrorID as C1, Cast(KnownError.Summary as nvarchar(4000)) As C2, 'KnownError' as C3, KnownError.ContactID as C4, KnownError.Status as C5, KnownError.CreateDate as C6, KnownError.Sequence as C7, KnownError.CompanyName as C8, KnownError.Priority as C9 from KnownError where  (KnownError.AssignedTo ='' or KnownError.AssignedTo is Null) and KnownError.Status <> 'Closed' and KnownError.Status <> 'Resolved' and KnownError.KnownErrorID > 0 and ((AssignedToGroup is Null or AssignedToGroup = '') or AssignedToGroup in ( Select GroupName from Groups where GroupID in (Select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))"
            strSQLs = strSQLs & " union select Requisition.RequisitionID as C1, Cast(Requisition.Summary as nvarchar(4000)) As C2, 'Requisition' as C3, Requisition.ContactID as C4, Requisition.Status as C5, Requisition.CreateDate as C6, '' as C7, Requisition.CompanyName as C8, Requisition.Priority as C9 from Requisition where (Requisition.AssignedTo ='' or Requisition.AssignedTo is Null) and Requisition.Status <> 'Completed' and Requisition.Status <> 'Cancelled' and Requisition.RequisitionID > 0 and ((AssignedToGroup is Null or AssignedToGroup = '') or AssignedToGroup in ( Select GroupName from Groups where GroupID in (Select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))"
            strSQLs = strSQLs & " union select Task.TaskID as C1, Cast(Task.Summary as nvarchar(4000)) as C2, 'Task' as C3, Task.ContactID as C4, Task.Status as C5, Task.CreateDate as C6, Task.Sequence as C7, Task.Company as C8, Task.Priority as C9 "

            eaObjectEasyAdmin = CreateObject("EasyAccess.biz")

            ' The Task condition in the where argument and the ProjectItem branch after it
            ' complete the Task column list that ends the fields string.
            Dim rsResults = eaObjectEasyAdmin.EAGet("Task", strSQLs, " ( (Implementor ='' or Implementor is Null) and Task.ImplementorGroup = '' and Task.Status <> 'Closed' and Task.Status <> 'Completed' and Task.Status <> 'Cancelled' and Task.TaskID > 0 and ((ImplementorGroup is Null or ImplementorGroup = '') or ImplementorGroup in ( Select GroupName from Groups where GroupID in (Select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))) union select ProjectItem.ProjectItemID as C1, ProjectItem.ItemName as C2, 'ProjectItem' as C3, ProjectItem.AssignedTo as C4, ProjectItem.Status as C5, ProjectItem.CreateDate as C6, ProjectItem.Sequence as C7, ProjectItem.Company as C8, ProjectItem.Priority as C9 from ProjectItem where (ProjectItem.AssignedTo ='' or ProjectItem.AssignedTo is Null) and ProjectItem.Status <> 'Completed' and ProjectItem.Status <> 'Cancelled' and ProjectItem.ProjectItemID > 0", 9999, Session("AgentConsoleSortColumn") & " " & Session("AgentConsoleSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)

            rstResults = rsResults
            intCount = rstResults.RecordCount
            Dim rs2 As New DataSet
            ' A fresh DataSet receives the "Results" table, so the earlier results DataSet is not
            ' shared with this branch.
            recordsetAdapter.Fill(rs2, rstResults, "Results")

            DataGrid1.Columns.Clear()

            ' Unassigned cell order: 0 ID, 1 type, 2 contact, 3 company, 4 status (C5), 5 priority
            ' (C9), 6 start date, 7 summary; this keeps status and priority at cells 4 and 5 as in
            ' the all-activities mode.
            Dim dbcB0 As New ButtonColumn()
            dbcB0.HeaderText = Application(Session("Language") & " Item ID")
            dbcB0.DataTextField = "C1"
            dbcB0.CommandName = "ActivityItemID_Click"
            dbcB0.SortExpression = "C1"
            dbcB0.ItemStyle.ForeColor = Drawing.Color.Blue
            DataGrid1.Columns.Add(dbcB0)

            Dim dbcB3 As New BoundColumn()
            dbcB3.HeaderText = Application(Session("Language") & " Item Type")
            dbcB3.DataField = "C3"
            dbcB3.SortExpression = "C3"
            DataGrid1.Columns.Add(dbcB3)

            Dim dbcB2 As New BoundColumn()
            dbcB2.HeaderText = Application(Session("Language") & " ContactID")
            dbcB2.DataField = "C4"
            dbcB2.SortExpression = "C4"
            DataGrid1.Columns.Add(dbcB2)

            Dim dbcB1 As New BoundColumn()
            dbcB1.HeaderText = Application(Session("Language") & " Company")
            dbcB1.DataField = "C8"
            dbcB1.SortExpression = "C8"
            DataGrid1.Columns.Add(dbcB1)

            Dim dbc0 As New BoundColumn()
            dbc0.HeaderText = Application(Session("Language") & " Status")
            dbc0.DataField = "C5"
            dbc0.SortExpression = "C5"
            DataGrid1.Columns.Add(dbc0)

            Dim dbc4 As New BoundColumn()
            dbc4.HeaderText = Application(Session("Language") & " Priority")
            dbc4.DataField = "C9"
            dbc4.SortExpression = "C9"
            DataGrid1.Columns.Add(dbc4)

            Dim dbc3 As New BoundColumn()
            dbc3.HeaderText = Application(Session("Language") & " Start Date")
            dbc3.DataField = "C6"
            dbc3.SortExpression = "C6"
            DataGrid1.Columns.Add(dbc3)

            Dim dbcB10 As New BoundColumn()
            dbcB10.HeaderText = Application(Session("Language") & " Summary")
            dbcB10.DataField = "C2"
            dbcB10.SortExpression = "C2"
            DataGrid1.Columns.Add(dbcB10)
            If DataGrid1.CurrentPageIndex * DataGrid1.PageSize >= CInt(intCount) Then DataGrid1.CurrentPageIndex = Math.Max(0, (CInt(intCount) - 1) \ DataGrid1.PageSize)
            DataGrid1.DataSource = rs2.Tables(0)
            DataGrid1.DataBind()
            DataGrid1.DataSource = rs2.Tables(0)
            DataGrid1.DataBind()
        End If 'endif unassigned
        ' Items.Count counts only the rows on the current page, so a result set that is not empty
        ' but lands on an empty page would also take this path; the clamp above keeps the page
        ' index inside the data.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' A search criteria string beginning with the always-false condition 1=2 leaves the
            ' label blank instead of showing the no-records message.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application(Session("Language") & " No Records found that meet this criteria")
                NumFoundLabel.ForeColor = Drawing.Color.White
            End If
        Else
            ' Page numbers shown are one-based, while CurrentPageIndex is zero-based.
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Drawing.Color.White
            DataGrid1.Visible = True
            Dim startnumber, endnumber As Integer
            ' Counts in steps of 20 rows: page index 0 gives 1, page index 2 gives 41; with 7
            ' items on that page the range reads 41-47.
            startnumber = (((DataGrid1.CurrentPageIndex + 1) * 20) - 19)
            endnumber = (startnumber + DataGrid1.Items.Count - 1)
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & startnumber & "-" & endnumber & " " & Application(Session("Language") & " Of") & " " & intCount
            NumFoundLabel.ForeColor = Drawing.Color.White
        End If
        ds.Dispose()
        eaObjectEasyAdmin = Nothing

        ' The stored sort column number must be a valid index into the columns just added, since
        ' it selects the column whose header and cells are shaded.
        DataGrid1.Columns(Session("AgentConsoleSortColumnNumber")).HeaderStyle.BackColor = Drawing.Color.Gainsboro

        DataGrid1.Columns(Session("AgentConsoleSortColumnNumber")).ItemStyle.BackColor = Drawing.Color.Gainsboro

        'following loop used to color code statuses on console
        For t = 0 To DataGrid1.Items.Count - 1
            If Session("ConsoleSearchCriteria") = "AllActivities" Or Session("ConsoleSearchCriteria") = "UnAssigned Activities" Then
                ' Priority is compared with the literal "1", while statuses are compared with the
                ' localized Application texts, so a status shown under another language text is
                ' not coloured.
                If DataGrid1.Items(t).Cells(5).Text = "1" Then
                    DataGrid1.Items(t).Cells(0).ForeColor = Drawing.Color.Red
                    DataGrid1.Items(t).Cells(5).ForeColor = Drawing.Color.Red
                    DataGrid1.Items(t).Cells(5).Font.Bold = True
                End If
                ' Closed or cancelled rows are greyed after the priority check, so a priority 1
                ' row that is also closed ends up grey and not bold.
                If DataGrid1.Items(t).Cells(4).Text = Application(Session("Language") & " Closed") Or DataGrid1.Items(t).Cells(4).Text = Application(Session("Language") & " Cancelled") Then
                    DataGrid1.Items(t).ForeColor = Drawing.Color.DimGray
                    DataGrid1.Items(t).Cells(0).ForeColor = Drawing.Color.DimGray
                    DataGrid1.Items(t).Cells(5).ForeColor = Drawing.Color.DimGray
                    DataGrid1.Items(t).Cells(5).Font.Bold = False
                End If
                ' Open or new rows turn dark green across the row; the ID and priority cells keep
                ' any red set above because cell colours override the row colour.
                If DataGrid1.Items(t).Cells(4).Text = Application(Session("Language") & " Open") Or DataGrid1.Items(t).Cells(4).Text = Application(Session("Language") & " New") Then
                    DataGrid1.Items(t).ForeColor = Drawing.Color.DarkGreen
                End If
            Else
                If DataGrid1.Items(t).Cells(4).Text = "1" Then
                    DataGrid1.Items(t).Cells(0).ForeColor = Drawing.Color.Red
                    DataGrid1.Items(t).Cells(4).ForeColor = Drawing.Color.Red
                    DataGrid1.Items(t).Cells(4).Font.Bold = True
                End If
                If DataGrid1.Items(t).Cells(3).Text = Application(Session("Language") & " Closed") Or DataGrid1.Items(t).Cells(3).Text = Application(Session("Language") & " Cancelled") Then
                    DataGrid1.Items(t).ForeColor = Drawing.Color.DimGray
                    DataGrid1.Items(t).Cells(0).ForeColor = Drawing.Color.DimGray
                    DataGrid1.Items(t).Cells(4).ForeColor = Drawing.Color.DimGray
                    DataGrid1.Items(t).Cells(4).Font.Bold = False
                End If
                If DataGrid1.Items(t).Cells(3).Text = Application(Session("Language") & " Open") Or DataGrid1.Items(t).Cells(3).Text = Application(Session("Language") & " New") Then
                    DataGrid1.Items(t).ForeColor = Drawing.Color.DarkGreen
                End If
            End If
        Next
' Target of the error jump above; reaching it by normal flow simply ends the method.
L0:
    End Sub

End Class
