Imports System.Web.UI.WebControls

Partial Public Class ProjectSearch
    Inherits System.Web.UI.Page


    Public Sub PopulateTable()

        If Session.Item("Tracing") = "False" Then
            On Error GoTo Err_PopulateTable
        End If
        '
        'Do they have permissions?
        If Not CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Read", "Project") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You do not have Project Read Permissions.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        '
        ' Fix the sort order, since the SQL needs Asc, not Ascending.
        If Session.Item("gbl_ProjectSortByOrder") = "Ascending" Then
            Session.Remove("gbl_ProjectSortByOrder")
            Session.Add("gbl_ProjectSortByOrder", "Asc")
        End If
        If Session.Item("gbl_ProjectSortByOrder") = "Descending" Then
            Session.Remove("gbl_ProjectSortByOrder")
            Session.Add("gbl_ProjectSortByOrder", "Desc")
        End If
        BindData()

Err_PopulateTable:
    End Sub

    Private Sub Attachments_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Attachments.Click

        GoneOut()
        Response.Redirect("ProjectAttachments.aspx")

    End Sub

    Private Sub Inventory_Click(ByVal sender As Object, ByVal e As EventArgs)

        Response.Redirect("ProjectPhases.aspx")

    End Sub

    Private Sub ClearButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearButton.Click

        If Session.Item("Tracing") = "False" Then
            On Error GoTo Err_ClearData
        End If
        'Remove all the session objects that are used to filter the results
        ClearDirtyData()
        DBID.Text = ""
        ProjectName.Text = ""
        Status.SelectedIndex = 0
        Location.Text = ""
        Impact.SelectedIndex = 0
        Priority.SelectedIndex = 0
        Owner.SelectedIndex = 0
        Manager.SelectedIndex = 0
        Commitee.SelectedIndex = 0
        ProposedStart.Text = ""
        ActualStart.Text = ""
        ProposedEnd.Text = ""
        ActualEnd.Text = ""
        Deadline.Text = ""
        AuditDate.Text = ""
        SaveSrchCheckBox.Checked = False
        AdvancedSearchCriteria.Text = ""
        Session.Remove("ProjectSearchCriteria")
        Session.Add("ProjectSearchCriteria", "1=2")
        Session.Remove("ProjectSearchDatagridPage")
        BindData()

Err_ClearData:
    End Sub

    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        '
        If Session.Item("Tracing") = "False" Then
            On Error GoTo Err_CheckPermissions
        End If
        '
        'First determine if this is LDAP or windows - and if so, assign AgentID
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        Dim o As Object

        o = CreateObject("EasyAccess.biz")
        CheckPermissions = o.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        '
        'Destroy the object.
        o = Nothing
Err_CheckPermissions:

    End Function

    Public Function SetLoginView()
        '
        If Session.Item("Tracing") = "False" Then
            On Error GoTo Err_SetLoginView
        End If
        '
        If Session.Item("LoginType") = "Contact" Then
        End If
        'Disable the Search button if they dont have Read permissions.
        If Not CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Read", "Project") Then
            SearchButton.Enabled = False
        End If
        If Not CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Read", "Whiteboard") Then
            Attachments.Enabled = False
        End If
        'Enable the Associations and Attachments buttons if they have locked a record
        If Session.Item("RecordLockProjectID") Is Nothing Then
            'Disable the attachment button
            Attachments.Enabled = False
        Else
            Associations.Enabled = True
            Attachments.Enabled = CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Read", "Whiteboard")
        End If
        '
Err_SetLoginView:
        '
    End Function

    Public Sub SortResults(ByVal sender As Object, ByVal e As DataGridSortCommandEventArgs)

        If Session.Item("Tracing") = "False" Then
            On Error GoTo Err_gridSort
        End If

        'Store the column to sort on
        If Session("ProjectSearchSortColumn") = e.SortExpression Then
            'User reselected the same sort order.  Toggle the state.
            If Session("ProjectSearchSortOrder") = "Desc" Then
                'Reverse the Sort order
                Session.Remove("ProjectSearchSortOrder")
                Session.Add("ProjectSearchSortOrder", "Asc")
            Else
                'Reverse the sort order
                Session.Remove("ProjectSearchSortOrder")
                Session.Add("ProjectSearchSortOrder", "Desc")
            End If
        End If

        Session.Remove("ProjectSearchSortColumn")
        Session.Add("ProjectSearchSortColumn", e.SortExpression)

        Session.Remove("ProjectSearchSortColumnNumber")
        If Session("ProjectSearchSortColumn") = "ProjectID" Then
            Session.Add("ProjectSearchSortColumnNumber", 0)
        End If
        If Session("ProjectSearchSortColumn") = "ProjectName" Then
            Session.Add("ProjectSearchSortColumnNumber", 1)
        End If
        If Session("ProjectSearchSortColumn") = "Owner" Then
            Session.Add("ProjectSearchSortColumnNumber", 2)
        End If
        If Session("ProjectSearchSortColumn") = "Status" Then
            Session.Add("ProjectSearchSortColumnNumber", 3)
        End If
        If Session("ProjectSearchSortColumn") = "Priority" Then
            Session.Add("ProjectSearchSortColumnNumber", 4)
        End If


        BindData()

