Option Strict Off
Option Explicit On 

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports System.Drawing
Imports System.Web.UI.WebControls

Partial Class Search
    Inherits System.Web.UI.Page

#Region " Global Variables Region "
  
#End Region

#Region "DataGridBinding"

    ''' <summary>
    ''' Builds the search result grid from the criteria kept in session. It narrows the criteria to
    ''' what the user may see, fetches the rows, rebuilds the columns in code, binds with the stored
    ''' page, then writes the paging labels and colours each row. Column order matters, because
    ''' later steps find priority, status and summary by cell index (4, 3 and 8).
    ''' </summary>
    Sub BindData()
        ' Errors are trapped only when Tracing is exactly "False". A trapped error jumps to the
        ' exit label, so the grid is left as far as it got and no message is shown.
        If Session("Tracing") = "False" Then
            On Error GoTo BindData_Exit
        End If

        Dim resultDataSet As DataSet
        Dim priorityColumn As BoundColumn
        Dim statusColumn As BoundColumn
        Dim startDateColumn As BoundColumn
        Dim summaryColumn As BoundColumn
        Dim numFound As Object
        Dim contactColumn As BoundColumn
        Dim companyColumn As BoundColumn
        Dim i As Integer
        Dim phoneColumn As BoundColumn
        Dim incColumnID As ButtonColumn
        Dim bObject As Object
        Dim DateEnteredColumn As BoundColumn
        Dim conn As String
        Dim SortByField As Object
        Dim SortByOrder As Object
        Dim Rows As Object
        Dim PageNum As Integer
        Dim ofthe As Integer

        ' The criteria string is a SQL where clause stored by the search and export handlers, and
        ' MaxRows caps how many rows are fetched.
        conn = Session("gbl_IncidentSearchCriteriaString")
        Rows = Session("MaxRows")
        SortByField = Session("gbl_IncidentSortByField")
        SortByOrder = Session("gbl_IncidentSortByOrder")
        If Len(Trim(SortByField)) = 0 Then SortByField = "Incident "
        If Len(Trim(SortByOrder)) = 0 Then SortByField = "Desc "
        ' Sort defaults are added only when missing, so a sort the user picked earlier survives
        ' rebinding. The default column number 0 matches the ID column, which is added first
        ' below.
        If IsNothing(Session("SearchSortOrder")) Then Session.Add("SearchSortOrder", "Desc")
        If IsNothing(Session("SearchSortColumn")) Then Session.Add("SearchSortColumn", "IncidentID")
        If IsNothing(Session("SearchSortColumnNumber")) Then Session.Add("SearchSortColumnNumber", 0)

        ' Agents who are not admins and lack Global View on incidents see only incidents assigned
        ' to them, incidents unassigned to both person and group, or incidents assigned to a group
        ' they belong to. The user's criteria is wrapped in parentheses so an Or inside it stays
        ' inside, and quotes in the login ID are doubled.
        If (Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent") And Session("IsAdmin") = False And Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Global View", "Incident") Then
            conn = "(" & conn & ") and ((AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "') or ((AssignedToGroup = '' or AssignedToGroup is Null) and (AssignedTo = '' or AssignedTo is Null)) or (AssignedToGroup in (select GroupName from Groups where GroupID in (Select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))"
        End If

        ' Appended to every search, so rows with an IncidentID of zero or less never appear.
        conn = conn + " And IncidentID > 0"

        bObject = CreateObject("BizClass.NET")
        ' Arguments are the table, column list, where clause, row cap, order by and the caller's
        ' login details. Contact is first and last name joined with a space, and Summary is cut to
        ' its first 512 characters.
        resultDataSet = bObject.EAGet("Incident", "IncidentID, CompanyName, FirstName + ' ' + LastName as Contact, Status, Priority, StartDate, ContactPhone, AssignedTo, Left(Cast(Summary as varchar(512)), 512)  as Summary", conn, Rows, Session("SearchSortColumn") & " " & Session("SearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' Columns are cleared and rebuilt on each bind, so repeated calls do not stack duplicate
        ' columns.
        DataGrid1.Columns.Clear()

        ' The ID is a button column, so a click raises the IncidentID_Click command. Its header
        ' text comes from Application state keyed by the language prefix and the English label, as
        ' do all headers below.
        incColumnID = New ButtonColumn
        incColumnID.HeaderText = Application.Item(Session("Language") & " ID")
        incColumnID.DataTextField = "IncidentID"
        incColumnID.CommandName = "IncidentID_Click"
        incColumnID.SortExpression = "IncidentID"
        incColumnID.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(incColumnID)

        companyColumn = New BoundColumn
        companyColumn.HeaderText = Application.Item(Session("Language") & " Company")
        companyColumn.DataField = "CompanyName"
        companyColumn.SortExpression = "CompanyName"
        DataGrid1.Columns.Add(companyColumn)

        contactColumn = New BoundColumn
        contactColumn.HeaderText = Application.Item(Session("Language") & " Contact")
        contactColumn.DataField = "Contact"
		contactColumn.SortExpression = "Contact"
        DataGrid1.Columns.Add(contactColumn)


        statusColumn = New BoundColumn
        statusColumn.HeaderText = Application.Item(Session("Language") & " Status")
        statusColumn.DataField = "Status"
        statusColumn.SortExpression = "Status"
        DataGrid1.Columns.Add(statusColumn)

        priorityColumn = New BoundColumn
		priorityColumn.HeaderText = Application.Item(Session("Language") & " Priority")
        priorityColumn.DataField = "Priority"
		priorityColumn.SortExpression = "Priority"
        DataGrid1.Columns.Add(priorityColumn)


        startDateColumn = New BoundColumn
        startDateColumn.HeaderText = Application.Item(Session("Language") & " Start Date")
        startDateColumn.DataField = "StartDate"
		startDateColumn.SortExpression = "StartDate"
        DataGrid1.Columns.Add(startDateColumn)

        phoneColumn = New BoundColumn
        phoneColumn.HeaderText = Application.Item(Session("Language") & " Phone")
        phoneColumn.DataField = "ContactPhone"
		phoneColumn.SortExpression = "ContactPhone"
        DataGrid1.Columns.Add(phoneColumn)

        dateEnteredColumn = New BoundColumn
        dateEnteredColumn.HeaderText = Application.Item(Session("Language") & " Assigned To")
        dateEnteredColumn.DataField = "AssignedTo"
		dateEnteredColumn.SortExpression = "AssignedTo"
        DataGrid1.Columns.Add(dateEnteredColumn)


        ' Summary is the one column given no sort expression.
        summaryColumn = New BoundColumn
        summaryColumn.HeaderText = Application.Item(Session("Language") & " Summary") & "..."
        summaryColumn.DataField = "Summary"
        DataGrid1.Columns.Add(summaryColumn)

        ' numFound is the full fetched row count, not the rows on the current page, and it is the
        ' total shown in the Displaying label.
        numFound = resultDataSet.Tables(0).Rows.Count

        ' With no rows the stored page goes back to 0, so an old page number from an earlier
        ' search is not applied to an empty result.
        If numFound = 0 Then
            Session.Remove("SearchDatagridPage")
            Session.Add("SearchDatagridPage", 0)
        End If

        ' The page kept in session is set before DataBind so the grid shows that page of the new
        ' data.
        If Not IsNothing(Session("SearchDatagridPage")) Then DataGrid1.CurrentPageIndex = Session("SearchDatagridPage")

        DataGrid1.DataSource = resultDataSet.Tables(0)
        DataGrid1.DataBind()

        ' Items holds only the rows of the current page, so zero here means nothing to show.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' Criteria beginning with 1=2 leaves the label blank instead of reporting no results.
            If Left(Session("gbl_IncidentSearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Search Results")
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
			' For example, CurrentPageIndex 1 with 5 pages reads Viewing Page 2 Of 5.
			PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            ' First and last row numbers on this page, taking 20 rows per page. Page index 2 with
            ' 7 rows gives (3 * 20) - 19 = 41 and 41 + 6 = 47, shown as Displaying 41-47 Of the
            ' total.
            PageNum = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            ofthe = PageNum + (DataGrid1.Items.Count - 1)
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & PageNum & "-" & ofthe & " " & Application.Item(Session("Language") & " Of") & " " & numFound
            NumFoundLabel.ForeColor = Color.White
        End If

        bObject = Nothing

        ' The sorted column is shaded. The stored number must be a valid column index (0 to 8), or
        ' an error is raised before the row colouring below.
        DataGrid1.Columns.Item(Session("SearchSortColumnNumber")).HeaderStyle.BackColor = Color.Gainsboro
        DataGrid1.Columns.Item(Session("SearchSortColumnNumber")).ItemStyle.BackColor = Color.Gainsboro

        resultDataSet.Dispose()

        ' Colour rules run in order, so a later match overrides an earlier one. Priority 1 turns
        ' the ID and priority red and bold, a Closed status then greys them and removes the bold,
        ' and Open or New turns the row dark green. Status is compared with the localized word
        ' from Application state.
        For i = 0 To DataGrid1.Items.Count - 1
            If DataGrid1.Items(i).Cells(4).Text = "1" Then
                DataGrid1.Items(i).Cells(0).ForeColor = Color.Red
                DataGrid1.Items(i).Cells(4).ForeColor = Color.Red
                DataGrid1.Items(i).Cells(4).Font.Bold = True
            End If
            If DataGrid1.Items(i).Cells(3).Text = Application.Item(Session("Language") & " Closed") Then
                DataGrid1.Items(i).ForeColor = Color.DimGray
                DataGrid1.Items(i).Cells(0).ForeColor = Color.DimGray
                DataGrid1.Items(i).Cells(4).ForeColor = Color.DimGray
                DataGrid1.Items(i).Cells(4).Font.Bold = False
            End If
            If DataGrid1.Items(i).Cells(3).Text = Application.Item(Session("Language") & " Open") Or DataGrid1.Items(i).Cells(3).Text = Application.Item(Session("Language") & " New") Then
                DataGrid1.Items(i).ForeColor = Color.DarkGreen
            End If
            ' Matching is case-insensitive, and every occurrence in the summary is replaced by the
            ' typed keywords, HTML-encoded and bold. A summary containing Printer searched with
            ' printer therefore shows the lowercase typed form in bold.
            If Trim(AdvancedSearchCriteria.Text) <> "" Then
                If InStr(UCase(DataGrid1.Items(i).Cells(8).Text), UCase(Trim(AdvancedSearchCriteria.Text))) > 0 Then
                    DataGrid1.Items(i).Cells(8).Text = Replace(DataGrid1.Items(i).Cells(8).Text, Trim(AdvancedSearchCriteria.Text), "<b>" & Server.HtmlEncode(Trim(AdvancedSearchCriteria.Text)) & "</b>", 1, -1, vbTextCompare)
                End If
            End If
        Next

' Shared exit for both normal completion and trapped errors.
BindData_Exit:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Copies each search field's current value into session under its own key and sets GoneOut to
    ''' True. Each key is removed, then added, which replaces any earlier value. Every drop-down
    ''' needs a selected item; if one has none, its key has already been removed when the error
    ''' occurs, and the keys after it keep their old values.
    ''' </summary>
    Sub GoneOut()

        If Session("Tracing") = "False" Then
            On Error GoTo GoneOut_Exit
        End If

        Session.Remove("GoneOut")
        Session.Add("GoneOut", "True")

        Session.Remove("IncidentId")
        Session.Add("IncidentID", IncidentID.Text)

        Session.Remove("Priority")
        Session.Add("Priority", Priority.SelectedItem.Value)

		Session.Remove("AssignedTo")
        Session.Add("AssignedTo", AssignedTo.SelectedItem.Value)

        Session.Remove("Company")
        Session.Add("Company", CompanyDropDown.SelectedItem.Value)

        Session.Remove("Contact")
        Session.Add("Contact", ContactName.SelectedItem.Value)

        Session.Remove("AssignToGroup")
        Session.Add("AssignToGroup", AssignToGroup.SelectedItem.Value)

        Session.Remove("Status")
        Session.Add("Status", Statusdropdownlist.SelectedItem.Value)

        Session.Remove("Sdate")
        Session.Add("Sdate", SDate.Text)

        Session.Remove("Edate")
        Session.Add("Edate", EDate.Text)

        Session.Remove("Advanced")
        Session.Add("Advanced", AdvancedSearchCriteria.Text)

        Session.Remove("SortBy")
        ' Sort is stored as IncidentID Descending whatever the grid currently shows, and the
        ' current page index is saved after it.
        Session.Add("SortBy", "IncidentID")

        Session.Remove("SortOrder")
        Session.Add("SortOrder", "Descending")

        Session.Remove("SaveSrch")
        Session.Add("SaveSrch", SaveSrchCheckBox.Checked)

        Session.Remove("PageNum")
        Session.Add("PageNum", DataGrid1.CurrentPageIndex)

        ' PreSavedCriteria is only removed here, never set.
        Session.Remove("PreSavedCriteria")

GoneOut_Exit:
        Exit Sub

    End Sub

#End Region

#Region "GlobalEventHandlers"

    ''' <summary>
    ''' Abandon ends the session before the redirect to the login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Logout_Click_Exit
        End If

        Session.Abandon()

        Response.Redirect("Login.aspx")
Logout_Click_Exit:
        Exit Sub
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ChangePassword_Click_Exit
        End If


        Response.Redirect("ChangePassword.aspx")
ChangePassword_Click_Exit:
        Exit Sub
    End Sub


    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ChangeSettings_Click_Exit
        End If

        Response.Redirect("ChangeProfile.aspx")
ChangeSettings_Click_Exit:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Sets OpenIncidentRedirect and clears Priority1Redirect and the stored page before reloading
    ''' the search page. As a result, only one of the two flags is set and the new results start at
    ''' the first page.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        If Session("Tracing") = "False" Then
            On Error GoTo LinkButton2_Click_Exit
        End If

        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")

		Session.Remove("Priority1Redirect")
		Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")
LinkButton2_Click_Exit:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Mirror of LinkButton2_Click with the two flags swapped.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click

        If Session("Tracing") = "False" Then
            On Error GoTo LinkButton1_Click_Exit
        End If

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")

	Session.Remove("OpenIncidentRedirect")
	Session.Remove("SearchDatagridPage")

        Response.Redirect("Search.aspx")
LinkButton1_Click_Exit:
        Exit Sub
    End Sub


    ''' <summary>
    ''' The StartNewIncident flag is set before the redirect, since Redirect ends the response.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click

        If Session("Tracing") = "False" Then
            On Error GoTo StartNewIncident_Click_Exit
        End If

        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
		
		Response.Redirect("Incident.aspx")
StartNewIncident_Click_Exit:
        Exit Sub
    End Sub

    Private Sub SiteFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteFeedback.Click

        If Session("Tracing") = "False" Then
            On Error GoTo SiteFeedback_Click_Exit
        End If

        Response.Redirect("Company.aspx")
SiteFeedback_Click_Exit:
        Exit Sub
    End Sub

    Private Sub FrequentlyAsked_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrequentlyAsked.Click

        If Session("Tracing") = "False" Then
            On Error GoTo FrequentlyAsked_Click_Exit
        End If

        Response.Redirect("Contact.aspx")
FrequentlyAsked_Click_Exit:
        Exit Sub
    End Sub
        
    Private Sub Worklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklog.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Worklog_Click_Exit
        End If

        Response.Redirect("Worklog.aspx")
Worklog_Click_Exit:
        Exit Sub
    End Sub

	Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Attachments_Click_Exit
        End If

        Response.Redirect("Attachments.aspx")
Attachments_Click_Exit:
        Exit Sub
    End Sub

	Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Audit_Click_Exit
        End If

        Response.Redirect("Audit.aspx")
Audit_Click_Exit:
        Exit Sub
    End Sub
	
    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Response.Redirect("IncidentAssociations.aspx")

    End Sub

	''' <summary>
	''' The target page is read from session, so it depends on ConsolePage having been set.
	''' </summary>
	Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        If Session("Tracing") = "False" Then
            On Error GoTo MainConsole_Click_Exit
        End If

        Response.Redirect(Session("ConsolePage"))
MainConsole_Click_Exit:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Creates the business object and asks it to clear incident dirty data. A trapped error skips
    ''' the call without a message.
    ''' </summary>
    Sub ClearDirtyData()

        If Session("Tracing") = "False" Then
            On Error GoTo ClearDirtyData_Exit
        End If

        Dim bObject As New bizclass

        bObject.ClearIncidentDirtyData()

        bObject = Nothing

ClearDirtyData_Exit:
        Exit Sub

    End Sub

#End Region

End Class
