' Builds the outstanding-SLA statistics view when the button is clicked. The handler turns the
' page's date, module, SLA and status filters into a where clause over open SLA measurements
' joined to their SLA. It clears the current login's rows from the SLAStatistic table through a
' late-bound business object, then reads the matching measurements. For each measurement that
' passes the status filter, it writes one row back through the same object. Session values supply
' the login identity to every business call, and afterwards record the active statistics view and
' reset grid paging before BindData refreshes the grid.
Imports System.Data.SqlClient
Imports ADODB
Imports System.Web.Mail
Imports Microsoft.VisualBasic

Partial Public Class SLAStatistics
    Inherits System.Web.UI.Page

    Private Sub OutstandingSLAEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutstandingSLAEntries.Click

        ' Errors jump to ErrorHandler only when Tracing is "False"; with any other value no
        ' handler is set, so a runtime error propagates as an exception.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim SQLStatement As String
        Dim SLALocalTime, SLALocalTime1, LocalTime, LocalTime1 As String
        Dim SLAStartDate, SLAEndDate As String
        Dim SLAStartDate1, SLAEndDate1 As Date
        Dim SLASLAMeasurement1, SLAMeasurement As Decimal
        Dim Outage As Object
        Dim SLASLAName, EAModuleID As String
        Dim bizObject, oADExt1 As Object
        Dim o As ADODB.Recordset
        Dim SQLWhereClause As String
        Dim SLAType As String
        Dim o1 As String


        ' Which start date to use?
        If IsDate(StartDate.Text) Then
            ' The date parts are joined without zero padding, so a start of five past nine gives a
            ' time part of 9:5:0.
            SLALocalTime = Year(CType(StartDate.Text, Date)) & "-" & Month(CType(StartDate.Text, Date)) & "-" & Day(CType(StartDate.Text, Date)) & " " & Hour(CType(StartDate.Text, Date)) & ":" & Minute(CType(StartDate.Text, Date)) & ":" & Second(CType(StartDate.Text, Date))
        Else
            ' An empty or unparseable start box falls back to a far-past bound, so the range stays
            ' open on that side.
            SLALocalTime = "2000" & "-" & "01" & "-" & "01" & " " & "12" & ":" & "00" & ":" & "00"
        End If

        If IsDate(EndDate.Text) Then
            SLALocalTime1 = Year(CType(EndDate.Text, Date)) & "-" & Month(CType(EndDate.Text, Date)) & "-" & Day(CType(EndDate.Text, Date)) & " " & Hour(CType(EndDate.Text, Date)) & ":" & Minute(CType(EndDate.Text, Date)) & ":" & Second(CType(EndDate.Text, Date))
        Else
            ' An unparseable end box falls back to a far-future bound, mirroring the start
            ' default.
            SLALocalTime1 = "2120" & "-" & "01" & "-" & "01" & " " & "12" & ":" & "00" & ":" & "00"
        End If

        ' Only measurements whose SLAEndDate is NULL match, and the SLA row is joined on an equal
        ' SLAName, so each result carries both the measured value and the SLA's own threshold.
        SQLWhereClause = "(SLAMeasurement.SLAStartDate >= '" & SLALocalTime & "' And SLAMeasurement.SLAStartDate <= '" & SLALocalTime1 & "' and SLAMeasurement.SLAEndDate is NULL and SLA.SLAName = SLAMeasurement.SLAName)"

        ' A single-space list item means no module filter; otherwise the selected text is compared
        ' with quotes doubled.
        If EAModule.SelectedItem.Text <> " " Then
            SQLWhereClause = SQLWhereClause & " And " & "(SLAMeasurement.EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "')"
        End If

        If SLA.SelectedItem.Text <> " " Then
            SQLWhereClause = SQLWhereClause & " And " & "(SLAMeasurement.SLAName = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "')"
        End If

        ' The same object performs the delete of this login's SLAStatistic rows, the measurement
        ' read and every insert. The delete must run first so the table holds only this click's
        ' results.
        bizObject = CreateObject("EasyAccess.biz")

        ' Délete räus vun der temporärer Tabell
        oADExt1 = bizObject.EADelete("SLAStatistic", "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' Maachen Stack fir den Ozog
        o = bizObject.EAGet("SLA, SLAMeasurement", "SLAMeasurement.SLAName, SLAMeasurement.SLAStartDate, SLAMeasurement.SLAEndDate, SLAMeasurement.SLAMeasurement, SLA.SLAMeasurement as SLASLAMeasurement, SLAMeasurement.EAModuleID, SLAMeasurement.EAModule, SLA.Enabled ", SQLWhereClause, 100000, "EAModuleID", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' Füllen d'DB mat den Entrée déi direct aus der SLAMeasurement an d'Statistiquen iwnerholen
        While Not o.EOF
            ' A NULL SLA name becomes a single space, which is also what CalculateOutage receives
            ' for that row.
            If Not IsDBNull(o.Fields("SLAName").Value) Then
                SLASLAName = Replace(o.Fields("SLAName").Value, "'", "''")
            Else
                SLASLAName = " "
            End If

            ' Sicheren der éischter Kéier wou de SLA gebrach gouf am SLAStartDAte (differnt wéi bäi normalen EA wou de min date do ass an d'aner dun méi séier erneit gi wa méi SLA-measurement kommen)
            If Not IsDBNull(o.Fields("SLAStartDate").Value) Then
                ' The field value is stored in a String and then read back by Year, Month and the
                ' other date functions, so both conversions follow the current culture.
                LocalTime = o.Fields("SLAStartDate").Value

                ' November 2003 Change

                SLAStartDate = Year(LocalTime) & "-" & Month(LocalTime) & "-" & Day(LocalTime) & " " & Hour(LocalTime) & ":" & Minute(LocalTime) & ":" & Second(LocalTime)
                ' Assigning the built text to a Date parses it back; this Date value, not the
                ' text, is passed to CalculateOutage.
                SLAStartDate1 = Year(LocalTime) & "-" & Month(LocalTime) & "-" & Day(LocalTime) & " " & Hour(LocalTime) & ":" & Minute(LocalTime) & ":" & Second(LocalTime)
                o1 = Year(LocalTime) & "-" & Month(LocalTime) & "-" & Day(LocalTime) & " " & Hour(LocalTime) & ":" & Minute(LocalTime) & ":" & Second(LocalTime)

                ' November 2003 Change

            Else
                ' SLAStartDate1 is not reset here, so it keeps the previous row's value, or the
                ' Date default on the first row, for any outage calculation.
                SLAStartDate = " "
                o1 = " "
            End If

            ' Benotzen dette fir den SLAEndDate ze setzen wann nach net do oder wann do
            If Not IsDBNull(o.Fields("SLAEndDate").Value) Then

                LocalTime = o.Fields("SLAEndDate").Value
                SLAEndDate = Year(LocalTime) & "-" & Month(LocalTime) & "-" & Day(LocalTime) & " " & Hour(LocalTime) & ":" & Minute(LocalTime) & ":" & Second(LocalTime)
                SLAEndDate1 = Year(LocalTime) & "-" & Month(LocalTime) & "-" & Day(LocalTime) & " " & Hour(LocalTime) & ":" & Minute(LocalTime) & ":" & Second(LocalTime)
                LocalTime1 = Year(LocalTime) & "-" & Month(LocalTime) & "-" & Day(LocalTime) & " " & Hour(LocalTime) & ":" & Minute(LocalTime) & ":" & Second(LocalTime)

            Else
                ' Because the where clause selects only NULL end dates, this branch is the normal
                ' path. The current time gives SLAEndDate1 an end for the outage calculation.
                LocalTime = Now
                SLAEndDate = Year(LocalTime) & "-" & Month(LocalTime) & "-" & Day(LocalTime) & " " & Hour(LocalTime) & ":" & Minute(LocalTime) & ":" & Second(LocalTime)
                SLAEndDate1 = Year(LocalTime) & "-" & Month(LocalTime) & "-" & Day(LocalTime) & " " & Hour(LocalTime) & ":" & Minute(LocalTime) & ":" & Second(LocalTime)
                LocalTime1 = Year(LocalTime) & "-" & Month(LocalTime) & "-" & Day(LocalTime) & " " & Hour(LocalTime) & ":" & Minute(LocalTime) & ":" & Second(LocalTime)
                ' The text marker "NULL" replaces the formatted time, so the insert writes a real
                ' SQL NULL instead of a quoted timestamp.
                SLAEndDate = "NULL"
            End If

            If Not IsDBNull(o.Fields("SLASLAMeasurement").Value) Then
                ' The doubled-quote text is converted to Decimal under the current culture.
                SLASLAMeasurement1 = Replace(o.Fields("SLASLAMeasurement").Value, "'", "''")
            Else
                ' With a missing threshold of 0, any measurement of 0 or more is classed as a
                ' Violation.
                SLASLAMeasurement1 = 0
            End If

            SLASLAMeasurement1 = SLASLAMeasurement1

            If Not IsDBNull(o.Fields("SLAMeasurement").Value) Then
                SLAMeasurement = Replace(o.Fields("SLAMeasurement").Value, "'", "''")
            Else
                ' When no measured value is stored, the outage is computed from the row's start
                ' Date to its end Date (now, for open rows) for this SLA name. The Object result
                ' is then converted to Decimal.
                Outage = bizObject.CalculateOutage(SLAStartDate1, SLAEndDate1, SLASLAName)
                SLAMeasurement = Outage
            End If

            If Not IsDBNull(o.Fields("EAModuleID").Value) Then
                EAModuleID = Replace(o.Fields("EAModuleID").Value, "'", "''")
            Else
                EAModuleID = " "
            End If

            ' The comparison is strict, so a measurement equal to the threshold counts as a
            ' Violation: with a threshold of 5, 4.9 is Within and 5 is a Violation.
            If SLAMeasurement < SLASLAMeasurement1 Then
                SLAType = "Within"
            Else
                SLAType = "Violation"
            End If

            ' The three Status blocks are exclusive. Violation and Within keep only matching rows,
            ' a blank Status keeps all rows, and any other Status text inserts nothing.
            If Status.SelectedItem.Text = "Violation" And SLAType = "Violation" Then

                ' Values are positional: name, start, end, SLA threshold, measurement, module id,
                ' module, type and login, in the table's column order.
                SQLStatement = "Insert Into SLAStatistic values('"

                ' Füllen d'DB mat den Entrée déi direct aus der SLAMeasurement an d'Statistiquen iwnerholen
                SQLStatement = SQLStatement & SLASLAName & "','"
                SQLStatement = SQLStatement & SLAStartDate & "',"
                If SLAEndDate = "NULL" Then
                    SQLStatement = SQLStatement & "NULL" & ","
                Else
                    SQLStatement = SQLStatement & "'" & SLAEndDate & "',"
                End If

                ' Decimals are turned into text under the current culture, so a comma separator
                ' such as 4,5 is rewritten as 4.5 to read as a numeric SQL literal.
                SQLStatement = SQLStatement & Replace(SLASLAMeasurement1, ",", ".") & ","
                SQLStatement = SQLStatement & Replace(SLAMeasurement, ",", ".") & ",'"

                ' Appending an empty string turns a DBNull module into empty text before the quote
                ' doubling.
                SQLStatement = SQLStatement & EAModuleID & "', '" & Replace(o.Fields("EAModule").Value & "", "'", "''") & "', '" & SLAType & "', '" & Replace(Session("LoginID"), "'", "''") & "')"

                oADExt1 = bizObject.EASQL(SQLStatement, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            If Status.SelectedItem.Text = "Within" And SLAType = "Within" Then

                SQLStatement = "Insert Into SLAStatistic values('"

                ' Füllen d'DB mat den Entrée déi direct aus der SLAMeasurement an d'Statistiquen iwnerholen
                SQLStatement = SQLStatement & SLASLAName & "','"
                SQLStatement = SQLStatement & SLAStartDate & "',"
                If SLAEndDate = "NULL" Then
                    SQLStatement = SQLStatement & "NULL" & ","
                Else
                    SQLStatement = SQLStatement & "'" & SLAEndDate & "',"
                End If

                SQLStatement = SQLStatement & Replace(SLASLAMeasurement1, ",", ".") & ","
                SQLStatement = SQLStatement & Replace(SLAMeasurement, ",", ".") & ",'"

                SQLStatement = SQLStatement & EAModuleID & "', '" & Replace(o.Fields("EAModule").Value & "", "'", "''") & "', '" & SLAType & "', '" & Replace(Session("LoginID"), "'", "''") & "')"

                oADExt1 = bizObject.EASQL(SQLStatement, Session("LoginType"), Session("LoginID"), Session.SessionID)

            End If

            ' A blank Status keeps every row, whichever type it was given.
            If Status.SelectedItem.Text = " " Then

                SQLStatement = "Insert Into SLAStatistic values('"

                ' Füllen d'DB mat den Entrée déi direct aus der SLAMeasurement an d'Statistiquen iwnerholen
                SQLStatement = SQLStatement & SLASLAName & "','"
                SQLStatement = SQLStatement & SLAStartDate & "',"
                If SLAEndDate = "NULL" Then
                    SQLStatement = SQLStatement & "NULL" & ","
                Else
                    SQLStatement = SQLStatement & "'" & SLAEndDate & "',"
                End If

                SQLStatement = SQLStatement & Replace(SLASLAMeasurement1, ",", ".") & ","
                SQLStatement = SQLStatement & Replace(SLAMeasurement, ",", ".") & ",'"

                SQLStatement = SQLStatement & EAModuleID & "', '" & Replace(o.Fields("EAModule").Value & "", "'", "''") & "', '" & SLAType & "', '" & Replace(Session("LoginID"), "'", "''") & "')"

                oADExt1 = bizObject.EASQL(SQLStatement, Session("LoginType"), Session("LoginID"), Session.SessionID)

            End If


            ' Without this step the loop would never reach EOF.
            o.MoveNext()

        End While

        o.Close()

        bizObject = Nothing

        ' Delete Remember CurrentPage
        Session.Remove("SLAStats")
        ' Add Outage Page Settings
        Session.Add("SLAStats", "OutstandingEntries")
        ' After the view name is stored in SLAStats, the remembered grid page is dropped and the
        ' index is set to zero, so BindData starts the new result set on its first page.
        Session.Remove("SLAStatisticsDatagridPage")
        DataGrid1.CurrentPageIndex = 0

        ' November 2003 Change
        If DataGrid1.Items.Count > 0 Then
            DataGrid1.CurrentPageIndex = 0
        End If
        ' - Week 44 Change
        BindData()

' Normal completion also falls through to this label. The handler only releases the recordset and
' the business object, so a caught error ends the click without any message and skips the grid refresh.
ErrorHandler:
        ' The recordset is Nothing if the error came before the read, and Close is called only
        ' while it is still open.
        If Not o Is Nothing Then
            If o.State <> ObjectStateEnum.adStateClosed Then o.Close()
        End If
        ' The reference is released here as well, because an error can skip the earlier release.
        bizObject = Nothing

    End Sub

End Class
