Imports System.Drawing

''' <summary>
''' The contact's incident search, where the "open incidents" and "priority 1 incidents" links of the contact pages
''' send a contact: the signed-in contact's own incidents by the criteria of Search.aspx's contact branches (open ones
''' after OpenIncidentRedirect, open priority 1 ones after Priority1Redirect), in a paged grid. A row opens the request
''' on ServiceRequest.aspx, as ServiceRequestConsole does. Other logins go to Search.aspx, as the callers send them.
''' </summary>
Public Class ContactSearch
    Inherits System.Web.UI.Page

    Protected WithEvents Label1 As Label
    Protected WithEvents DataGrid1 As DataGrid
    Protected WithEvents NumFoundLabel As Label
    Protected WithEvents PageLabel1 As Label
    Protected WithEvents MainConsole As LinkButton
    Protected WithEvents Logout As Button
    Protected WithEvents ErrorMessage As Literal

    ''' <summary>
    ''' Every request, postbacks included, rebuilds the grid from the criteria kept in session.
    ''' Errors are trapped only when Tracing is exactly "False"; any error then jumps to GetOut and
    ''' skips the rest of the load.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("Tracing") = "False" Then On Error GoTo GetOut
        If Session("LoggedIn") Is Nothing Then
            ' Redirect ends the request, so nothing below runs once the session has expired.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' Only Contact and LDAP-Contact logins stay on this page.
        If Session("LoginType") <> "Contact" And Session("LoginType") <> "LDAP-Contact" Then
            Response.Redirect("Search.aspx")
        End If
        ' A stored LCID of 0 is skipped, so the session keeps its current locale for dates and
        ' numbers.
        If Not IsNothing(Session("LCID")) And Session("LCID") <> 0 Then
            Session.LCID = Session("LCID")
        End If
        ErrorMessage.Text = ""

        ' The callers' flags, read in Search.aspx's order (the open incidents win when both are set) and used once.
        If Session("OpenIncidentRedirect") = "True" Then
            ' Single quotes in the login ID are doubled so it stays inside its SQL literal; for
            ' example, O'Neil becomes 'O''Neil'. Closed and Resolved incidents are left out.
            Session("ContactSearchCriteriaString") = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved')"
            Session("ContactSearchTitle") = " My Open Incidents"
            ' New criteria start again on the first page.
            DataGrid1.CurrentPageIndex = 0
        ElseIf Session("Priority1Redirect") = "True" Then
            ' These are the open-incident criteria with Priority = 1 added.
            Session("ContactSearchCriteriaString") = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Closed' and Status <> 'Resolved') And Priority = 1"
            Session("ContactSearchTitle") = " Priority 1 Incidents"
            DataGrid1.CurrentPageIndex = 0
        End If
        ' Both flags are cleared after they are read. Later postbacks, such as paging or a row
        ' click, then reuse the stored criteria instead of rebuilding them.
        Session("OpenIncidentRedirect") = "False"
        Session("Priority1Redirect") = "False"
        ' With no criteria yet, "1=2" matches no rows.
        If IsNothing(Session("ContactSearchCriteriaString")) Then
            ' BindData looks at the first three characters of this string to tell "no search yet"
            ' from "no matches".
            Session("ContactSearchCriteriaString") = "1=2"
            Session("ContactSearchTitle") = " My Open Incidents"
        End If
        ' The title is an Application item keyed by language plus the title text, including its
        ' leading space; for example, "English My Open Incidents".
        Label1.Text = Application.Item(Session("Language") & Session("ContactSearchTitle"))

        ' The grid is bound before the postback check. The results timestamp is set only on the
        ' first load, and DataGrid1_Click compares against it.
        BindData()
        If Not Page.IsPostBack Then
            Session("IncidentSearchResultsTimestamp") = Now
            If Session("Language") <> "English" Then Translate()
        End If