Err_gridSort:
    End Sub

    Private Sub DataGrid1_Paged(ByVal source As Object, ByVal e As DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("ProjectSearchDatagridPage")
        Session.Add("ProjectSearchDatagridPage", DataGrid1.CurrentPageIndex)
        BindData()
    End Sub

    Public Sub DataGrid1_Click(ByVal s As Object, ByVal e As DataGridCommandEventArgs)


        Dim ProjectID As String
        Dim EventLogLastDate As Date

        If Session.Item("Tracing") = "False" Then
            On Error GoTo Err_DataGridClick
        End If

        'Get the Last Date/Time to check for the last event for inserts/updates
        EventLogLastDate = CDate(Application("ProjectDBTimestamp"))

        If e.CommandName = "ProjectID_Click" Then
            If DateDiff(DateInterval.Second, EventLogLastDate, CDate(Session("ProjectSearchResultsTimestamp"))) < 0 Then
                If Not (CurrentSession.Equals(Application("ProjectSubmitterSessionID"))) Then
                    'If at least someone else in the session inserted/updated a record after the search results were returned, and another 
                    'user was not the one to insert that record, prompt the user that their search results are out of date.  Re-Bind
                    'the data grid and change the timestamp for the search results to refresh the grid.
                    BindData()
                    Session.Remove("ProjectSearchResultsTimestamp")
                    Session.Add("ProjectSearchResultsTimestamp", Now())
                    NumFoundLabel.Text = Application.Item(Session.Item("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    Exit Sub
                End If
            End If
            ProjectID = DataGrid1.DataKeys(e.Item.ItemIndex)
            'Clear dirty flag
            ClearDirtyData()

            Session.Remove("HighlightedProjectID")
            Session.Add("HighlightedProjectID", e.Item.ItemIndex)
            Session.Remove("RecordLockProjectID")
            Session.Add("RecordLockProjectID", ProjectID) 'mark the record as locked
            Session.Remove("ProjectPageIndex")
            Session.Add("ProjectPageIndex", DataGrid1.CurrentPageIndex)
            Response.Redirect("Project.aspx")
        End If

Err_DataGridClick:
    End Sub

    Public Sub BindData()

        If Session.Item("Tracing") = "False" Then
            On Error GoTo Err_BindData
        End If
        '
        Dim dCurrent As DataSet = New DataSet
        Dim col As BoundColumn
        Dim colh As ButtonColumn
        Dim colh2 As ButtonColumn
        Dim ADOValue
        Dim SearchCriteria As String
        Dim SearchOrder As String


        If Not IsNothing(Session("ProjectSearchCriteria")) Then
            SearchCriteria = CStr(Session("ProjectSearchCriteria"))
        Else
            SearchCriteria = "1=2"
        End If
        If Not IsNothing(Session("ProjectSearchOrder")) Then
            SearchOrder = CStr(Session("ProjectSearchOrder"))
            Session.Remove("ProjectSearchOrder")
            Session.Add("ProjectSearchOrder", "ProjectID ASC")
        Else
            SearchOrder = "ProjectID ASC"
        End If
        'Prevent the SQL from running out of memory by just loading a '1=2' search criteria string into it. This will not hit the DB.
        If Trim(CStr(Len(SearchCriteria))) < 1 Then
            SearchCriteria = "1=2"
            Session.Remove("ProjectSearchCriteria")
            Session.Add("ProjectSearchCriteria", "1=2")
        End If
        If IsNothing(Session("ProjectSearchSortOrder")) Then
            Session.Add("ProjectSearchSortOrder", "Desc")
        End If
        If IsNothing(Session("ProjectSearchSortColumn")) Then
            Session.Add("ProjectSearchSortColumn", "ProjectName")
        End If
        If IsNothing(Session("ProjectSearchSortColumnNumber")) Then
            Session.Add("ProjectSearchSortColumnNumber", 1)
        End If

        Dim o As Object      'BizClass.NET Object 

        o = CreateObject("BizClass.NET")
        ADOValue = o.EAGet("Project", _
            "ProjectID, ProjectName, Owner, Status, Priority", _
            SearchCriteria, 9999, Session("ProjectSearchSortColumn") & " " & Session("ProjectSearchSortOrder"), _
            Session("LoginType"), _
            Session.Item("LoginID"), _
            Me.Session.SessionID)
        dCurrent = CType(ADOValue, DataSet)

        '
        Dim iNumFound As Object
        iNumFound = CInt(dCurrent.Tables(0).Rows.Count)
        DataGrid1.Columns.Clear()
        '
        'Change the column headers to the custom headers:
        colh = New ButtonColumn
        colh.HeaderText = Application.Item(Session.Item("Language") & " ID")
        colh.DataTextField = "ProjectID"
        colh.SortExpression = "ProjectID"
        colh.CommandName = "ProjectID_Click"
        colh.ItemStyle.ForeColor = Drawing.Color.Blue
        colh.Visible = False
        DataGrid1.Columns.Add(colh)
        colh2 = New ButtonColumn
        colh2.HeaderText = Application.Item(Session.Item("Language") & " Project Name")
        colh2.DataTextField = "ProjectName"
        colh2.SortExpression = "ProjectName"
        colh2.CommandName = "ProjectID_Click"
        colh2.ItemStyle.ForeColor = Drawing.Color.Blue
        DataGrid1.Columns.Add(colh2)
        '
        col = New BoundColumn
        col.HeaderText = Application.Item(Session.Item("Language") & " Owner")
        col.DataField = "Owner"
        col.SortExpression = "Owner"
        DataGrid1.Columns.Add(col)
        col = New BoundColumn
        col.HeaderText = Application.Item(Session.Item("Language") & " Status")
        col.DataField = "Status"
        col.SortExpression = "Status"
        DataGrid1.Columns.Add(col)
        col = New BoundColumn
        col.HeaderText = Application.Item(Session.Item("Language") & " Priority")
        col.DataField = "Priority"
        col.SortExpression = "Priority"
        DataGrid1.Columns.Add(col)

        '
        'Reset the page numbers so they don't try to show a page that doesn't exist
        If iNumFound < 20 Then 'fewer than 1 page
            DataGrid1.CurrentPageIndex = 0
        End If
        DataGrid1.DataSource = dCurrent.Tables(0)
        DataGrid1.DataBind()
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Visible = False
            If Left(CStr(Session("ProjectSearchCriteria")), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Visible = True
                NumFoundLabel.Text = Application.Item(Session.Item("Language") & " No Search Results")
                NumFoundLabel.ForeColor = Drawing.Color.White
            End If
        Else
            PageLabel1.Text = Application.Item(Session.Item("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application.Item(Session.Item("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            DataGrid1.Visible = True
            PageLabel1.ForeColor = Drawing.Color.White
            '
            NumFoundLabel.Visible = True
            Dim iStartCount As Integer = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            Dim iStopCount As Integer = iStartCount + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session.Item("Language") & " Displaying") & " " & iStartCount & "-" & iStopCount & " " & Application.Item(Session.Item("Language") & " Of") & " " & iNumFound
            NumFoundLabel.ForeColor = Drawing.Color.White
        End If
        dCurrent.Dispose()
        o = Nothing
        'Be sure to move to the datagrid page #
        If Not IsNothing(Session("ProjectSearchDatagridPage")) Then
            DataGrid1.CurrentPageIndex = CInt(Session("ProjectSearchDatagridPage"))
        End If
        '
        'Highlight the sort column  
        DataGrid1.Columns(CInt(Session("ProjectSearchSortColumnNumber"))).HeaderStyle.BackColor = System.Drawing.Color.Gainsboro
        DataGrid1.Columns(CInt(Session("ProjectSearchSortColumnNumber"))).ItemStyle.BackColor = System.Drawing.Color.Gainsboro
        '
Err_BindData:
        '
    End Sub
    '
    Public Sub GoneOut()

        If Session.Item("Tracing") = "False" Then
            On Error GoTo Err_GoneOut
        End If

        'Store the state of the page so that when you return from an associations page it will be restored
        Session.Remove("GoneOut")
        Session.Add("GoneOut", "True")
        '
        'Store the State of the page
        Session.Remove("ProjectID")
        '
        'VERY IMPORTANT - IF YOU ADD ANY FIELDS TO THE SAVE CONTACT PAGE, ADD THEM HERE TOO
        'THAT WAY WHEN YOU DO AN ASSOCIATION AND GO BACK TO THE PAGE, IT WILL CONTAIN THE SAME DATA YOU LEFT WITH :-)
        '
        Session.Remove("Priority")
        Session.Add("Priority", Priority.SelectedItem.Value)
        Session.Remove("AssignedTo")
        Session.Remove("Company")
        Session.Remove("Contact")
        Session.Remove("AssignToGroup")
        Session.Remove("Status")
        Session.Add("Status", Status.SelectedItem.Value)
        '
        Session.Remove("Advanced")
        Session.Add("Advanced", AdvancedSearchCriteria.Text)
        Session.Remove("SaveSrch")
        Session.Add("SaveSrch", SaveSrchCheckBox.Checked)
        Session.Remove("PageNum")
        Session.Add("PageNum", DataGrid1.CurrentPageIndex)
        '
Err_GoneOut:
        '
    End Sub

    Private Sub Logout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Logout.Click

        If Session.Item("Tracing") = "False" Then
            On Error GoTo Err_Logout
        End If

        ClearDirtyData()
        Session.Abandon()
        Response.Redirect("Login.aspx")

Err_Logout:
    End Sub
End Class
