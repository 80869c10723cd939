' Rebuilds the current user's rows in the SLAStatistic table from SLA measurements that match the
' page's module, date-range, SLA and status filters, then rebinds the grid. The click handler
' builds a WHERE clause from the controls and deletes the user's earlier rows. It reads the joined
' SLA and SLAMeasurement rows through the late-bound business object, classes each one as Within
' or Violation, and inserts the ones the status filter keeps. It finally records which view is
' active in session and resets the grid's paging before BindData runs.
Imports EasyAccess.Syssettings
Imports Biz.customLogin
Imports Microsoft.VisualBasic

Partial Class SLAStatistics
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs the whole refresh in one pass: the delete, read and insert calls must happen in this
    ''' order, because the grid reads from SLAStatistic only after the inserts finish.
    ''' </summary>
    Private Sub ShowSLAEntries_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowSLAEntries.Click
        ' When tracing is switched off, any runtime error jumps to the label at the end of the
        ' handler, and the rest of the refresh is skipped. Otherwise the error propagates
        ' normally.
        If Session("Tracing") = "False" Then
            On Error GoTo MyErrorHandler
        End If

        Dim SQL As String
        Dim SLAStartDate As String
        Dim SLAEndDate As String
        Dim SoundAlarmStart As Date
        Dim SoundAlarmEnd As Date
        Dim SLAName As String
        Dim EAModuleID As String
        Dim EAModuleName As String
        Dim SLAMeasurement As Decimal
        Dim SLAOutage As Decimal
        Dim SLAStatus As String
        Dim Criteria As String
        Dim WithinCriteria As String
        Dim EndWithinCriteria As String
        Dim tmpSLADate As String
        Dim tmpSLAStartDate As String
        Dim tmpSLAEndDate As String
        Dim OutageMinutes

        'Get the selected criterias on the webpage
        If IsNothing(EAModule.SelectedItem) = False Then
            If Trim(EAModule.SelectedItem.Text) <> "" Then
                ' Criteria starts as Nothing, and Trim turns that into an empty string. So without
                ' a module selection the date branch below takes its first form.
                Criteria = "SLAMeasurement.EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        'Date
        If IsDate(StartDate.Text) Then
            ' Rebuilds the date as year-month-day hour:minute:second without zero padding, so
            ' minute 7 is written as 7 rather than 07.
            WithinCriteria = Year(CDate(StartDate.Text)) & "-" & Month(CDate(StartDate.Text)) & "-" & Day(CDate(StartDate.Text)) & " " & Hour(CDate(StartDate.Text)) & ":" & Minute(CDate(StartDate.Text)) & ":" & Second(CDate(StartDate.Text))
        Else
            ' With no valid start date, a far-back bound is used so that the range is open on that
            ' side.
            WithinCriteria = "2000-01-01 12:00:00"
        End If

        If IsDate(EndDate.Text) Then
            EndWithinCriteria = Year(CDate(EndDate.Text)) & "-" & Month(CDate(EndDate.Text)) & "-" & Day(CDate(EndDate.Text)) & " " & Hour(CDate(EndDate.Text)) & ":" & Minute(CDate(EndDate.Text)) & ":" & Second(CDate(EndDate.Text))
        Else
            ' With no valid end date, a far-future bound makes the range open at the top.
            EndWithinCriteria = "2120-01-01 12:00:00"
        End If

        'Add the date to the criteria, if we have already some criterias, then we need an AND
        If Trim(Criteria) = "" Then
            ' The range is inclusive on both ends and filters on the measurement's start time
            ' only.
            Criteria = "SLAMeasurement.SLAStartDate >= '" & WithinCriteria & "' And SLAMeasurement.SLAStartDate <= '" & EndWithinCriteria & "' and SLA.SLAName = SLAMeasurement.SLAName"
        Else
            Criteria = "(" & Criteria & " and SLAMeasurement.SLAStartDate >= '" & WithinCriteria & "' And SLAMeasurement.SLAStartDate <= '" & EndWithinCriteria & "' and SLA.SLAName = SLAMeasurement.SLAName)"
        End If

        'If the criteria is not empty then add an AND in frond of it
        If Trim(Criteria) <> "" Then
            ' Wraps the clause in parentheses so that the SLA-name filter below is appended with
            ' AND outside the grouped conditions.
            Criteria = "(" & Criteria & " And SLA.SLAName = SLAMeasurement.SLAName)"
        Else
            'Join the SLA-tabels....
            Criteria = "SLA.SLAName = SLAMeasurement.SLAName"
        End If

        If IsNothing(SLA.SelectedItem) = False Then
            If Trim(SLA.SelectedItem.Text) <> "" Then
                ' Single quotes are doubled so that names containing an apostrophe stay inside the
                ' SQL string literal.
                Criteria = Criteria & " And SLA.SLAName = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        ' Late-bound COM object, so its member calls are resolved only at run time.
        Dim EasyAccess As Object = CreateObject("EasyAccess.biz")

        'Delete the previous content of the SLAStatistis database
        EasyAccess.EADelete("SLAStatistic", "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)

        'Retrieve all the SLA's from the database, sorted by EAModuleID
        Dim ObjectList As Object = EasyAccess.EAGet("SLA, SLAMeasurement", "SLAMeasurement.SLAName, SLAMeasurement.SLAStartDate, SLAMeasurement.SLAEndDate, SLAMeasurement.SLAMeasurement, SLA.SLAMeasurement as SLASLAMeasurement, SLAMeasurement.EAModuleID, SLAMeasurement.EAModule, SLA.Enabled ", Criteria, 100000, "EAModuleID", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The returned object is treated as an ADO recordset and walked forward until EOF.
        Dim ReadRS As ADODB.Recordset = ObjectList
        'Now read all the records one by one
        Do While ReadRS.EOF = False

            'Get the SLA name.
            If IsDBNull(ReadRS.Fields("SLAName").Value) = True Then
                SLAName = " "
            Else
                SLAName = Replace(ReadRS.Fields("SLAName").Value, "'", "''")
            End If

            'Format the SLAStartDate.
            If IsDBNull(ReadRS.Fields("SLAStartDate").Value) = True Then
                SLAStartDate = " "
                tmpSLAStartDate = " "
            Else
                ' The field value is converted to a string here, and each Year, Month and similar
                ' call parses it back.
                tmpSLADate = ReadRS.Fields("SLAStartDate").Value
                SLAStartDate = Year(tmpSLADate) & "-" & Month(tmpSLADate) & "-" & Day(tmpSLADate) & " " & Hour(tmpSLADate) & ":" & Minute(tmpSLADate) & ":" & Second(tmpSLADate)
                ' Assigning the built string to a Date parses it again. When the start date is
                ' null, this variable keeps whatever value it held from an earlier row.
                SoundAlarmStart = Year(tmpSLADate) & "-" & Month(tmpSLADate) & "-" & Day(tmpSLADate) & " " & Hour(tmpSLADate) & ":" & Minute(tmpSLADate) & ":" & Second(tmpSLADate)
                tmpSLAStartDate = Year(tmpSLADate) & "-" & Month(tmpSLADate) & "-" & Day(tmpSLADate) & " " & Hour(tmpSLADate) & ":" & Minute(tmpSLADate) & ":" & Second(tmpSLADate)
            End If

            'Format the SLAEndDate.
            If IsDBNull(ReadRS.Fields("SLAEndDate").Value) = True Then
                ' A measurement with no end time is treated as still running up to the current
                ' time.
                tmpSLADate = Now
                SLAEndDate = Year(tmpSLADate) & "-" & Month(tmpSLADate) & "-" & Day(tmpSLADate) & " " & Hour(tmpSLADate) & ":" & Minute(tmpSLADate) & ":" & Second(tmpSLADate)
                SoundAlarmEnd = Year(tmpSLADate) & "-" & Month(tmpSLADate) & "-" & Day(tmpSLADate) & " " & Hour(tmpSLADate) & ":" & Minute(tmpSLADate) & ":" & Second(tmpSLADate)
                tmpSLAEndDate = Year(tmpSLADate) & "-" & Month(tmpSLADate) & "-" & Day(tmpSLADate) & " " & Hour(tmpSLADate) & ":" & Minute(tmpSLADate) & ":" & Second(tmpSLADate)
            Else
                tmpSLADate = ReadRS.Fields("SLAEndDate").Value
                SLAEndDate = Year(tmpSLADate) & "-" & Month(tmpSLADate) & "-" & Day(tmpSLADate) & " " & Hour(tmpSLADate) & ":" & Minute(tmpSLADate) & ":" & Second(tmpSLADate)
                SoundAlarmEnd = Year(tmpSLADate) & "-" & Month(tmpSLADate) & "-" & Day(tmpSLADate) & " " & Hour(tmpSLADate) & ":" & Minute(tmpSLADate) & ":" & Second(tmpSLADate)
                tmpSLAEndDate = Year(tmpSLADate) & "-" & Month(tmpSLADate) & "-" & Day(tmpSLADate) & " " & Hour(tmpSLADate) & ":" & Minute(tmpSLADate) & ":" & Second(tmpSLADate)
            End If

            If IsDBNull(ReadRS.Fields("SLASLAMeasurement").Value) = True Then
                SLAMeasurement = 0
            Else
                ' The agreed target is converted from the field into a Decimal, and a null target
                ' becomes 0.
                SLAMeasurement = Replace(ReadRS.Fields("SLASLAMeasurement").Value, "'", "''")
            End If
            ' The agreement's target and the stored measurement are both in minutes, as the
            ' other views compare them.

            If IsDBNull(ReadRS.Fields("SLAMeasurement").Value) = True Then

                ' The outage is only worked out when the measurement has none stored.
                OutageMinutes = EasyAccess.CalculateOutage(SoundAlarmStart, SoundAlarmEnd, SLAName)
                ' The outage comes back from the business object, measured from the start to the
                ' end times computed above.
                SLAOutage = OutageMinutes
            Else
                SLAOutage = Replace(ReadRS.Fields("SLAMeasurement").Value, "'", "''")
            End If

            If IsDBNull(ReadRS.Fields("EAModuleID").Value) = True Then
                EAModuleID = " "
            Else
                EAModuleID = Replace(ReadRS.Fields("EAModuleID").Value, "'", "''")
            End If

            ' Appending an empty string turns a DBNull module name into an empty string, so no
            ' null check is needed here.
            EAModuleName = Replace(ReadRS.Fields("EAModule").Value & "", "'", "''")

            ' A tie counts as a violation. For a target of 60, an outage of 59 is Within and an
            ' outage of 60 is Violation.
            If SLAOutage < SLAMeasurement Then
                SLAStatus = "Within"
            Else
                SLAStatus = "Violation"
            End If

            'Start to build the SQL Statement
            If Status.SelectedItem.Text = "Violation" And SLAStatus = "Violation" Then
                ' The values are written by column position, so they must follow the column order
                ' of SLAStatistic.
                SQL = "Insert Into SLAStatistic values('"
                SQL = SQL & SLAName & "','"
                SQL = SQL & SLAStartDate & "',"
                ' This test compares against the text NULL. The formatted dates built above are
                ' written as quoted literals.
                If SLAEndDate = "NULL" Then
                    SQL = SQL & "NULL,"
                Else
                    SQL = SQL & "'" & SLAEndDate & "',"
                End If
                ' Decimal-to-string conversion follows the current culture, so a value shown as
                ' 12,5 is rewritten as 12.5 for the SQL literal.
                SQL = SQL & Replace(SLAMeasurement, ",", ".") & ","
                SQL = SQL & Replace(SLAOutage, ",", ".") & ",'"
                SQL = SQL & EAModuleID & "', '"
                SQL = SQL & EAModuleName & "', '"
                SQL = SQL & SLAStatus & "', '"
                ' The agent ID is stored with each row. It matches the key used by the delete at
                ' the start.
                SQL = SQL & Replace(Session("LoginID"), "'", "''") & "')"

                'Insert the record into the SLA Statistics database
                EasyAccess.EASQL(SQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If


            'Did we select SLAs that were Within, or are we viewing both violations and Within statistics
            If Status.SelectedItem.Text = "Within" And SLAStatus = "Within" Then

                'Start to build the SQL Statement
                SQL = "Insert Into SLAStatistic values('"
                ' Same column layout as the Violation insert, used when the status filter asks for
                ' Within rows only.
                SQL = SQL & SLAName & "','"
                SQL = SQL & SLAStartDate & "',"
                If SLAEndDate = "NULL" Then
                    SQL = SQL & "NULL,"
                Else
                    SQL = SQL & "'" & SLAEndDate & "',"
                End If
                ' The comma-to-period rewrite is needed here too, because both numbers pass
                ' through culture-dependent string conversion.
                SQL = SQL & Replace(SLAMeasurement, ",", ".") & ","
                SQL = SQL & Replace(SLAOutage, ",", ".") & ",'"
                SQL = SQL & EAModuleID & "', '"
                SQL = SQL & EAModuleName & "', '"
                SQL = SQL & SLAStatus & "', '"
                SQL = SQL & Replace(Session("LoginID"), "'", "''") & "')"

                'Insert the record into the SLA Statistics database
                EasyAccess.EASQL(SQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If


            'Weare displaying both violations and Within statistics
            If Status.SelectedItem.Text = " " Then

                'Start to build the SQL Statement
                SQL = "Insert Into SLAStatistic values('"
                ' A single-space status selection stands for no filter, so every row is inserted
                ' with its computed status.
                SQL = SQL & SLAName & "','"
                SQL = SQL & SLAStartDate & "',"

                ' The same end-date handling as the two filtered inserts above.
                If SLAEndDate = "NULL" Then
                    SQL = SQL & "NULL,"
                Else
                    SQL = SQL & "'" & SLAEndDate & "',"
                End If

                ' The numeric columns are written unquoted, so they must be valid SQL numbers
                ' after the separator rewrite.
                SQL = SQL & Replace(SLAMeasurement, ",", ".") & ","
                SQL = SQL & Replace(SLAOutage, ",", ".") & ",'"
                SQL = SQL & EAModuleID & "', '"
                SQL = SQL & EAModuleName & "', '"
                SQL = SQL & SLAStatus & "', '"
                SQL = SQL & Replace(Session("LoginID"), "'", "''") & "')"

                'Insert the record into the SLA Statistics database
                EasyAccess.EASQL(SQL, Session("LoginType"), Session("LoginID"), Session.SessionID)

            End If

            'Move to the next SLA and do the same
            ReadRS.MoveNext()

        Loop


        ' Stores the marker Entries under SLAStats and replaces any earlier value, before BindData
        ' is called.
        Session.Remove("SLAStats")
        Session.Add("SLAStats", "Entries")

        ' The new result set can have fewer pages than before, so the saved page number is dropped
        ' and paging returns to the first page.
        Session.Remove("SLAStatisticsDatagridPage")
        DataGrid1.CurrentPageIndex = 0

        'Rebind the Grid
        If DataGrid1.Items.Count > 0 Then
            DataGrid1.CurrentPageIndex = 0
        End If

        ' Binds the grid only after all inserts have been sent.
        BindData()

' Error target for the On Error jump above. Reaching it just leaves the handler.
MyErrorHandler:
    End Sub

End Class
