' Rebuilds the current user's SLA statistics rows from completed SLA measurements and then
' refreshes the page's grid. The click handler turns the date boxes and drop-down selections into
' a WHERE clause and clears the user's earlier SLAStatistic rows through the EasyAccess.biz
' component. It then reads the matching SLA and measurement rows and, for each one, compares the
' measured score with the SLA target. Rows whose result fits the Status selection are inserted
' back through the same component, tagged with the session's LoginID. Session state then marks
' that entries are shown and drops any saved grid page before BindData runs.
Partial Public Class SLAStatistics
    Inherits System.Web.UI.Page


    Private Sub ShowCompletedSLAEntries_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowCompletedSLAEntries.Click

        ' The error jump is installed only when tracing is the string "False". With any other
        ' value, errors are raised out of the handler instead of going to the cleanup label.
        If Session("Tracing") = "False" Then
            On Error GoTo CatchException
        End If

        Dim oErrorInstr As Object
        Dim sStart, sEnd As String

        If IsDate(StartDate.Text) = True Then
            ' Rebuilds the date as year-month-day hour:minute:second without zero padding, so
            ' month 3, day 5 and a time of 9:07:03 become "-3-5 9:7:3".
            sStart = Year(CDate(StartDate.Text)) & "-" & Month(CDate(StartDate.Text)) & "-" & Day(CDate(StartDate.Text)) & " " & Hour(CDate(StartDate.Text)) & ":" & Minute(CDate(StartDate.Text)) & ":" & Second(CDate(StartDate.Text))
        Else
            ' Empty or unparseable text falls back to a distant lower bound, so the range is open
            ' on that side. The end date below does the same with a distant upper bound.
            sStart = "2000-01-01 12:00:00"
        End If
        If IsDate(EndDate.Text) = True Then
            sEnd = Year(CDate(EndDate.Text)) & "-" & Month(CDate(EndDate.Text)) & "-" & Day(CDate(EndDate.Text)) & " " & Hour(CDate(EndDate.Text)) & ":" & Minute(CDate(EndDate.Text)) & ":" & Second(CDate(EndDate.Text))
        Else
            sEnd = "2120-01-01 12:00:00"
        End If
        Dim sName As String
        Dim sStartDate As String
        Dim sStartDatePage As String
        Dim sWhere As String
        Dim sEndDate As String
        Dim sEndDatePage As String
        Dim sModuleID As String
        Dim sScore As Decimal
        Dim sResult As String
        Dim sSQL As String
        Dim dStartDate As Date
        Dim dEndDate As Date
        Dim oOutage As Object
        Dim dSLAScore As Decimal
        Dim objRecordset As ADODB.Recordset

        ' Keeps only finished measurements (end date present) whose start falls inside the range,
        ' joined to their SLA by name.
        sWhere = "(SLAMeasurement.SLAStartDate >= '" & sStart & "' And SLAMeasurement.SLAStartDate <= '" & sEnd & "' and SLAMeasurement.SLAEndDate is Not NULL and SLA.SLAName = SLAMeasurement.SLAName)"
        ' A single-space entry means no filter. Quotes are doubled so the text stays inside the
        ' SQL string literal.
        If EAModule.SelectedItem.Text <> " " Then
            sWhere = sWhere & " And (SLAMeasurement.EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "')"
        End If
        If SLA.SelectedItem.Text <> " " Then
            sWhere = sWhere & " And (SLAMeasurement.SLAName = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "')"
        End If

        Dim obj As Object
        obj = CreateObject("EasyAccess.biz")
        ' Deletes this agent's previous statistics first, so each click starts from an empty set
        ' instead of adding to older rows.
        oErrorInstr = obj.EADelete("SLAStatistic", "AgentID = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Reads up to 100000 rows. The SLA's own measurement is aliased SLASLAMeasurement to keep
        ' it apart from the measured value of the same name.
        objRecordset = obj.EAGet("SLA, SLAMeasurement", "SLAMeasurement.SLAName, SLAMeasurement.SLAStartDate, SLAMeasurement.SLAEndDate, SLAMeasurement.SLAMeasurement, SLA.SLAMeasurement as SLASLAMeasurement, SLAMeasurement.EAModuleID, SLA.Enabled ", sWhere, 100000, "EAModuleID", Session("LoginType"), Session("LoginID"), Session.SessionID)

        While objRecordset.EOF = False
            If IsDBNull(objRecordset.Fields("SLAName").Value) <> True Then
                sName = Replace((objRecordset.Fields("SLAName").Value), "'", "''")
            Else
                sName = " "
            End If

            If IsDBNull(objRecordset.Fields("SLAStartDate").Value) <> True Then
                sStartDate = (objRecordset.Fields("SLAStartDate").Value)
                sStartDatePage = Year(CDate(sStartDate)) & "-" & Month(CDate(sStartDate)) & "-" & Day(CDate(sStartDate)) & " " & Hour(CDate(sStartDate)) & ":" & Minute(CDate(sStartDate)) & ":" & Second(CDate(sStartDate))
                ' The same text is implicitly converted to a Date, which is later passed to
                ' CalculateOutage.
                dStartDate = Year(CDate(sStartDate)) & "-" & Month(CDate(sStartDate)) & "-" & Day(CDate(sStartDate)) & " " & Hour(CDate(sStartDate)) & ":" & Minute(CDate(sStartDate)) & ":" & Second(CDate(sStartDate))
                sEndDate = Year(CDate(sStartDate)) & "-" & Month(CDate(sStartDate)) & "-" & Day(CDate(sStartDate)) & " " & Hour(CDate(sStartDate)) & ":" & Minute(CDate(sStartDate)) & ":" & Second(CDate(sStartDate))
            Else
                sStartDatePage = " "
                sEndDate = " "
            End If

            If IsDBNull(objRecordset.Fields("SLAEndDate").Value) <> True Then
                ' sStartDate is reused here to hold the end date text before it is formatted.
                sStartDate = (objRecordset.Fields("SLAEndDate").Value)
                sEndDatePage = Year(CDate(sStartDate)) & "-" & Month(CDate(sStartDate)) & "-" & Day(CDate(sStartDate)) & " " & Hour(CDate(sStartDate)) & ":" & Minute(CDate(sStartDate)) & ":" & Second(CDate(sStartDate))
                dEndDate = Year(CDate(sStartDate)) & "-" & Month(CDate(sStartDate)) & "-" & Day(CDate(sStartDate)) & " " & Hour(CDate(sStartDate)) & ":" & Minute(CDate(sStartDate)) & ":" & Second(CDate(sStartDate))
                sEndDate = Year(CDate(sStartDate)) & "-" & Month(CDate(sStartDate)) & "-" & Day(CDate(sStartDate)) & " " & Hour(CDate(sStartDate)) & ":" & Minute(CDate(sStartDate)) & ":" & Second(CDate(sStartDate))
            Else
                ' An end date with no value is taken as the current time.
                sStartDate = CStr(Now)
                sEndDatePage = Year(CDate(sStartDate)) & "-" & Month(CDate(sStartDate)) & "-" & Day(CDate(sStartDate)) & " " & Hour(CDate(sStartDate)) & ":" & Minute(CDate(sStartDate)) & ":" & Second(CDate(sStartDate))
                dEndDate = Year(CDate(sStartDate)) & "-" & Month(CDate(sStartDate)) & "-" & Day(CDate(sStartDate)) & " " & Hour(CDate(sStartDate)) & ":" & Minute(CDate(sStartDate)) & ":" & Second(CDate(sStartDate))
                sEndDate = Year(CDate(sStartDate)) & "-" & Month(CDate(sStartDate)) & "-" & Day(CDate(sStartDate)) & " " & Hour(CDate(sStartDate)) & ":" & Minute(CDate(sStartDate)) & ":" & Second(CDate(sStartDate))
            End If

            If IsDBNull(objRecordset.Fields("SLASLAMeasurement").Value) <> True Then
                ' This is the SLA target. When it is null it becomes 0, so any score of zero or
                ' more is then classed as Violation.
                dSLAScore = Replace((objRecordset.Fields("SLASLAMeasurement").Value), "'", "''")
            Else
                dSLAScore = 0
            End If

            If IsDBNull(objRecordset.Fields("SLAMeasurement").Value) <> True Then
                sScore = Replace((objRecordset.Fields("SLAMeasurement").Value), "'", "''")
            Else
                ' When no measurement is stored, the score is computed by the component from the
                ' period and the SLA name.
                oOutage = obj.CalculateOutage(dStartDate, dEndDate, sName)
                sScore = CDec(oOutage)
            End If
            If IsDBNull(objRecordset.Fields("EAModuleID").Value) <> True Then
                sModuleID = Replace(objRecordset.Fields("EAModuleID").Value, "'", "''")
            Else
                sModuleID = " "
            End If
            'Check to see if Violation or not
            If CDec(sScore) < CDec(dSLAScore) Then
                ' Only a score strictly below the target counts as Within. With a target of 5, a
                ' score of 4.5 gives Within, while 5 or more gives Violation.
                sResult = "Within"
            Else
                sResult = "Violation"
            End If

            ' The row is inserted only when the Status filter asks for this same result. The next
            ' two blocks build the same statement.
            If Status.SelectedItem.Text = "Violation" And sResult = "Violation" Then
                sSQL = "Insert Into SLAStatistic values('"
                sSQL = sSQL & sName & "','"
                sSQL = sSQL & sStartDatePage & "','"
                sSQL = sSQL & sEndDatePage & "',"
                ' Decimals are converted to text, and a comma separator is swapped for a period so
                ' the SQL literal parses; 99,5 becomes 99.5.
                sSQL = sSQL & Replace(CStr(dSLAScore), ",", ".") & ","
                sSQL = sSQL & Replace(CStr(sScore), ",", ".") & ",'"
                ' The type column is always "Incident". The LoginID at the end is the value the
                ' delete above matches on.
                sSQL = sSQL & sModuleID & "', '" & "Incident" & "', '" & sResult & "', '" & Replace(CStr(Session("LoginID")), "'", "''") & "')"

                oErrorInstr = obj.EASQL(sSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            If Status.SelectedItem.Text = "Within" And sResult = "Within" Then
                sSQL = "Insert Into SLAStatistic values('"
                sSQL = sSQL & sName & "','"
                sSQL = sSQL & sStartDatePage & "','"
                sSQL = sSQL & sEndDatePage & "',"
                sSQL = sSQL & Replace(CStr(dSLAScore), ",", ".") & ","
                sSQL = sSQL & Replace(CStr(sScore), ",", ".") & ",'"
                sSQL = sSQL & sModuleID & "', '" & "Incident" & "', '" & sResult & "', '" & Replace(CStr(Session("LoginID")), "'", "''") & "')"

                oErrorInstr = obj.EASQL(sSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            ' A blank Status inserts every row, whatever its result.
            If Status.SelectedItem.Text = " " Then
                sSQL = "Insert Into SLAStatistic values('"
                sSQL = sSQL & sName & "','"
                sSQL = sSQL & sStartDatePage & "','"
                sSQL = sSQL & sEndDatePage & "',"
                sSQL = sSQL & Replace(CStr(dSLAScore), ",", ".") & ","
                sSQL = sSQL & Replace(CStr(sScore), ",", ".") & ",'"
                sSQL = sSQL & sModuleID & "', '" & "Incident" & "', '" & sResult & "', '" & Replace(CStr(Session("LoginID")), "'", "''") & "')"

                oErrorInstr = obj.EASQL(sSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            ' Advancing before the loop test is what ends the While once EOF is reached.
            objRecordset.MoveNext()
        End While
        objRecordset.Close()

        'END ADO STUFF
        obj = Nothing

        Session.Remove("SLAStats")
        ' The "Entries" marker is stored in the session under SLAStats after any earlier value is
        ' removed.
        Session.Add("SLAStats", "Entries")
        Session.Remove("SLAStatisticsDatagridPage")
        ' Returns the grid to its first page, since the rebuilt set may have fewer pages than the
        ' one last viewed.
        DataGrid1.CurrentPageIndex = 0
        If DataGrid1.Items.Count > 0 Then
            DataGrid1.CurrentPageIndex = 0
        End If

        Call BindData()

' Normal completion also falls through to this label. The state check closes the recordset only if
' an error left it open.
CatchException:
        If Not objRecordset Is Nothing AndAlso objRecordset.State = ADODB.ObjectStateEnum.adStateOpen Then objRecordset.Close()
    End Sub


End Class
