' Shows a paged grid of schedule records for the software pages and keeps the user's unsaved form
' entries in Session across page changes. BindData fetches matching rows through a late-bound COM
' business object, builds the grid's columns in code, and sets the paging and count labels.
' Clicking a schedule ID stores that row's key in Session and reloads the page. Each navigation
' button first calls SaveDirtyData and then redirects, so entries survive the trip. The methods
' share state only through Session keys, and when Session("Tracing") is "False" any runtime error
' jumps to the end of the method and is swallowed.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports System.Web.Mail

Imports ADODB
Imports System.Data.OleDb

Partial Public Class SoftwareSchedule
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Sets tooltips only when the session language is "English"; for any other language the
    ''' tooltips stay as they are.
    ''' </summary>
    Private Sub LoadToolTips()
        If Session("Language") = "English" Then
            ScheduleTypeLabel.ToolTip = "Select the Schedule Type"
            Name.ToolTip = "Enter in  the Schedule Name"
            Description.ToolTip = "Enter in the Description for the Schedule"
            ClassLabel.ToolTip = "Enter in the Class Schedule"
            TypeLabel.ToolTip = "Enter in the Type"
            FrequencyLabel.ToolTip = "Select the Frequency of the Schedule"
            Period.ToolTip = "Enter in the Period for this Schedule"
            Tier1Label.ToolTip = "Select the Tier 1 for this Schedule"
            Tier2Label.ToolTip = "Select the Tier 2 for this Schedule"
            Tier3Label.ToolTip = "Select the Tier 3 for this Schedule"
            Tier4Label.ToolTip = "Select the Tier 4 for this Schedule"
            StatusLabel.ToolTip = "Select the Status for this Schedule"
            CompanyLabel.ToolTip = "Select the Company for this Schedule"
            BusinessUnitLabel.ToolTip = "Select the Business Unit for this Schedule"
            SiteLabel.ToolTip = "Select the Site for this Schedule"
            OrganizationLabel.ToolTip = "Select the Organization for this Schedule"
            DepartmentLabel.ToolTip = "Select the Department for this Schedule"
            AssignedToLabel.ToolTip = "Select the Assigned To for this Schedule"
            ScheduledStartDate.ToolTip = "Enter in the Scheduled Start Date"
            ScheduledEndDate.ToolTip = "Enter in the Scheduled End Date"
            ScheduledDuration.ToolTip = "This is the Scheduled Duration"
            ActualDuration.ToolTip = "This is the Actual Duration"
            ActualEndDate.ToolTip = "This is the Actual End Date"
            ActualStartDate.ToolTip = "This is the Actual Start Date"
            DBID.ToolTip = "This is the unique identifier for this schedule"
            SubmitDate.ToolTip = "This is the date that the schedule was submitted"
            Submitter.ToolTip = "This is the login that submitted this schedule"
            LastModifiedBy.ToolTip = "This is the login that last modified this schedule"
            LastModifiedDate.ToolTip = "This is the date that this schedule was last modified"
            SearchButton.ToolTip = "Click here to search through Softwares"
            SoftwareButton.ToolTip = "Click here to create and view an Software"
            Components.ToolTip = "Click here to view Components for this Software"
            Attributes.ToolTip = "Click here to view Attributes for this Software"
            Finances.ToolTip = "Click here to view the Finances for this Software"
            Attachments.ToolTip = "Click here to view the Attachments for this Software"
            Audit.ToolTip = "Click here to view the Audit log for this Software"
            ClearSchedule.ToolTip = "Click here to clear the Schedule fields"
            SaveSchedule.ToolTip = "Click here to save this Schedule"
            RemoveSchedule.ToolTip = "Click here to remove this Schedule"
            Associations.ToolTip = "Click here to create/view Associations for this Software"
        End If

    End Sub

    ''' <summary>
    ''' Saves the new page index in Session so it outlasts the redirects the other handlers do.
    ''' Drops the highlighted row because that value is a row position on the old page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("SoftwareSchedulePageIndex")
        Session.Add("SoftwareSchedulePageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedSoftwareScheduleID")
        ' Rebinding is needed here: DataGrid does not redraw the new page until DataSource and
        ' DataBind are applied again.
        BindData()
    End Sub

    ''' <summary>
    ''' Handles the command raised by the schedule ID button column that BindData builds. Other
    ''' command names fall through and do nothing.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        ' With tracing off, any error jumps to the label at the end, so the method returns
        ' quietly. With tracing on, errors reach the page as usual.
        If Session("Tracing") = "False" Then On Error GoTo Error_Renamed

        If e.CommandName = "ScheduleID_Click" Then
            ' Reads the data key of the clicked row by its position on the current page. The value
            ' is the schedule ID, not the row number.
            Dim ScheduleID As String = DataGrid1.DataKeys(e.Item.ItemIndex)

            'Clear previous index and set new one
            Session.Remove("HighlightedSoftwareScheduleID")
            ' Stores the row position within the page, not the ID. This matches the page index
            ' kept by DataGrid1_Paged.
            Session.Add("HighlightedSoftwareScheduleID", e.Item.ItemIndex)

            Dim previousIndex As Object
            previousIndex = e.Item.ItemIndex

            ' Writes the same ID under two separate Session keys, so code reading either key finds
            ' the chosen schedule.
            Session.Remove("RecordLockSoftwareScheduleID")
            Session.Add("RecordLockSoftwareScheduleID", ScheduleID)
            Session.Remove("RecordLockScheduleID")
            Session.Add("RecordLockScheduleID", ScheduleID)

            ' Reloads this page so it can pick up the record whose ID was just stored.
            Response.Redirect("SoftwareSchedule.aspx")

        End If

