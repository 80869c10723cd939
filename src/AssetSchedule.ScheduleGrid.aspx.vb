' Shows the asset schedules that match a stored search in a paged grid, and handles this page's
' navigation buttons. BindData reads the search criteria from the session, runs the query through
' a late-bound business object and rebuilds the grid columns on every call. The paging and
' row-click handlers record the page index, the highlighted row and the chosen schedule ID in the
' session. Most navigation buttons first call SaveDirtyData, which copies the non-blank form
' fields into session keys, and then redirect. The form values therefore survive the move to
' another page.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class AssetSchedule
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "


#End Region

    ''' <summary>
    ''' Sets tooltips on the schedule fields and on the navigation buttons, but only when the
    ''' session language is "English". For any other language value, the tooltips keep whatever the
    ''' markup gives them.
    ''' </summary>
    Private Sub LoadToolTips()

        If Session("Language") = "English" Then

            'Schedule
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

            'Buttons
            SearchButton.ToolTip = "Click here to search through Assets"
            AssetButton.ToolTip = "Click here to create and view an Asset"
            Components.ToolTip = "Click here to view Components for this Asset"
            Attributes.ToolTip = "Click here to view Attributes for this Asset"
            Finances.ToolTip = "Click here to view the Finances for this Asset"
            Attachments.ToolTip = "Click here to view the Attachments for this Asset"
            Audit.ToolTip = "Click here to view the Audit log for this Asset"
            ClearSchedule.ToolTip = "Click here to clear the Schedule fields"
            SaveSchedule.ToolTip = "Click here to save this Schedule"
            RemoveSchedule.ToolTip = "Click here to remove this Schedule"
            Associations.ToolTip = "Click here to create/view Associations for this Asset"

        End If

    End Sub


    ' DataGrid Paging
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        ' This error-handling pattern repeats in each handler. When the session's Tracing value is
        ' "False", run-time errors jump to PROC_ERR and show their description on the page. For
        ' any other value, no handler is installed, so errors propagate normally.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        'Get the Current Items
        DataGrid1.CurrentPageIndex = e.NewPageIndex

        'Remove the HighlightedAssetScheduleID
        Session.Remove("HighlightedAssetScheduleID")

        'Clear the Asset Schedule Page Index.
        Session.Remove("AssetSchedulePageIndex")

        'Set the Asset Schedule Page Index
        Session.Add("AssetSchedulePageIndex", DataGrid1.CurrentPageIndex)

        'Bind the data to the Grid
        BindData()

' The normal exit path. PROC_ERR resumes here after showing the message, so nothing after the
' failing statement runs.
PROC_EXIT:
        Exit Sub

PROC_ERR:
        ShowMessage(Err.Description)
        Resume PROC_EXIT

    End Sub

    ' Datagrid
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        ' Only the ScheduleID button column (bc1 in BindData) raises this command name, so clicks
        ' from other columns are ignored.
        If e.CommandName = "ScheduleID_Click" Then

            ' DataKeys is indexed by the row's position on the current page and yields the key of
            ' that row's bound record. This relies on DataKeyField being set to the schedule ID
            ' column.
            Dim lScheduleID As String = DataGrid1.DataKeys(e.Item.ItemIndex)

            'Get the highlighted row in the grid
            Session.Remove("HighlightedAssetScheduleID")
            ' The value stored is the row index within the current page, not the schedule ID. This
            ' is why the paging handler removes this key: after a page change, the index would
            ' point at a different record.
            Session.Add("HighlightedAssetScheduleID", e.Item.ItemIndex)

            'Get the ScheduleID and set it in the Session

            Session.Remove("RecordLockAssetScheduleID")
            ' The schedule ID is placed in the session for AssetSchedule.aspx to read after the
            ' redirect below.
            Session.Add("RecordLockAssetScheduleID", lScheduleID)

            Session.Remove("RecordLockAssetScheduleID")

            Session.Add("RecordLockAssetScheduleID", lScheduleID)

            ' The redirect ends processing of this request, so nothing after it in the If block
            ' runs.
            Response.Redirect("AssetSchedule.aspx")

        End If

PROC_EXIT:
        Exit Sub

PROC_ERR:
        ShowMessage(Err.Description)
        Resume PROC_EXIT

    End Sub

    ' Data Bind
    Public Sub BindData()

        ' The search criteria string is whatever the search page left in the session. If the key
        ' is absent, the value passed to the query is Nothing.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        'Get the Search Criteria from the Session Cache and execute the search
        Dim lSearchCriteria As String = Session("AssetScheduleSearchCriteria")

        'Create a dataset
        Dim MyDataSet As DataSet = New DataSet

        'Instantiate the BizClass DLL
        Dim ObjectBiz As Object = CreateObject("BizClass.NET")

        'Execute the Query
        MyDataSet = ObjectBiz.EAGet("Schedule", "*", lSearchCriteria, 9999, "ScheduleID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' The total number of matching rows across all pages. It is used below for the page reset
        ' and for the "of N" total.
        Dim lRowCount As Object
        lRowCount = MyDataSet.Tables(0).Rows.Count

        'Create the Datagrids

        'Clear all Columns
        DataGrid1.Columns.Clear()

        'ScheduleID
        Dim bc1 As New ButtonColumn
        ' Header text comes from Application state under keys made of the language plus a suffix.
        ' For example, with Language "English" the key is "English Schedule ID". An absent key
        ' gives an empty header.
        bc1.HeaderText = Application(Session("Language") & " Schedule ID")
        bc1.DataTextField = "ScheduleID"
        bc1.CommandName = "ScheduleID_Click"
        bc1.ItemStyle.ForeColor = Color.Blue
        bc1.ItemStyle.Width = Unit.Pixel(100)
        ' Columns are cleared and re-added on every bind. Because of this, the command column
        ' always exists before DataBind creates the rows that raise ScheduleID_Click.
        DataGrid1.Columns.Add(bc1)

        'Name
        Dim bc2 As New BoundColumn
        bc2.HeaderText = Application(Session("Language") & " Name")
        bc2.DataField = "Name"
        bc2.ItemStyle.Width = Unit.Pixel(100)
        DataGrid1.Columns.Add(bc2)

        'ScheduleType
        Dim bc3 As New BoundColumn
        bc3.HeaderText = Application(Session("Language") & " Schedule Type")
        bc3.DataField = "ScheduleType"
        bc3.ItemStyle.Width = Unit.Pixel(150)
        DataGrid1.Columns.Add(bc3)

        ' With fewer than ten rows there is only one page at ten rows per page. Forcing index 0
        ' stops a stale index, such as page 3 from an earlier, larger result, from pointing past
        ' the last page.
        If lRowCount < 10 Then DataGrid1.CurrentPageIndex = 0

        'Load the Datagrid with the DataSet returned above
        DataGrid1.DataSource = MyDataSet.Tables(0)
        ' DataBind builds only the rows of the current page when paging is enabled, so Items.Count
        ' below is the count on this page and not the total.
        DataGrid1.DataBind()

        ' No rows on this page means nothing to show, so the grid and both labels are hidden or
        ' blanked.
        If DataGrid1.Items.Count = 0 Then

            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""

        Else

            ' Builds text such as "Viewing Page 3 Of 5" from Application lookups. The zero-based
            ' CurrentPageIndex is shown plus one.
            PageLabel1.Text = Application(Session("Language") & " Viewing Page") _
             & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application(Session("Language") & " Of") _
             & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True

            ' Gives the one-based number of the first row on this page, assuming ten rows per
            ' page. For page index 2: (2+1)*10-9 = 21.
            Dim lFirst As Integer = ((DataGrid1.CurrentPageIndex + 1) * 10) - 9
            ' On a full page of 10 items starting at 21, lLast is 30. A final page with 4 items
            ' gives 21-24. The label then reads, for example, "Displaying 21-24 Of 24".
            Dim lLast As Integer = lFirst + DataGrid1.Items.Count - 1

            NumFoundLabel.Text = Application(Session("Language") & " Displaying") _
            & " " & lFirst & "-" & lLast & " " & Application(Session("Language") & " Of") & " " & lRowCount
            NumFoundLabel.ForeColor = Color.White

        End If

        ' The dataset has already been bound and is not needed after this point.
        MyDataSet.Dispose()
        ObjectBiz = Nothing

' BindData is called from the paging handler and, by its Public scope, can be called from
' elsewhere. On an error with tracing off, it leaves the grid as it was.
PROC_EXIT:
        Exit Sub

PROC_ERR:
        ShowMessage(Err.Description)
        Resume PROC_EXIT

    End Sub

    ''' <summary>
    ''' Saves the form fields before leaving, so they can be restored when the user comes back.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")

PROC_EXIT:
        Exit Sub

PROC_ERR:
        ShowMessage(Err.Description)
        Resume PROC_EXIT

    End Sub

    ''' <summary>
    ''' Session.Abandon takes effect at the end of the request, so the session is still usable by
    ''' ClearDirtyData during this call. Nothing is saved here, unlike the other navigation buttons.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Session.Abandon()
        ClearDirtyData()
        Response.Redirect("Login.aspx")

