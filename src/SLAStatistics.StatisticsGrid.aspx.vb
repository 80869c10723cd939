' Fills one data grid on an SLA statistics page according to the mode held in Session("SLAStats"),
' doing every read and write through a late-bound COM business object. The Entries,
' OutstandingEntries and Statistics modes read rows already stored for the logged-in agent, copy
' the ADODB recordset into a DataSet, rebuild the grid columns in code and bind. The Violations
' mode first deletes the agent's SLAStatistic rows. It then walks the SLA measurements that match
' the page's date, module and SLA filters, rates each one against its SLA threshold, inserts the
' violations and binds the rebuilt table. Header and count texts come from Application entries
' keyed by the session language.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.OleDb

Partial Public Class SLAStatistics
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Picks exactly one branch from Session("SLAStats"), which holds a single value, so at most
    ''' one of the mode blocks below runs per call; any other value leaves the grid untouched.
    ''' </summary>
    Sub BindData()
        ' When tracing is off, any runtime error jumps to the Err_ label at the end and the method
        ' returns quietly, keeping whatever labels and grid state were set before the failure.
        ' With tracing on, errors propagate to the page.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_
        End If

        Dim r As New ADODB.Recordset
        ' This one business object serves the Entries and Statistics branches. The Violations
        ' branch creates its own instances.
        Dim obiz As Object = CreateObject("EasyAccess.biz")

        'Outstanding and Total Entries
        If Session("SLAStats") = "Entries" Or Session("SLAStats") = "OutstandingEntries" Then

            ' EAGet takes the table, the field list, a WHERE clause, a row limit, an ORDER BY, and
            ' the caller's login type, login ID and session ID. The agent ID has its single quotes
            ' doubled so it stays inside the SQL string literal.
            r =
                obiz.EAGet(
                    "SLAStatistic",
                    "*",
                    "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'",
                    99999,
                    "SLAName Asc",
                    Session("LoginType"),
                    Session("LoginID"),
                    Session.SessionID)
            ' The total row count is taken from the recordset before it is copied into the
            ' DataSet. It later feeds the "of N" part of the count label.
            Dim iRecordCount As Object = r.RecordCount

            Dim myDataAdapter As New OleDbDataAdapter()
            Dim myDataSet As New DataSet()
            ' This overload of OleDbDataAdapter.Fill copies an ADODB recordset into a new
            ' DataTable named "Results", so the grid can bind to ordinary ADO.NET data.
            myDataAdapter.Fill(myDataSet, r, "Results")
            ' The columns are built in code for each mode. Clearing them first stops columns from
            ' an earlier call or another mode from stacking up in front of the new ones.
            DataGrid1.Columns.Clear()
            ' The EAModuleID of each bound row goes into DataGrid1.DataKeys, where event handlers
            ' can read it by item index.
            DataGrid1.DataKeyField = "EAModuleID"

            'Create new columns and add them to the DataGrid
            Dim EAModuleColumn, SLANameColumn, StartDateColumn, EndDateColumn, MeasurementColumn, DurationColumn, StatusColumn As BoundColumn
            Dim EAModuleIDColumn As ButtonColumn
            EAModuleColumn = New BoundColumn
            ' Header texts are Application entries whose key is the session language, a space,
            ' then the phrase. A language value of X looks up "X Module", and a missing key gives
            ' an empty header.
            EAModuleColumn.HeaderText = Application.Item(Session("Language") & " Module")
            EAModuleColumn.DataField = "EAModule"
            DataGrid1.Columns.Add(EAModuleColumn)

            EAModuleIDColumn = New ButtonColumn
            EAModuleIDColumn.HeaderText = Application.Item(Session("Language") & " ID")
            EAModuleIDColumn.DataTextField = "EAModuleID"
            ' Clicking an ID link posts back and raises the grid's ItemCommand event with this
            ' command name.
            EAModuleIDColumn.CommandName = "EAModuleID_Click"
            EAModuleIDColumn.ItemStyle.ForeColor = Drawing.Color.Blue
            DataGrid1.Columns.Add(EAModuleIDColumn)

            SLANameColumn = New BoundColumn
            SLANameColumn.HeaderText = Application.Item(Session("Language") & " SLA Name")
            SLANameColumn.DataField = "SLAName"
            DataGrid1.Columns.Add(SLANameColumn)

            StartDateColumn = New BoundColumn
            StartDateColumn.HeaderText = Application.Item(Session("Language") & " SLA Start Date")
            StartDateColumn.DataField = "SLAStartDate"
            DataGrid1.Columns.Add(StartDateColumn)

            ' Only the Entries mode shows an end-date column. OutstandingEntries shows the same
            ' columns without it.
            If Session("SLAStats") = "Entries" Then
                EndDateColumn = New BoundColumn
                EndDateColumn.HeaderText = Application.Item(Session("Language") & " SLA End Date")
                EndDateColumn.DataField = "SLAEndDate"
                DataGrid1.Columns.Add(EndDateColumn)
            End If

            MeasurementColumn = New BoundColumn
            MeasurementColumn.HeaderText = Application.Item(Session("Language") & " Measurement")
            MeasurementColumn.DataField = "SLAMeasurement"
            DataGrid1.Columns.Add(MeasurementColumn)

            DurationColumn = New BoundColumn
            DurationColumn.HeaderText = Application.Item(Session("Language") & " SLA Duration")
            DurationColumn.DataField = "SLADuration"
            DataGrid1.Columns.Add(DurationColumn)

            StatusColumn = New BoundColumn
            StatusColumn.HeaderText = Application.Item(Session("Language") & " Status")
            StatusColumn.DataField = "Status"
            DataGrid1.Columns.Add(StatusColumn)


            'Bind the DataSource to the new DataGrid
            DataGrid1.DataSource = myDataSet.Tables(0)
            ' After binding, Items holds only the rows of the current page, not the whole table.
            DataGrid1.DataBind()


            'Check if there are any records
            If DataGrid1.Items.Count = 0 Then
                'There are no records
                PageLabel1.Visible = False
                DataGrid1.Visible = False
                ' The empty-result message is a fixed English text here, not a language lookup.
                NumFoundLabel.Text = "There are no SLA Entries that qualify."
                NumFoundLabel.ForeColor = Drawing.Color.White
            Else
                'Records found.  Display totals on page
                PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
                ' The page label shows a 1-based page number: CurrentPageIndex 0 is displayed as
                ' page 1 of PageCount.
                PageLabel1.Visible = True
                PageLabel1.ForeColor = Drawing.Color.White
                DataGrid1.Visible = True

                'Calculate starting and ending item counts
                Dim iStart, iEnd As Integer
                ' Assumes 20 rows per page. For page index 2 the start is 3*20-19 = 41. With 7
                ' rows on that page, the end is 41+7-1 = 47, giving "41-47 of N".
                iStart = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
                iEnd = iStart + DataGrid1.Items.Count - 1
                NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & iStart & "-" & iEnd & " " & Application.Item(Session("Language") & " Of") & " " & iRecordCount
                NumFoundLabel.ForeColor = Drawing.Color.White
            End If

            myDataAdapter.Dispose()
            ' Releasing the object here is harmless because the Statistics and Violations checks
            ' below cannot match the same session value.
            obiz = Nothing

        End If 'Stats

        If Session("SLAStats") = "Statistics" Then

            ' Statistics mode reads the per-SLA summary rows for the agent from SLAMetric, sorted
            ' by SLA name.
            r =
                obiz.EAGet(
                    "SLAMetric",
                    "*",
                    "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'",
                    99999,
                    "SLAName Asc",
                    Session("LoginType"),
                    Session("LoginID"),
                    Session.SessionID)

            Dim iRecordCount As Object = r.RecordCount

            Dim myDataAdapter As New OleDbDataAdapter()
            Dim myDataSet As New DataSet()
            myDataAdapter.Fill(myDataSet, r, "Results")
            DataGrid1.Columns.Clear()
            ' Summary rows have no module ID, so the SLA name is used as the data key instead.
            DataGrid1.DataKeyField = "SLAName"

            'Create new columns and add them to the DataGrid
            Dim SLANameColumn, TotalSLACountColumn, TotalSLAViolationsColumn, PercentageColumn As BoundColumn
            SLANameColumn = New BoundColumn
            SLANameColumn.HeaderText = Application.Item(Session("Language") & " SLA Name")
            SLANameColumn.DataField = "SLAName"
            DataGrid1.Columns.Add(SLANameColumn)

            TotalSLACountColumn = New BoundColumn
            TotalSLACountColumn.HeaderText = Application.Item(Session("Language") & " Total SLA Count")
            TotalSLACountColumn.DataField = "TotalSLACount"
            DataGrid1.Columns.Add(TotalSLACountColumn)

            TotalSLAViolationsColumn = New BoundColumn
            TotalSLAViolationsColumn.HeaderText = Application.Item(Session("Language") & " Total SLA Violations")
            TotalSLAViolationsColumn.DataField = "TotalSLAViolations"
            DataGrid1.Columns.Add(TotalSLAViolationsColumn)

            PercentageColumn = New BoundColumn
            PercentageColumn.HeaderText = Application.Item(Session("Language") & " SLA Percentage")
            PercentageColumn.DataField = "SLAPercentage"
            DataGrid1.Columns.Add(PercentageColumn)


            'Bind the DataSource to the new DataGrid
            DataGrid1.DataSource = myDataSet.Tables(0)
            DataGrid1.DataBind()


            'Check if there are any records
            If DataGrid1.Items.Count = 0 Then
                'There are no records
                PageLabel1.Visible = False
                DataGrid1.Visible = False
                NumFoundLabel.Text = "There are no SLA Entries that qualify."
                NumFoundLabel.ForeColor = Drawing.Color.White
            Else
                'Records found.  Display totals on page
                PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
                PageLabel1.Visible = True
                PageLabel1.ForeColor = Drawing.Color.White
                DataGrid1.Visible = True

                'Calculate starting and ending item counts
                Dim iStart, iEnd As Integer
                ' Uses the same 20-rows-per-page arithmetic as the Entries branch. Page index 0
                ' with 12 rows gives "1-12".
                iStart = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
                iEnd = iStart + DataGrid1.Items.Count - 1
                NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & iStart & "-" & iEnd & " " & Application.Item(Session("Language") & " Of") & " " & iRecordCount
                NumFoundLabel.ForeColor = Drawing.Color.White
            End If

            myDataAdapter.Dispose()
            obiz = Nothing

        End If 'Stats

        If Session("SLAStats") = "Violations" Then

            Dim EAMod As String
            Dim sLogic As String
            Dim sStartDate, sEndDate As String
            Dim strStartYear, strStartMonth, strStartDay, strStartHour, strStartMinute, strStartSecond As String
            Dim strEndYear, strEndMonth, strEndDay, strEndHour, strEndMinute, strEndSecond As String

            'Get the start and end dates
            If IsDate(StartDate.Text) Then
                ' The picked date is rebuilt as year-month-day hour:minute:second without zero
                ' padding. A time of 7:04:09 becomes "7:4:9" inside the SQL literal.
                strStartYear = Year(StartDate.Text)
                strStartMonth = Month(StartDate.Text)
                strStartDay = DateAndTime.Day(StartDate.Text)
                strStartHour = Hour(StartDate.Text)
                strStartMinute = Minute(StartDate.Text)
                strStartSecond = Second(StartDate.Text)
                sStartDate = strStartYear & "-" & strStartMonth & "-" & strStartDay & " " & strStartHour & ":" & strStartMinute & ":" & strStartSecond
            Else
                ' An unreadable or empty start date falls back to a fixed early bound, so the
                ' range only limits from above.
                sStartDate = "2000-01-01 12:00:00"
            End If
            If IsDate(EndDate.Text) Then
                strEndYear = Year(EndDate.Text)
                strEndMonth = Month(EndDate.Text)
                strEndDay = DateAndTime.Day(EndDate.Text)
                strEndHour = Hour(EndDate.Text)
                strEndMinute = Minute(EndDate.Text)
                strEndSecond = Second(EndDate.Text)
                sEndDate = strEndYear & "-" & strEndMonth & "-" & strEndDay & " " & strEndHour & ":" & strEndMinute & ":" & strEndSecond
            Else
                ' An unreadable or empty end date falls back to a fixed far-future bound, so the
                ' range only limits from below.
                sEndDate = "2120-01-01 12:00:00"
            End If

            'Build up the SQL based on what was selected
            If Trim(EAMod) = "" Then
                ' Filters measurements by their start time within the inclusive range and carries
                ' the join condition that pairs each measurement with its SLA row. Both tables are
                ' named in the later EAGet call.
                sLogic = "SLAMeasurement.SLAStartDate >= '" & sStartDate & "'" &
                         " And SLAMeasurement.SLAStartDate <= '" & sEndDate & "'" &
                         " and SLA.SLAName = SLAMeasurement.SLAName"
            Else
                sLogic = "(" & EAMod &
                         " and SLAMeasurement.SLAStartDate >= '" & sStartDate & "'" &
                         " And SLAMeasurement.SLAStartDate <= '" & sEndDate & "'" &
                         " and SLA.SLAName = SLAMeasurement.SLAName)"
            End If

            ' SelectedItem is Nothing when the list has no selection, so it is checked before its
            ' Text is read. A blank text means no module filter.
            If Not (IsNothing(EAModule.SelectedItem)) Then
                If Not Trim(EAModule.SelectedItem.Text) = "" Then
                    ' Choosing a module appends its condition to the filter.
                    sLogic = sLogic & " and SLAMeasurement.EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            ' A chosen SLA name narrows the rows further. Its quotes are doubled so it stays
            ' inside the literal.
            If Not (IsNothing(SLA.SelectedItem)) Then
                If Not Trim(SLA.SelectedItem.Text) = "" Then
                    If Trim(sLogic) = "" Then
                        sLogic = "SLAMeasurement.SLAName = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'"
                    Else
                        sLogic = sLogic & " and SLAMeasurement.SLAName = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'"

                    End If
                End If
            End If

            'tack on parameter to include open SLAs
            If Trim(sLogic) = "" Then
                ' Both forms restrict the query to measurements with no end date, so only open
                ' measurements are evaluated and stored.
                sLogic = "SLAMeasurement.SLAEndDate is Null and SLA.SLAName = SLAMeasurement.SLAName"
            Else
                sLogic = "(" & sLogic & " And SLAMeasurement.SLAEndDate is Null and SLA.SLAName = SLAMeasurement.SLAName)"
            End If

            'Delete SLAStatistic records for this user
            obiz = CreateObject("EasyAccess.biz")
            Dim dbResult
            ' The agent's stored SLAStatistic rows are removed before rebuilding. Rows are
            ' inserted again below only for violations, so after this branch the table holds just
            ' this run's violations for the agent.
            dbResult = obiz.EADelete(
                "SLAStatistic",
                "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'",
                Session("LoginType"),
                Session("LoginID"),
                Session.SessionID)


            'Get a records of all the records in the SLA table along with associated modules
            Dim rSLA As ADODB.Recordset
            ' Reads measurement and SLA columns from the joined tables with a 100000-row limit.
            ' The SLA's own threshold is aliased as SLASLAMeasurement so it does not collide with
            ' the measurement's value of the same name.
            rSLA =
                obiz.EAGet(
                    "SLA, SLAMeasurement",
                    "SLAMeasurement.EAModule, SLAMeasurement.SLAName, SLAMeasurement.SLAStartDate, SLAMeasurement.SLAEndDate, SLAMeasurement.SLAMeasurement, SLA.SLAMeasurement as SLASLAMeasurement, SLAMeasurement.EAModuleID, SLA.Enabled ",
                    sLogic,
                    100000,
                    "SLAMeasurement.SLAName Asc, SLAMeasurement.EAModuleID Asc",
                    Session("LoginType"),
                    Session("LoginID"),
                    Session.SessionID)

            'Check if there are any records
            If rSLA.EOF Then
                ' An empty result returns early, before any grid binding, so the page label is
                ' blanked here instead.
                NumFoundLabel.Text = "There are no SLA Violations that qualify"
                PageLabel1.Text = ""
                rSLA.Close()
                obiz = Nothing
                ' Leaving here skips the grid binding, so the grid is hidden, as the agent's
                ' stored rows are already gone.
                DataGrid1.Visible = False
                Exit Sub
            End If

            Dim SLAName, SLAMeasurementStartString, SLAMeasurementEndString As String
            Dim SLAMeasurementStart As DateTime
            Dim SLAMeasurementEnd As DateTime
            Dim StartDateCal As String
            Dim EndDateCal As String
            Dim SLAMeasurementMSL2A As Decimal
            Dim SLAMeasurement As Decimal
            Dim Outage As Object
            Dim EAModID As String
            Dim Status As String
            Dim sSQL As String
            Dim rEndDate As String
            ' Each row is normalized, given a measurement value if it has none, rated against its
            ' threshold, and inserted when it is a violation.
            Do While Not rSLA.EOF
                If Not (IsDBNull(rSLA.Fields("SLAName").Value)) Then
                    ' The name is quote-doubled once here, and that escaped form is used both in
                    ' the INSERT text and in the CalculateOutage call. A null name becomes a
                    ' single space.
                    SLAName = Replace(rSLA.Fields("SLAName").Value, "'", "''")
                Else
                    SLAName = " "
                End If

                'Convert the start date to a date value
                If Not (IsDBNull(rSLA.Fields("SLAStartDate").Value)) Then
                    ' rEndDate is reused as a scratch holder for the start value too. The text
                    ' form goes into the INSERT, and the DateTime form goes to CalculateOutage.
                    rEndDate = rSLA.Fields("SLAStartDate").Value
                    SLAMeasurementStartString = Year(CDate(rEndDate)) & "-" & Month(CDate(rEndDate)) & "-" & Day(CDate(rEndDate)) & " " & Hour(CDate(rEndDate)) & ":" & Minute(CDate(rEndDate)) & ":" & Second(CDate(rEndDate))
                    SLAMeasurementStart = CDate(Year(CDate(rEndDate)) & "-" & Month(CDate(rEndDate)) & "-" & Day(CDate(rEndDate)) & " " & Hour(CDate(rEndDate)) & ":" & Minute(CDate(rEndDate)) & ":" & Second(CDate(rEndDate)))
                    StartDateCal = Year(CDate(rEndDate)) & "-" & Month(CDate(rEndDate)) & "-" & Day(CDate(rEndDate)) & " " & Hour(CDate(rEndDate)) & ":" & Minute(CDate(rEndDate)) & ":" & Second(CDate(rEndDate))
                Else
                    SLAMeasurementStartString = " "
                    ' Assigning Nothing to a DateTime gives DateTime.MinValue, which is what
                    ' CalculateOutage receives when the measurement has no start.
                    SLAMeasurementStart = Nothing
                    StartDateCal = " "
                End If
                If Not (IsDBNull(rSLA.Fields("SLAEndDate").Value)) Then
                    rEndDate = rSLA.Fields("SLAEndDate").Value
                    SLAMeasurementEndString = Year(CDate(rEndDate)) & "-" & Month(CDate(rEndDate)) & "-" & Day(CDate(rEndDate)) & " " & Hour(CDate(rEndDate)) & ":" & Minute(CDate(rEndDate)) & ":" & Second(CDate(rEndDate))
                    SLAMeasurementEnd = CDate(Year(CDate(rEndDate)) & "-" & Month(CDate(rEndDate)) & "-" & Day(CDate(rEndDate)) & " " & Hour(CDate(rEndDate)) & ":" & Minute(CDate(rEndDate)) & ":" & Second(CDate(rEndDate)))
                    EndDateCal = Year(CDate(rEndDate)) & "-" & Month(CDate(rEndDate)) & "-" & Day(CDate(rEndDate)) & " " & Hour(CDate(rEndDate)) & ":" & Minute(CDate(rEndDate)) & ":" & Second(CDate(rEndDate))
                Else
                    ' An open measurement is treated as running until now. Its outage is computed
                    ' up to the current server time, and that time is stored as its end.
                    rEndDate = Now
                    SLAMeasurementEndString = Year(CDate(rEndDate)) & "-" & Month(CDate(rEndDate)) & "-" & Day(CDate(rEndDate)) & " " & Hour(CDate(rEndDate)) & ":" & Minute(CDate(rEndDate)) & ":" & Second(CDate(rEndDate))
                    SLAMeasurementEnd = CDate(Year(CDate(rEndDate)) & "-" & Month(CDate(rEndDate)) & "-" & Day(CDate(rEndDate)) & " " & Hour(CDate(rEndDate)) & ":" & Minute(CDate(rEndDate)) & ":" & Second(CDate(rEndDate)))
                    EndDateCal = Year(CDate(rEndDate)) & "-" & Month(CDate(rEndDate)) & "-" & Day(CDate(rEndDate)) & " " & Hour(CDate(rEndDate)) & ":" & Minute(CDate(rEndDate)) & ":" & Second(CDate(rEndDate))
                End If

                If Not (IsDBNull(rSLA.Fields("SLASLAMeasurement").Value)) Then
                    ' A missing SLA threshold counts as 0. Then any measurement of 0 or more is
                    ' rated a violation by the comparison below.
                    SLAMeasurementMSL2A = Replace(rSLA.Fields("SLASLAMeasurement").Value, "'", "''")
                Else
                    SLAMeasurementMSL2A = 0
                End If

                If Not (IsDBNull(rSLA.Fields("SLAMeasurement").Value)) Then
                    SLAMeasurement = Replace(rSLA.Fields("SLAMeasurement").Value, "'", "''")
                Else
                    ' When no measurement is stored, the business object computes an outage from
                    ' the start, the end and the escaped SLA name, and its result is converted to
                    ' Decimal.
                    Outage = obiz.CalculateOutage(
                        SLAMeasurementStart,
                        SLAMeasurementEnd,
                        SLAName)
                    SLAMeasurement = Outage
                End If

                If Not (IsDBNull(rSLA.Fields("EAModuleID").Value)) Then
                    EAModID = CStr(rSLA.Fields("EAModuleID").Value)
                Else
                    EAModID = " "
                End If

                ' The measurement must be strictly below the threshold to be within the SLA. With
                ' threshold 4, a measurement of 3.9 is "Within" and 4 is "Violation".
                If CDec(SLAMeasurement) < CDec(SLAMeasurementMSL2A) Then
                    Status = "Within"
                Else
                    Status = "Violation"
                End If

                ' The INSERT is positional, so the value order must match SLAStatistic's column
                ' order: name, start, end, threshold, measurement, module ID, module, status,
                ' agent ID.
                sSQL = "Insert Into SLAStatistic values('"
                sSQL = sSQL & SLAName & "','"
                sSQL = sSQL & SLAMeasurementStartString & "','"
                sSQL = sSQL & SLAMeasurementEndString & "',"
                ' Decimals turn into text using the current culture. Replacing a comma separator
                ' with a dot keeps the SQL number valid, so 2,5 becomes 2.5.
                sSQL = sSQL & Replace(SLAMeasurementMSL2A, ",", ".") & ","
                sSQL = sSQL & Replace(SLAMeasurement, ",", ".") & ",'"
                ' Appending an empty string turns a null EAModule into "" before the quote
                ' doubling, so a null module is stored as an empty string.
                sSQL = sSQL & Replace(EAModID, "'", "''") & "', '" & Replace(rSLA.Fields("EAModule").Value & "", "'", "''") & "', '" & Status & "', '" & Replace(Session("LoginID"), "'", "''") & "')"

                'If violation send info to changes table
                If Status = "Violation" Then
                    ' Only violations are written. Rows rated "Within" are evaluated but never
                    ' stored, so they do not appear in the grid below.
                    dbResult = obiz.EASQL(
                        sSQL,
                        Session("LoginType"),
                        Session("LoginID"),
                        Session.SessionID)
                End If

                ' Without this advance the loop would never reach EOF.
                rSLA.MoveNext()
            Loop
            Dim iRecordCount As Object
            rSLA.Close()

            ' A new business object is created for the read-back, separate from the one used
            ' during the loop.
            obiz = CreateObject("EasyAccess.biz")
            ' The rows just inserted are read back for the agent, ordered by start time, so the
            ' grid shows exactly what was stored.
            r =
                obiz.EAGet(
                    "SLAStatistic",
                    "*",
                    "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'",
                    99999,
                    "SLAStartDate ASC",
                    Session("LoginType"),
                    Session("LoginID"),
                    Session.SessionID)
            ' The row count is captured before the recordset is copied, for the "of N" label.
            iRecordCount = r.RecordCount

            Dim myDataAdapter As New OleDbDataAdapter()
            Dim myDataSet As New DataSet()
            myDataAdapter.Fill(myDataSet, r, "Results")
            DataGrid1.Columns.Clear()
            ' The module ID is the data key again, matching the clickable ID column, so a clicked
            ' row can be traced back to its module record.
            DataGrid1.DataKeyField = "EAModuleID"

            'Create new columns and add them to the DataGrid
            Dim EAModuleColumn, SLANameColumn, StartDateColumn, MeasurementColumn, DurationColumn, StatusColumn As BoundColumn
            Dim EAModuleIDColumn As ButtonColumn
            EAModuleColumn = New BoundColumn
            EAModuleColumn.HeaderText = Application.Item(Session("Language") & " Module")
            EAModuleColumn.DataField = "EAModule"
            DataGrid1.Columns.Add(EAModuleColumn)

            EAModuleIDColumn = New ButtonColumn
            EAModuleIDColumn.HeaderText = Application.Item(Session("Language") & " ID")
            EAModuleIDColumn.DataTextField = "EAModuleID"
            EAModuleIDColumn.CommandName = "EAModuleID_Click"
            EAModuleIDColumn.ItemStyle.ForeColor = Drawing.Color.Blue
            DataGrid1.Columns.Add(EAModuleIDColumn)

            SLANameColumn = New BoundColumn
            SLANameColumn.HeaderText = Application.Item(Session("Language") & " SLA Name")
            SLANameColumn.DataField = "SLAName"
            DataGrid1.Columns.Add(SLANameColumn)

            StartDateColumn = New BoundColumn
            StartDateColumn.HeaderText = Application.Item(Session("Language") & " SLA Start Date")
            StartDateColumn.DataField = "SLAStartDate"
            DataGrid1.Columns.Add(StartDateColumn)

            MeasurementColumn = New BoundColumn
            MeasurementColumn.HeaderText = Application.Item(Session("Language") & " Measurement")
            MeasurementColumn.DataField = "SLAMeasurement"
            DataGrid1.Columns.Add(MeasurementColumn)

            DurationColumn = New BoundColumn
            DurationColumn.HeaderText = Application.Item(Session("Language") & " Duration")
            DurationColumn.DataField = "SLADuration"
            DataGrid1.Columns.Add(DurationColumn)

            StatusColumn = New BoundColumn
            StatusColumn.HeaderText = Application.Item(Session("Language") & " Status")
            StatusColumn.DataField = "Status"
            DataGrid1.Columns.Add(StatusColumn)

            'Returning back to the datagrid for detail - so set the DataGrid index
            If Not IsNothing(Session("SLAStatisticsDatagridPage")) Then DataGrid1.CurrentPageIndex = Session("SLAStatisticsDatagridPage")
            'Bind the DataSource to the new DataGrid
            DataGrid1.DataSource = myDataSet.Tables(0)
            ' The page index stored in session is applied before binding. After a rebuild leaves
            ' fewer pages, an index at or beyond the new PageCount makes DataGrid raise an
            ' exception, which reaches Err_ when tracing is off.
            DataGrid1.DataBind()

            'Check if there are any records
            If DataGrid1.Items.Count = 0 Then
                'There are no records
                PageLabel1.Visible = False
                DataGrid1.Visible = False
                ' Unlike the other branches, this empty message is a language lookup keyed by the
                ' full sentence.
                NumFoundLabel.Text = Application.Item(Session("Language") & " There are no SLA Violations that qualify.")
                NumFoundLabel.ForeColor = Drawing.Color.White
            Else
                'Records found.  Display totals on page
                PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
                PageLabel1.Visible = True
                PageLabel1.ForeColor = Drawing.Color.White
                DataGrid1.Visible = True

                'Calculate starting and ending item counts
                Dim iStart, iEnd As Integer
                ' Uses the same 20-rows-per-page arithmetic: with the restored page index 1 and 20
                ' rows, the label reads "21-40 of N".
                iStart = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
                iEnd = iStart + DataGrid1.Items.Count - 1
                NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & iStart & "-" & iEnd & " " & Application.Item(Session("Language") & " Of") & " " & iRecordCount
                NumFoundLabel.ForeColor = Drawing.Color.White
            End If

            myDataAdapter.Dispose()
            obiz = Nothing
        End If

' The target of On Error GoTo. Falling through from the normal path also lands here and simply
' ends the method.
Err_:
    End Sub
End Class