Error_Renamed:

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch on every call: it fetches the rows, recreates the columns,
    ''' corrects the page index and then binds. The criteria string comes from
    ''' Session("SoftwareScheduleSearchCriteria"), which the shown code reads but never writes.
    ''' </summary>
    Public Sub BindData()

        If Session("Tracing") = "False" Then On Error GoTo Error_Renamed

        Dim Results As ADODB.Recordset
        Dim DataAdapter As OleDb.OleDbDataAdapter
        Dim DataSet As DataSet
        Dim RecordCount As Object
        Dim Criteria As String

        Dim ScheduleIDButtonColumn As ButtonColumn
        Dim NameBoundColumn As BoundColumn
        Dim ScheduleTypeBoundColumn As BoundColumn

        Criteria = Session("SoftwareScheduleSearchCriteria")

        Results = New ADODB.Recordset

        Dim Search_object

        ' Creates the business object late-bound by its ProgID. The call below goes through it,
        ' which Option Strict Off allows.
        Search_object = CreateObject("EasyAccess.biz")

        Dim s1, s2 As Integer

        ' Passes the table name, all columns, the stored criteria, the number 9999 as given, an
        ' ascending sort on ScheduleID, and the caller's login type, login ID and session ID.
        Results = Search_object.EAGet("Schedule", "*", Criteria, 9999, "ScheduleID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        RecordCount = Results.RecordCount()

        DataAdapter = New OleDbDataAdapter
        DataSet = New DataSet
        ' This OleDbDataAdapter.Fill overload copies the ADO Recordset into a DataTable named
        ' "Results" inside the DataSet. That table is bound below as Tables(0).
        DataAdapter.Fill(DataSet, Results, "Results")

        ' Columns are added in code, so they must be cleared first. Otherwise every rebind, such
        ' as a page change, would add another set of columns.
        DataGrid1.Columns.Clear()

        'ScheduleID
        ScheduleIDButtonColumn = New ButtonColumn

        ' Header text is looked up in Application state under the language name plus a suffix. For
        ' example, an "English" session reads Application("English Schedule ID").
        ScheduleIDButtonColumn.HeaderText = Application(Session("Language") & " Schedule ID")
        ScheduleIDButtonColumn.DataTextField = "ScheduleID"
        ' This command name is the one DataGrid1_Click tests for. The two strings must stay
        ' identical.
        ScheduleIDButtonColumn.CommandName = "ScheduleID_Click"
        ScheduleIDButtonColumn.ItemStyle.ForeColor = Color.Blue
        ScheduleIDButtonColumn.ItemStyle.Width = Unit.Pixel(100)
        DataGrid1.Columns.Add(ScheduleIDButtonColumn)


        'Name
        NameBoundColumn = New BoundColumn
        NameBoundColumn.HeaderText = Application(Session("Language") & " Name")
        NameBoundColumn.DataField = "Name"
        NameBoundColumn.ItemStyle.Width = Unit.Pixel(100)
        DataGrid1.Columns.Add(NameBoundColumn)


        'Schedule Type
        ScheduleTypeBoundColumn = New BoundColumn
        ScheduleTypeBoundColumn.HeaderText = Application(Session("Language") & " Schedule Type")
        ScheduleTypeBoundColumn.DataField = "ScheduleType"
        ScheduleTypeBoundColumn.ItemStyle.Width = Unit.Pixel(150)
        DataGrid1.Columns.Add(ScheduleTypeBoundColumn)


        ' Resets to the first page when there are fewer than 10 records or the stored index is
        ' past the last page. Example with PageSize 10 and 25 records: (25 - 1) \ 10 = 2, so an
        ' index of 3 falls back to 0.
        If RecordCount < 10 OrElse DataGrid1.CurrentPageIndex > (RecordCount - 1) \ DataGrid1.PageSize Then
            DataGrid1.CurrentPageIndex = 0
        End If


        ' Binding happens after the page index is corrected, so DataBind renders a page that
        ' exists.
        DataGrid1.DataSource = DataSet.Tables(0)
        DataGrid1.DataBind()

        ' With no rows the grid and page label are hidden and the count text is blanked, so
        ' earlier results are not left on screen.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
        Else
            ' Shows the page number counted from one, for example index 1 of 3 pages reads
            ' "Viewing Page 2 Of 3" in the stored wording.
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            ' The first row number assumes 10 rows per page. Page index 2 gives (3 * 10) - 9 = 21,
            ' and with 4 items on that page s2 = 21 + 4 - 1 = 24, shown as "21-24".
            s1 = ((DataGrid1.CurrentPageIndex + 1) * 10) - 9
            s2 = s1 + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application(Session("Language") & " Displaying") & " " & s1 & "-" & s2 & " " & Application(Session("Language") & " Of") & " " & RecordCount
            NumFoundLabel.ForeColor = Color.White

        End If

        ' With tracing off, an earlier error skips this cleanup, because control jumps straight to
        ' the label.
        DataAdapter.Dispose()

        Search_object = Nothing

Error_Renamed:

    End Sub

    ''' <summary>
    ''' Every navigation handler below keeps the same order: save the form to Session first, then
    ''' redirect. Redirecting first would end the request before the entries were saved.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        If Session("Tracing") = "False" Then On Error GoTo Error_Renamed

        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")

