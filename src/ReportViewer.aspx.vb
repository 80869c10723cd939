Option Explicit On
Imports Microsoft.Reporting.WebForms

Public Class _ReportViewer

    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Web controls are bound by ID from the page markup. WithEvents lets the Handles clauses below
    ''' attach to their events. OrderByOrder holds the sort direction that follows the OrderBy
    ''' column when a report query is built.
    ''' </summary>
    Protected WithEvents OrderByOrder As System.Web.UI.WebControls.DropDownList
    Protected WithEvents OrderBy As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' EAModule's selected text is used directly as a table name. It serves as the argument to
    ''' sp_columns, as the FROM table of every report query, and as the prefix of the key column in
    ''' the WHERE clause.
    ''' </summary>
    Protected WithEvents EAModule As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Column1 to Column10 each choose the database column that fills report field C1 to C10 in
    ''' turn. A blank or single-space entry makes that field an empty string in the report query.
    ''' </summary>
    Protected WithEvents Column1 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Column2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Column3 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Column4 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Column5 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Column6 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Column7 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Column8 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Column9 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Column10 As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' ErrorMessage is a Literal, so the VBScript MsgBox blocks assigned to it by the handlers are
    ''' rendered into the page as markup and run when the browser loads the page.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    ''' <summary>
    ''' ReportCriteria holds ready-made WHERE fragments. The selected text is wrapped in parentheses
    ''' and ANDed onto the key-column condition when a report is built.
    ''' </summary>
    Protected WithEvents ReportCriteria As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ReportName As System.Web.UI.WebControls.DropDownList
    Protected WithEvents GroupBy As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' SDate and EDate are read only while enabled. ReportName_SelectedIndexChanged enables them
    ''' for date-range reports, and the Enabled flag alone decides whether date validation and date
    ''' filtering happen in the report handlers.
    ''' </summary>
    Protected WithEvents SDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents EDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents StartDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EndDateLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' ReportViewer1 renders a local RDLC report. The names of the data sources added to it must
    ''' match the dataset names declared in the template set as ReportPath.
    ''' </summary>
    Protected WithEvents ReportViewer1 As Microsoft.Reporting.WebForms.ReportViewer
    Protected WithEvents ShowReportButton As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' MaxRecords supplies the number placed after Select Top in the report queries, capping how
    ''' many rows are returned.
    ''' </summary>
    Protected WithEvents MaxRecords As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ClearButton As System.Web.UI.WebControls.Button
    Protected WithEvents ReportAdministration As System.Web.UI.WebControls.Button
    Protected WithEvents ReportPreview As System.Web.UI.WebControls.Button
    Protected WithEvents ReportSelect As System.Web.UI.WebControls.Button
    Protected WithEvents ReportConfiguration As System.Web.UI.WebControls.Button
    Protected WithEvents Button3 As System.Web.UI.WebControls.Button
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowIncidentSummary As System.Web.UI.WebControls.Button
    Protected WithEvents ShowChart As System.Web.UI.WebControls.Button
    Protected WithEvents ChangeChartType As System.Web.UI.WebControls.Button
    Protected WithEvents Logout As System.Web.UI.WebControls.Button

    ''' <summary>
    ''' Runs on every request, both first loads and postbacks. Each list is filled only while it is
    ''' empty, so items already present, including those set by the event handlers, are not
    ''' overwritten. ErrorMessage is blanked on every request so a message script from an earlier
    ''' handler is not rendered again. The placeholder report binding happens only on the first
    ''' request.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any run-time error jumps to Err_Handler, which sits on the last line of the Sub. An
        ' error therefore ends the load silently, and controls filled before the failure keep
        ' their new contents.
        On Error GoTo Err_Handler
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' Set Language
        If Not IsNothing(Session("LCID")) Then
            ' A stored LCID of zero is treated as unset, so the session keeps its default locale.
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        Dim SDataSet As New DataSet
        Dim DataSet1 As New DataSet
        Dim ColumnDS As New DataSet
        Dim oRow As DataRow

        ' Populate the OrderByOrder Drowdown Menu
        If OrderByOrder.Items.Count < 1 Then
            ' The blank first entry means no Asc or Desc keyword is appended after the sort
            ' column, so SQL's default ascending order applies.
            OrderByOrder.Items.Add("")
            OrderByOrder.Items.Add("Asc")
            OrderByOrder.Items.Add("Desc")
        End If

        ' Set Error Message Blank
        ErrorMessage.Text = ""

        ' Populate the EAModule Drowdown Menu
        If EAModule.Items.Count < 1 Then
            ' The module list, the column lists, the criteria and the report names are built
            ' together, and only while the module list is empty. Later requests rely on the items
            ' the lists already hold.
            EAModule.Items.Add("")
            EAModule.Items.Add("Incident")
            ' Index 1 preselects Incident, so the sp_columns call below can fill the field lists
            ' without the user picking a module first.
            EAModule.SelectedIndex = 1

            Dim oRow2 As DataRow
            Dim XModuleDS As New DataSet

            ' Populate the Module Drop Down Menu if it hasn't been populated so far
            Dim oBizAddin1 = CreateObject("BizClass.NET")
            ' Reads up to 100 rows of the EAModule table where Status is Licensed, sorted by name.
            ' The session's login type, login ID and session ID are passed along with the query.
            ' Each row's EAModule value is appended as one module choice after Incident.
            XModuleDS = oBizAddin1.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each oRow2 In XModuleDS.Tables(0).Rows
                EAModule.Items.Add(oRow2("EAModule").ToString)
            Next
            XModuleDS.Dispose()
            oBizAddin1 = Nothing

            Dim oBizAddin As Object = CreateObject("BizClass.NET")
            ' sp_columns is the SQL Server system procedure that lists a table's columns, and its
            ' COLUMN_NAME field supplies the choices. With Incident preselected, the call becomes
            ' sp_columns Incident, so every field list starts with the Incident table's columns.
            DataSet1 = oBizAddin.EASPGet("sp_columns " + EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBizAddin = Nothing
            Column1.Items.Clear()
            ' Each field list gets an empty first entry so that a field can be left unused.
            ' ShowReportButton_Click turns an unused field into an empty string column.
            Column1.Items.Add("")
            Column2.Items.Clear()
            Column2.Items.Add("")
            Column3.Items.Clear()
            Column3.Items.Add("")
            Column4.Items.Clear()
            Column4.Items.Add("")
            Column5.Items.Clear()
            Column5.Items.Add("")
            Column6.Items.Clear()
            Column6.Items.Add("")
            Column7.Items.Clear()
            Column7.Items.Add("")
            Column8.Items.Clear()
            Column8.Items.Add("")
            Column9.Items.Clear()
            Column9.Items.Add("")
            Column10.Items.Clear()
            Column10.Items.Add("")
            OrderBy.Items.Clear()
            OrderBy.Items.Add("")
            ReportCriteria.Items.Clear()
            ReportCriteria.Items.Add("")
            ' These are generic criteria shown before any report is picked. They reference the
            ' Status and Priority columns of the module table, and ReportName_SelectedIndexChanged
            ' replaces them with report-specific choices.
            ReportCriteria.Items.Add("Status = 'Open'")
            ReportCriteria.Items.Add("Priority = 1")
            ' Every column name is added to all ten field lists and to OrderBy, so any field can
            ' show, and the report can sort by, any column of the module's table.
            For Each oRow In DataSet1.Tables(0).Rows
                Column1.Items.Add(oRow("COLUMN_NAME").ToString)
                Column2.Items.Add(oRow("COLUMN_NAME").ToString)
                Column3.Items.Add(oRow("COLUMN_NAME").ToString)
                Column4.Items.Add(oRow("COLUMN_NAME").ToString)
                Column5.Items.Add(oRow("COLUMN_NAME").ToString)
                Column6.Items.Add(oRow("COLUMN_NAME").ToString)
                Column7.Items.Add(oRow("COLUMN_NAME").ToString)
                Column8.Items.Add(oRow("COLUMN_NAME").ToString)
                Column9.Items.Add(oRow("COLUMN_NAME").ToString)
                Column10.Items.Add(oRow("COLUMN_NAME").ToString)
                OrderBy.Items.Add(oRow("COLUMN_NAME").ToString)
            Next
            DataSet1.Dispose()

            ' Set the Report Name Drowdown Menu to Blank... No Default value
            ReportName.Items.Clear()
            ' An empty first entry leaves no report preselected. Picking one fires
            ' ReportName_SelectedIndexChanged, which presets the fields. These names must match
            ' the strings tested there exactly.
            ReportName.Items.Add("")

            ' Pre-Populate the ReportDrop Down Menu with Prededefined Reports
            ReportName.Items.Add("Open Incidents by Date")
            ReportName.Items.Add("Standard .Biz Incident Data Export Report")
            ReportName.Items.Add("Incidents Created by Date")
            ReportName.Items.Add("Incidents Closed Within Date Range")
            ReportName.Items.Add("Unassigned Incidents")
            ReportName.Items.Add("Incident Duration within Date Range")

        End If

        ' Check to see if there value in the first Column1 Drop Down, otherwise pre-populate the drop down menu rows.
        If Column1.Items.Count < 1 Then
            ' These fallbacks act only when a field list is still empty at this point, which
            ' happens only if the module block above was skipped. Each list then holds a single
            ' preset column name at index 0, so the placeholder query below has a name for every
            ' field.
            Column1.Items.Add("IncidentID")
            Column1.SelectedIndex = 0
        End If
        If Column2.Items.Count < 1 Then
            Column2.Items.Add("FirstName")
            Column2.SelectedIndex = 0
        End If
        If Column3.Items.Count < 1 Then
            Column3.Items.Add("LastName")
            Column3.SelectedIndex = 0
        End If
        If Column4.Items.Count < 1 Then
            Column4.Items.Add("Status")
            Column4.SelectedIndex = 0
        End If
        If Column5.Items.Count < 1 Then
            Column5.Items.Add("Summary")
            Column5.SelectedIndex = 0
        End If

        ' Columns 6 to 10 all fall back to the same Summary column.
        If Column6.Items.Count < 1 Then
            Column6.Items.Add("Summary")
            Column6.SelectedIndex = 0
        End If

        If Column7.Items.Count < 1 Then
            Column7.Items.Add("Summary")
            Column7.SelectedIndex = 0
        End If

        If Column8.Items.Count < 1 Then
            Column8.Items.Add("Summary")
            Column8.SelectedIndex = 0
        End If

        If Column9.Items.Count < 1 Then
            Column9.Items.Add("Summary")
            Column9.SelectedIndex = 0
        End If

        If Column10.Items.Count < 1 Then
            Column10.Items.Add("Summary")
            Column10.SelectedIndex = 0
        End If

        ' Index 0 is selected, so 500 is the default row cap. The remaining choices follow in
        ' ascending order. The chosen text is pasted after Select Top, so it must stay a plain
        ' whole number.
        If MaxRecords.Items.Count < 1 Then
            MaxRecords.Items.Add("500")
            MaxRecords.Items.Add("100")
            MaxRecords.Items.Add("200")
            MaxRecords.Items.Add("300")
            MaxRecords.Items.Add("400")
            MaxRecords.Items.Add("1000")
            MaxRecords.Items.Add("2000")
            MaxRecords.Items.Add("5000")
            MaxRecords.Items.Add("10000")
            MaxRecords.Items.Add("20000")
            MaxRecords.SelectedIndex = 0
        End If

        ' On the first request the viewer is given both data sources that Report1.rdlc binds to,
        ' so it has a consistent definition. The viewer is then hidden until a report is
        ' requested.
        If Not IsPostBack Then
        Dim Obizadian = CreateObject("BizClass.NET")
        ' The column names are selected as quoted string literals, not as column references, so
        ' the row returned holds names rather than data. For example, with Column1 set to
        ' IncidentID, C1 comes back as the text IncidentID. Top 1 yields one row as long as
        ' EAConfiguration holds at least one row; an empty table returns no row.
        SDataSet = Obizadian.EASelect("Select Top 1 '" + Column1.SelectedItem.Text + "' as 'C1', '" + Column2.SelectedItem.Text + "' as 'C2', '" + Column3.SelectedItem.Text + "' as 'C3', '" + Column4.SelectedItem.Text + "' as 'C4', '" + Column5.SelectedItem.Text + "' as 'C5', '" + Column6.SelectedItem.Text + "' as 'C6', '" + Column7.SelectedItem.Text + "' as 'C7', '" + Column8.SelectedItem.Text + "' as 'C8', '" + Column9.SelectedItem.Text + "' as 'C9', '" + Column10.SelectedItem.Text + "' as 'C10' from EAConfiguration", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Clearing first ensures the viewer ends up holding exactly the two named sources added
        ' here.
        ReportViewer1.LocalReport.DataSources.Clear()
        ' DataSet1_BizReportData is the row dataset of Report1.rdlc. On first load it receives
        ' only the single row of names built above.
        ReportViewer1.LocalReport.DataSources.Add(New ReportDataSource("DataSet1_BizReportData", (SDataSet.Tables(0))))
        SDataSet.Dispose()
        Obizadian = Nothing

        ' Populate the Report Header Information
        Obizadian = CreateObject("BizClass.NET")
        ' The same literal query is run again to feed the header source. Its single row gives the
        ' report the captions for fields C1 to C10.
        ColumnDS = Obizadian.EASelect("Select Top 1 '" + Column1.SelectedItem.Text + "' as 'C1', '" + Column2.SelectedItem.Text + "' as 'C2', '" + Column3.SelectedItem.Text + "' as 'C3', '" + Column4.SelectedItem.Text + "' as 'C4', '" + Column5.SelectedItem.Text + "' as 'C5', '" + Column6.SelectedItem.Text + "' as 'C6', '" + Column7.SelectedItem.Text + "' as 'C7', '" + Column8.SelectedItem.Text + "' as 'C8', '" + Column9.SelectedItem.Text + "' as 'C9', '" + Column10.SelectedItem.Text + "' as 'C10' from EAConfiguration", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ReportViewer1.LocalReport.DataSources.Add(New ReportDataSource("DataSet1_BizReportDataHeader", (ColumnDS.Tables(0))))
        ColumnDS.Dispose()
        Obizadian = Nothing

        ' The same display name, template and pair of source names are set again by
        ' ShowReportButton_Click. The two data source names above must match the datasets declared
        ' in Report1.rdlc.
        ReportViewer1.LocalReport.DisplayName = ".Biz Report"

        ' Set the Path to the RDLC template in the physical location
        ReportViewer1.LocalReport.ReportPath = "Report1.rdlc"

        ' Set ReportViewer1 to invisible until required by the developer
        ReportViewer1.Visible = False
        End If

' Every On Error jump in Page_Load lands here. Reaching this label just ends the Sub, so a failure
' shows the user no message.
Err_Handler:
    End Sub

    ''' <summary>
    ''' Rebuilds the field, sort, criteria and report lists for the module just chosen and hides any
    ''' report already shown. Only the report names defined for that module are offered.
    ''' </summary>
    Protected Sub EAModule_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EAModule.SelectedIndexChanged
        On Error GoTo Err_Handler
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        Dim DataSet1 As New DataSet
        Dim oRow As DataRow
        ' When the blank module is chosen, the field lists keep their previous entries, but the
        ' report list below is still reset to a lone blank entry.
        If Trim(EAModule.SelectedItem.Text) <> "" Then
            Dim oBizAddin As Object = CreateObject("BizClass.NET")
            ' For example, choosing Asset calls sp_columns Asset, so the field lists then offer
            ' the Asset table's columns.
            DataSet1 = oBizAddin.EASPGet("sp_columns " + EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBizAddin = Nothing
            Column1.Items.Clear()
            ' Here the first entry is a single space rather than empty. ShowReportButton_Click
            ' trims each field's text, so it still counts this entry as an unused field.
            Column1.Items.Add(" ")
            Column2.Items.Clear()
            Column2.Items.Add(" ")
            Column3.Items.Clear()
            Column3.Items.Add(" ")
            Column4.Items.Clear()
            Column4.Items.Add(" ")
            Column5.Items.Clear()
            Column5.Items.Add(" ")
            Column6.Items.Clear()
            Column6.Items.Add(" ")
            Column7.Items.Clear()
            Column7.Items.Add(" ")
            Column8.Items.Clear()
            Column8.Items.Add(" ")
            Column9.Items.Clear()
            Column9.Items.Add(" ")
            Column10.Items.Clear()
            Column10.Items.Add(" ")
            OrderBy.Items.Clear()
            OrderBy.Items.Add("")
            ReportCriteria.Items.Clear()
            ReportCriteria.Items.Add("")
            ReportCriteria.Items.Add("Status = 'Open'")
            ReportCriteria.Items.Add("Priority = 1")
            ' Each column name goes into all ten field lists and into the sort list, as in
            ' Page_Load.
            For Each oRow In DataSet1.Tables(0).Rows
                Column1.Items.Add(oRow("COLUMN_NAME").ToString)
                Column2.Items.Add(oRow("COLUMN_NAME").ToString)
                Column3.Items.Add(oRow("COLUMN_NAME").ToString)
                Column4.Items.Add(oRow("COLUMN_NAME").ToString)
                Column5.Items.Add(oRow("COLUMN_NAME").ToString)
                Column6.Items.Add(oRow("COLUMN_NAME").ToString)
                Column7.Items.Add(oRow("COLUMN_NAME").ToString)
                Column8.Items.Add(oRow("COLUMN_NAME").ToString)
                Column9.Items.Add(oRow("COLUMN_NAME").ToString)
                Column10.Items.Add(oRow("COLUMN_NAME").ToString)
                OrderBy.Items.Add(oRow("COLUMN_NAME").ToString)
            Next
            DataSet1.Dispose()
        End If
        ' Set ReportViewer1 to invisible until required by the developer
        ReportViewer1.Visible = False
        ' Set the Report Name Drowdown Menu to Blank... No Default value
        ReportName.Items.Clear()
        ' The viewer is hidden first so a report from the previous module does not stay on screen
        ' next to fields that no longer match it. The report list is then rebuilt from a blank
        ' first entry.
        ReportName.Items.Add("")

        ' Pre-Populate the ReportDrop Down Menu with Prededefined Reports
        If EAModule.SelectedItem.Text = "Incident" Then
            ' Incident reports are listed here with the standard export first, while Page_Load
            ' lists Open Incidents by Date first. ReportName_SelectedIndexChanged matches on text,
            ' so the order does not matter to it.
            ReportName.Items.Add("Standard .Biz Incident Data Export Report")
            ReportName.Items.Add("Open Incidents by Date")
            ReportName.Items.Add("Incidents Created by Date")
            ReportName.Items.Add("Incidents Closed Within Date Range")
            ReportName.Items.Add("Unassigned Incidents")
            ReportName.Items.Add("Incident Duration within Date Range")
        End If

        If EAModule.SelectedItem.Text = "Problem" Then
            ReportName.Items.Add("Standard .Biz Problem Data Export Report")
            ReportName.Items.Add("Open Problems by Date")
            ReportName.Items.Add("Problems Created by Date")
            ReportName.Items.Add("Problems Closed Within Date Range")
        End If

        If EAModule.SelectedItem.Text = "Change" Then
            ReportName.Items.Add("Standard .Biz Change Data Export Report")
            ReportName.Items.Add("Open Change Requests by Date")
            ReportName.Items.Add("Change Requests Created by Date")
            ReportName.Items.Add("Change Requests Closed Within Date Range")
            ReportName.Items.Add("Unassigned Change Requests")
            ReportName.Items.Add("Change Request Duration within Date Range")
        End If

        If EAModule.SelectedItem.Text = "Asset" Then
            ReportName.Items.Add("Standard .Biz Asset Data Export Report")
            ReportName.Items.Add("List of Assets")
        End If

        ' Each single-report module adds one export report. Any module not named in these tests
        ' leaves only the blank entry, so no report can preset its fields.
        If EAModule.SelectedItem.Text = "Company" Then ReportName.Items.Add("Standard .Biz Company Data Export Report")
        If EAModule.SelectedItem.Text = "BusinessUnit" Then ReportName.Items.Add("Standard .Biz Business Unit Data Export Report")
        If EAModule.SelectedItem.Text = "Site" Then ReportName.Items.Add("Standard .Biz Site Data Export Report")
        If EAModule.SelectedItem.Text = "Organization" Then ReportName.Items.Add("Standard .Biz Organization Data Export Report")
        If EAModule.SelectedItem.Text = "Department" Then ReportName.Items.Add("Standard .Biz Department Data Export Report")
        If EAModule.SelectedItem.Text = "Contact" Then ReportName.Items.Add("Standard .Biz Contact Data Export Report")
        If EAModule.SelectedItem.Text = "Component" Then ReportName.Items.Add("Standard .Biz Component Data Export Report")
        If EAModule.SelectedItem.Text = "KnowledgeBase" Then ReportName.Items.Add("Standard .Biz Knowledgebase Data Export Report")
        If EAModule.SelectedItem.Text = "KnownError" Then ReportName.Items.Add("Standard .Biz KnownError Data Export Report")
        If EAModule.SelectedItem.Text = "Project" Then ReportName.Items.Add("Standard .Biz Project Data Export Report")
        If EAModule.SelectedItem.Text = "SLA" Then ReportName.Items.Add("Standard .Biz SLA Data Export Report")
        If EAModule.SelectedItem.Text = "Software" Then ReportName.Items.Add("Standard .Biz Software Data Export Report")
        If EAModule.SelectedItem.Text = "Task" Then ReportName.Items.Add("Standard .Biz Task Data Export Report")


' Errors in this handler end it silently, as they do in Page_Load.
Err_Handler:
    End Sub

    ''' <summary>
    ''' Presets the ten fields, the criteria choices and whether the date range is used, according
    ''' to the module and report picked. It expects EAModule_SelectedIndexChanged to have filled the
    ''' lists already, because it edits the first entry of each.
    ''' </summary>
    Protected Sub ReportName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportName.SelectedIndexChanged
        On Error GoTo Err_Handler
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' Set Dropdown Default Values
        Column1.SelectedIndex = 0
        ' Index 0 is the blank or single-space entry. The assignments below change that entry's
        ' text rather than select an existing item, so the preset column becomes the first,
        ' selected item of each list. ShowReportButton_Click then reads it through
        ' SelectedItem.Text.
        Column2.SelectedIndex = 0
        Column3.SelectedIndex = 0
        Column4.SelectedIndex = 0
        Column5.SelectedIndex = 0
        Column6.SelectedIndex = 0
        Column7.SelectedIndex = 0
        Column8.SelectedIndex = 0
        Column9.SelectedIndex = 0
        Column10.SelectedIndex = 0
        ' Dates start disabled. Only the date-range reports enable them again, which switches on
        ' date validation and date filtering in the report handlers.
        StartDateLabel.Enabled = False
        SDate.Enabled = False
        EndDateLabel.Enabled = False
        EDate.Enabled = False

        ' Set Default Values for the Report Criteria Dropdown Menu
        ReportCriteria.Items.Clear()
        ' Criteria restart from one blank entry. The branches below either append to it or clear
        ' the list again and build their own.
        ReportCriteria.Items.Add("")

        ' Populate Report Criteria and other values based on selected report
        If EAModule.SelectedItem.Text = "Incident" Then
            ' Branches are chosen by exact string comparison, so each report name must be spelled
            ' exactly as it was added to ReportName.
            If ReportName.SelectedItem.Text = "Standard .Biz Incident Data Export Report" Then

                Column1.SelectedItem.Text = "IncidentID"
                Column2.SelectedItem.Text = "Status"
                Column3.SelectedItem.Text = "FirstName"
                Column4.SelectedItem.Text = "LastName"
                Column5.SelectedItem.Text = "CompanyName"
                Column6.SelectedItem.Text = "StartDate"
                Column7.SelectedItem.Text = "ResolutionDate"
                Column8.SelectedItem.Text = "AssignedTo"
                Column9.SelectedItem.Text = "AssignedToGroup"
                Column10.SelectedItem.Text = "Summary"


                ReportCriteria.Items.Add("")
                ReportCriteria.Items.Add("Priority = 1")
                ReportCriteria.Items.Add("Priority = 2")
                ReportCriteria.Items.Add("Priority = 3")
                ReportCriteria.Items.Add("Priority = 4")
                ReportCriteria.Items.Add("Status = 'Open'")
                ReportCriteria.Items.Add("Status <> 'Closed'")
                ReportCriteria.Items.Add("Status = 'Closed'")
                ReportCriteria.Items.Add("Status = 'Closed' or Status = 'Resolved'")
                ReportCriteria.Items.Add("AssignedTo = ''")
                ReportCriteria.Items.Add("AssignedTo = '' and Status <> 'Closed'")
            End If

            If ReportName.SelectedItem.Text = "Open Incidents by Date" Then
                Column1.SelectedItem.Text = "IncidentID"
                Column2.SelectedItem.Text = "Status"
                Column3.SelectedItem.Text = "FirstName"
                Column4.SelectedItem.Text = "LastName"
                Column5.SelectedItem.Text = "CompanyName"
                Column6.SelectedItem.Text = "StartDate"
                Column7.SelectedItem.Text = "ResolutionDate"
                Column8.SelectedItem.Text = "AssignedTo"
                Column9.SelectedItem.Text = "AssignedToGroup"
                Column10.SelectedItem.Text = "Summary"
                ' The blank first entry is selected and its text replaced, so Status = 'Open'
                ' becomes the first and selected criterion, followed by Status <> 'Closed'. With
                ' IncidentID as the key, the report then filters Where IncidentID > 0 and (Status
                ' = 'Open').
                ReportCriteria.SelectedIndex = 0
                ReportCriteria.SelectedItem.Text = "Status = 'Open'"
                ReportCriteria.Items.Add("Status <> 'Closed'")
                StartDateLabel.Enabled = True
                SDate.Enabled = True
                EndDateLabel.Enabled = True
                EDate.Enabled = True
            End If
            If ReportName.SelectedItem.Text = "Incidents Created by Date" Then
                Column1.SelectedItem.Text = "IncidentID"
                Column2.SelectedItem.Text = "Status"
                Column3.SelectedItem.Text = "FirstName"
                Column4.SelectedItem.Text = "LastName"
                Column5.SelectedItem.Text = "CompanyName"
                Column6.SelectedItem.Text = "StartDate"
                Column7.SelectedItem.Text = "ResolutionDate"
                Column8.SelectedItem.Text = "AssignedTo"
                Column9.SelectedItem.Text = "AssignedToGroup"
                Column10.SelectedItem.Text = "Summary"
                ' Clearing again drops the list built at the top. The new list starts with a blank
                ' entry, meaning no extra criterion, followed by the four priority filters.
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("")
                ReportCriteria.Items.Add("Priority = 1")
                ReportCriteria.Items.Add("Priority = 2")
                ReportCriteria.Items.Add("Priority = 3")
                ReportCriteria.Items.Add("Priority = 4")
                StartDateLabel.Enabled = True
                SDate.Enabled = True
                EndDateLabel.Enabled = True
                EDate.Enabled = True
            End If

            If ReportName.SelectedItem.Text = "Incidents Closed Within Date Range" Then
                Column1.SelectedItem.Text = "IncidentID"
                Column2.SelectedItem.Text = "Status"
                Column3.SelectedItem.Text = "FirstName"
                Column4.SelectedItem.Text = "LastName"
                Column5.SelectedItem.Text = "CompanyName"
                Column6.SelectedItem.Text = "StartDate"
                Column7.SelectedItem.Text = "ResolutionDate"
                Column8.SelectedItem.Text = "AssignedTo"
                Column9.SelectedItem.Text = "AssignedToGroup"
                Column10.SelectedItem.Text = "Summary"
                ReportCriteria.Items.Clear()
                ' No blank entry is added here, so one of the two closed-status criteria is always
                ' applied to this report.
                ReportCriteria.Items.Add("Status = 'Closed'")
                ReportCriteria.Items.Add("Status = 'Closed' or Status = 'Resolved'")
                StartDateLabel.Enabled = True
                SDate.Enabled = True
                EndDateLabel.Enabled = True
                EDate.Enabled = True
            End If
            If ReportName.SelectedItem.Text = "Incident Duration within Date Range" Then
                Column1.SelectedItem.Text = "IncidentID"
                Column2.SelectedItem.Text = "Status"
                Column3.SelectedItem.Text = "FirstName"
                Column4.SelectedItem.Text = "LastName"
                Column5.SelectedItem.Text = "CompanyName"
                Column6.SelectedItem.Text = "StartDate"
                Column7.SelectedItem.Text = "ResolutionDate"
                Column8.SelectedItem.Text = "AssignedTo"
                Column9.SelectedItem.Text = "AssignedToGroup"
                Column10.SelectedItem.Text = "Summary"
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("Status = 'Closed'")
                ReportCriteria.Items.Add("Status = 'Closed' or Status = 'Resolved'")
                StartDateLabel.Enabled = True
                SDate.Enabled = True
                EndDateLabel.Enabled = True
                EDate.Enabled = True
            End If
            If ReportName.SelectedItem.Text = "Unassigned Incidents" Then
                Column1.SelectedItem.Text = "IncidentID"
                Column2.SelectedItem.Text = "Status"
                Column3.SelectedItem.Text = "FirstName"
                Column4.SelectedItem.Text = "LastName"
                Column5.SelectedItem.Text = "CompanyName"
                Column6.SelectedItem.Text = "StartDate"
                Column7.SelectedItem.Text = "ResolutionDate"
                Column8.SelectedItem.Text = "AssignedTo"
                Column9.SelectedItem.Text = "AssignedToGroup"
                Column10.SelectedItem.Text = "Summary"
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("AssignedTo = ''")
                ReportCriteria.Items.Add("AssignedTo = '' and Status <> 'Closed'")
                ' Only the label is enabled here. SDate and EDate stay disabled, so this report
                ' runs without date validation or a date filter.
                StartDateLabel.Enabled = True
            End If
        End If

        If EAModule.SelectedItem.Text = "Problem" Then
            ' For the standard export, the criteria are appended after the blank entry. For any
            ' other Problem report, the Else branch replaces them with Status = 'Open' and
            ' Priority = 1, which the report blocks below may replace again.
            If ReportName.SelectedItem.Text = "Standard .Biz Problem Data Export Report" Then
                Column1.SelectedItem.Text = "ProblemID"
                Column2.SelectedItem.Text = "Status"
                Column3.SelectedItem.Text = "FirstName"
                Column4.SelectedItem.Text = "LastName"
                Column5.SelectedItem.Text = "CompanyName"
                ' The standard Problem export uses CreateDate for field C6, while the other
                ' Problem reports use StartDate.
                Column6.SelectedItem.Text = "CreateDate"
                Column7.SelectedItem.Text = "ResolutionDate"
                Column8.SelectedItem.Text = "AssignedTo"
                Column9.SelectedItem.Text = "AssignedToGroup"
                Column10.SelectedItem.Text = "Summary"

                ReportCriteria.Items.Add("Status = 'Closed'")
                ReportCriteria.Items.Add("Status = 'Closed' or Status = 'Resolved'")
                ReportCriteria.Items.Add("Status = 'Open'")
                ReportCriteria.Items.Add("Status <> 'Closed'")
                ReportCriteria.Items.Add("Priority = 1")
                ReportCriteria.Items.Add("Priority = 2")
                ReportCriteria.Items.Add("Priority = 3")
                ReportCriteria.Items.Add("Priority = 4")
            Else
            ReportCriteria.Items.Clear()
            ReportCriteria.Items.Add("Status = 'Open'")
            ReportCriteria.Items.Add("Priority = 1")
            End If
            If ReportName.SelectedItem.Text = "Open Problems by Date" Then
                Column1.SelectedItem.Text = "ProblemID"
                Column2.SelectedItem.Text = "Status"
                Column3.SelectedItem.Text = "FirstName"
                Column4.SelectedItem.Text = "LastName"
                Column5.SelectedItem.Text = "CompanyName"
                Column6.SelectedItem.Text = "StartDate"
                Column7.SelectedItem.Text = "ResolutionDate"
                Column8.SelectedItem.Text = "AssignedTo"
                Column9.SelectedItem.Text = "AssignedToGroup"
                Column10.SelectedItem.Text = "Summary"
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("Status = 'Open'")
                ReportCriteria.Items.Add("Status <> 'Closed'")
                StartDateLabel.Enabled = True
                SDate.Enabled = True
                EndDateLabel.Enabled = True
                EDate.Enabled = True
            End If
            If ReportName.SelectedItem.Text = "Problems Created by Date" Then
                Column1.SelectedItem.Text = "ProblemID"
                Column2.SelectedItem.Text = "Status"
                Column3.SelectedItem.Text = "FirstName"
                Column4.SelectedItem.Text = "LastName"
                Column5.SelectedItem.Text = "CompanyName"
                Column6.SelectedItem.Text = "StartDate"
                Column7.SelectedItem.Text = "ResolutionDate"
                Column8.SelectedItem.Text = "AssignedTo"
                Column9.SelectedItem.Text = "AssignedToGroup"
                Column10.SelectedItem.Text = "Summary"
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("")
                ReportCriteria.Items.Add("Priority = 1")
                ReportCriteria.Items.Add("Priority = 2")
                ReportCriteria.Items.Add("Priority = 3")
                ReportCriteria.Items.Add("Priority = 4")
                StartDateLabel.Enabled = True
                SDate.Enabled = True
                EndDateLabel.Enabled = True
                EDate.Enabled = True
            End If
            If ReportName.SelectedItem.Text = "Problems Closed Within Date Range" Then
                Column1.SelectedItem.Text = "ProblemID"
                Column2.SelectedItem.Text = "Status"
                Column3.SelectedItem.Text = "FirstName"
                Column4.SelectedItem.Text = "LastName"
                Column5.SelectedItem.Text = "CompanyName"
                Column6.SelectedItem.Text = "StartDate"
                Column7.SelectedItem.Text = "ResolutionDate"
                Column8.SelectedItem.Text = "AssignedTo"
                Column9.SelectedItem.Text = "AssignedToGroup"
                Column10.SelectedItem.Text = "Summary"
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("Status = 'Closed'")
                ReportCriteria.Items.Add("Status = 'Closed' or Status = 'Resolved'")

                StartDateLabel.Enabled = True
                SDate.Enabled = True
                EndDateLabel.Enabled = True
                EDate.Enabled = True
            End If
        End If

        If EAModule.SelectedItem.Text = "Change" Then
            If ReportName.SelectedItem.Text = "Standard .Biz Change Data Export Report" Then
                Column1.SelectedItem.Text = "ChangeID"
                Column2.SelectedItem.Text = "Status"
                Column3.SelectedItem.Text = "FirstName"
                Column4.SelectedItem.Text = "LastName"
                ' Change reports use Company rather than CompanyName for field C5, and
                ' CompletionDate for C7.
                Column5.SelectedItem.Text = "Company"
                Column6.SelectedItem.Text = "CreateDate"
                Column7.SelectedItem.Text = "CompletionDate"
                Column8.SelectedItem.Text = "AssignedTo"
                Column9.SelectedItem.Text = "AssignedToGroup"
                Column10.SelectedItem.Text = "Summary"
            End If
            ' For Change, this full criteria list is built whichever report was picked. The report
            ' blocks that follow clear it and build narrower lists where they need them.
            ReportCriteria.Items.Clear()
            ReportCriteria.Items.Add("")
            ReportCriteria.Items.Add("Status = 'Open'")
            ReportCriteria.Items.Add("Status <> 'Closed'")
            ReportCriteria.Items.Add("Priority = 1")
            ReportCriteria.Items.Add("Priority = 2")
            ReportCriteria.Items.Add("Priority = 3")
            ReportCriteria.Items.Add("Priority = 4")
            ReportCriteria.Items.Add("AssignedTo = ''")
            ReportCriteria.Items.Add("AssignedTo = '' and Status <> 'Closed'")

            If ReportName.SelectedItem.Text = "Open Change Requests by Date" Then
                Column1.SelectedItem.Text = "ChangeID"
                Column2.SelectedItem.Text = "Status"
                Column3.SelectedItem.Text = "FirstName"
                Column4.SelectedItem.Text = "LastName"
                Column5.SelectedItem.Text = "Company"
                Column6.SelectedItem.Text = "CreateDate"
                Column7.SelectedItem.Text = "CompletionDate"
                Column8.SelectedItem.Text = "AssignedTo"
                Column9.SelectedItem.Text = "AssignedToGroup"
                Column10.SelectedItem.Text = "Summary"
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("Status = 'Open'")
                ReportCriteria.Items.Add("Status <> 'Closed'")
                StartDateLabel.Enabled = True
                SDate.Enabled = True
                EndDateLabel.Enabled = True
                EDate.Enabled = True
            End If
            If ReportName.SelectedItem.Text = "Change Requests Created by Date" Then
                Column1.SelectedItem.Text = "ChangeID"
                Column2.SelectedItem.Text = "Status"
                Column3.SelectedItem.Text = "FirstName"
                Column4.SelectedItem.Text = "LastName"
                Column5.SelectedItem.Text = "Company"
                Column6.SelectedItem.Text = "CreateDate"
                Column7.SelectedItem.Text = "CompletionDate"
                Column8.SelectedItem.Text = "AssignedTo"
                Column9.SelectedItem.Text = "AssignedToGroup"
                Column10.SelectedItem.Text = "Summary"
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("")
                ReportCriteria.Items.Add("Priority = 1")
                ReportCriteria.Items.Add("Priority = 2")
                ReportCriteria.Items.Add("Priority = 3")
                ReportCriteria.Items.Add("Priority = 4")
                StartDateLabel.Enabled = True
                SDate.Enabled = True
                EndDateLabel.Enabled = True
                EDate.Enabled = True
            End If

            If ReportName.SelectedItem.Text = "Change Requests Closed Within Date Range" Then
                Column1.SelectedItem.Text = "ChangeID"
                Column2.SelectedItem.Text = "Status"
                Column3.SelectedItem.Text = "FirstName"
                Column4.SelectedItem.Text = "LastName"
                Column5.SelectedItem.Text = "Company"
                Column6.SelectedItem.Text = "CreateDate"
                Column7.SelectedItem.Text = "CompletionDate"
                Column8.SelectedItem.Text = "AssignedTo"
                Column9.SelectedItem.Text = "AssignedToGroup"
                Column10.SelectedItem.Text = "Summary"
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("Status = 'Closed'")
                ReportCriteria.Items.Add("Status = 'Closed' or Status = 'Resolved'")
                StartDateLabel.Enabled = True
                SDate.Enabled = True
                EndDateLabel.Enabled = True
                EDate.Enabled = True
            End If
            If ReportName.SelectedItem.Text = "Change Request Duration within Date Range" Then
                Column1.SelectedItem.Text = "ChangeID"
                Column2.SelectedItem.Text = "Status"
                Column3.SelectedItem.Text = "FirstName"
                Column4.SelectedItem.Text = "LastName"
                Column5.SelectedItem.Text = "Company"
                Column6.SelectedItem.Text = "CreateDate"
                Column7.SelectedItem.Text = "CompletionDate"
                Column8.SelectedItem.Text = "AssignedTo"
                Column9.SelectedItem.Text = "AssignedToGroup"
                Column10.SelectedItem.Text = "Summary"
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("Status = 'Closed'")
                ReportCriteria.Items.Add("Status = 'Closed' or Status = 'Resolved'")
                StartDateLabel.Enabled = True
                SDate.Enabled = True
                EndDateLabel.Enabled = True
                EDate.Enabled = True
            End If
            If ReportName.SelectedItem.Text = "Unassigned Change Requests" Then
                Column1.SelectedItem.Text = "ChangeID"
                Column2.SelectedItem.Text = "Status"
                Column3.SelectedItem.Text = "FirstName"
                Column4.SelectedItem.Text = "LastName"
                Column5.SelectedItem.Text = "Company"
                Column6.SelectedItem.Text = "CreateDate"
                Column7.SelectedItem.Text = "CompletionDate"
                Column8.SelectedItem.Text = "AssignedTo"
                Column9.SelectedItem.Text = "AssignedToGroup"
                Column10.SelectedItem.Text = "Summary"
                ReportCriteria.Items.Clear()
                ' Unassigned Change Requests leaves the dates disabled, so it filters only on the
                ' chosen assignment criterion.
                ReportCriteria.Items.Add("AssignedTo = ''")
                ReportCriteria.Items.Add("AssignedTo = '' and Status <> 'Closed'")
            End If
        End If

        If EAModule.SelectedItem.Text = "Asset" Then
            ' The same pattern as Problem: the standard export appends status filters after the
            ' blank entry. Any other Asset report first gets a short default list, which List of
            ' Assets then replaces.
            If ReportName.SelectedItem.Text = "Standard .Biz Asset Data Export Report" Then
                Column1.SelectedItem.Text = "AssetID"
                Column2.SelectedItem.Text = "AssetName"
                Column3.SelectedItem.Text = "Owner"
                Column4.SelectedItem.Text = "Status"
                Column5.SelectedItem.Text = "Priority"
                Column6.SelectedItem.Text = "Location"
                Column7.SelectedItem.Text = "SerialNumber"
                Column8.SelectedItem.Text = "Company"
                Column9.SelectedItem.Text = "ReceivedDate"
                Column10.SelectedItem.Text = "DeployDate"

                ReportCriteria.Items.Add("Status = 'Down'")
                ReportCriteria.Items.Add("Status = 'In Service'")
                ReportCriteria.Items.Add("Status = 'Ordered'")
                ReportCriteria.Items.Add("Status = 'Deployed'")
                ReportCriteria.Items.Add("Status = 'Received'")
            Else

            ReportCriteria.Items.Clear()
            ReportCriteria.Items.Add("")
            ReportCriteria.Items.Add("Status = 'Deployed'")
            ReportCriteria.Items.Add("Priority = 1")
            End If
            If ReportName.SelectedItem.Text = "List of Assets" Then

                ' List of Assets uses a different field set from the standard Asset export,
                ' including Asset, PartNumber, ManufacturerName and Tier1.
                Column1.SelectedItem.Text = "AssetID"
                Column2.SelectedItem.Text = "Asset"
                Column3.SelectedItem.Text = "AssetName"
                Column4.SelectedItem.Text = "Status"
                Column5.SelectedItem.Text = "Priority"
                Column6.SelectedItem.Text = "Owner"
                Column7.SelectedItem.Text = "Company"
                Column8.SelectedItem.Text = "PartNumber"
                Column9.SelectedItem.Text = "ManufacturerName"
                Column10.SelectedItem.Text = "Tier1"

                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("")
                ReportCriteria.Items.Add("Status = 'Down'")
                ReportCriteria.Items.Add("Status = 'In Service'")
                ReportCriteria.Items.Add("Status = 'Ordered'")
                ReportCriteria.Items.Add("Status = 'Deployed'")
                ReportCriteria.Items.Add("Status = 'Received'")

            End If

        End If

        ' Each of the remaining modules has one export report. It sets the ten fields and leaves a
        ' lone blank criterion, so the report filters only on the key column being above zero.
        If EAModule.SelectedItem.Text = "Company" Then
            If ReportName.SelectedItem.Text = "Standard .Biz Company Data Export Report" Then
                Column1.SelectedItem.Text = "CompanyID"
                Column2.SelectedItem.Text = "CompanyName"
                Column3.SelectedItem.Text = "StreetAddress"
                Column4.SelectedItem.Text = "City"
                Column5.SelectedItem.Text = "StateProv"
                Column6.SelectedItem.Text = "Country"
                Column7.SelectedItem.Text = "PCode"
                Column8.SelectedItem.Text = "WebSite"
                Column9.SelectedItem.Text = "Phone"
                Column10.SelectedItem.Text = "Status"

                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("")
            End If
        End If

        If EAModule.SelectedItem.Text = "BusinessUnit" Then
            If ReportName.SelectedItem.Text = "Standard .Biz Business Unit Data Export Report" Then
                Column1.SelectedItem.Text = "BusinessUnitID"
                Column2.SelectedItem.Text = "BusinessUnitName"
                Column3.SelectedItem.Text = "CompanyName"
                Column4.SelectedItem.Text = "StreetAddress"
                Column5.SelectedItem.Text = "City"
                Column6.SelectedItem.Text = "StateProv"
                Column7.SelectedItem.Text = "Country"
                Column8.SelectedItem.Text = "PCode"
                Column9.SelectedItem.Text = "Phone"
                Column10.SelectedItem.Text = "Status"

                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("")
            End If
        End If

        If EAModule.SelectedItem.Text = "Site" Then
            If ReportName.SelectedItem.Text = "Standard .Biz Site Data Export Report" Then
                Column1.SelectedItem.Text = "SiteID"
                Column2.SelectedItem.Text = "SiteName"
                Column3.SelectedItem.Text = "CompanyName"
                Column4.SelectedItem.Text = "BusinessUnitName"
                Column5.SelectedItem.Text = "StreetAddress"
                Column6.SelectedItem.Text = "City"
                Column7.SelectedItem.Text = "StateProv"
                Column8.SelectedItem.Text = "PCode"
                Column9.SelectedItem.Text = "Phone"
                Column10.SelectedItem.Text = "Status"
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("")
            End If
        End If

        If EAModule.SelectedItem.Text = "Organization" Then
            If ReportName.SelectedItem.Text = "Standard .Biz Organization Data Export Report" Then
                Column1.SelectedItem.Text = "OrganizationID"
                Column2.SelectedItem.Text = "OrganizationName"
                Column3.SelectedItem.Text = "CompanyName"
                Column4.SelectedItem.Text = "BusinessUnitName"
                Column5.SelectedItem.Text = "SiteName"
                Column6.SelectedItem.Text = "StreetAddress"
                Column7.SelectedItem.Text = "City"
                Column8.SelectedItem.Text = "StateProv"
                Column9.SelectedItem.Text = "PCode"
                Column10.SelectedItem.Text = "Status"
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("")
            End If
        End If

        If EAModule.SelectedItem.Text = "Department" Then
            If ReportName.SelectedItem.Text = "Standard .Biz Department Data Export Report" Then
                Column1.SelectedItem.Text = "DepartmentID"
                Column2.SelectedItem.Text = "DepartmentName"
                Column3.SelectedItem.Text = "CompanyName"
                Column4.SelectedItem.Text = "BusinessUnitName"
                Column5.SelectedItem.Text = "SiteName"
                Column6.SelectedItem.Text = "OrganizationName"
                Column7.SelectedItem.Text = "StreetAddress"
                Column8.SelectedItem.Text = "City"
                Column9.SelectedItem.Text = "StateProv"
                Column10.SelectedItem.Text = "Status"
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("")
            End If
        End If

        If EAModule.SelectedItem.Text = "Contact" Then
            If ReportName.SelectedItem.Text = "Standard .Biz Contact Data Export Report" Then
                Column1.SelectedItem.Text = "ContactID"
                Column2.SelectedItem.Text = "FirstName"
                Column3.SelectedItem.Text = "LastName"
                Column4.SelectedItem.Text = "CompanyName"
                Column5.SelectedItem.Text = "Email"
                Column6.SelectedItem.Text = "Phone"
                Column7.SelectedItem.Text = "StreetAddress"
                Column8.SelectedItem.Text = "City"
                Column9.SelectedItem.Text = "StateProv"
                Column10.SelectedItem.Text = "Title"
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("")
            End If
        End If

        If EAModule.SelectedItem.Text = "Component" Then
            If ReportName.SelectedItem.Text = "Standard .Biz Component Data Export Report" Then
                Column1.SelectedItem.Text = "ComponentID"
                Column2.SelectedItem.Text = "Component"
                Column3.SelectedItem.Text = "ComponentName"
                Column4.SelectedItem.Text = "ComponentAssetID"
                Column5.SelectedItem.Text = "Status"
                Column6.SelectedItem.Text = "PartNumber"
                Column7.SelectedItem.Text = "Supplier"
                Column8.SelectedItem.Text = "Make"
                Column9.SelectedItem.Text = "Model"
                Column10.SelectedItem.Text = "AssignedTo"
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("")
            End If
        End If

        If EAModule.SelectedItem.Text = "KnowledgeBase" Then
            If ReportName.SelectedItem.Text = "Standard .Biz Knowledgebase Data Export Report" Then
                Column1.SelectedItem.Text = "KBID"
                Column2.SelectedItem.Text = "KBStatus"
                Column3.SelectedItem.Text = "KBDate"
                Column4.SelectedItem.Text = "KBOwner"
                Column5.SelectedItem.Text = "KBSummary"
                Column6.SelectedItem.Text = "KBDescription"
                Column7.SelectedItem.Text = "KBResolution"
                Column8.SelectedItem.Text = "KBProduct"
                Column9.SelectedItem.Text = "KBVersion"
                Column10.SelectedItem.Text = "KBURL"
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("")
            End If
        End If
        If EAModule.SelectedItem.Text = "KnownError" Then
            If ReportName.SelectedItem.Text = "Standard .Biz KnownError Data Export Report" Then
                Column1.SelectedItem.Text = "KnownErrorID"
                Column2.SelectedItem.Text = "AssignedTo"
                Column3.SelectedItem.Text = "Priority"
                Column4.SelectedItem.Text = "Status"
                Column5.SelectedItem.Text = "Summary"
                Column6.SelectedItem.Text = "CompanyName"
                Column7.SelectedItem.Text = "Tier1"
                Column8.SelectedItem.Text = "Tier2"
                Column9.SelectedItem.Text = "Tier3"
                Column10.SelectedItem.Text = "Tier4"
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("")
            End If
        End If

        If EAModule.SelectedItem.Text = "Project" Then
            If ReportName.SelectedItem.Text = "Standard .Biz Project Data Export Report" Then
                Column1.SelectedItem.Text = "ProjectID"
                Column2.SelectedItem.Text = "ProjectName"
                Column3.SelectedItem.Text = "ProjectType"
                Column4.SelectedItem.Text = "Status"
                Column5.SelectedItem.Text = "Location"
                Column6.SelectedItem.Text = "Priority"
                Column7.SelectedItem.Text = "Impact"
                Column8.SelectedItem.Text = "Owner"
                Column9.SelectedItem.Text = "Manager"
                Column10.SelectedItem.Text = "Comments"
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("")
            End If
        End If
        If EAModule.SelectedItem.Text = "SLA" Then
            If ReportName.SelectedItem.Text = "Standard .Biz SLA Data Export Report" Then
                Column1.SelectedItem.Text = "SLAID"
                Column2.SelectedItem.Text = "SLAName"
                Column3.SelectedItem.Text = "SLAStartTime"
                Column4.SelectedItem.Text = "SLAEndTime"
                Column5.SelectedItem.Text = "SLAStartCriteria"
                Column6.SelectedItem.Text = "SLAEndCriteria"
                Column7.SelectedItem.Text = "EAModule"
                Column8.SelectedItem.Text = "SLAMeasurement"
                Column9.SelectedItem.Text = "AgreementType"
                Column10.SelectedItem.Text = "Enabled"
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("")
            End If
        End If
        If EAModule.SelectedItem.Text = "Software" Then
            If ReportName.SelectedItem.Text = "Standard .Biz Software Data Export Report" Then
                Column1.SelectedItem.Text = "SoftwareID"
                Column2.SelectedItem.Text = "SoftwareName"
                Column3.SelectedItem.Text = "Quantity"
                Column4.SelectedItem.Text = "Description"
                Column5.SelectedItem.Text = "PurchaseDate"
                Column6.SelectedItem.Text = "Tier1"
                Column7.SelectedItem.Text = "Tier2"
                Column8.SelectedItem.Text = "Tier3"
                Column9.SelectedItem.Text = "Tier4"
                Column10.SelectedItem.Text = "DownloadURL"
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("")
            End If
        End If
        If EAModule.SelectedItem.Text = "Task" Then
            If ReportName.SelectedItem.Text = "Standard .Biz Task Data Export Report" Then
                Column1.SelectedItem.Text = "TaskID"
                Column2.SelectedItem.Text = "ContactID"
                Column3.SelectedItem.Text = "Company"
                Column4.SelectedItem.Text = "Summary"
                Column5.SelectedItem.Text = "Priority"
                Column6.SelectedItem.Text = "Tier1"
                Column7.SelectedItem.Text = "Tier2"
                Column8.SelectedItem.Text = "Tier3"
                Column9.SelectedItem.Text = "Tier4"
                Column10.SelectedItem.Text = "Status"
                ReportCriteria.Items.Clear()
                ReportCriteria.Items.Add("")
                ' Task is the only single-report module here that offers extra criteria after the
                ' blank entry.
                ReportCriteria.Items.Add("Status <> 'Closed'")
                ReportCriteria.Items.Add("Priority = 1")
            End If
        End If

' Errors end the handler silently, and fields changed before the failure keep their new text.
Err_Handler:
    End Sub

    ''' <summary>
    ''' Validates the form, then builds one SELECT from the module, the chosen fields, the criteria,
    ''' the dates, the sort and the row cap. It binds the result and a caption row to Report1.rdlc
    ''' and shows the viewer. Each failed check writes a message script and returns before the
    ''' viewer is touched.
    ''' </summary>
    Protected Sub ShowReportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowReportButton.Click
        On Error GoTo Err_Handler
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        Dim SDataSet As New DataSet
        Dim ColumnDS As New DataSet

        Dim RC1 As String, DateText As String = "", Criteria As String = "", SDate2 As DateTime
        Dim oBizADD As Object

        ' Check to see the required at least one Field has been selected in the Report Configuration Menu
        If Trim(Column1.SelectedItem.Text) = "" And Trim(Column2.SelectedItem.Text) = "" And Trim(Column3.SelectedItem.Text) = "" And Trim(Column4.SelectedItem.Text) = "" And Trim(Column5.SelectedItem.Text) = "" And Trim(Column6.SelectedItem.Text) = "" And Trim(Column7.SelectedItem.Text) = "" And Trim(Column8.SelectedItem.Text) = "" And Trim(Column9.SelectedItem.Text) = "" And Trim(Column10.SelectedItem.Text) = "" Then
            ' The check runs only when all ten fields are blank after Trim, which treats both the
            ' empty and the single-space first entries as unused. The report runs if at least one
            ' field names a column.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" Please select at least on Field to include in the report."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        ' Check to see if User has Permission to run this report, if not then dont process the report
        If EAModule.SelectedItem.Text = "Incident" Or EAModule.SelectedItem.Text = "Problem" Or EAModule.SelectedItem.Text = "KnownError" Or EAModule.SelectedItem.Text = "KnowledgeBase" Then
            ' Permissions are checked per group of modules. Problem, KnownError and KnowledgeBase
            ' use the Incident right, Task uses Change, Component uses Asset, and the
            ' organisational modules use Contact. A module outside these groups goes on without a
            ' check here. Single quotes in the login ID are doubled before it is passed.
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" You do not have permission to view Incident Management information. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        If EAModule.SelectedItem.Text = "Change" Or EAModule.SelectedItem.Text = "Task" Then
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" You do not have permission to read Change Management information. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        If EAModule.SelectedItem.Text = "Asset" Or EAModule.SelectedItem.Text = "Component" Then
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" You do not have permission to read Asset Management information. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        If EAModule.SelectedItem.Text = "Company" Or EAModule.SelectedItem.Text = "BusinessUnit" Or EAModule.SelectedItem.Text = "Organization" Or EAModule.SelectedItem.Text = "Site" Or EAModule.SelectedItem.Text = "Department" Or EAModule.SelectedItem.Text = "Contact" Then
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" You do not have permission to read Contact Management Information"", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        If EAModule.SelectedItem.Text = "Project" Or EAModule.SelectedItem.Text = "ProjectItem" Then
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Project") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" You do not have permission to read Project Management Information"", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        ' Check to see if user selected the EAModule .Biz Element in the drop down menu, if not then send user an error message asking them to select the module
        If EAModule.SelectedItem.Text = "" Then
            ' This check comes after the permission checks. A blank module matches none of the
            ' groups above, so it reaches this point and stops here.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select the .Biz Module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' If Start Date is visible then check to see if dates have been entered, if not then send the user a message about the date.
        If SDate.Enabled = True Then
            ' Dates are checked only when enabled, so reports without a range ignore any text left
            ' in the boxes. IsDate accepts any text that converts to a date under the current
            ' culture.
            If Trim(SDate.Text) = "" Or Not IsDate(SDate.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Start Date"", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        If EDate.Enabled = True Then
            If Trim(EDate.Text) = "" Or Not IsDate(EDate.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the End Date"", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        ' Populate the Report Rows and columns based on the seleted report
        If ReportCriteria.SelectedItem.Text <> "" Then
            ' The WHERE clause always starts with the key column being above zero, so that a
            ' criterion can simply be ANDed on. Contact uses Contact_ID, KnowledgeBase uses KBID,
            ' and every other module appends ID to its name; for example, Incident gives
            ' IncidentID.
            If EAModule.SelectedItem.Text = "Contact" Then
                ' The criterion is wrapped in parentheses so an OR inside it stays grouped. For
                ' example, Status = 'Closed' or Status = 'Resolved' gives Where IncidentID > 0 and
                ' (Status = 'Closed' or Status = 'Resolved').
                Criteria = " Where " + EAModule.SelectedItem.Text + "_ID > 0 and (" + ReportCriteria.SelectedItem.Text + ")"
            ElseIf EAModule.SelectedItem.Text = "KnowledgeBase" Then
                Criteria = " Where KBID > 0 and (" + ReportCriteria.SelectedItem.Text + ")"

            Else
                Criteria = " Where " + EAModule.SelectedItem.Text + "ID > 0 and (" + ReportCriteria.SelectedItem.Text + ")"
            End If
        Else
            If EAModule.SelectedItem.Text = "Contact" Then
                Criteria = " Where " + EAModule.SelectedItem.Text + "_ID > 0"
            ElseIf EAModule.SelectedItem.Text = "KnowledgeBase" Then
                Criteria = " Where KBID > 0"

            Else
                Criteria = " Where " + EAModule.SelectedItem.Text + "ID > 0"
            End If
        End If

        If SDate.Enabled = True Then
            ' The text converts to DateTime implicitly under the current culture, the same rule
            ' IsDate applied above, so text that passed validation converts here.
            SDate2 = SDate.Text
            ' The date is built as year-month-day without zero padding. For example, 5 March 2024
            ' gives 2024-3-5 00:00:01, and the filter keeps rows whose date is later than that
            ' moment.
            DateText = Year(SDate2) & "-" & Month(SDate2) & "-" & Day(SDate2) & " 00:00:01"
            ' Only Incident and Problem filter on StartDate, and only Change filters on
            ' CreateDate. Other modules get no date clause even when the boxes are enabled.
            If EAModule.SelectedItem.Text = "Incident" Or EAModule.SelectedItem.Text = "Problem" Then
                Criteria = Criteria + " And StartDate > '" + DateText + "'"
            ElseIf EAModule.SelectedItem.Text = "Change" Then
                Criteria = Criteria + " And CreateDate > '" + DateText + "'"
            End If
        End If
        If EDate.Enabled = True Then
            SDate2 = EDate.Text
            ' The end bound is 23:59:59 with a strict less-than, so the end day counts up to its
            ' last whole second. For example, an end date of 31 March 2024 adds And StartDate <
            ' '2024-3-31 23:59:59' for Incident.
            DateText = Year(SDate2) & "-" & Month(SDate2) & "-" & Day(SDate2) & " 23:59:59"
            If EAModule.SelectedItem.Text = "Incident" Or EAModule.SelectedItem.Text = "Problem" Then
                Criteria = Criteria + " And StartDate < '" + DateText + "'"
            ElseIf EAModule.SelectedItem.Text = "Change" Then
                Criteria = Criteria + " And CreateDate < '" + DateText + "'"
            End If
        End If

        ' If the OrderBy has been populated the Order by criteria
        If OrderBy.SelectedItem.Text <> "" Then
            ' The chosen column and direction go after all WHERE conditions. A blank direction
            ' leaves only the column name, so rows sort ascending.
            If Len(Criteria) < 1 Then
                Criteria = " Order By " + OrderBy.SelectedItem.Text + " " + OrderByOrder.SelectedItem.Text
            Else
                Criteria = Criteria + " Order By " + OrderBy.SelectedItem.Text + " " + OrderByOrder.SelectedItem.Text
            End If
        End If

        ' Build the Column Criteria
        RC1 = ""
        ' Fields C1 to C10 are always present, so the result's columns match the fields the report
        ' reads. A blank choice becomes an empty string literal. For example, Column1 set to
        ' IncidentID and Column2 left blank give IncidentID as C1, '' as C2, and so on, with no
        ' comma after C10.
        If Trim(Column1.SelectedItem.Text) <> "" Then
            RC1 = Column1.SelectedItem.Text + " as C1, "
        Else
            RC1 = "'' as C1, "
        End If
        If Trim(Column2.SelectedItem.Text) <> "" Then
            RC1 = RC1 + Column2.SelectedItem.Text + " as C2, "
        Else
            RC1 = RC1 + "'' as C2, "
        End If
        If Trim(Column3.SelectedItem.Text) <> "" Then
            RC1 = RC1 + Column3.SelectedItem.Text + " as C3, "
        Else
            RC1 = RC1 + "'' as C3, "
        End If
        If Trim(Column4.SelectedItem.Text) <> "" Then
            RC1 = RC1 + Column4.SelectedItem.Text + " as C4, "
        Else
            RC1 = RC1 + "'' as C4, "
        End If
        If Trim(Column5.SelectedItem.Text) <> "" Then
            RC1 = RC1 + Column5.SelectedItem.Text + " as C5, "
        Else
            RC1 = RC1 + "'' as C5, "
        End If
        If Trim(Column6.SelectedItem.Text) <> "" Then
            RC1 = RC1 + Column6.SelectedItem.Text + " as C6, "
        Else
            RC1 = RC1 + "'' as C6, "
        End If
        If Trim(Column7.SelectedItem.Text) <> "" Then
            RC1 = RC1 + Column7.SelectedItem.Text + " as C7, "
        Else
            RC1 = RC1 + "'' as C7, "
        End If
        If Trim(Column8.SelectedItem.Text) <> "" Then
            RC1 = RC1 + Column8.SelectedItem.Text + " as C8, "
        Else
            RC1 = RC1 + "'' as C8, "
        End If
        If Trim(Column9.SelectedItem.Text) <> "" Then
            RC1 = RC1 + Column9.SelectedItem.Text + " as C9, "
        Else
            RC1 = RC1 + "'' as C9, "
        End If
        If Trim(Column10.SelectedItem.Text) <> "" Then
            RC1 = RC1 + Column10.SelectedItem.Text + " as C10 "
        Else
            RC1 = RC1 + "'' as C10 "
        End If
        ' Reset drops the previously loaded report definition so the template and data sources set
        ' below take effect, including after IncidentSummary.rdlc or IncidentChart.rdlc was shown.
        ReportViewer1.Reset()


        ReportViewer1.LocalReport.DataSources.Clear()

        ' Populate the Report Row Information
        oBizADD = CreateObject("BizClass.NET")
        ' For example: Select Top 500 IncidentID as C1, ..., Summary as C10  from Incident  Where
        ' IncidentID > 0 and (Status = 'Open') And StartDate > '2024-3-1 00:00:01' Order By
        ' StartDate Desc. The table, columns and criteria come straight from list text, so they
        ' must be valid names for the module's table.
        SDataSet = oBizADD.EASelect("Select Top " + MaxRecords.SelectedItem.Text + " " + RC1 + " from " + EAModule.SelectedItem.Text + " " + Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Only the first table of the result is bound, as the report's row data.
        ReportViewer1.LocalReport.DataSources.Add(New ReportDataSource("DataSet1_BizReportData", (SDataSet.Tables(0))))
        SDataSet.Dispose()
        oBizADD = Nothing

        ' Populate the Report Header Information
        oBizADD = CreateObject("BizClass.NET")
        ' The caption row again selects the names as literals, so the report header shows the
        ' chosen names. A field left unused yields an empty or single-space caption.
        ColumnDS = oBizADD.EASelect("Select Top 1 '" + Column1.SelectedItem.Text + "' as 'C1', '" + Column2.SelectedItem.Text + "' as 'C2', '" + Column3.SelectedItem.Text + "' as 'C3', '" + Column4.SelectedItem.Text + "' as 'C4', '" + Column5.SelectedItem.Text + "' as 'C5', '" + Column6.SelectedItem.Text + "' as 'C6', '" + Column7.SelectedItem.Text + "' as 'C7', '" + Column8.SelectedItem.Text + "' as 'C8', '" + Column9.SelectedItem.Text + "' as 'C9', '" + Column10.SelectedItem.Text + "' as 'C10' from EAConfiguration", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ReportViewer1.LocalReport.DataSources.Add(New ReportDataSource("DataSet1_BizReportDataHeader", (ColumnDS.Tables(0))))
        ColumnDS.Dispose()
        oBizADD = Nothing

        ReportViewer1.LocalReport.DisplayName = ".Biz Report"

        ' Set the Path to the RDLC template in the physical location
        ReportViewer1.LocalReport.ReportPath = "Report1.rdlc"

        ' Refresh makes the viewer render again with the new data sources rather than show output
        ' from an earlier request.
        ReportViewer1.LocalReport.Refresh()

        ' The viewer is shown only after both sources are bound. An error before this line jumps
        ' to Err_Handler, and the viewer stays hidden or as it was.
        ReportViewer1.Visible = True

Err_Handler:
    End Sub

    ''' <summary>
    ''' Returns the form to an empty state: blank fields, no module, no report, no criteria or sort,
    ''' a hidden viewer and cleared, disabled dates. MaxRecords keeps its selection. Setting
    ''' EAModule's index in code does not raise its SelectedIndexChanged event, so the module-driven
    ''' lists are not rebuilt here.
    ''' </summary>
    Protected Sub ClearButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        On Error GoTo Err_Handler
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' Each field list is left holding only a blank entry. The lists are refilled only when a
        ' module is chosen again through EAModule_SelectedIndexChanged.
        Column1.Items.Clear()
        Column2.Items.Clear()
        Column3.Items.Clear()
        Column4.Items.Clear()
        Column5.Items.Clear()
        Column6.Items.Clear()
        Column7.Items.Clear()
        Column8.Items.Clear()
        Column9.Items.Clear()
        Column10.Items.Clear()

        ' Add blank item as firts item in dropdown menus
        Column1.Items.Add("")
        Column2.Items.Add("")
        Column3.Items.Add("")
        Column4.Items.Add("")
        Column5.Items.Add("")
        Column6.Items.Add("")
        Column7.Items.Add("")
        Column8.Items.Add("")
        Column9.Items.Add("")
        Column10.Items.Add("")

        ' Set all the other Drop Down Menu to Blank
        EAModule.SelectedIndex = 0

        ' With the report list emptied to a blank entry, no report can be picked until a module is
        ' chosen again.
        ReportName.Items.Clear()
        ReportName.Items.Add("")

        ReportCriteria.Items.Clear()
        ReportCriteria.Items.Add("")

        OrderBy.Items.Clear()
        OrderBy.Items.Add("")
        ' Index 0 is the blank direction, so a later sort gets no explicit Asc or Desc.
        OrderByOrder.SelectedIndex = 0

        ' Set ReportViewer1 to invisible until required by the developer
        ReportViewer1.Visible = False

        ' The dates are cleared as well as disabled, so stale text cannot reach the date filters
        ' once a date-range report enables them again.
        SDate.Text = ""
        EDate.Text = ""
        StartDateLabel.Enabled = False
        SDate.Enabled = False
        EDate.Enabled = False
        EndDateLabel.Enabled = False

Err_Handler:
    End Sub

    Protected Sub ReportConfiguration_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportConfiguration.Click
        ' Navigation handlers send the browser to a fixed page; Response.Redirect ends processing
        ' of this request.
        Response.Redirect("ReportConfiguration.aspx")
    End Sub

    Protected Sub ReportAdministration_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportAdministration.Click
        Response.Redirect("ReportAdministration.aspx")
    End Sub

    Protected Sub ReportPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportPreview.Click
        Response.Redirect("ReportPreview.aspx")
    End Sub

    Protected Sub ReportSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportSelect.Click
        Response.Redirect("ReportSelection.aspx")
    End Sub

    ''' <summary>
    ''' Asks the BizClass.NET object whether the agent holds the given permission type on the given
    ''' module group and returns its Boolean answer. If any call fails, the jump to Err_Handler
    ''' skips the assignment, so the function returns the Boolean default False and access is
    ''' refused.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        On Error GoTo Err_Handler
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Dim Oresult As Boolean
        ' For LDAP logins the agent ID is replaced by the login type itself. All LDAP agents are
        ' therefore checked as the single identity LDAP-Agent, and all LDAP contacts as
        ' LDAP-Contact.
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"

        Dim oBizADD As Object = CreateObject("BizClass.NET")
        ' The session's login type, login ID and session ID are passed along with the request, as
        ' they are with every other BizClass.NET call on this page.
        Oresult = oBizADD.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Assigning to the function name sets the return value. This is the only line that can
        ' make it True.
        CheckPermissions = Oresult
        oBizADD = Nothing

Err_Handler:
    End Function

    Protected Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The destination comes from the session value ConsolePage, so it depends on what was
        ' stored there.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Protected Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Protected Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Protected Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    ''' <summary>
    ''' Shows IncidentSummary.rdlc for the incident whose IncidentID is 1, binding its incident row
    ''' and its work log rows. Unlike the other handlers, this one has no On Error statement, so an
    ''' exception from the data calls or the viewer propagates to ASP.NET.
    ''' </summary>
    Protected Sub ShowIncidentSummary_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowIncidentSummary.Click
        Dim SDataSet As New DataSet

        ' Requires the same Incident read right that ShowReportButton_Click checks for the
        ' Incident group.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" You do not have permission to view Incident Management information. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Reset and Clear come first because this template binds datasets named differently from
        ' those of Report1.rdlc. Sources left over from a previous report would not match.
        ReportViewer1.Reset()

        ReportViewer1.LocalReport.DataSources.Clear()

        ' Populate Incident Information
        Dim oBizADD = CreateObject("BizClass.NET")
        SDataSet = oBizADD.EASelect("Select * from Incident where IncidentID = 1 ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' DataSet1_Incident receives the incident row. Its name must match a dataset declared in
        ' IncidentSummary.rdlc.
        ReportViewer1.LocalReport.DataSources.Add(New ReportDataSource("DataSet1_Incident", (SDataSet.Tables(0))))
        SDataSet.Dispose()
        oBizADD = Nothing

        ' Populate Incident Work Log Information
        oBizADD = CreateObject("BizClass.NET")
        ' Work log rows are selected by the same IncidentID as the incident row, so both datasets
        ' describe the same incident.
        SDataSet = oBizADD.EASelect("Select * from IncidentWorkLog where IncidentID = 1 ", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ReportViewer1.LocalReport.DataSources.Add(New ReportDataSource("DataSet1_IncidentWorkLog", (SDataSet.Tables(0))))
        SDataSet.Dispose()
        oBizADD = Nothing

        ReportViewer1.LocalReport.DisplayName = ".Biz Report"

        ' Set the Path to the RDLC template in the physical location
        ReportViewer1.LocalReport.ReportPath = "IncidentSummary.rdlc"

        ReportViewer1.LocalReport.Refresh()

        ReportViewer1.Visible = True

    End Sub

    ''' <summary>
    ''' Builds the same query as ShowReportButton_Click but renders IncidentChart.rdlc and binds
    ''' only the row data source, without the caption row. It requires the first two fields to be
    ''' set.
    ''' </summary>
    Protected Sub ShowChart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowChart.Click
        On Error GoTo Err_Handler
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        Dim SDataSet As New DataSet
        Dim ColumnDS As New DataSet

        Dim RC1 As String, DateText As String = "", Criteria As String = "", SDate2 As DateTime
        Dim oBizADD As Object

        ' Cleared here so a message left from an earlier check does not appear alongside this
        ' request's result.
        ErrorMessage.Text = ""

        ' Check to see the required at least one Field has been selected in the Report Configuration Menu
        If Column1.SelectedItem.Text = "" Then
            ' These checks require Column1 and Column2 specifically, rather than at least one of
            ' the ten fields.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" Please select a value for the first Field."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Column2.SelectedItem.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" Please select a value for the Second Field."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Check to see if User has Permission to run this report, if not then dont process the report
        If EAModule.SelectedItem.Text = "Incident" Or EAModule.SelectedItem.Text = "Problem" Or EAModule.SelectedItem.Text = "KnownError" Or EAModule.SelectedItem.Text = "KnowledgeBase" Then
            ' The permission groups and messages are the same as in ShowReportButton_Click.
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" You do not have permission to view Incident Management information. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        If EAModule.SelectedItem.Text = "Change" Or EAModule.SelectedItem.Text = "Task" Then
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" You do not have permission to read Change Management information. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        If EAModule.SelectedItem.Text = "Asset" Or EAModule.SelectedItem.Text = "Component" Then
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" You do not have permission to read Asset Management information. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        If EAModule.SelectedItem.Text = "Company" Or EAModule.SelectedItem.Text = "BusinessUnit" Or EAModule.SelectedItem.Text = "Organization" Or EAModule.SelectedItem.Text = "Site" Or EAModule.SelectedItem.Text = "Department" Or EAModule.SelectedItem.Text = "Contact" Then
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" You do not have permission to read Contact Management Information"", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        If EAModule.SelectedItem.Text = "Project" Or EAModule.SelectedItem.Text = "ProjectItem" Then
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Project") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" You do not have permission to read Project Management Information"", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        ' Check to see if user selected the EAModule .Biz Element in the drop down menu, if not then send user an error message asking them to select the module
        If EAModule.SelectedItem.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select the .Biz Module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' If Start Date is visible then check to see if dates have been entered, if not then send the user a message about the date.
        If SDate.Enabled = True Then
            If Trim(SDate.Text) = "" Or Not IsDate(SDate.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Start Date"", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        If EDate.Enabled = True Then
            If Trim(EDate.Text) = "" Or Not IsDate(EDate.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the End Date"", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        ' Populate the Report Rows and columns based on the seleted report
        If ReportCriteria.SelectedItem.Text <> "" Then
            ' The WHERE clause is built as in ShowReportButton_Click: a key column above zero,
            ' with any criterion ANDed on in parentheses.
            If EAModule.SelectedItem.Text = "Contact" Then
                Criteria = " Where " + EAModule.SelectedItem.Text + "_ID > 0 and (" + ReportCriteria.SelectedItem.Text + ")"
            ElseIf EAModule.SelectedItem.Text = "KnowledgeBase" Then
                Criteria = " Where KBID > 0 and (" + ReportCriteria.SelectedItem.Text + ")"

            Else
                Criteria = " Where " + EAModule.SelectedItem.Text + "ID > 0 and (" + ReportCriteria.SelectedItem.Text + ")"
            End If
        Else
            If EAModule.SelectedItem.Text = "Contact" Then
                Criteria = " Where " + EAModule.SelectedItem.Text + "_ID > 0"
            ElseIf EAModule.SelectedItem.Text = "KnowledgeBase" Then
                Criteria = " Where KBID > 0"

            Else
                Criteria = " Where " + EAModule.SelectedItem.Text + "ID > 0"
            End If
        End If

        If SDate.Enabled = True Then
            ' The date bounds work as in ShowReportButton_Click: after 00:00:01 on the start day
            ' and before 23:59:59 on the end day, for Incident, Problem and Change only.
            SDate2 = SDate.Text
            DateText = Year(SDate2) & "-" & Month(SDate2) & "-" & Day(SDate2) & " 00:00:01"
            If EAModule.SelectedItem.Text = "Incident" Or EAModule.SelectedItem.Text = "Problem" Then
                Criteria = Criteria + " And StartDate > '" + DateText + "'"
            ElseIf EAModule.SelectedItem.Text = "Change" Then
                Criteria = Criteria + " And CreateDate > '" + DateText + "'"
            End If
        End If
        If EDate.Enabled = True Then
            SDate2 = EDate.Text
            DateText = Year(SDate2) & "-" & Month(SDate2) & "-" & Day(SDate2) & " 23:59:59"
            If EAModule.SelectedItem.Text = "Incident" Or EAModule.SelectedItem.Text = "Problem" Then
                Criteria = Criteria + " And StartDate < '" + DateText + "'"
            ElseIf EAModule.SelectedItem.Text = "Change" Then
                Criteria = Criteria + " And CreateDate < '" + DateText + "'"
            End If
        End If

        ' If the OrderBy has been populated the Order by criteria
        If OrderBy.SelectedItem.Text <> "" Then
            If Len(Criteria) < 1 Then
                Criteria = " Order By " + OrderBy.SelectedItem.Text + " " + OrderByOrder.SelectedItem.Text
            Else
                Criteria = Criteria + " Order By " + OrderBy.SelectedItem.Text + " " + OrderByOrder.SelectedItem.Text
            End If
        End If

        ' Build the Column Criteria
        RC1 = ""
        ' All ten fields are emitted as C1 to C10, with blanks as empty string literals, so the
        ' chart template always receives the same set of columns.
        If Trim(Column1.SelectedItem.Text) <> "" Then
            RC1 = Column1.SelectedItem.Text + " as C1, "
        Else
            RC1 = "'' as C1, "
        End If
        If Trim(Column2.SelectedItem.Text) <> "" Then
            RC1 = RC1 + Column2.SelectedItem.Text + " as C2, "
        Else
            RC1 = RC1 + "'' as C2, "
        End If
        If Trim(Column3.SelectedItem.Text) <> "" Then
            RC1 = RC1 + Column3.SelectedItem.Text + " as C3, "
        Else
            RC1 = RC1 + "'' as C3, "
        End If
        If Trim(Column4.SelectedItem.Text) <> "" Then
            RC1 = RC1 + Column4.SelectedItem.Text + " as C4, "
        Else
            RC1 = RC1 + "'' as C4, "
        End If
        If Trim(Column5.SelectedItem.Text) <> "" Then
            RC1 = RC1 + Column5.SelectedItem.Text + " as C5, "
        Else
            RC1 = RC1 + "'' as C5, "
        End If
        If Trim(Column6.SelectedItem.Text) <> "" Then
            RC1 = RC1 + Column6.SelectedItem.Text + " as C6, "
        Else
            RC1 = RC1 + "'' as C6, "
        End If
        If Trim(Column7.SelectedItem.Text) <> "" Then
            RC1 = RC1 + Column7.SelectedItem.Text + " as C7, "
        Else
            RC1 = RC1 + "'' as C7, "
        End If
        If Trim(Column8.SelectedItem.Text) <> "" Then
            RC1 = RC1 + Column8.SelectedItem.Text + " as C8, "
        Else
            RC1 = RC1 + "'' as C8, "
        End If
        If Trim(Column9.SelectedItem.Text) <> "" Then
            RC1 = RC1 + Column9.SelectedItem.Text + " as C9, "
        Else
            RC1 = RC1 + "'' as C9, "
        End If
        If Trim(Column10.SelectedItem.Text) <> "" Then
            RC1 = RC1 + Column10.SelectedItem.Text + " as C10 "
        Else
            RC1 = RC1 + "'' as C10 "
        End If
        ReportViewer1.Reset()


        ReportViewer1.LocalReport.DataSources.Clear()

        ' Populate the Report Row Information
        oBizADD = CreateObject("BizClass.NET")
        ' Only DataSet1_BizReportData is bound here. No header source is added for the chart.
        SDataSet = oBizADD.EASelect("Select Top " + MaxRecords.SelectedItem.Text + " " + RC1 + " from " + EAModule.SelectedItem.Text + " " + Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ReportViewer1.LocalReport.DataSources.Add(New ReportDataSource("DataSet1_BizReportData", (SDataSet.Tables(0))))
        SDataSet.Dispose()
        oBizADD = Nothing


        ' The chart template takes the place of Report1.rdlc. Reset above has already cleared the
        ' previous definition.
        ReportViewer1.LocalReport.DisplayName = ".Biz Report"

        ' Set the Path to the RDLC template in the physical location
        ReportViewer1.LocalReport.ReportPath = "IncidentChart.rdlc"

        ' Refresh makes the viewer render the chart with the newly bound rows.
        ReportViewer1.LocalReport.Refresh()

        ReportViewer1.Visible = True

Err_Handler:
    End Sub

    ''' <summary>
    ''' Ends the session, discarding all session values such as LoginID and LoginType, and then
    ''' sends the browser to Login.aspx.
    ''' </summary>
    Protected Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click
        On Error GoTo Err_Handler
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' Redirect User to .Biz Logout Page
        Session.Abandon()
        ' Session.Abandon runs before the redirect, so the login page is reached without the old
        ' session's values.
        Response.Redirect("Login.aspx")
Err_Handler:
    End Sub

End Class
