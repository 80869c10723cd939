' Drives a page that shows one agent's SLA compliance data in a grid, after checking that the
' agent's session is still logged in. Page_Load sets up the filter drop-downs and rebinds the
' grid. BindData builds the grid's columns and rows for one of three views: the agent's
' SLAStatistic rows, SLA metrics, or a violations view that rebuilds SLAStatistic from open
' measurements before showing it. Session values carry state between requests: the login identity,
' the view type and the current grid page. PrintReport_Click exports a Crystal Reports file
' matching the current view and streams it to the browser.
Imports System.IO

Partial Public Class SoftwareCompliance
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request. It sends away users who should not see the page, applies the session
    ''' locale, fills each empty drop-down once, and rebinds the grid if a view type is already
    ''' stored in session.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim MyRecordset As New ADODB.Recordset
        Dim Biz As Object

        ' When Tracing is anything other than "False", errors jump to the label at the end and the
        ' method quietly exits. When it is "False", no handler is set and errors propagate.
        If Session("Tracing") = "False" Then
        Else
            On Error GoTo err_Renamed
        End If

        'Check to see if user is logged in.

        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            ' Contact logins, LDAP or not, are sent to their own console page.
            Response.Redirect(Session("ConsolePage"))
        End If

        If Not IsNothing(Session("LCID")) Then
            ' A stored LCID of 0 is skipped, so the session keeps its current locale in that case.
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ' A session that never logged in has no LoggedIn value and goes straight to the login
        ' page.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx")
        End If

        ' LDAP-Agent logins are exempt from the StillLoggedIn check. All other logins are
        ' redirected when it returns False, which includes when its own error handler swallows a
        ' failure.
        If StillLoggedIn() = False And Session("LoginType") <> "LDAP-Agent" Then
            Response.Redirect("Login.aspx")
        End If

        ''''''''''''''''''''''''''''''''''''''
        'Build EAModule DropDownList Menu
        ''''''''''''''''''''''''''''''''''''''

        If EAModule.Items.Count < 1 Then
            ' The blank first entry lets the list show no selection.
            EAModule.Items.Add(" ")
            Biz = CreateObject("EasyAccess.biz")
            ' The arguments read as table, column list, filter, row cap (100), sort order, then
            ' the caller's login type, login ID and session ID. Every EAGet call below has the
            ' same shape.
            MyRecordset = Biz.EAGet("EAModule", "EAModule", "Status = 'Licensed'", 100, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' MoveFirst is only attempted when rows exist. An empty result skips both the move and
            ' the loop.
            If Not MyRecordset.EOF Then
                MyRecordset.MoveFirst()
            End If
            Do While Not MyRecordset.EOF
                Me.EAModule.Items.Add(MyRecordset.Fields("EAModule").Value)
                MyRecordset.MoveNext()
            Loop
            MyRecordset.Close()
            ' The business object is created again wherever it is needed, and each use ends by
            ' releasing it here.
            Biz = Nothing
        End If

        ''''''''''''''''''''''''''''''''''''''
        'Build Status DropDownList Menu
        ''''''''''''''''''''''''''''''''''''''

        If Status.Items.Count < 1 Then
            ' The options are fixed text. "Violation" and "Within" match the status values
            ' BindData writes into SLAStatistic.
            Status.Items.Add(" ")
            Status.Items.Add("Violation")
            Status.Items.Add("Within")
            Status.SelectedIndex = 0
        End If

        ''''''''''''''''''''''''''''''''''''''
        'Build SLA DropDownList Menu
        ''''''''''''''''''''''''''''''''''''''

        If SLA.Items.Count < 1 Then
            SLA.Items.Add(" ")
            Biz = CreateObject("EasyAccess.biz")
            ' SLA names come from a separate short-list call rather than EAGet. Each row's SLAName
            ' becomes one list item.
            MyRecordset = Biz.getSLAShortList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not MyRecordset.EOF Then
                MyRecordset.MoveFirst()
            End If
            Do While Not MyRecordset.EOF
                Me.SLA.Items.Add(MyRecordset.Fields("SLAName").Value)
                MyRecordset.MoveNext()
            Loop
            MyRecordset.Close()
            Biz = Nothing
        End If

        ' Redisplay data grid.
        If Not IsNothing(Session("SoftwareComplianceDatagridType")) Then
            ' BindData reads the stored view type itself. Afterwards the stored page index, if
            ' any, is copied onto the grid.
            BindData()
            If Not IsNothing(Session("SoftwareComplianceDatagridPage")) Then
                Me.DataGrid1.CurrentPageIndex = Session("SoftwareComplianceDatagridPage")
            End If
        End If

        Exit Sub

err_Renamed:

        Exit Sub

    End Sub

    ''' <summary>
    ''' Stores the new page index in session so later loads and binds land on the same page. The
    ''' grid is then rebound so the new page is shown.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("SoftwareComplianceDatagridPage")
        Session.Add("SoftwareComplianceDatagridPage", DataGrid1.CurrentPageIndex)
        BindData()
        Exit Sub

    End Sub

    ''' <summary>
    ''' Handles grid commands. It acts only on "EAModuleID_Click", the ID button column in the
    ''' entries and violations views. Other command names, such as the statistics view's
    ''' "SLANameID_Click", do nothing here.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        Dim KeyValue As String

        If e.CommandName = "EAModuleID_Click" Then
            ' DataKeys is indexed by row position on the current page. The key is whatever
            ' DataKeyField BindData set, which is EAModuleID in the views that emit this command.
            KeyValue = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedSLAID")
            ' The row's position on the page, not its key, is kept under HighlightedSLAID.
            Session.Add("HighlightedSLAID", e.Item.ItemIndex)
            Session.Remove("RecordLockIncidentIDTryAndGetLock")
            ' The module ID is passed to the Incident page through session, under the lock-attempt
            ' key.
            Session.Add("RecordLockIncidentIDTryAndGetLock", KeyValue)
            Response.Redirect("Incident.aspx")
        End If


    End Sub

    ''' <summary>
    ''' Rebuilds the grid for the view named in Session("SoftwareComplianceDatagridType"): "Entries"
    ''' or "OutstandingEntries", "Statistics", or "Violations". Any other value, or none, leaves the
    ''' grid untouched. Each view clears and re-adds its columns, so the column set always matches
    ''' the last bind. Each view also updates the page and count labels the same way.
    ''' </summary>
    Public Sub BindData()

        If Session("Tracing") = "False" Then
        Else
            On Error GoTo err_Renamed
        End If


        Dim MyRecordset As New ADODB.Recordset
        Dim Biz As Object
        Dim TotalRecords
        Dim ResultsAdapter As System.Data.OleDb.OleDbDataAdapter
        Dim ResultsDataSet As System.Data.DataSet
        Dim column1 As System.Web.UI.WebControls.BoundColumn
        Dim column As System.Web.UI.WebControls.BoundColumn
        Dim Column2 As System.Web.UI.WebControls.BoundColumn
        Dim Column3 As System.Web.UI.WebControls.BoundColumn
        Dim Column6 As System.Web.UI.WebControls.ButtonColumn
        Dim Column7 As System.Web.UI.WebControls.BoundColumn
        Dim column8 As System.Web.UI.WebControls.BoundColumn
        Dim column9 As System.Web.UI.WebControls.BoundColumn
        Dim column10 As System.Web.UI.WebControls.BoundColumn
        Dim column11 As System.Web.UI.WebControls.BoundColumn
        Dim PageLowLimit As Integer
        Dim PageHighLimit As Integer
        Dim Column12 As System.Web.UI.WebControls.BoundColumn
        Dim Column13 As System.Web.UI.WebControls.BoundColumn
        Dim Column14 As System.Web.UI.WebControls.ButtonColumn
        Dim Column15 As System.Web.UI.WebControls.BoundColumn
        Dim column18 As System.Web.UI.WebControls.BoundColumn
        Dim column19 As System.Web.UI.WebControls.BoundColumn
        Dim Column21 As System.Web.UI.WebControls.BoundColumn
        Dim Column22 As System.Web.UI.WebControls.BoundColumn
        Dim Test As Object
        Dim Select1 As String
        Dim SLAEndDateEnd As String
        Dim SLAEndDateStart As String
        Dim SLAStartDateEnd As String
        Dim SLAStartDateStart As String
        Dim SLAMetricName As String
        Dim SLAMetricStart As Date
        Dim SLASLAEndDate As String
        Dim SLAMetricEnd As Date
        Dim SLASLAStartDate As String
        Dim SLAMetricTotalMinutes As Decimal
        Dim SLAMetricAfterHoursMinutes As Decimal
        Dim Select2 As String
        Dim SLAEAModuleID As String
        Dim SLAMeasurementType As String
        Dim PageLowLimit2 As Integer
        Dim PageHighLimit2 As Integer

        ' Navigate to a previously retrieved page.
        If Session("SoftwareComplianceDatagridType") = "Entries" Or Session("SoftwareComplianceDatagridType") = "OutstandingEntries" Then

            ' Entries and OutstandingEntries share this branch. They differ only in whether the
            ' end-date column is added below.
            Biz = CreateObject("EasyAccess.biz")
            ' Single quotes in the login ID are doubled so the value stays inside the quoted
            ' filter literal. The 99999 cap lets the grid page through the full result.
            MyRecordset = Biz.EAGet("SLAStatistic", "*", "AgentID = '" + Replace(Session("LoginID"), "'", "''") + "'", 99999, "SLAName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The total comes from the recordset itself and is later shown as the "of N" figure in
            ' the count label.
            TotalRecords = MyRecordset.RecordCount
            ResultsAdapter = New System.Data.OleDb.OleDbDataAdapter
            ResultsDataSet = New System.Data.DataSet()
            ' Fill copies the ADO rows into a new DataTable named "Results". That table is the
            ' only one in the DataSet, so later code reads it as Tables(0).
            ResultsAdapter.Fill(ResultsDataSet, MyRecordset, "Results")
            ' Create the columns.
            Me.DataGrid1.Columns.Clear()
            ' DataGrid1_Click reads this key field to get the module ID of the clicked row.
            Me.DataGrid1.DataKeyField = "EAModuleID"
            column = New System.Web.UI.WebControls.BoundColumn
            column.HeaderText = "Module"
            column.DataField = "EAModule"
            DataGrid1.Columns.Add(column)

            Column14 = New System.Web.UI.WebControls.ButtonColumn
            Column14.HeaderText = "ID"
            Column14.DataTextField = "EAModuleID"
            ' The command name must match the string DataGrid1_Click tests for, or clicks are
            ' ignored.
            Column14.CommandName = "EAModuleID_Click"
            Column14.ItemStyle.ForeColor = System.Drawing.Color.Blue
            DataGrid1.Columns.Add(Column14)

            column1 = New System.Web.UI.WebControls.BoundColumn
            column1.HeaderText = "SLA Name"
            column1.DataField = "SLAName"
            DataGrid1.Columns.Add(column1)

            column11 = New System.Web.UI.WebControls.BoundColumn
            column11.HeaderText = "SLA Start Date"
            column11.DataField = "SLAStartDate"
            DataGrid1.Columns.Add(column11)

            ' Only the "Entries" view shows the end date. "OutstandingEntries" omits the column.
            If Session("SoftwareComplianceDatagridType") = "Entries" Then
                column10 = New System.Web.UI.WebControls.BoundColumn
                column10.HeaderText = "SLA End Date"
                column10.DataField = "SLAEndDate"
                DataGrid1.Columns.Add(column10)
            End If

            column9 = New System.Web.UI.WebControls.BoundColumn
            column9.HeaderText = "Measurement"
            column9.DataField = "SLAMeasurement"
            DataGrid1.Columns.Add(column9)

            column8 = New System.Web.UI.WebControls.BoundColumn
            column8.HeaderText = "SLA Duration"
            column8.DataField = "SLADuration"
            DataGrid1.Columns.Add(column8)

            Column2 = New System.Web.UI.WebControls.BoundColumn
            Column2.HeaderText = "Status"
            Column2.DataField = "Status"
            DataGrid1.Columns.Add(Column2)

            Me.DataGrid1.DataSource = ResultsDataSet.Tables(0)
            Me.DataGrid1.DataBind()

            ' With no rows on the current page, the grid and page label are hidden and the count
            ' text is blanked.
            If DataGrid1.Items.Count = 0 Then
                PageLabel1.Visible = False
                DataGrid1.Visible = False
                NumFoundLabel.Text = ""
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            Else
                ' CurrentPageIndex is zero-based, so 1 is added for display.
                PageLabel1.Text = "Viewing Page " & Me.DataGrid1.CurrentPageIndex + 1 & " of " & Me.DataGrid1.PageCount
                PageLabel1.Visible = True
                PageLabel1.ForeColor = System.Drawing.Color.White
                DataGrid1.Visible = True
                ' The range assumes ten rows per page. For page index 2 with 7 rows shown, the low
                ' limit is 3*10-9 = 21 and the high limit is 21+7-1 = 27, giving "Displaying 21-27
                ' of N".
                PageLowLimit = ((DataGrid1.CurrentPageIndex + 1) * 10) - 9
                PageHighLimit = PageLowLimit + DataGrid1.Items.Count - 1
                NumFoundLabel.Text = "Displaying " & PageLowLimit & "-" & PageHighLimit & " of " & TotalRecords & " SLA Entries Found"
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If

            ResultsAdapter.Dispose()

        End If

        ' The metrics view lists one row per SLA with its count, violations and percentage, all
        ' read from SLAMetric for this agent.
        If Session("SoftwareComplianceDatagridType") = "Statistics" Then

            Biz = CreateObject("EasyAccess.biz")
            MyRecordset = Biz.EAGet("SLAMetric", "*", "AgentID = '" + Replace(Session("LoginID"), "'", "''") + "'", 99999, "SLAName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            TotalRecords = MyRecordset.RecordCount
            ResultsAdapter = New System.Data.OleDb.OleDbDataAdapter
            ResultsDataSet = New System.Data.DataSet()
            ResultsAdapter.Fill(ResultsDataSet, MyRecordset, "Results")
            ' Create the columns.
            Me.DataGrid1.Columns.Clear()
            ' The key becomes the SLA name. The name column's command, "SLANameID_Click", is not
            ' acted on by DataGrid1_Click.
            Me.DataGrid1.DataKeyField = "SLAName"
            Column6 = New System.Web.UI.WebControls.ButtonColumn
            Column6.HeaderText = "SLA Name"
            Column6.DataTextField = "SLAName"
            Column6.CommandName = "SLANameID_Click"
            Column6.ItemStyle.ForeColor = System.Drawing.Color.Blue
            DataGrid1.Columns.Add(Column6)

            column19 = New System.Web.UI.WebControls.BoundColumn
            column19.HeaderText = "Total SLA Count"
            column19.DataField = "TotalSLACount"
            DataGrid1.Columns.Add(column19)

            Column7 = New System.Web.UI.WebControls.BoundColumn
            Column7.HeaderText = "Total SLA Violations"
            Column7.DataField = "TotalSLAViolations"
            DataGrid1.Columns.Add(Column7)

            column18 = New System.Web.UI.WebControls.BoundColumn
            column18.HeaderText = "SLA Percentage"
            column18.DataField = "SLAPercentage"
            DataGrid1.Columns.Add(column18)

            Me.DataGrid1.DataSource = ResultsDataSet.Tables(0)
            Me.DataGrid1.DataBind()

            If DataGrid1.Items.Count = 0 Then
                PageLabel1.Visible = False
                DataGrid1.Visible = False
                NumFoundLabel.Text = ""
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            Else
                PageLabel1.Text = "Viewing Page " & Me.DataGrid1.CurrentPageIndex + 1 & " of " & Me.DataGrid1.PageCount
                PageLabel1.Visible = True
                PageLabel1.ForeColor = System.Drawing.Color.White
                DataGrid1.Visible = True
                ' Same ten-per-page arithmetic as the entries view, but the label wording says
                ' SLAs rather than entries.
                PageLowLimit2 = ((DataGrid1.CurrentPageIndex + 1) * 10) - 9
                PageHighLimit2 = PageLowLimit2 + DataGrid1.Items.Count - 1
                NumFoundLabel.Text = "Displaying " & PageLowLimit2 & "-" & PageHighLimit2 & " of " & TotalRecords & " SLA's Found"
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If

            ResultsAdapter.Dispose()

        End If

        Biz = Nothing

        ' Recomputes the agent's SLAStatistic rows from open measurements, then reloads and shows
        ' them. The agent's existing SLAStatistic rows are deleted just before the query, so
        ' afterwards the table holds only the violations written in the loop.
        If Session("SoftwareComplianceDatagridType") = "Violations" Then

            'SLAViolation

            Biz = CreateObject("EasyAccess.biz")

            ' Joins each measurement to its SLA by name and keeps only measurements without an end
            ' date, that is, ones still running.
            Select2 = "SLAMeasurement.SLAEndDate is Null and SLA.SLAName = SLAMeasurement.SLAName"

            'Delete current SLAViolation records first

            Test = Biz.EADelete("SLAStatistic", "AgentID = '" + Replace(Session("LoginID"), "'", "''") + "'", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' SLA.SLAMeasurement is aliased to SLASLAMeasurement so it does not clash with the
            ' measurement's own SLAMeasurement column. The first is the allowed minutes and the
            ' second the measured minutes.
            MyRecordset = Biz.EAGet("SLA, SLAMeasurement", "SLAMeasurement.SLAName, SLAMeasurement.SLAStartDate, SLAMeasurement.SLAEndDate, SLAMeasurement.SLAMeasurement, SLA.SLAMeasurement as SLASLAMeasurement, SLAMeasurement.EAModuleID, SLA.Enabled ", Select2, 100000, "SLAMeasurement.SLAName Asc, SLAMeasurement.EAModuleID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' With no open measurements, a client-side message box is written and the method
            ' returns before any rebinding. The earlier delete has already run by this point.
            If MyRecordset.EOF Then
                Response.Write("<script language=""vbscript"">MsgBox(""Currently no SLA Violations. "")</script>")
                MyRecordset.Close()
                Exit Sub
            End If

            Do While Not MyRecordset.EOF

                If Not IsDBNull(MyRecordset.Fields("SLAName").Value) Then
                    ' The name is quote-escaped here because it goes straight into the insert's
                    ' quoted literal. A null name becomes a single space.
                    SLAMetricName = Replace(MyRecordset.Fields("SLAName").Value, "'", "''")
                Else
                    SLAMetricName = " "
                End If

                If Not IsDBNull(MyRecordset.Fields("SLAStartDate").Value) Then
                    SLASLAStartDate = MyRecordset.Fields("SLAStartDate").Value
                    ' The date is rebuilt as year-month-day hour:minute:second from its parts,
                    ' without zero padding. The same text is used as the insert value and, through
                    ' CDate, as the start passed to CalculateOutage.
                    SLAStartDateStart = Year(SLASLAStartDate) & "-" & Month(SLASLAStartDate) & "-" & Microsoft.VisualBasic.DateAndTime.Day(SLASLAStartDate) & " " & Hour(SLASLAStartDate) & ":" & Minute(SLASLAStartDate) & ":" & Second(SLASLAStartDate)
                    SLAMetricStart = CDate(Year(SLASLAStartDate) & "-" & Month(SLASLAStartDate) & "-" & Microsoft.VisualBasic.DateAndTime.Day(SLASLAStartDate) & " " & Hour(SLASLAStartDate) & ":" & Minute(SLASLAStartDate) & ":" & Second(SLASLAStartDate))
                    SLAStartDateEnd = Year(SLASLAStartDate) & "-" & Month(SLASLAStartDate) & "-" & Microsoft.VisualBasic.DateAndTime.Day(SLASLAStartDate) & " " & Hour(SLASLAStartDate) & ":" & Minute(SLASLAStartDate) & ":" & Second(SLASLAStartDate)
                Else
                    SLAStartDateStart = " "
                    ' A null start leaves SLAMetricStart at the Date type's minimum value, which
                    ' is then passed on to CalculateOutage.
                    SLAMetricStart = Nothing
                    SLAStartDateEnd = " "
                End If

                ' The query only returns rows whose end date is null, so the Else branch is the
                ' one normally taken.
                If Not IsDBNull(MyRecordset.Fields("SLAEndDate").Value) Then
                    SLASLAEndDate = MyRecordset.Fields("SLAEndDate").Value
                    SLAEndDateStart = Year(SLASLAEndDate) & "-" & Month(SLASLAEndDate) & "-" & Microsoft.VisualBasic.DateAndTime.Day(SLASLAEndDate) & " " & Hour(SLASLAEndDate) & ":" & Minute(SLASLAEndDate) & ":" & Second(SLASLAEndDate)
                    SLAMetricEnd = CDate(Year(SLASLAEndDate) & "-" & Month(SLASLAEndDate) & "-" & Microsoft.VisualBasic.DateAndTime.Day(SLASLAEndDate) & " " & Hour(SLASLAEndDate) & ":" & Minute(SLASLAEndDate) & ":" & Second(SLASLAEndDate))
                    SLAEndDateEnd = Year(SLASLAEndDate) & "-" & Month(SLASLAEndDate) & "-" & Microsoft.VisualBasic.DateAndTime.Day(SLASLAEndDate) & " " & Hour(SLASLAEndDate) & ":" & Minute(SLASLAEndDate) & ":" & Second(SLASLAEndDate)
                Else
                    ' An open measurement is measured up to the current server time. That time is
                    ' both written to the insert and used as the outage end.
                    SLASLAEndDate = DateAndTime.Now
                    SLAEndDateStart = Year(SLASLAEndDate) & "-" & Month(SLASLAEndDate) & "-" & Microsoft.VisualBasic.DateAndTime.Day(SLASLAEndDate) & " " & Hour(SLASLAEndDate) & ":" & Minute(SLASLAEndDate) & ":" & Second(SLASLAEndDate)
                    SLAMetricEnd = CDate(Year(SLASLAEndDate) & "-" & Month(SLASLAEndDate) & "-" & Microsoft.VisualBasic.DateAndTime.Day(SLASLAEndDate) & " " & Hour(SLASLAEndDate) & ":" & Minute(SLASLAEndDate) & ":" & Second(SLASLAEndDate))
                    SLAEndDateEnd = Year(SLASLAEndDate) & "-" & Month(SLASLAEndDate) & "-" & Microsoft.VisualBasic.DateAndTime.Day(SLASLAEndDate) & " " & Hour(SLASLAEndDate) & ":" & Minute(SLASLAEndDate) & ":" & Second(SLASLAEndDate)
                End If

                If Not (IsDBNull(MyRecordset.Fields("SLASLAMeasurement").Value)) Then
                    ' These are the allowed minutes from the SLA row. A null gives 0, so any
                    ' measured value of 0 or more is classed as a violation.
                    SLAMetricTotalMinutes = CDec(Replace(MyRecordset.Fields("SLASLAMeasurement").Value, "'", "''"))
                Else
                    SLAMetricTotalMinutes = 0

                End If

                If Not (IsDBNull(MyRecordset.Fields("SLAMeasurement").Value)) Then
                    ' A stored measurement is used as is. Otherwise the business object computes
                    ' the outage minutes between start and end for this SLA name.
                    SLAMetricAfterHoursMinutes = CDec(Replace(MyRecordset.Fields("SLAMeasurement").Value, "'", "''"))
                Else
                    SLAMetricAfterHoursMinutes = Biz.CalculateOutage(SLAMetricStart, SLAMetricEnd, SLAMetricName)
                End If

                If Not (IsDBNull(MyRecordset.Fields("EAModuleID").Value)) Then
                    SLAEAModuleID = MyRecordset.Fields("EAModuleID").Value
                Else
                    ' A null module ID is stored as a single space rather than left empty.
                    SLAEAModuleID = " "
                End If

                ' Only a measured value strictly below the allowed one counts as within. With 60
                ' allowed, 59.5 measured is "Within", while 60 or 75 is "Violation".
                If SLAMetricAfterHoursMinutes < SLAMetricTotalMinutes Then
                    SLAMeasurementType = "Within"
                Else
                    SLAMeasurementType = "Violation"
                End If


                ' The insert names no columns, so the values must stay in the table's column
                ' order: name, start, end, allowed minutes, measured minutes, module ID, the fixed
                ' type 'Incident', status and agent ID. Both Decimal values become text through
                ' the invariant culture, so their decimal separator is always a period.
                Select1 = "Insert Into SLAStatistic values('"
                Select1 = Select1 & SLAMetricName & "','"
                Select1 = Select1 & SLAStartDateStart & "','"
                ' For open measurements this end value is the current time captured above, not a
                ' stored end date.
                Select1 = Select1 & SLAEndDateStart & "',"
                Select1 = Select1 & SLAMetricTotalMinutes.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
                Select1 = Select1 & SLAMetricAfterHoursMinutes.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",'"
                ' The module ID is escaped here, at insert time, rather than when it was read.
                Select1 = Select1 & Replace(SLAEAModuleID, "'", "''") & "', 'Incident', '"
                Select1 = Select1 & SLAMeasurementType & "', '"
                Select1 = Select1 & Replace(Session("LoginID"), "'", "''") & "')"

                ' The insert text is built for every row, but only violations are written. Rows
                ' classed as within leave no SLAStatistic record.
                If SLAMeasurementType = "Violation" Then
                    Test = Biz.EASQL(Select1, Session("LoginType"), Session("LoginID"), Session.SessionID)
                End If

                MyRecordset.MoveNext()

            Loop

            MyRecordset.Close()

            Biz = Nothing
            Biz = CreateObject("EasyAccess.biz")

            ' The freshly written rows are read back sorted by start date, so the grid lists
            ' violations in chronological order.
            MyRecordset = Biz.EAGet("SLAStatistic", "*", "AgentID = '" + Replace(Session("LoginID"), "'", "''") + "'", 99999, "SLAStartDate Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            TotalRecords = MyRecordset.RecordCount
            ResultsAdapter = New System.Data.OleDb.OleDbDataAdapter
            ResultsDataSet = New System.Data.DataSet()
            ResultsAdapter.Fill(ResultsDataSet, MyRecordset, "Results")
            ' Create the columns.
            Me.DataGrid1.Columns.Clear()
            ' Uses the same key and button column as the entries view, so clicks open the incident
            ' for that module ID.
            Me.DataGrid1.DataKeyField = "EAModuleID"
            Column12 = New System.Web.UI.WebControls.BoundColumn
            Column12.HeaderText = "Module"
            Column12.DataField = "EAModule"
            DataGrid1.Columns.Add(Column12)

            Column14 = New System.Web.UI.WebControls.ButtonColumn
            Column14.HeaderText = "ID"
            Column14.DataTextField = "EAModuleID"
            Column14.CommandName = "EAModuleID_Click"
            Column14.ItemStyle.ForeColor = System.Drawing.Color.Blue
            DataGrid1.Columns.Add(Column14)

            Column13 = New System.Web.UI.WebControls.BoundColumn
            Column13.HeaderText = "SLA Name"
            Column13.DataField = "SLAName"
            DataGrid1.Columns.Add(Column13)

            Column3 = New System.Web.UI.WebControls.BoundColumn
            Column3.HeaderText = "SLA Start Date"
            Column3.DataField = "SLAStartDate"
            DataGrid1.Columns.Add(Column3)

            Column21 = New System.Web.UI.WebControls.BoundColumn
            Column21.HeaderText = "Measurement"
            Column21.DataField = "SLAMeasurement"
            DataGrid1.Columns.Add(Column21)

            Column15 = New System.Web.UI.WebControls.BoundColumn
            Column15.HeaderText = "Duration"
            Column15.DataField = "SLADuration"
            DataGrid1.Columns.Add(Column15)

            Column22 = New System.Web.UI.WebControls.BoundColumn
            Column22.HeaderText = "Status"
            Column22.DataField = "Status"
            DataGrid1.Columns.Add(Column22)

            If Not IsNothing(Session("SoftwareComplianceDatagridPage")) Then
                ' Only this view restores the stored page before binding, so binding happens on
                ' the remembered page.
                DataGrid1.CurrentPageIndex = Session("SoftwareComplianceDatagridPage")
            End If
            ' A stored page index past the last page moves the grid to the last page that has rows.
            If DataGrid1.CurrentPageIndex * DataGrid1.PageSize >= CInt(ResultsDataSet.Tables(0).Rows.Count) Then
                ' With 23 rows, a page size of 10 and a stored index of 5, 50 >= 23, so the index
                ' becomes (23-1)\10 = 2. With 0 rows, (0-1)\10 truncates to 0, and Max keeps it at
                ' 0.
                DataGrid1.CurrentPageIndex = Math.Max(0, (CInt(ResultsDataSet.Tables(0).Rows.Count) - 1) \ DataGrid1.PageSize)
            End If
            Me.DataGrid1.DataSource = ResultsDataSet.Tables(0)
            Me.DataGrid1.DataBind()

            If DataGrid1.Items.Count = 0 Then
                PageLabel1.Visible = False
                DataGrid1.Visible = False
                NumFoundLabel.Text = ""
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            Else
                PageLabel1.Text = "Viewing Page " & Me.DataGrid1.CurrentPageIndex + 1 & " of " & Me.DataGrid1.PageCount
                PageLabel1.Visible = True
                PageLabel1.ForeColor = System.Drawing.Color.White
                DataGrid1.Visible = True
                ' Same ten-per-page range arithmetic as the entries view. For example, the first
                ' page with 4 rows reads 1-4.
                PageLowLimit = ((DataGrid1.CurrentPageIndex + 1) * 10) - 9
                PageHighLimit = PageLowLimit + DataGrid1.Items.Count - 1
                NumFoundLabel.Text = "Displaying " & PageLowLimit & "-" & PageHighLimit & " of " & TotalRecords & " SLA Entries Found"
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If

            ResultsAdapter.Dispose()

        End If

        Biz = Nothing

        Exit Sub

err_Renamed:

        Exit Sub

    End Sub

    ''' <summary>
    ''' Asks the business object whether a module entry passes a criteria string, using the caller's
    ''' session identity. When the error handler is set and the call fails, the result is the
    ''' Boolean default, False.
    ''' </summary>
    Public Function CheckCriteria(ByVal EAModule As String, ByVal Criteria As String) As Boolean

        If Session("Tracing") = "False" Then
        Else
            On Error GoTo err_Renamed
        End If

        Dim Test1 As Boolean
        Dim Biz As Object

        'See if Entry passes enhanced filter criteria
        Biz = CreateObject("EasyAccess.biz")
        Test1 = Biz.CheckCriteria(EAModule, Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckCriteria = Test1

        Biz = Nothing

        Exit Function

err_Renamed:

        Exit Function

    End Function

    ''' <summary>
    ''' Ends the whole session and returns to the login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
        Else
            On Error GoTo err_Renamed
        End If

        ' Abandon drops every session value, including the view type and page index this page
        ' stores.
        Session.Abandon()
        Response.Redirect("Login.aspx")

err_Renamed:

        Exit Sub

    End Sub

    ''' <summary>
    ''' Reports whether the current login ID is still marked as logged in. It checks the Agents
    ''' table first and falls back to LDAPLogin only when no agent row exists. If the error handler
    ''' is set and something fails, the function returns False.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then
        Else
            On Error GoTo err_Renamed
        End If

        Dim Test As String
        Dim MyRecordset As New ADODB.Recordset
        Dim Biz As Object


        ' The login ID is quote-escaped once and reused in both filters.
        Test = Replace(Session("LoginID"), "'", "''")

        Biz = CreateObject("EasyAccess.biz")
        ' The row cap of 1 is enough because only the Status of the matching agent row is read.
        MyRecordset = Biz.EAGet("Agents", "Status", "AgentID ='" & Test & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If MyRecordset.EOF Then
            StillLoggedIn = False
            MyRecordset.Close()
            Biz = Nothing

            Biz = CreateObject("EasyAccess.biz")
            ' LDAP logins have no agent row, so their status is looked up by LDAP login ID
            ' instead.
            MyRecordset = Biz.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & Test & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyRecordset.EOF Then
                StillLoggedIn = False
            Else
                ' Here a null status counts as logged in, because only an explicit "Logged Out"
                ' returns False. The agent branch below treats null the opposite way.
                If Not IsDBNull(MyRecordset.Fields("Status").Value) AndAlso MyRecordset.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
            MyRecordset.Close()
            Biz = Nothing

        Else
            MyRecordset.MoveFirst()
            ' For agents, a null status counts as logged out.
            If IsDBNull(MyRecordset.Fields("Status").Value) Then
                StillLoggedIn = False
            ElseIf MyRecordset.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
            MyRecordset.Close()
            Biz = Nothing
        End If


        Exit Function

err_Renamed:

        Exit Function
    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        ' Plain navigation with no session changes and no error handler.
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
        Else
            On Error GoTo err_Renamed
        End If

        ' The label sits right after the redirect, so both the normal path and a trapped error end
        ' the method here.
        Response.Redirect("ChangePassword.aspx")
err_Renamed:
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        ' The flag tells Search.aspx which preset to apply. LinkButton1 sets a different flag for
        ' the same page.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        ' The flag asks Incident.aspx to open a new incident rather than a locked existing one.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub SiteFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteFeedback.Click
        Response.Redirect("Feedback.aspx")
    End Sub

    Private Sub FrequentlyAsked_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrequentlyAsked.Click
        Response.Redirect("FrequentlyAsked.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' Returns to whichever console page the login stored in session.
        Response.Redirect(Session("ConsolePage"))
    End Sub

#Region "Export To Application"

    ''' <summary>
    ''' Exports a Crystal Reports file for the current view in the format chosen in
    ''' ExportToApplication, then writes it to the response as a download. The report is loaded from
    ''' disk and pointed at the reporting database from session settings. It is filtered by agent
    ''' through the ReportAgentID parameter, exported to a uniquely named temp file, streamed, and
    ''' the file is deleted.
    ''' </summary>
    Private Sub PrintReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintReport.Click
        If Session("Tracing") = "False" Then
        Else
            On Error GoTo err_Renamed
        End If

        ' Crystal Reports
        Dim ReportsDirectory As String
        Dim pfServerName As CrystalDecisions.Shared.ParameterField
        Dim pfV As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim pfs As CrystalDecisions.Shared.ParameterFields = New CrystalDecisions.Shared.ParameterFields
        Dim ReportDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim crConnectionInfo As CrystalDecisions.Shared.ConnectionInfo
        Dim crTables As CrystalDecisions.CrystalReports.Engine.Tables
        Dim crTable As CrystalDecisions.CrystalReports.Engine.Table
        Dim crtableLogoninfos As CrystalDecisions.Shared.TableLogOnInfos
        Dim crtableLogoninfo As CrystalDecisions.Shared.TableLogOnInfo

        pfServerName = New CrystalDecisions.Shared.ParameterField()
        pfV = New CrystalDecisions.Shared.ParameterDiscreteValue()
        crtableLogoninfos = New CrystalDecisions.Shared.TableLogOnInfos()
        crtableLogoninfo = New CrystalDecisions.Shared.TableLogOnInfo()
        crConnectionInfo = New CrystalDecisions.Shared.ConnectionInfo()
        ReportDocument = New CrystalDecisions.CrystalReports.Engine.ReportDocument()

        Dim ExportFileName As String

        ' In demo sessions, Word export is refused with a client-side message before any report
        ' work starts.
        If ExportToApplication.SelectedItem.Text = "Microsoft Word" And Session("Demo") = True Then
            Response.Write("<script language=""vbscript"">MsgBox(""Microsoft Word is not installed on this Web Server. Please view the report using Adobe Acrobat."")</script>")
            Exit Sub
        End If

        ' With no view type in session, the SLAStatistic report is used, the same as for the
        ' entries views.
        If Session("SoftwareComplianceDatagridType") = "Entries" Or Session("SoftwareComplianceDatagridType") = "OutstandingEntries" Or IsNothing(Session("SoftwareComplianceDatagridType")) Then
            Session.Remove("ReportFileName")
            Session.Add("ReportFileName", "SLAStatistic.rpt")
        End If

        If Session("SoftwareComplianceDatagridType") = "Violations" Then
            Session.Remove("ReportFileName")
            Session.Add("ReportFileName", "SLAViolations.rpt")
        End If

        If Session("SoftwareComplianceDatagridType") = "Statistics" Then
            Session.Remove("ReportFileName")
            Session.Add("ReportFileName", "SLAMetric.rpt")
        End If

        ' The configured folder is given a trailing backslash so the file name can be appended
        ' directly.
        If Right(Session("ReportsURL"), 1) <> "\" Then
            ReportsDirectory = Session("ReportsURL") & "\"
        Else
            ReportsDirectory = Session("ReportsURL")
        End If

        ' If the report is not in the configured folder, the app folder's subfolder named by
        ' Session("Version") is tried next.
        If Not File.Exists(ReportsDirectory & Session("ReportFileName")) Then
            ReportsDirectory = Server.MapPath(".") & "\" & Session("Version") & "\"
        End If

        ' If neither folder has the file, a message box is shown and nothing is exported.
        If Not File.Exists(ReportsDirectory & Session("ReportFileName")) Then
            Response.Write("<script language=""vbscript"">MsgBox(""The Report File could not be located. Please check your Report Configuration, or contact your EasyAccessHelpDesk Administrator."")</script>")
            Exit Sub
        End If

        ReportDocument.Load(ReportsDirectory & Session("ReportFileName"))

        'Set the database connection info
        crConnectionInfo.Password = Session("ReportDBLoginIDPassword")
        ' These four session values form the connection applied to every table in the report.
        crConnectionInfo.DatabaseName = Session("ReportDatabase")
        crConnectionInfo.ServerName = Session("ReportServerName")
        crConnectionInfo.UserID = Session("ReportDBLoginID")

        crTables = ReportDocument.Database.Tables

        'Apply connection info to every table in the report
        For Each crTable In crTables
            ' Each table's own logon info object is taken, its connection replaced and then
            ' applied back, so every table uses the session's database.
            crtableLogoninfo = crTable.LogOnInfo
            crtableLogoninfo.ConnectionInfo = crConnectionInfo
            crTable.ApplyLogOnInfo(crtableLogoninfo)
        Next

        ' based on the file extension, save in cache directory
        If ExportToApplication.SelectedItem.Text = "Adobe Acrobat (v5+)" Then

            ' The GUID's "N" format is 32 hex digits with no hyphens, so concurrent exports never
            ' share a temp file.
            ExportFileName = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".pdf"

        End If

        If ExportToApplication.SelectedItem.Text = "Microsoft Word" Then

            ExportFileName = Environ("Temp") & "\CrystalReportTempFile" & Guid.NewGuid().ToString("N") & ".doc"

        End If

        If ExportToApplication.SelectedItem.Text = "Microsoft Excel" Then

            ExportFileName = Environ("Temp") & "\CrystalReportExcelFile" & Guid.NewGuid().ToString("N") & ".xls"

        End If

        ' The report receives the login ID as ReportAgentID, which keeps the output to this agent.
        ReportDocument.SetParameterValue("ReportAgentID", Session("LoginID"))

        Dim CrDiskFileDestinationOptions As New _
          CrystalDecisions.Shared.DiskFileDestinationOptions()
        ' The export writes to the temp path chosen above. The file extension and the format set
        ' next both follow the same selected item text.
        CrDiskFileDestinationOptions.DiskFileName = ExportFileName
        Dim CrExportOptions As CrystalDecisions.Shared.ExportOptions
        CrExportOptions = ReportDocument.ExportOptions
        With CrExportOptions
            ' Set the destination type to Disk File
            .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
            ' Provide the export format.
            If ExportToApplication.SelectedItem.Text = "Adobe Acrobat (v5+)" Then
                .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
            End If
            If ExportToApplication.SelectedItem.Text = "Microsoft Word" Then
                .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows
            End If
            If ExportToApplication.SelectedItem.Text = "Microsoft Excel" Then
                .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.Excel
            End If
            ' Set the disk file options and export
            .DestinationOptions = CrDiskFileDestinationOptions
        End With
        ' The report is fully written to disk and released before any of it is sent, so the
        ' response only starts once the file exists.
        ReportDocument.Export()
        ReportDocument.Close()
        ReportDocument.Dispose()

        ' clear the buffer stream
        Response.ClearContent()
        ' Clearing content and headers drops the page's own HTML so only the exported file reaches
        ' the browser.
        Response.ClearHeaders()

        ' the HTTP content type to be delivered
        If ExportToApplication.SelectedItem.Text = "Adobe Acrobat (v5+)" Then
            Response.ContentType = "application/pdf"
        End If
        If ExportToApplication.SelectedItem.Text = "Microsoft Word" Then
            Response.ContentType = "application/msword"
        End If
        If ExportToApplication.SelectedItem.Text = "Microsoft Excel" Then
            Response.ContentType = "application/vnd.ms-xls"
        End If

        ' Excel output is sent as a generic binary attachment under a fixed file name, while PDF
        ' and Word keep the content type set just above.
        If ExportToApplication.SelectedItem.Text = "Microsoft Excel" Then
            Dim LocationAndFileName As String = ExportFileName
            Dim FileDir As String = ExportFileName

            Dim FileName As [String] = Path.GetFileName(LocationAndFileName)
            Response.ContentType = "application/octet-stream"
            Response.AddHeader("Content-Disposition", "attachment; filename=""CrystalReportExcelFile.xls""")
            Response.Clear()
            Response.ContentType = "application/octet-stream"
            Response.AddHeader("Content-Disposition", "attachment; filename=""CrystalReportExcelFile.xls""")
            Response.Flush()
            ' The temp file's bytes are written into the response after the headers have been
            ' flushed.
            Response.WriteFile(FileDir)
        Else
            Response.WriteFile(ExportFileName)
        End If

        ' After the final flush the connection is closed, and the temp file is then deleted.
        Response.Flush()
        Response.Close()

        ' After exporting the file, we can delete it
        File.Delete(ExportFileName)

' The normal path and, when the handler is set, any trapped error both end the method here.
err_Renamed:
    End Sub

#End Region

    Private Sub AssetConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetConsole.Click
        ' Plain navigation with no session changes.
        Response.Redirect("AssetConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
