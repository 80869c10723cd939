' Rebuilds per-user SLA statistics when Button1 is clicked. It picks SLA measurement rows that
' match the page's date range and dropdown choices, scores each row as Within or Violation against
' its agreement limit and writes them to SLAStatistic. It then totals SLAStatistic per SLA name
' into SLAMetric counts and a percentage. All reads and writes go through late-bound
' EasyAccess.biz objects and are scoped to the session's LoginID as AgentID. Each table is cleared
' for this agent before it is refilled, and SLAMetric is built only from the SLAStatistic rows
' just written. After a full run the grid is reset to page one and redrawn through BindData.
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms
Partial Public Class SLAStatistics
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs the whole rebuild in one pass: filter, per-row scoring into SLAStatistic, per-name
    ''' totals into SLAMetric, then the grid refresh. A run that stops early leaves both tables
    ''' partly filled for this agent.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim strFilter As String

        ' When Tracing is "False", any runtime error jumps to Err_Handler, which simply ends the
        ' sub with no message. With any other value, errors are raised as exceptions.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Dim tempResult As Object
        Dim tempEA As Object
        Dim tempEA2 As Object
        Dim rsSla As ADODB.Recordset
        Dim rstemp As ADODB.Recordset
        Dim strSlaName As String
        Dim strRowStartDate As String
        Dim strSlaStartDate2 As String
        Dim strEndDate As String
        Dim outageStartDate As DateTime
        Dim strEndDate2 As String
        Dim outageEndDate As DateTime
        Dim strSlaEndDate2 As String
        Dim slaLimit As Decimal
        Dim strSLFSlaMeasurement As Decimal
        Dim strEAModuleID As String
        Dim strSQL As String
        Dim rsEACount As ADODB.Recordset
        Dim intTotalEACount As Integer
        Dim ItemWithinPercent As Decimal
        Dim Status2 As String
        Dim tempEACount As Object
        Dim intTotalFailed As Integer
        Dim strSLAStartDate As String
        Dim strSLAEndDate As String
        Dim tempEAFailed As Object
        Dim tempOutage As Object

        If IsDate(StartDate.Text) Then
            ' Builds year-month-day hour:minute:second without zero padding, so month 3 appears as
            ' "3", not "03". The database must accept this loose form when it compares the value
            ' as a date.
            strSLAStartDate = Year(CDate(Me.StartDate.Text)) & "-" & Month(CDate(Me.StartDate.Text)) & "-" & Microsoft.VisualBasic.DateAndTime.Day(CDate(Me.StartDate.Text)) & " " & Microsoft.VisualBasic.DateAndTime.Hour(CDate(Me.StartDate.Text)) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(CDate(Me.StartDate.Text)) & ":" & Microsoft.VisualBasic.DateAndTime.Second(CDate(Me.StartDate.Text))
        Else
            strSLAStartDate = "2000-01-01 12:00:00"
        End If
        If IsDate(EndDate.Text) Then
            strSLAEndDate = Year(CDate(Me.EndDate.Text)) & "-" & Month(CDate(Me.EndDate.Text)) & "-" & Microsoft.VisualBasic.DateAndTime.Day(CDate(Me.EndDate.Text)) & " " & Microsoft.VisualBasic.DateAndTime.Hour(CDate(Me.EndDate.Text)) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(CDate(Me.EndDate.Text)) & ":" & Microsoft.VisualBasic.DateAndTime.Second(CDate(Me.EndDate.Text))
        Else
            strSLAEndDate = "2120-01-01 12:00:00"
        End If

        If Trim(strFilter) = "" Then
            ' Both bounds are inclusive and apply only to the measurement's start date, so a row
            ' that starts inside the range is kept even if it ends after it. The SLAName equality
            ' is the join between the two tables passed to EAGet.
            strFilter = "SLAMeasurement.SLAStartDate >= '" & strSLAStartDate & "' And SLAMeasurement.SLAStartDate <= '" & strSLAEndDate & "' and SLA.SLAName = SLAMeasurement.SLAName"
        Else
            strFilter = "(" & strFilter & " and SLAMeasurement.SLAStartDate >= '" & strSLAStartDate & "' And SLAMeasurement.SLAStartDate <= '" & strSLAEndDate & "' and SLA.SLAName = SLAMeasurement.SLAName)"
        End If
        If Not IsNothing(Me.EAModule.SelectedItem) Then
            If Trim(Me.EAModule.SelectedItem.Text) <> "" Then
                ' Matches the module by its displayed text, with single quotes doubled so the name
                ' stays inside the SQL literal.
                strFilter = strFilter & " and SLAMeasurement.EAModule = '" & Replace(Me.EAModule.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        If Not IsNothing(Me.SLA.SelectedItem) Then
            If Trim(Me.SLA.SelectedItem.Text) <> "" Then
                If Trim(strFilter) = "" Then
                    strFilter = "SLAMeasurement.SLAName = '" & Replace(Me.SLA.SelectedItem.Text, "'", "''") & "'"
                Else
                    strFilter = strFilter & " and SLAMeasurement.SLAName = '" & Replace(Me.SLA.SelectedItem.Text, "'", "''") & "'"
                End If
            End If
        End If

        tempEA = CreateObject("EasyAccess.biz")
        ' Removes this agent's earlier statistics so the inserts below replace them rather than
        ' add to them. Other agents' rows are untouched.
        tempResult = tempEA.EADelete("SLAStatistic", "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Fetches at most 100000 joined rows ordered by EAModuleID. SLA.SLAMeasurement is aliased
        ' SLASLAMeasurement to keep the agreement limit apart from the row's own measured value.
        rsSla = tempEA.EAGet("SLA, SLAMeasurement", "SLAMeasurement.SLAName, SLAMeasurement.SLAStartDate, SLAMeasurement.SLAEndDate, SLAMeasurement.SLAMeasurement, SLA.SLAMeasurement as SLASLAMeasurement, SLAMeasurement.EAModuleID, SLAMeasurement.EAModule, SLA.Enabled ", strFilter, 100000, "EAModuleID", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rsSla.EOF Then
            ' The message is looked up in Application state under the session language followed by
            ' the English text as key.
            NumFoundLabel.Text = Application.Item(Session("Language") & " No records qualified for your SLA Metric Search Criteria.")
            rsSla.Close()
        Else
            Do Until rsSla.EOF
                If Not IsDBNull(rsSla.Fields("SLAName").Value) Then
                    ' The name is quote-escaped once here and later placed straight into the
                    ' INSERT. A null name becomes a single space, so every stored name is
                    ' non-null.
                    strSlaName = Replace(rsSla.Fields("SLAName").Value, "'", "''")
                Else
                    strSlaName = " "
                End If
                If Not IsDBNull(rsSla.Fields("SLAStartDate").Value) Then
                    ' strEndDate serves as a scratch holder for the start value here and for the
                    ' end value below.
                    strEndDate = rsSla.Fields("SLAStartDate").Value
                    strRowStartDate = Year(CDate(strEndDate)) & "-" & Month(CDate(strEndDate)) & "-" & Microsoft.VisualBasic.DateAndTime.Day(CDate(strEndDate)) & " " & Microsoft.VisualBasic.DateAndTime.Hour(CDate(strEndDate)) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(CDate(strEndDate)) & ":" & Microsoft.VisualBasic.DateAndTime.Second(CDate(strEndDate))
                    ' The formatted string is converted back to DateTime implicitly, which drops
                    ' any fraction of a second before the value is passed to CalculateOutage.
                    outageStartDate = Year(CDate(strEndDate)) & "-" & Month(CDate(strEndDate)) & "-" & Microsoft.VisualBasic.DateAndTime.Day(CDate(strEndDate)) & " " & Microsoft.VisualBasic.DateAndTime.Hour(CDate(strEndDate)) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(CDate(strEndDate)) & ":" & Microsoft.VisualBasic.DateAndTime.Second(CDate(strEndDate))
                    strSlaStartDate2 = Year(CDate(strEndDate)) & "-" & Month(CDate(strEndDate)) & "-" & Microsoft.VisualBasic.DateAndTime.Day(CDate(strEndDate)) & " " & Microsoft.VisualBasic.DateAndTime.Hour(CDate(strEndDate)) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(CDate(strEndDate)) & ":" & Microsoft.VisualBasic.DateAndTime.Second(CDate(strEndDate))

                Else
                    strRowStartDate = " "
                    ' Nothing sets the DateTime to its default value, which CalculateOutage then
                    ' receives as the outage start.
                    outageStartDate = Nothing
                    strSlaStartDate2 = " "
                End If
                If Not IsDBNull(rsSla.Fields("SLAEndDate").Value) Then
                    strEndDate = rsSla.Fields("SLAEndDate").Value
                    strEndDate2 = Year(CDate(strEndDate)) & "-" & Month(CDate(strEndDate)) & "-" & Microsoft.VisualBasic.DateAndTime.Day(CDate(strEndDate)) & " " & Microsoft.VisualBasic.DateAndTime.Hour(CDate(strEndDate)) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(CDate(strEndDate)) & ":" & Microsoft.VisualBasic.DateAndTime.Second(CDate(strEndDate))
                    outageEndDate = Year(CDate(strEndDate)) & "-" & Month(CDate(strEndDate)) & "-" & Microsoft.VisualBasic.DateAndTime.Day(CDate(strEndDate)) & " " & Microsoft.VisualBasic.DateAndTime.Hour(CDate(strEndDate)) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(CDate(strEndDate)) & ":" & Microsoft.VisualBasic.DateAndTime.Second(CDate(strEndDate))
                    strSlaEndDate2 = Year(CDate(strEndDate)) & "-" & Month(CDate(strEndDate)) & "-" & Microsoft.VisualBasic.DateAndTime.Day(CDate(strEndDate)) & " " & Microsoft.VisualBasic.DateAndTime.Hour(CDate(strEndDate)) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(CDate(strEndDate)) & ":" & Microsoft.VisualBasic.DateAndTime.Second(CDate(strEndDate))
                Else
                    ' A measurement with no end date is treated as still open and is measured up
                    ' to the current server time.
                    strEndDate = Now
                    strEndDate2 = Year(CDate(strEndDate)) & "-" & Month(CDate(strEndDate)) & "-" & Microsoft.VisualBasic.DateAndTime.Day(CDate(strEndDate)) & " " & Microsoft.VisualBasic.DateAndTime.Hour(CDate(strEndDate)) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(CDate(strEndDate)) & ":" & Microsoft.VisualBasic.DateAndTime.Second(CDate(strEndDate))
                    outageEndDate = Year(CDate(strEndDate)) & "-" & Month(CDate(strEndDate)) & "-" & Microsoft.VisualBasic.DateAndTime.Day(CDate(strEndDate)) & " " & Microsoft.VisualBasic.DateAndTime.Hour(CDate(strEndDate)) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(CDate(strEndDate)) & ":" & Microsoft.VisualBasic.DateAndTime.Second(CDate(strEndDate))
                    strSlaEndDate2 = Year(CDate(strEndDate)) & "-" & Month(CDate(strEndDate)) & "-" & Microsoft.VisualBasic.DateAndTime.Day(CDate(strEndDate)) & " " & Microsoft.VisualBasic.DateAndTime.Hour(CDate(strEndDate)) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(CDate(strEndDate)) & ":" & Microsoft.VisualBasic.DateAndTime.Second(CDate(strEndDate))
                End If
                If Not IsDBNull(rsSla.Fields("SLASLAMeasurement").Value) Then
                    slaLimit = Replace(rsSla.Fields("SLASLAMeasurement").Value, "'", "''")
                Else
                    ' A missing limit becomes 0, so any measurement of 0 or more is scored a
                    ' Violation.
                    slaLimit = 0
                End If
                ' The agreement limit is in minutes, as are the stored and the computed outage.
                If Not IsDBNull(rsSla.Fields("SLAMeasurement").Value) Then
                    strSLFSlaMeasurement = Replace(rsSla.Fields("SLAMeasurement").Value, "'", "''")
                Else
                    ' A measurement row with no stored value gets its outage from CalculateOutage
                    ' over that row's start and end.
                    tempOutage = tempEA.CalculateOutage(outageStartDate, outageEndDate, strSlaName)
                    strSLFSlaMeasurement = tempOutage
                End If

                If Not IsDBNull(rsSla.Fields("EAModuleID").Value) Then
                    strEAModuleID = rsSla.Fields("EAModuleID").Value
                Else
                    strEAModuleID = " "
                End If

                ' The comparison is strict. With a limit of 60, an outage of 59.5 is Within, while
                ' 60 or more is a Violation.
                If strSLFSlaMeasurement < slaLimit Then
                    Status2 = "Within"
                Else
                    Status2 = "Violation"
                End If

                ' The VALUES list is positional: name, start, end, limit, measurement, module ID,
                ' module, status, agent. It relies on SLAStatistic having its columns in exactly
                ' that order.
                strSQL = "Insert Into SLAStatistic values('"
                strSQL = strSQL & strSlaName & "','"
                strSQL = strSQL & strSlaStartDate2 & "','"
                strSQL = strSQL & strSlaEndDate2 & "',"
                ' The decimal turns into text in the current culture, so a comma decimal separator
                ' is replaced by a dot for SQL. For example, 12,5 is written as 12.5.
                strSQL = strSQL & Replace(slaLimit, ",", ".") & ","
                strSQL = strSQL & Replace(strSLFSlaMeasurement, ",", ".") & ",'"
                strSQL = strSQL & Replace(strEAModuleID, "'", "''") & "', '"
                ' Appending "" turns a null module into an empty string before the quotes are
                ' escaped.
                strSQL = strSQL & Replace(rsSla.Fields("EAModule").Value & "", "'", "''") & "', '"
                strSQL = strSQL & Status2 & "', '"
                strSQL = strSQL & Replace(Session("LoginID"), "'", "''") & "')"

                tempResult = tempEA.EASQL(strSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
                rsSla.MoveNext()
            Loop
            rsSla.Close()

            tempEA2 = CreateObject("EasyAccess.biz")
            ' Clears this agent's earlier totals before they are rebuilt from the fresh
            ' SLAStatistic rows.
            tempResult = tempEA2.EADelete("SLAMetric", "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The GROUP BY is appended to the filter text, so it becomes part of the WHERE clause
            ' that EAGet builds. The result is one row per distinct SLA name, up to 999 names.
            rstemp = tempEA2.EAGet("SLAStatistic", "SLAName", "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "' Group by SLAName", 999, "SLAName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rstemp.EOF Then
                rstemp.Close()
                tempEA2 = Nothing
                ' Leaving here skips the session updates and BindData, so the grid keeps showing
                ' its earlier contents.
                Exit Sub
            Else
                rstemp.MoveFirst()

                Do Until rstemp.EOF

                    tempEACount = CreateObject("EasyAccess.biz")
                    ' Counts all of this agent's rows for the current name. The name came from the
                    ' grouped query over the same rows, so the count is at least one and the
                    ' division below has a non-zero divisor.
                    rsEACount = tempEACount.EAget("SLAStatistic", "Count(SLAName) as C1", "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "' And SLAName = '" & Replace(rstemp.Fields("SLAName").Value, "'", "''") & "'", 1, "Count(SLAName) Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If rsEACount.EOF Then
                        rsEACount.Close()
                        tempEACount = Nothing
                        ' Exiting mid-loop leaves SLAMetric holding only the names processed so
                        ' far.
                        Exit Sub
                    Else
                        rsEACount.MoveFirst()
                        intTotalEACount = rsEACount.Fields("C1").Value
                    End If
                    rsEACount.Close()

                    tempEAFailed = CreateObject("EasyAccess.biz")
                    rsEACount = tempEAFailed.EAGet("SLAStatistic", "Count(SLAName) as C1", "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "' And SLAName = '" & Replace(rstemp.Fields("SLAName").Value, "'", "''") & "' And Status = 'Violation'", 1, "Count(SLAName) Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If rsEACount.EOF Then
                        rsEACount.Close()
                        Exit Sub
                    Else
                        rsEACount.MoveFirst()
                        intTotalFailed = rsEACount.Fields("C1").Value
                    End If
                    rsEACount.Close()

                    ' Gives the share of rows within the limit. For example, 8 rows with 2
                    ' violations gives (8 - 2) / 8 * 100 = 75.
                    ItemWithinPercent = ((intTotalEACount - intTotalFailed) / intTotalEACount) * 100

                    strSQL = "Insert Into SLAMetric values ('" & Replace(rstemp.Fields("SLAName").Value, "'", "''") & "', " & intTotalEACount & "," & intTotalFailed & "," & Replace(ItemWithinPercent, ",", ".") & ", '" & Replace(Session("LoginID"), "'", "''") & "')"

                    tempResult = tempEA.EASQL(strSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    rstemp.MoveNext()
                Loop

                rstemp.Close()
                tempEA2 = Nothing
                tempEACount = Nothing
                tempEAFailed = Nothing

            End If

            ' Stores "Statistics" under SLAStats in the session, replacing any earlier value.
            Session.Remove("SLAStats")
            Session.Add("SLAStats", "Statistics")
            ' The saved grid page is dropped and the index reset to 0 before BindData, so the grid
            ' opens on the first page of the new data rather than a page that may no longer exist.
            Session.Remove("SLAStatisticsDatagridPage")
            DataGrid1.CurrentPageIndex = 0
            BindData()
            Exit Sub
        End If


Err_Handler:
    End Sub

End Class