GetOut:
    End Sub

    Private Sub Translate()
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        Logout.Text = Application.Item(Session("Language") & " Logout")
    End Sub

    Sub BindData()
        If Session("Tracing") = "False" Then On Error GoTo BindData_Exit
        ' The query adds "IncidentID > 0" to the stored criteria and returns at most MaxRows rows,
        ' newest ID first. Summary is cut to 512 characters.
        Dim bizObject As DataSet = CreateObject("BizClass.NET").EAGet("Incident", "IncidentID, Status, Priority, StartDate, AssignedTo, Left(Cast(Summary as varchar(512)), 512) as Summary", Session("ContactSearchCriteriaString") & " And IncidentID > 0", Session("MaxRows"), "IncidentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The columns are created in code, so they are cleared and rebuilt on every bind. Without
        ' the clear they would pile up.
        DataGrid1.Columns.Clear()
        Dim incColumnID As New ButtonColumn
        incColumnID.HeaderText = Application.Item(Session("Language") & " ID")
        incColumnID.DataTextField = "IncidentID"
        ' DataGrid1_Click acts only on this command name.
        incColumnID.CommandName = "IncidentID_Click"
        incColumnID.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(incColumnID)
        ' The column order fixes the cell indexes: ID is 0, Status 1 and Priority 2.
        For Each Field As String In New String() {"Status", "Priority", "Start Date", "Assigned To", "Summary"}
            Dim Column As New BoundColumn
            Column.HeaderText = Application.Item(Session("Language") & " " & Field)
            ' Removing spaces turns the header key into the select-list field; for example, "Start
            ' Date" becomes StartDate.
            Column.DataField = Replace(Field, " ", "")
            DataGrid1.Columns.Add(Column)
        Next
        ' A stale page index is reset. For example, index 2 with a page size of 10 and 15 rows
        ' gives 20 >= 15, so the grid goes back to page 0.
        If DataGrid1.CurrentPageIndex * DataGrid1.PageSize >= bizObject.Tables(0).Rows.Count Then DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataSource = bizObject.Tables(0)
        DataGrid1.DataBind()

        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' Criteria of "1=2" mean no search has been made yet, so the count label is left blank
            ' instead of saying no results.
            If Left(Session("ContactSearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Search Results")
            End If
        Else
            ' The page number shown is one-based. For example, index 1 of 3 pages shows "Viewing
            ' Page 2 Of 3".
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            DataGrid1.Visible = True
            ' For example, index 1 with a page size of 10, 10 items on the page and 25 rows shows
            ' "Displaying 11-20 Of 25".
            Dim PageNum As Integer = DataGrid1.CurrentPageIndex * DataGrid1.PageSize + 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & PageNum & "-" & PageNum + DataGrid1.Items.Count - 1 & " " & Application.Item(Session("Language") & " Of") & " " & bizObject.Tables(0).Rows.Count
        End If
        ' The DataSet is disposed only after its row count has been read for the labels.
        bizObject.Dispose()

        ' Priority 1 in red, as on the search page.
        For i As Integer = 0 To DataGrid1.Items.Count - 1
            ' Cell 2 is Priority, and its text is compared as the string "1". Cell 0 is the ID
            ' link.
            If DataGrid1.Items(i).Cells(2).Text = "1" Then
                DataGrid1.Items(i).Cells(0).ForeColor = Color.Red
                DataGrid1.Items(i).Cells(2).ForeColor = Color.Red
                DataGrid1.Items(i).Cells(2).Font.Bold = True
            End If
        Next
BindData_Exit:
    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        ' Page_Load has already bound the grid with the old index, so the grid is bound again here
        ' with the new one.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        BindData()
    End Sub

    ''' <summary>Opens the incident of the row on ServiceRequest.aspx, with the session keys ServiceRequestConsole sets.</summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        If e.CommandName = "IncidentID_Click" Then
            ' Results older than the last incident change elsewhere are refreshed instead of opened.
            If DateDiff(DateInterval.Second, CType(Application("IncidentDBTimestamp"), DateTime), CType(Session("IncidentSearchResultsTimestamp"), DateTime)) < 0 _
                And Not Session.SessionID.Equals(Application("IncidentSubmitterSessionID")) Then
                ' Refreshing resets the timestamp, so the user's next click opens the row instead
                ' of refreshing again.
                BindData()
                Session("IncidentSearchResultsTimestamp") = Now
                NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                Exit Sub
            End If
            Session.Remove("RecordLockServiceRequestIDTryAndGetLock")
            ' The value is the DataKeys entry at the row's index on the current page. Remove and
            ' then Add replaces any value left from before.
            Session.Add("RecordLockServiceRequestIDTryAndGetLock", DataGrid1.DataKeys.Item(e.Item.ItemIndex))
            Session.Remove("RecordLockPreDefinedServiceRequestType")
            Session.Add("RecordLockPreDefinedServiceRequestType", "Incident Request")
            ' Leftover lock and field keys from the last request are dropped before
            ' ServiceRequest.aspx reads the session.
            ClearDirtyData()
            Response.Redirect("ServiceRequest.aspx")
        End If
    End Sub

    ' The keys ServiceRequestConsole drops before it opens a request: the lock and unsaved fields of the last one.
    Private Sub ClearDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Not IsNothing(Session("RecordLockServiceRequestID")) Then
            ' Removes this login's Incident or Change lock on that ID. CLng throws on a
            ' non-numeric ID; with trapping on, control jumps to ErrorHandler and none of the keys
            ' below are removed.
            CreateObject("EasyAccess.biz").EADelete("RecordLock", "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "' and (EAModule = 'Incident' or EAModule = 'Change') and EAModuleID = " & CLng(Session("RecordLockServiceRequestID")), Session("LoginType"), Session("LoginID"), Session.SessionID)
            Session.Remove("RecordLockServiceRequestID")
        End If
        For Each Key As String In New String() {"IncidentLocked", "HighlightedWorklogEntry", "HighlightedWorklogDate", "HighlightedWorklogDuration", "HighlightedWorklog", "RecordLockWorklogID",
                "IncidentSummary", "IncidentContactID", "IncidentFirstName", "IncidentLastName", "IncidentPhone", "IncidentEMail", "IncidentCompany", "IncidentAddress", "IncidentCity",
                "IncidentState", "IncidentZip", "IncidentPriority", "IncidentStatus", "IncidentStartdate", "IncidentSLA", "IncidentProduct", "IncidentVersion", "IncidentPlatform",
                "IncidentDatabase", "IncidentAssignedToGroup", "IncidentAssignedTo", "IncidentResolutiondate", "IncidentCauseType", "IncidentResolution", "IncidentWorklogEntry",
                "IncidentWorklogDuration", "IncidentWorklogDate", "RecordLockIncidentAttributeID", "HighlightedServiceRequestAttributeID", "ServiceRequestAttributesPageIndex", "PreDefinedServiceRequestID"}
            ' Removing a key that isn't present does nothing.
            Session.Remove(Key)
        Next
ErrorHandler:
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' Abandon drops every session key, the stored criteria included.
        Session.Abandon()
        Response.Redirect("Login.aspx")
    End Sub
End Class