Error_Renamed:

    End Sub

    ''' <summary>
    ''' Session.Abandon only takes effect when the request ends, so ClearDirtyData can still use
    ''' Session after it.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then On Error GoTo Error_Renamed

        Session.Abandon()
        ClearDirtyData()
        Response.Redirect("Login.aspx")

Error_Renamed:

    End Sub

    ''' <summary>
    ''' Opens the software search page after keeping the current form entries.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click

        If Session("Tracing") = "False" Then On Error GoTo Error_Renamed

        SaveDirtyData()
        Response.Redirect("SoftwareSearch.aspx")

Error_Renamed:

    End Sub

    ''' <summary>
    ''' Goes to the main software page with the form entries kept in Session.
    ''' </summary>
    Private Sub SoftwareButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SoftwareButton.Click

        If Session("Tracing") = "False" Then On Error GoTo Error_Renamed

        SaveDirtyData()
        Response.Redirect("Software.aspx")

Error_Renamed:

    End Sub

    ''' <summary>
    ''' The Components button leads to the licenses page, not a page named for components.
    ''' </summary>
    Private Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Components.Click

        If Session("Tracing") = "False" Then On Error GoTo Error_Renamed

        SaveDirtyData()
        Response.Redirect("SoftwareLicenses.aspx")

Error_Renamed:

    End Sub

    ''' <summary>
    ''' Keeps the form entries, then opens the associations page for this software.
    ''' </summary>
    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click

        If Session("Tracing") = "False" Then On Error GoTo Error_Renamed

        SaveDirtyData()
        Response.Redirect("SoftwareAssociations.aspx")