PROC_EXIT:
        Exit Sub

PROC_ERR:
        ShowMessage(Err.Description)
        Resume PROC_EXIT

    End Sub

    ''' <summary>
    ''' This handler and the four that follow share one pattern: save the non-blank form fields to
    ''' the session, then redirect to another asset page.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchButton.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        SaveDirtyData()
        Response.Redirect("AssetSearch.aspx")

PROC_EXIT:
        Exit Sub

PROC_ERR:
        ShowMessage(Err.Description)
        Resume PROC_EXIT

    End Sub

    Private Sub AssetButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AssetButton.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        SaveDirtyData()
        Response.Redirect("Asset.aspx")

PROC_EXIT:
        Exit Sub

PROC_ERR:
        ShowMessage(Err.Description)
        Resume PROC_EXIT

    End Sub

    Private Sub Components_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Components.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        SaveDirtyData()
        Response.Redirect("AssetComponents.aspx")

PROC_EXIT:
        Exit Sub

PROC_ERR:
        ShowMessage(Err.Description)
        Resume PROC_EXIT

    End Sub

    Private Sub Associations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Associations.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        SaveDirtyData()
        Response.Redirect("AssetAssociations.aspx")

PROC_EXIT:
        Exit Sub

PROC_ERR:
        ShowMessage(Err.Description)
        Resume PROC_EXIT

    End Sub

    ''' <summary>
    ''' Copies each non-blank form value into its own session key, replacing any earlier value. A
    ''' blank or whitespace-only field leaves its earlier session value untouched rather than
    ''' clearing it.
    ''' </summary>
    Private Sub SaveDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        'Save the Dirty Data
        If Trim(ScheduleType.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_ScheduleType")
            Session.Add("AssetSchedule_ScheduleType", ScheduleType.SelectedItem.Text)
        End If

        If Trim(Name.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_Name")
            Session.Add("AssetSchedule_Name", Name.Text)
        End If

        If Trim(Description.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_Description")
            Session.Add("AssetSchedule_Description", Description.Text)
        End If

        If Trim(ScheduleClass.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_ScheduleClass")
            Session.Add("AssetSchedule_ScheduleClass", ScheduleClass.SelectedItem.Text)
        End If

        If Trim([Type].SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_Type")
            Session.Add("AssetSchedule_Type", [Type].SelectedItem.Text)
        End If

        If Trim(Frequency.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_Frequency")
            Session.Add("AssetSchedule_Frequency", Frequency.SelectedItem.Text)
        End If

        If Trim(Period.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_Period")
            Session.Add("AssetSchedule_Period", Period.Text)
        End If

        If Trim(Tier1.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_Tier1")
            Session.Add("AssetSchedule_Tier1", Tier1.SelectedItem.Text)
        End If

        If Trim(Tier2.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_Tier2")
            Session.Add("AssetSchedule_Tier2", Tier2.SelectedItem.Text)
        End If

        If Trim(Tier3.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_Tier3")
            Session.Add("AssetSchedule_Tier3", Tier3.SelectedItem.Text)
        End If

        If Trim(Tier4.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_Tier4")
            Session.Add("AssetSchedule_Tier4", Tier4.SelectedItem.Text)
        End If

        If Trim(Status.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_Status")
            Session.Add("AssetSchedule_Status", Status.SelectedItem.Text)
        End If

        ' From Company through AssignedTo, the keys have no underscore after "AssetSchedule". Code
        ' that reads them back must use exactly these spellings.
        If Trim(Company.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetScheduleCompany")
            Session.Add("AssetScheduleCompany", Company.SelectedItem.Text)
        End If

        If Trim(BusinessUnit.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetScheduleBusinessUnit")
            Session.Add("AssetScheduleBusinessUnit", BusinessUnit.SelectedItem.Text)
        End If

        If Trim(ScheduleSite.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetScheduleSite")
            Session.Add("AssetScheduleSite", ScheduleSite.SelectedItem.Text)
        End If

        If Trim(Organization.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetScheduleOrganization")
            Session.Add("AssetScheduleOrganization", Organization.SelectedItem.Text)
        End If

        If Trim(Department.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetScheduleDepartment")
            Session.Add("AssetScheduleDepartment", Department.SelectedItem.Text)
        End If

        If Trim(AssignedTo.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetScheduleAssignedTo")
            Session.Add("AssetScheduleAssignedTo", AssignedTo.SelectedItem.Text)
        End If

        If Trim(ScheduledStartDate.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_ScheduledStartDate")
            Session.Add("AssetSchedule_ScheduledStartDate", ScheduledStartDate.Text)
        End If

        If Trim(ScheduledEndDate.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_ScheduledEndDate")
            Session.Add("AssetSchedule_ScheduledEndDate", ScheduledEndDate.Text)
        End If

        If Trim(ScheduledDuration.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_ScheduledDuration")
            Session.Add("AssetSchedule_ScheduledDuration", ScheduledDuration.Text)
        End If

        If Trim(ActualStartDate.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_ActualStartDate")
            Session.Add("AssetSchedule_ActualStartDate", ActualStartDate.Text)
        End If

        If Trim(ActualEndDate.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_ActualEndDate")
            Session.Add("AssetSchedule_ActualEndDate", ActualEndDate.Text)
        End If

        If Trim(ActualDuration.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_ActualDuration")
            Session.Add("AssetSchedule_ActualDuration", ActualDuration.Text)
        End If

        ' The identifier, submitter and modification fields are saved too, so a round trip through
        ' another page keeps them along with the editable fields.
        If Trim(DBID.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_DBID")
            Session.Add("AssetSchedule_DBID", DBID.Text)
        End If

        If Trim(Submitter.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_Submitter")
            Session.Add("AssetSchedule_Submitter", Submitter.Text)
        End If

        If Trim(SubmitDate.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_SubmitDate")
            Session.Add("AssetSchedule_SubmitDate", SubmitDate.Text)
        End If

        If Trim(LastModifiedDate.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_LastModifiedDate")
            Session.Add("AssetSchedule_LastModifiedDate", LastModifiedDate.Text)
        End If

        If Trim(LastModifiedBy.Text).Length <> 0 Then
            Session.Remove("AssetSchedule_LastModifiedBy")
            Session.Add("AssetSchedule_LastModifiedBy", LastModifiedBy.Text)
        End If

' A failure part-way through leaves the fields saved so far in the session and the rest unchanged.
PROC_EXIT:
        Exit Sub

PROC_ERR:
        ShowMessage(Err.Description)
        Resume PROC_EXIT

    End Sub

End Class