Error_Renamed:

    End Sub


    ''' <summary>
    ''' Copies each non-blank field into its own Session key, replacing any old value. A blank field
    ''' leaves the earlier Session value untouched, so clearing a field here does not clear what was
    ''' saved before.
    ''' </summary>
    Private Sub SaveDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo Error_Renamed

        ' A list with no selected item makes SelectedItem Nothing, which raises an error here.
        ' With tracing off, control then jumps to the end and none of the later fields are saved.
        If Trim(ScheduleType.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_ScheduleType")
            Session.Add("SoftwareSchedule_ScheduleType", ScheduleType.SelectedItem.Text)
        End If
        If Trim(Name.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_Name")
            Session.Add("SoftwareSchedule_Name", Name.Text)
        End If
        If Trim(Description.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_Description")
            Session.Add("SoftwareSchedule_Description", Description.Text)
        End If
        If Trim(ScheduleClass.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_ScheduleClass")
            Session.Add("SoftwareSchedule_ScheduleClass", ScheduleClass.SelectedItem.Text)
        End If
        If Trim(Type.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_Type")
            Session.Add("SoftwareSchedule_Type", Type.SelectedItem.Text)
        End If
        If Trim(Frequency.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_Frequency")
            Session.Add("SoftwareSchedule_Frequency", Frequency.SelectedItem.Text)
        End If
        If Trim(Period.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_Period")
            Session.Add("SoftwareSchedule_Period", Period.Text)
        End If
        If Trim(Tier1.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_Tier1")
            Session.Add("SoftwareSchedule_Tier1", Tier1.SelectedItem.Text)
        End If
        If Trim(Tier2.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_Tier2")
            Session.Add("SoftwareSchedule_Tier2", Tier2.SelectedItem.Text)
        End If
        If Trim(Tier3.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_Tier3")
            Session.Add("SoftwareSchedule_Tier3", Tier3.SelectedItem.Text)
        End If
        If Trim(Tier4.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_Tier4")
            Session.Add("SoftwareSchedule_Tier4", Tier4.SelectedItem.Text)
        End If
        If Trim(Status.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_Status")
            Session.Add("SoftwareSchedule_Status", Status.SelectedItem.Text)
        End If
        ' The key names are not uniform: Company, BusinessUnit, Site, Department and AssignedTo
        ' have no underscore after "SoftwareSchedule", unlike the rest. Code that reads these
        ' values must use the exact spellings.
        If Trim(Company.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareScheduleCompany")
            Session.Add("SoftwareScheduleCompany", Company.SelectedItem.Text)
        End If
        If Trim(BusinessUnit.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareScheduleBusinessUnit")
            Session.Add("SoftwareScheduleBusinessUnit", BusinessUnit.SelectedItem.Text)
        End If
        ' The value is stored under "SoftwareScheduleSite" even though the control is named
        ' ScheduleSite.
        If Trim(ScheduleSite.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareScheduleSite")
            Session.Add("SoftwareScheduleSite", ScheduleSite.SelectedItem.Text)
        End If
        If Trim(Organization.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_Organization")
            Session.Add("SoftwareSchedule_Organization", Organization.SelectedItem.Text)
        End If
        If Trim(Department.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareScheduleDepartment")
            Session.Add("SoftwareScheduleDepartment", Department.SelectedItem.Text)
        End If
        If Trim(AssignedTo.SelectedItem.Text).Length <> 0 Then
            Session.Remove("SoftwareScheduleAssignedTo")
            Session.Add("SoftwareScheduleAssignedTo", AssignedTo.SelectedItem.Text)
        End If
        If Trim(ScheduledStartDate.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_ScheduledStartDate")
            Session.Add("SoftwareSchedule_ScheduledStartDate", ScheduledStartDate.Text)
        End If
        If Trim(ScheduledEndDate.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_ScheduledEndDate")
            Session.Add("SoftwareSchedule_ScheduledEndDate", ScheduledEndDate.Text)
        End If
        If Trim(ScheduledDuration.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_ScheduledDuration")
            Session.Add("SoftwareSchedule_ScheduledDuration", ScheduledDuration.Text)
        End If
        If Trim(ActualStartDate.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_ActualStartDate")
            Session.Add("SoftwareSchedule_ActualStartDate", ActualStartDate.Text)
        End If
        If Trim(ActualEndDate.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_ActualEndDate")
            Session.Add("SoftwareSchedule_ActualEndDate", ActualEndDate.Text)
        End If
        If Trim(ActualDuration.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_ActualDuration")
            Session.Add("SoftwareSchedule_ActualDuration", ActualDuration.Text)
        End If
        ' The read-only record fields, such as DBID, the submitter and the modification details,
        ' are saved the same way as the editable ones.
        If Trim(DBID.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_DBID")
            Session.Add("SoftwareSchedule_DBID", DBID.Text)
        End If
        If Trim(Submitter.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_Submitter")
            Session.Add("SoftwareSchedule_Submitter", Submitter.Text)
        End If
        If Trim(SubmitDate.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_SubmitDate")
            Session.Add("SoftwareSchedule_SubmitDate", SubmitDate.Text)
        End If
        If Trim(LastModifiedDate.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_LastModifiedDate")
            Session.Add("SoftwareSchedule_LastModifiedDate", LastModifiedDate.Text)
        End If
        If Trim(LastModifiedBy.Text).Length <> 0 Then
            Session.Remove("SoftwareSchedule_LastModifiedBy")
            Session.Add("SoftwareSchedule_LastModifiedBy", LastModifiedBy.Text)
        End If


' This label only serves as the error jump target, so a failure in any step above ends the method
' without saving the remaining fields.
Error_Renamed:

    End Sub


End Class
