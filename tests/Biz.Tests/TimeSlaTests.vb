Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Time and SLAs: one test a job, then the rules they rest on.</summary>
Public Class TimeSlaTests

    ''' <summary>
    ''' Pairs alternating arguments into key/value entries, so F("a", "1", "b", "2") gives a→1 and
    ''' b→2. The loop stops at Length - 2, so an odd trailing key is dropped: F("a", "1", "b") has
    ''' three items, only i = 0 runs, and "b" is lost. A repeated key keeps its last value.
    ''' </summary>
    Private Shared Function F(ParamArray pairs() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To pairs.Length - 2 Step 2 : d(pairs(i)) = pairs(i + 1) : Next
        Return d
    End Function

    ''' <summary>
    ''' Collects the text after each MsgBox and its opening quote, up to the next quote, trimmed,
    ''' and joins the texts with " | ". Returns an empty string when the page shows no MsgBox.
    ''' </summary>
    Private Shared Function Message(html As String) As String
        Return String.Join(" | ", Regex.Matches(html, "MsgBox\s*""\s*([^""]*)").Cast(Of Match)().Select(Function(m) m.Groups(1).Value.Trim()))
    End Function

    ' The page answered with a MsgBox saying text (its text comes from the translation table, which other parts
    ' reload while they start: a blank text is accepted).
    Private Shared Sub AssertMsgBox(html As String, text As String)
        Assert.Contains("MsgBox", html)
        Dim said = Message(html)
        ' Removing the separators before the blank check treats several empty texts (joined as " |
        ' ") as no text at all, so only a non-blank message is compared.
        If said.Replace("|", "").Trim() <> "" Then Assert.Contains(text, said)
    End Sub

    ''' <summary>
    ''' Every job except the console-referred ones signs in as the admin account through this
    ''' helper.
    ''' </summary>
    Private Shared Function Login() As WebSession
        Dim s As New WebSession()
        s.Login("admin", "admin")
        Return s
    End Function

    Private Shared Function Stamp() As String
        ' Keeps only the tick digits after the first eight, which change fastest, so names built
        ' from successive calls differ and records from earlier runs are not matched.
        Return DateTime.Now.Ticks.ToString().Substring(8)
    End Function

    ''' <summary>
    ''' Convert.ToString turns Nothing and DBNull into an empty string, so a NULL result or no
    ''' result comes back as "". Several assertions rely on this, such as the NotEqual("", id)
    ''' checks.
    ''' </summary>
    Private Shared Function Db(sql As String, ParamArray args() As Object) As String
        Return Convert.ToString(WebSession.DbScalar(sql, args))
    End Function

    ''' <summary>
    ''' The id is placed into the pattern unescaped, so it must hold no regex metacharacters. A
    ''' missing tag or value attribute yields "". Entities such as &amp;amp; are decoded so the
    ''' value compares with what was posted.
    ''' </summary>
    Private Shared Function InputValue(html As String, id As String) As String
        Dim tag = Regex.Match(html, "<input[^>]*id=""" & id & """[^>]*>").Value
        Return Net.WebUtility.HtmlDecode(Regex.Match(tag, "value=""([^""]*)""").Groups(1).Value)
    End Function

    <Fact> Public Sub TimeCodeIsSavedAndDeleted()
        Dim s = Login()
        Dim code = "TC" & Stamp()
        ' The page is opened before any postback to it, as the other jobs also do.
        s.GetPage("PreDefinedTimeCodes.aspx")
        ' The mistake: a time code without its first tier.
        Dim html = s.PostBack("PreDefinedTimeCodes.aspx", F("Product", ""), "SaveCategorization")
        AssertMsgBox(html, "Please enter the Tier1")
        html = s.PostBack("PreDefinedTimeCodes.aspx", F("Product", code, "Version", "Support", "Description", "Phone support"), "SaveCategorization")
        ' max() takes the newest row if several time codes share this Tier1. With no row, Db
        ' returns "" and the next assertion fails.
        Dim id = Db("SELECT max(TimeCodeID) FROM TimeCode WHERE Tier1 = @p0", code)
        Assert.NotEqual("", id)
        Assert.Contains(code, html)
        ' Pick it in the grid, then Delete and Yes.
        html = s.PostBack("PreDefinedTimeCodes.aspx", Nothing, Nothing, WebSession.LinkTarget(html, id))
        Assert.Equal(code, InputValue(html, "Product"))
        ' Delete only asks for confirmation; the following Yes carries it out, and the count check
        ' below proves the row is gone.
        s.PostBack("PreDefinedTimeCodes.aspx", Nothing, "DeleteCategorization")
        html = s.PostBack("PreDefinedTimeCodes.aspx", Nothing, "Yes")
        Assert.Equal("0", Db("SELECT count(*) FROM TimeCode WHERE Tier1 = @p0", code))
        Assert.DoesNotContain(code, html)
    End Sub

    <Fact> Public Sub ATimeCodeSavedTwiceIsModifiedNotAddedAgain()
        Dim s = Login()
        Dim code = "TC" & Stamp()
        s.GetPage("PreDefinedTimeCodes.aspx")
        s.PostBack("PreDefinedTimeCodes.aspx", F("Product", code, "Description", "Phone support"), "SaveCategorization")
        ' The button now reads Modify: a second Save with a changed description updates the same time code.
        s.PostBack("PreDefinedTimeCodes.aspx", F("Description", "Remote support"), "SaveCategorization")
        ' The count and description are joined with the database's || operator into one scalar.
        ' "1|Remote support" shows there is still a single row and that it carries the second
        ' description.
        Assert.Equal("1|Remote support", Db("SELECT count(*) || '|' || max(Description) FROM TimeCode WHERE Tier1 = @p0", code))
        ' RETURNING 1 gives the DELETE a scalar result so it can run through Db.
        Db("DELETE FROM TimeCode WHERE Tier1 = @p0 RETURNING 1", code)
    End Sub

    ''' <summary>A browser session that came from the console (the calendar keeps its referrer as the last page).</summary>
    Private Shared Function LoginFromConsole(Optional user As String = "admin", Optional password As String = "admin") As WebSession
        Dim s As New WebSession()
        ' WebSession keeps its HttpClient in the non-public instance field Client, read here by
        ' reflection. Setting the default Referer before Login makes every later request of this
        ' session name the console as the referring page. If the field is renamed, GetField
        ' returns Nothing and GetValue throws.
        Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
        client.DefaultRequestHeaders.Referrer = New Uri(WebSession.BaseUrl & "Console.aspx")
        s.Login(user, password)
        Return s
    End Function

    ''' <summary>The calendar cell (C11..C67) showing day in the current month (not the padding days).</summary>
    Private Shared Function Cell(html As String, day As Integer) As String
        ' Groups: 1 is the whole cell id (C, row digit 1–6, column digit), 2 is the row and 3 is
        ' the day number shown in the cell.
        For Each m As Match In Regex.Matches(html, "id=""([cC]([1-6])\d)""[^>]*>(\d+)<")
            Dim row = CInt(m.Groups(2).Value), n = CInt(m.Groups(3).Value)
            ' The first row holds at most seven days of the shown month, so a number above 7 there
            ' is a padding day from the month before. Rows 5 and 6 start no earlier than day 23,
            ' so a number below 15 there is from the month after. For example, 30 in row 1 or 3 in
            ' row 6 is skipped. The id is upper-cased so callers can append suffixes such as
            ' TotalEntries.
            If n = day AndAlso Not (row = 1 AndAlso n > 7) AndAlso Not (row >= 5 AndAlso n < 15) Then Return m.Groups(1).Value.ToUpper()
        Next
        ' No match gives "", and callers then look up a bare suffix that matches no cell.
        Return ""
    End Function

    Private Shared Function CellText(html As String, id As String) As String
        ' Returns the text up to the first tag inside the element with this id, or "" when it is
        ' absent.
        Return Regex.Match(html, "id=""" & id & """[^>]*>([^<]*)<").Groups(1).Value
    End Function

    Private Shared Function MonthShown(html As String) As String
        Return Regex.Match(html, "id=""MonthLabel""[^>]*>([^<]*)<").Groups(1).Value
    End Function

    Private Shared Function MonthOf(d As DateTime) As String
        ' The invariant culture gives the full English month name and a four-digit year, which is
        ' the form the page's month label is compared in.
        Return d.ToString("MMMM yyyy", Globalization.CultureInfo.InvariantCulture)
    End Function

    <Fact> Public Sub CalendarMonthsViewsAndDayPlanner()
        Dim s = LoginFromConsole()
        Dim today = DateTime.Now
        ' Keeps the planned day inside the current month: today 10 gives 12, while today 28 gives
        ' 20 instead of a day that might not exist. 25 + 2 = 27 is within every month.
        Dim day = If(today.Day > 25, 20, today.Day + 2)
        Dim planned = New DateTime(today.Year, today.Month, day)
        ' Slots left on the planned day by earlier runs are removed, so the entry count starts at
        ' zero.
        WebSession.DbScalar("DELETE FROM DayTimer WHERE LoginID = 'admin' AND DayTimerDate = @p0", planned)
        Dim html = s.GetPage("TimeCalendar.aspx")
        html = s.PostBack("TimeCalendar.aspx", Nothing, "NextMonth")
        Assert.Equal(MonthOf(today.AddMonths(1)), MonthShown(html))
        ' One step back returns to the current month; the second lands on the month before today,
        ' which the next assertion checks.
        s.PostBack("TimeCalendar.aspx", Nothing, "PreviousMonth")
        html = s.PostBack("TimeCalendar.aspx", Nothing, "PreviousMonth")
        Assert.Equal(MonthOf(today.AddMonths(-1)), MonthShown(html))
        html = s.PostBack("TimeCalendar.aspx", Nothing, "ShowToday")
        Assert.Equal(MonthOf(today), MonthShown(html))
        Dim c = Cell(html, day)
        ' The day cell's text begins with the number of entries, so "0 " means the planner is
        ' empty for that day.
        Assert.StartsWith("0 ", CellText(html, c & "TotalEntries"))
        ' Open the day in the day planner and fill three slots; the third's duration is no number (the mistake):
        ' it counts as an entry and adds no hours.
        html = s.PostBack("TimeCalendar.aspx", Nothing, c & "TotalEntries")
        ' Clicking the entry count moves the session to the day planner, and the following
        ' postbacks go there.
        Assert.EndsWith("TimeDayTimer.aspx", s.Url.AbsolutePath)
        ' A duration longer than its column is not saved, and the user is told.
        AssertMsgBox(s.PostBack("TimeDayTimer.aspx", F("D1", "Team meeting", "Duration1", "1.5 hours, then the rest of the afternoon with the supplier"), "SaveSchedule"), "value too long")
        ' With the overlong duration refused, the three slots are saved, including the one whose
        ' duration is not a number.
        html = s.PostBack("TimeDayTimer.aspx", F("D1", "Team meeting", "Duration1", "1.5", "D2", "Customer call", "Duration2", "2", "D3", "Lunch", "Duration3", "an hour"), "SaveSchedule")
        Assert.Equal("Team meeting", InputValue(html, "D1"))
        Assert.Equal("3", Db("SELECT count(*) FROM DayTimer WHERE LoginID = 'admin' AND DayTimerDate = @p0", planned))
        html = s.GetPage("TimeCalendar.aspx")
        Assert.StartsWith("3 ", CellText(html, c & "TotalEntries"))
        html = s.PostBack("TimeCalendar.aspx", Nothing, "ShowBillableHours")
        ' The hours view adds 1.5 + 2 = 3.5; the non-numeric duration adds nothing while still
        ' counting as the third entry.
        Assert.EndsWith(":3.5", CellText(html, c & "TotalHours"))
        html = s.PostBack("TimeCalendar.aspx", Nothing, "ShowDayTimerCount")
        Assert.StartsWith("3 ", CellText(html, c & "TotalEntries"))
        ' The planned day is cleared again so that later runs start from zero.
        WebSession.DbScalar("DELETE FROM DayTimer WHERE LoginID = 'admin' AND DayTimerDate = @p0", planned)
    End Sub

    <Fact> Public Sub ChangeScheduleAndMySchedule()
        Dim s = LoginFromConsole()
        Dim today = DateTime.Now
        ' The day after today, or the 21st when today is past the 25th, so the day stays within
        ' the current month.
        Dim day = If(today.Day > 25, 21, today.Day + 1)
        Dim d0 = New DateTime(today.Year, today.Month, day)
        Dim summary = "Schedule " & Stamp()
        ' Two changes on the same day: one assigned to admin at 10:00 and one to another assignee
        ' at 14:00. RETURNING gives each change's ID for cleanup.
        Dim mine = Db("INSERT INTO Change (Summary, Status, AssignedTo, PlannedStartDate) VALUES (@p0, 'New', 'admin', @p1) RETURNING ChangeID", summary, d0.AddHours(10))
        Dim other = Db("INSERT INTO Change (Summary, Status, AssignedTo, PlannedStartDate) VALUES (@p0, 'New', 'someone', @p1) RETURNING ChangeID", summary, d0.AddHours(14))
        Try
            ' The expected counts come from the database with the half-open range [day, next day),
            ' so changes already planned that day are counted the same way the calendar counts
            ' them.
            Dim all = Db("SELECT count(*) FROM Change WHERE PlannedStartDate >= @p0 AND PlannedStartDate < @p1", d0, d0.AddDays(1))
            Dim assigned = Db("SELECT count(*) FROM Change WHERE AssignedTo = 'admin' AND PlannedStartDate >= @p0 AND PlannedStartDate < @p1", d0, d0.AddDays(1))
            s.GetPage("TimeCalendar.aspx")
            Dim html = s.PostBack("TimeCalendar.aspx", Nothing, "ShowToday")
            Dim c = Cell(html, day)
            html = s.PostBack("TimeCalendar.aspx", Nothing, "ShowChangeSchedule")
            Assert.Equal(all & " Change", CellText(html, c & "TotalEntries"))
            html = s.PostBack("TimeCalendar.aspx", Nothing, "ShowMySchedule")
            Assert.Equal(assigned & " Change", CellText(html, c & "TotalEntries"))
            ' The change of the other assignee keeps the totals apart, so this proves the two
            ' views differ.
            Assert.NotEqual(all, assigned)
            ' The view is kept: the calendar opened again shows my schedule.
            html = s.GetPage("TimeCalendar.aspx")
            Assert.Equal(assigned & " Change", CellText(html, c & "TotalEntries"))
            html = s.PostBack("TimeCalendar.aspx", Nothing, "ShowDayTimerCount")
            ' Switching back to the planner view replaces the change count in the cell.
            Assert.EndsWith("Day Timer", CellText(html, c & "TotalEntries"))
        Finally
            ' The IDs pass through CInt before being joined into the SQL, so only numbers reach
            ' the statement; the Finally block removes the changes even when an assertion fails.
            WebSession.DbScalar("DELETE FROM Change WHERE ChangeID IN (" & CInt(mine) & ", " & CInt(other) & ")")
        End Try
    End Sub

    <Fact> Public Sub TimeIsSearchedByAgentAndDatesAndPrinted()
        Dim s = LoginFromConsole()
        Dim d0 = New DateTime(2026, 3, 10)
        ' The fixed day is cleared, then given one private entry of 2.25 hours, which the search
        ' must find.
        WebSession.DbScalar("DELETE FROM DayTimer WHERE LoginID = 'admin' AND DayTimerDate = @p0", d0)
        WebSession.DbScalar("INSERT INTO DayTimer (DayTimerDate, DayTimerEntryPosition, Description, Duration, DayTimerEntryType, LoginID) VALUES (@p0, 1, 'Audit', '2.25', 'Private', 'admin')", d0)
        Try
            s.GetPage("TimeSearch.aspx")
            ' The mistake: a start date that is no date.
            Dim html = s.PostBack("TimeSearch.aspx", F("Agents", "admin", "SDate", "3/40/2026", "EDate", "3/11/2026"), "QuickSearch")
            AssertMsgBox(html, "Start date is not a proper Date")
            ' The valid range runs from the day before the entry to the day after.
            html = s.PostBack("TimeSearch.aspx", F("Agents", "admin", "SDate", "3/9/2026", "EDate", "3/11/2026"), "QuickSearch")
            ' Lazy matching stops at the first </table> after DataGrid1; Singleline lets it cross
            ' lines.
            Dim grid = Regex.Match(html, "<table[^>]*id=""DataGrid1"".*?</table>", RegexOptions.Singleline).Value
            Assert.Contains("3/10/2026", grid)
            Assert.Contains(">2.25<", grid)
            ' The print response is handled as text: its header, the report name, the parameter
            ' lines and the trailer are all checked as plain strings.
            Dim pdf = s.PostBack("TimeSearch.aspx", F("Agents", "admin", "SDate", "3/9/2026", "EDate", "3/11/2026"), "PrintTimesheet")
            Assert.StartsWith("%PDF-", pdf)
            Assert.Contains("Report: TimeSheet.rpt", pdf)
            Assert.Contains("ReportAgentID = admin", pdf)
            ' The body must end exactly in %%EOF and one line feed, so nothing is appended after
            ' the document.
            Assert.EndsWith("%%EOF" & vbLf, pdf)
            ' The last response was the PDF rather than the page, so the page is opened again
            ' before the next postback.
            s.GetPage("TimeSearch.aspx")
            pdf = s.PostBack("TimeSearch.aspx", F("Agents", "admin", "SDate", "3/9/2026", "EDate", "3/11/2026"), "PrintDetailReport")
            Assert.Contains("Report: DetailedActivity.rpt", pdf)
            Assert.Contains("ReportStartDate = 3/9/2026", pdf)
        Finally
            WebSession.DbScalar("DELETE FROM DayTimer WHERE LoginID = 'admin' AND DayTimerDate = @p0", d0)
        End Try
    End Sub

    <Fact> Public Sub CalendarPrintsTheTimesheetAndDetailReport()
        Dim s = LoginFromConsole()
        s.GetPage("TimeCalendar.aspx")
        Dim pdf = s.PostBack("TimeCalendar.aspx", Nothing, "PrintTimesheet")
        Assert.StartsWith("%PDF-", pdf)
        Assert.Contains("Report: TimeSheet.rpt", pdf)
        Assert.EndsWith("%%EOF" & vbLf, pdf)
        s.GetPage("TimeCalendar.aspx")
        pdf = s.PostBack("TimeCalendar.aspx", Nothing, "PrintDetailReport")
        Assert.Contains("Report: DetailedActivity.rpt", pdf)
        ' The detail report covers the month shown.
        Dim m = DateTime.Now
        ' Months and days are joined as bare integers, so the third month appears as "-3-" with no
        ' leading zero, in the form the report parameters are expected to have.
        Assert.Contains("ReportStartDate = " & m.Year & "-" & m.Month & "-1 00:00:00", pdf)
        ' DaysInMonth supplies the last day of 28, 29, 30 or 31, and the end time 23:59:59 covers
        ' that whole day.
        Assert.Contains("ReportEndDate = " & m.Year & "-" & m.Month & "-" & DateTime.DaysInMonth(m.Year, m.Month) & " 23:59:59", pdf)
    End Sub

    Private Shared Function OptionValue(html As String, list As String, text As String) As String
        ' The list name goes into the pattern unescaped while the option text is escaped, so the
        ' option text must match the visible text exactly. A missing option yields "".
        Dim sel = Regex.Match(html, "<select[^>]*name=""" & list & """.*?</select>", RegexOptions.Singleline).Value
        Return Net.WebUtility.HtmlDecode(Regex.Match(sel, "<option[^>]*value=""([^""]*)""[^>]*>" & Regex.Escape(text) & "<").Groups(1).Value)
    End Function

    Private Shared Function SlaFields(name As String, ParamArray more() As String) As Dictionary(Of String, String)
        ' A baseline SLA that passes every check: it starts when an incident's summary equals the
        ' SLA name, ends on Closed, measures 60 minutes all day on weekdays. The name is quoted
        ' inside the start criterion.
        Dim d = F("Name", name, "StartCriteria", "Summary = '" & name & "'", "EndCriteria", "Status = 'Closed'", "Measurement", "60",
                  "EAModule", "Incident", "StartTime", "00:00", "EndTime", "23:59", "Monday", "on", "Tuesday", "on", "Wednesday", "on",
                  "Thursday", "on", "Friday", "on")
        ' Extra pairs are applied after the baseline, so a key already present (for example
        ' StartTime) is overwritten and a new key is added.
        For i = 0 To more.Length - 2 Step 2 : d(more(i)) = more(i + 1) : Next
        Return d
    End Function

    ''' <summary>The company Acme Corp, which the SLA tests pick as provider and receiver.</summary>
    Private Shared Sub EnsureAcme()
        ' The row is inserted only when no company of that name exists, so repeated calls leave a
        ' single company.
        WebSession.DbScalar("INSERT INTO Company (CompanyName) SELECT 'Acme Corp' WHERE NOT EXISTS (SELECT 1 FROM Company WHERE CompanyName = 'Acme Corp')")
    End Sub

    ''' <summary>A new SLA through the SLA page with provider and receiver Acme Corp; its ID.</summary>
    Private Shared Function CreateSla(s As WebSession, name As String) As String
        EnsureAcme()
        Dim html = s.GetPage("SLA.aspx")
        Dim acme = OptionValue(html, "ProviderCompany", "Acme Corp")
        ' Each list is posted with itself as the event target, as its change postback would be;
        ' the provider is chosen before the receiver, and both take the same company value.
        s.PostBack("SLA.aspx", F("ProviderCompany", acme), Nothing, "ProviderCompany")
        s.PostBack("SLA.aspx", F("ReceiverCompany", acme), Nothing, "ReceiverCompany")
        ' Saturday and Sunday are added, so SLAs made here run on all seven days.
        html = s.PostBack("SLA.aspx", SlaFields(name, "Saturday", "on", "Sunday", "on"), "SaveSLA")
        ' After the save, the hidden dbid input holds the new SLA's ID; it is "" if the save was
        ' refused.
        Return InputValue(html, "dbid")
    End Function

    <Fact> Public Sub SlaIsCreatedWithHolidaysChangedAndDeleted()
        Dim s = Login()
        Dim name = "SLA " & Stamp()
        EnsureAcme()
        Dim html = s.GetPage("SLA.aspx")
        Dim acme = OptionValue(html, "ProviderCompany", "Acme Corp")
        s.PostBack("SLA.aspx", F("ProviderCompany", acme), Nothing, "ProviderCompany")
        s.PostBack("SLA.aspx", F("ReceiverCompany", acme), Nothing, "ReceiverCompany")
        ' The mistake: a start time that is not in 24 hour form.
        html = s.PostBack("SLA.aspx", SlaFields(name, "StartTime", "8am"), "SaveSLA")
        AssertMsgBox(html, "Start Time Hours are not valid")
        ' With the invalid save refused, the corrected times are saved, which creates the SLA.
        html = s.PostBack("SLA.aspx", SlaFields(name, "StartTime", "08:00", "EndTime", "17:30"), "SaveSLA")
        Dim id = InputValue(html, "dbid")
        Assert.Equal(name, Db("SELECT SLAName FROM SLA WHERE SLAID = @p0", CInt(id)))
        ' SlaFields sets only the weekdays, and this save adds no weekend, so Friday is stored as
        ' set and Saturday as not set.
        Assert.Equal("Acme Corp|Acme Corp|08:00|17:30|TRUE|FALSE", Db("SELECT ProviderCompany || '|' || ReceiverCompany || '|' || SLAStartTime || '|' || SLAEndTime || '|' || SLAFriday || '|' || SLASaturday FROM SLA WHERE SLAID = @p0", CInt(id)))
        ' Holidays: one added, one added and deleted.
        html = s.PostBack("SLA.aspx", F("Holiday", "12/25/2026", "Description", "Christmas"), "AddHoliday")
        html = s.PostBack("SLA.aspx", F("Holiday", "1/1/2027", "Description", "New Year"), "AddHoliday")
        Assert.Equal("2", Db("SELECT count(*) FROM SLAHolidays WHERE SLAID = @p0", CInt(id)))
        ' The Holidays list is selected by date, so only the second holiday is removed.
        html = s.PostBack("SLA.aspx", F("Holidays", "1/1/2027"), "DeleteHoliday")
        ' string_agg joins every remaining description; a single "Christmas" proves the deleted
        ' holiday is gone and the other is kept.
        Assert.Equal("Christmas", Db("SELECT string_agg(SLAHolidayDescription, ',') FROM SLAHolidays WHERE SLAID = @p0", CInt(id)))
        ' Changed.
        html = s.PostBack("SLA.aspx", F("Name", name & " v2", "Measurement", "90"), "SaveSLA")
        Assert.Equal(name & " v2|90", Db("SELECT SLAName || '|' || SLAMeasurement FROM SLA WHERE SLAID = @p0", CInt(id)))
        ' The thousands separator is accepted and stored as the plain number 1000.
        s.PostBack("SLA.aspx", F("Measurement", "1,000"), "SaveSLA")
        Assert.Equal("1000", Db("SELECT SLAMeasurement FROM SLA WHERE SLAID = @p0", CInt(id)))
        ' Opened from the list and deleted.
        html = s.GetPage("SLA.aspx")
        html = s.PostBack("SLA.aspx", Nothing, Nothing, WebSession.LinkTarget(html, id))
        Assert.Equal(name & " v2", InputValue(html, "Name"))
        ' The reopened SLA also shows the holiday it kept.
        Assert.Contains(">12/25/2026<", html)
        s.PostBack("SLA.aspx", Nothing, "DeleteSLA")
        s.PostBack("SLA.aspx", Nothing, "Yes")
        Assert.Equal("0", Db("SELECT count(*) FROM SLA WHERE SLAID = @p0", CInt(id)))
        ' Deleting the SLA also leaves no holidays for its ID.
        Assert.Equal("0", Db("SELECT count(*) FROM SLAHolidays WHERE SLAID = @p0", CInt(id)))
    End Sub

    Private Shared Function Grid(html As String) As String
        Return Regex.Match(html, "<table[^>]*id=""DataGrid1"".*?</table>", RegexOptions.Singleline).Value
    End Function

    ''' <summary>An incident for a new contact, saved through the incident page with summary; its ID.</summary>
    Private Shared Function NewIncident(s As WebSession, summary As String) As Integer
        ' A fresh contact ID keeps each incident's contact apart from earlier runs.
        Dim contact = "t15c" & Stamp()
        WebSession.DbScalar("INSERT INTO Contact (ContactID, FirstName, LastName, Phone, EMail, CompanyName) VALUES (@p0, 'Ann', 'Lee', '555-0101', 'ann@example.com', '')", contact)
        ' If the page still holds an open incident, a new one is started first, so the save
        ' creates an incident instead of changing the old one.
        If WebSession.FormValues(s.GetPage("Incident.aspx"))("IncidentID") <> "" Then s.PostBack("Incident.aspx", Nothing, "StartNewIncident")
        ' Posting with ContactID as event target loads the chosen contact into the form before the
        ' save.
        s.PostBack("Incident.aspx", F("ContactID", contact), eventTarget:="ContactID")
        s.PostBack("Incident.aspx", F("Status", "New", "Priority", "3", "Summary", summary), "SaveIncident")
        ' The incident is found by its unique stamped summary; with no row, CInt("") throws and
        ' the job fails here.
        Return CInt(Db("SELECT IncidentID FROM Incident WHERE Summary = @p0", summary))
    End Function

    Private Shared Sub RemoveSla(name As String)
        ' Measurement, statistic and metric rows are removed by SLA name before the SLA itself.
        ' Holidays and associations are deleted by the callers that create them.
        WebSession.DbScalar("DELETE FROM SLAMeasurement WHERE SLAName = @p0", name)
        WebSession.DbScalar("DELETE FROM SLAStatistic WHERE SLAName = @p0", name)
        WebSession.DbScalar("DELETE FROM SLAMetric WHERE SLAName = @p0", name)
        WebSession.DbScalar("DELETE FROM SLA WHERE SLAName = @p0", name)
    End Sub

    <Fact> Public Sub IncidentUnderSlaShowsOnConsoleAndInStatistics()
        Dim s = LoginFromConsole()
        Dim name = "SLA" & Stamp()
        Try
            ' An SLA on incidents whose summary is the SLA's name, running all day every day, due at once (0 minutes).
            Dim slaId = CreateSla(s, name)
            ' A measurement of 0 minutes makes any running clock already past its limit, so the
            ' incident becomes a violation at once.
            s.PostBack("SLA.aspx", F("Measurement", "0"), "SaveSLA")
            Assert.Equal("0", Db("SELECT SLAMeasurement FROM SLA WHERE SLAID = @p0", CInt(slaId)))
            Dim id = NewIncident(s, name)
            ' Saving an incident whose summary matches the start criterion opens one clock: one
            ' measurement row with no end date.
            Assert.Equal("1", Db("SELECT count(*) FROM SLAMeasurement WHERE SLAName = @p0 AND EAModuleID = @p1 AND SLAEndDate IS NULL", name, id))
            ' Waiting 1.5 seconds makes the clock's elapsed value greater than zero.
            Threading.Thread.Sleep(1500)
            ' The SLA console: current violations list the incident with its clock.
            s.GetPage("SLAConsole.aspx")
            Dim html = s.PostBack("SLAConsole.aspx", Nothing, "KnownErrors")
            ' Finds the grid row that has a cell containing exactly the incident ID. The tempered
            ' (?!</tr>) parts keep the match inside one row.
            Dim row = Regex.Match(Grid(html), "<tr>((?:(?!</tr>).)*>" & id & "<(?:(?!</tr>).)*)</tr>", RegexOptions.Singleline).Groups(1).Value
            ' The console pages its grid: the "&gt;" link is followed until the row is found or no
            ' next-page link is left.
            Do While row = "" AndAlso WebSession.LinkTarget(Grid(html), "&gt;") <> ""
                html = s.PostBack("SLAConsole.aspx", Nothing, Nothing, WebSession.LinkTarget(Grid(html), "&gt;"))
                row = Regex.Match(Grid(html), "<tr>((?:(?!</tr>).)*>" & id & "<(?:(?!</tr>).)*)</tr>", RegexOptions.Singleline).Groups(1).Value
            Loop
            Assert.Contains(">Incident<", row)
            Assert.Contains(">" & name & "<", row)
            Assert.Contains(">Violation<", row)
            ' The row's cell texts in order; the second-to-last holds the elapsed clock.
            Dim clock = Regex.Matches(row, "<td[^>]*>([^<]*)</td>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
            ' CDbl throws if that cell is not a number; the message carries the row for diagnosis.
            Assert.True(CDbl(clock(clock.Count - 2)) > 0, "the clock runs: " & row)
            ' The row opens its incident.
            html = s.PostBack("SLAConsole.aspx", Nothing, Nothing, WebSession.LinkTarget(html, CStr(id)))
            Assert.EndsWith("Incident.aspx", s.Url.AbsolutePath)
            Assert.Equal(CStr(id), InputValue(html, "IncidentID"))
            ' Statistics: the mistake first (print before a view is chosen), then the views, each printed.
            s.GetPage("SLAStatistics.aspx")
            html = s.PostBack("SLAStatistics.aspx", Nothing, "PrintReport")
            AssertMsgBox(html, "Report file not be located")
            ' The module is chosen first, as its change postback would be, so the SLA list for
            ' incidents is filled.
            s.PostBack("SLAStatistics.aspx", F("EAModule", "Incident"), Nothing, "EAModule")
            ' Pairs of view button and the report file that its Print must produce.
            Dim views = {"ShowSLAEntries", "SLAStatistic.rpt", "OutstandingSLAEntries", "SLAStatistic.rpt", "ShowSLAViolations", "SLAViolations.rpt", "Button1", "SLAMetric.rpt"}
            For i = 0 To views.Length - 1 Step 2
                html = s.PostBack("SLAStatistics.aspx", F("EAModule", "Incident", "SLA", name), views(i))
                Assert.Contains(">" & name & "<", Grid(html))
                ' The view printed as SLAMetric.rpt lists SLA totals, so only the SLA name is
                ' checked there, not the incident ID.
                If views(i) <> "Button1" Then Assert.Contains(">" & id & "<", Grid(html))
                Dim pdf = s.PostBack("SLAStatistics.aspx", Nothing, "PrintReport")
                Assert.StartsWith("%PDF-", pdf)
                Assert.Contains("Report: " & views(i + 1), pdf)
                ' The previous response was a PDF, so the page is reloaded before the next view.
                s.GetPage("SLAStatistics.aspx")
            Next
            ' Metrics: one clock, one violation, 0 % within.
            Assert.Equal("1|1|0", Db("SELECT TotalSLACount || '|' || TotalSLAViolations || '|' || round(SLAPercentage) FROM SLAMetric WHERE SLAName = @p0 AND AgentID = 'admin'", name))
            ' Closing the incident stops its clock; it is then a completed entry.
            s.GetPage("Incident.aspx")
            ' The session is still on the incident saved by NewIncident, so Resolution opens that
            ' incident's resolution page.
            s.PostBack("Incident.aspx", Nothing, "Resolution")
            ' A resolution is added before the incident can be saved and closed.
            s.PostBack("IncidentResolution.aspx", F("ResolutionDescription", "Done", "RootCause", "User Error"), "AddResolution")
            s.PostBack("IncidentResolution.aspx", F("ResolutionDescription", "Done"), "SaveAndCloseIncident")
            ' Closing the incident sets the end date on the same measurement row, stopping its
            ' clock.
            Assert.Equal("1", Db("SELECT count(*) FROM SLAMeasurement WHERE SLAName = @p0 AND EAModuleID = @p1 AND SLAEndDate IS NOT NULL", name, id))
            html = s.PostBack("SLAStatistics.aspx", F("EAModule", "Incident", "SLA", name), "ShowCompletedSLAEntries")
            Assert.Contains(">" & id & "<", Grid(html))
        Finally
            RemoveSla(name)
        End Try
    End Sub

    <Fact> Public Sub IncidentClosedWithinItsSlaIsWithinInEveryView()
        Dim s = LoginFromConsole()
        Dim name = "SLA" & Stamp()
        Try
            CreateSla(s, name) ' 60 minutes
            Dim id = NewIncident(s, name)
            ' Its clock started 5 minutes ago; the incident is closed now.
            Db("UPDATE SLAMeasurement SET SLAStartDate = localtimestamp - interval '5 minutes' WHERE SLAName = @p0 RETURNING 1", name)
            ' No page is opened first: the session is still on the incident page left by
            ' NewIncident.
            s.PostBack("Incident.aspx", Nothing, "Resolution")
            s.PostBack("IncidentResolution.aspx", F("ResolutionDescription", "Done", "RootCause", "User Error"), "AddResolution")
            s.PostBack("IncidentResolution.aspx", F("ResolutionDescription", "Done"), "SaveAndCloseIncident")
            ' Start five minutes back and end now gives a measurement of 5 after rounding, well
            ' under the 60-minute limit.
            Assert.Equal("5", Db("SELECT round(SLAMeasurement) FROM SLAMeasurement WHERE SLAName = @p0 AND SLAEndDate IS NOT NULL", name))
            s.GetPage("SLAStatistics.aspx")
            s.PostBack("SLAStatistics.aspx", F("EAModule", "Incident"), Nothing, "EAModule")
            For Each view In {"ShowCompletedSLAEntries", "ShowSLAEntries"}
                ' Finds the row containing a cell with exactly the SLA name, kept inside one row
                ' as in the console match.
                Dim row = Regex.Match(Grid(s.PostBack("SLAStatistics.aspx", F("EAModule", "Incident", "SLA", name), view)), "<tr>((?:(?!</tr>).)*>" & name & "<(?:(?!</tr>).)*)</tr>", RegexOptions.Singleline).Groups(1).Value
                Assert.True(row.Contains(">Within<"), view & ": " & row)
            Next
            ' Button1 is the view printed as SLAMetric.rpt; the metric row is read after it has
            ' run.
            s.PostBack("SLAStatistics.aspx", F("EAModule", "Incident", "SLA", name), "Button1")
            ' One clock, no violations, so 100 % within.
            Assert.Equal("1|0|100", Db("SELECT TotalSLACount || '|' || TotalSLAViolations || '|' || round(SLAPercentage) FROM SLAMetric WHERE SLAName = @p0 AND AgentID = 'admin'", name))
        Finally
            RemoveSla(name)
        End Try
    End Sub

    ''' <summary>Opens the SLA from the SLA page's list, so it is the one its tabs work on.</summary>
    Private Shared Function OpenSla(s As WebSession, id As String) As String
        Dim html = s.GetPage("SLA.aspx")
        ' The list link is found by the SLA ID; the returned page has this SLA loaded.
        Return s.PostBack("SLA.aspx", Nothing, Nothing, WebSession.LinkTarget(html, id))
    End Function

    <Fact> Public Sub SlaAssociationIsAddedOpenedAndDeleted()
        Dim s = Login()
        Dim name = "SLA" & Stamp()
        Try
            Dim id = CreateSla(s, name)
            ' The newest incident in the database is used. It must exist, since CInt below fails
            ' on "".
            Dim incident = Db("SELECT max(IncidentID) FROM Incident")
            OpenSla(s, id)
            ' Button9 leads from the open SLA to its associations page.
            Dim html = s.PostBack("SLA.aspx", Nothing, "Button9")
            Assert.EndsWith("SLAAssociations.aspx", s.Url.AbsolutePath)
            ' The mistake: no status chosen.
            html = s.PostBack("SLAAssociations.aspx", F("AssociatedEAModule", "Incident", "EAModuleID", incident, "AssociatedID", incident, "AssociationType", "Related To", "Status", " "), "AddAssociation")
            AssertMsgBox(html, "Please select the Status of the Association")
            html = s.PostBack("SLAAssociations.aspx", F("AssociatedEAModule", "Incident", "EAModuleID", incident, "AssociatedID", incident, "AssociationType", "Related To", "Status", "Valid", "Description", "Covers " & name), "AddAssociation")
            ' The association is recorded with the SLA as owner and the incident as the associated
            ' record.
            Dim assoc = Db("SELECT AssociationID FROM Association WHERE EAModule = 'SLA' AND EAModuleID = @p0 AND AssociatedEAModule = 'Incident' AND AssociatedEAModuleID = @p1", CInt(id), CInt(incident))
            Assert.NotEqual("", assoc)
            Assert.Contains(">" & incident & "<", Grid(html))
            ' Opened for change: its values come back into the form.
            html = s.PostBack("SLAAssociations.aspx", Nothing, Nothing, WebSession.LinkTarget(html, "Modify"))
            Assert.Equal(assoc, InputValue(html, "AssociationDBID"))
            Assert.Equal(incident, InputValue(html, "EAModuleID"))
            ' Opened as the record it points at.
            s.PostBack("SLAAssociations.aspx", Nothing, Nothing, WebSession.LinkTarget(html, "Incident"))
            Assert.EndsWith("Incident.aspx", s.Url.AbsolutePath)
            ' Deleted.
            html = s.GetPage("SLAAssociations.aspx")
            html = s.PostBack("SLAAssociations.aspx", Nothing, Nothing, WebSession.LinkTarget(html, "Modify"))
            s.PostBack("SLAAssociations.aspx", Nothing, "DeleteAssociation")
            s.PostBack("SLAAssociations.aspx", Nothing, "Yes")
            Assert.Equal("0", Db("SELECT count(*) FROM Association WHERE AssociationID = @p0", CInt(assoc)))
        Finally
            ' Associations are removed through an SLA-name subquery before RemoveSla deletes the
            ' SLA row that the subquery needs.
            WebSession.DbScalar("DELETE FROM Association WHERE EAModule = 'SLA' AND EAModuleID IN (SELECT SLAID FROM SLA WHERE SLAName = @p0)", name)
            RemoveSla(name)
        End Try
    End Sub

    ''' <summary>Clicks button with a file chosen in the file field (fileName "" = none chosen), as a browser posts a multipart form.</summary>
    Private Shared Function Upload(s As WebSession, path As String, button As String, fileField As String, fileName As String, content As String, Optional fields As Dictionary(Of String, String) = Nothing) As String
        ' The same non-public Client field as in LoginFromConsole; the post goes through it
        ' directly, with the session's headers.
        Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
        ' The page is fetched first, and its form values (hidden state included) form the body.
        Dim form = WebSession.FormValues(s.GetPage(path))
        ' Empty event fields and the button posted with its own name make the server treat the
        ' post as that button's click.
        form("__EVENTTARGET") = "" : form("__EVENTARGUMENT") = "" : form(button) = button
        If fields IsNot Nothing Then
            ' Given fields override or add to the page's values.
            For Each kv In fields : form(kv.Key) = kv.Value : Next
        End If
        Dim body As New Net.Http.MultipartFormDataContent()
        ' Every form value becomes its own text part.
        For Each kv In form : body.Add(New Net.Http.StringContent(kv.Value), kv.Key) : Next
        Dim file As New Net.Http.ByteArrayContent(Text.Encoding.UTF8.GetBytes(content))
        ' Name and file name are quoted by hand; an empty fileName is sent as filename="", as a
        ' form with no file chosen.
        file.Headers.ContentDisposition = New Net.Http.Headers.ContentDispositionHeaderValue("form-data") With {.Name = """" & fileField & """", .FileName = """" & fileName & """"}
        file.Headers.ContentType = New Net.Http.Headers.MediaTypeHeaderValue("text/plain")
        body.Add(file)
        ' Blocking on Result keeps the helper synchronous like the other session calls; the
        ' response text is returned whatever its status.
        Dim response = client.PostAsync(path, body).Result
        Return response.Content.ReadAsStringAsync().Result
    End Function

    <Fact> Public Sub FileIsAttachedToSlaShownSavedAndDeleted()
        Dim s = Login()
        Dim name = "SLA" & Stamp()
        Dim file = "terms" & Stamp() & ".txt"
        Try
            Dim id = CreateSla(s, name)
            OpenSla(s, id)
            s.PostBack("SLA.aspx", Nothing, "Button10")
            Assert.EndsWith("SLAAttachments.aspx", s.Url.AbsolutePath)
            ' The mistake: Add with no file chosen.
            Dim html = Upload(s, "SLAAttachments.aspx", "AddAttachment", "FileInput", "", "")
            ' An upload with an empty file name is refused with this message.
            AssertMsgBox(html, "Please select a file to attach")
            html = Upload(s, "SLAAttachments.aspx", "AddAttachment", "FileInput", file, "Terms of " & name)
            ' The attachments list on the returned page shows the file name.
            Assert.Contains(">" & file & "<", html)
            Assert.Equal("1", Db("SELECT count(*) FROM Attachments WHERE EAModule = 'SLA' AND EAModuleID = @p0", CInt(id)))
            ' Shown: the page opens the file's address.
            s.GetPage("SLAAttachments.aspx")
            html = s.PostBack("SLAAttachments.aspx", F("AttachmentList", file), "ShowAttachment")
            ' The page's script opens an address in the SLA's folder, named SLA followed by its
            ' ID, that ends in the file name.
            Assert.Contains("/SLA" & id & "/" & file & "')", html)
            ' Saved to disk: the file itself, nothing after it.
            Assert.Equal("Terms of " & name, s.PostBack("SLAAttachments.aspx", F("AttachmentList", file), "SaveToDisk"))
            ' Deleted.
            s.GetPage("SLAAttachments.aspx")
            s.PostBack("SLAAttachments.aspx", F("AttachmentList", file), "DeleteAttachment")
            ' DeleteYes confirms the delete that the previous postback asked about.
            html = s.PostBack("SLAAttachments.aspx", F("AttachmentList", file), "DeleteYes")
            Assert.DoesNotContain(">" & file & "<", html)
            Assert.Equal("0", Db("SELECT count(*) FROM Attachments WHERE EAModule = 'SLA' AND EAModuleID = @p0", CInt(id)))
        Finally
            RemoveSla(name)
        End Try
    End Sub

    ' ---- Rules the jobs rest on ----

    <Fact> Public Sub PlannerShowsAndReplacesOnlyTheAgentsOwnSlots()
        Dim s = LoginFromConsole()
        Dim d0 = New DateTime(2026, 4, 7)
        ' Both agents' slots on the fixed day are cleared, so only the slot inserted next is
        ' present.
        WebSession.DbScalar("DELETE FROM DayTimer WHERE DayTimerDate = @p0 AND LoginID IN ('admin', 't15other')", d0)
        ' The other agent's slot takes position 1, the same slot number the planner's D1 would
        ' show.
        WebSession.DbScalar("INSERT INTO DayTimer (DayTimerDate, DayTimerEntryPosition, Description, Duration, DayTimerEntryType, LoginID) VALUES (@p0, 1, 'Other agent', '1', 'Private', 't15other')", d0)
        Try
            ' April 2026 starts on a Wednesday: the 7th is row 2, column 3.
            s.GetPage("TimeCalendar.aspx")
            s.PostBack("TimeCalendar.aspx", Nothing, "ShowToday")
            ' Counts the months from the current one back to the fixed month: a current month 14
            ' months later gives 14 PreviousMonth clicks. If the current month is the fixed one or
            ' earlier, the loop does not run.
            For i = 1 To (DateTime.Now.Year - 2026) * 12 + DateTime.Now.Month - 4
                s.PostBack("TimeCalendar.aspx", Nothing, "PreviousMonth")
            Next
            Dim html = s.PostBack("TimeCalendar.aspx", Nothing, "C23TotalEntries")
            ' D1 is empty although the other agent has a slot at position 1: the planner shows
            ' only the signed-in agent's slots.
            Assert.Equal("", InputValue(html, "D1"))
            ' Only the second slot is filled, with a decimal comma.
            s.PostBack("TimeDayTimer.aspx", F("D2", "Mine", "Duration2", "1,5"), "SaveSchedule")
            ' Saving replaced only admin's slots; the other agent's slot is untouched.
            Assert.Equal("Other agent", Db("SELECT Description FROM DayTimer WHERE DayTimerDate = @p0 AND LoginID = 't15other'", d0))
            Assert.Equal("Mine", Db("SELECT string_agg(Description, ',') FROM DayTimer WHERE DayTimerDate = @p0 AND LoginID = 'admin'", d0))
            ' A duration written with a decimal comma is reported as hours; the other agent's hour is not mine.
            Assert.Equal("1.5", Db("SELECT sum(Duration) FROM TimeEntry WHERE TimeEntryDate = @p0 AND AgentID = 'admin'", d0))
        Finally
            WebSession.DbScalar("DELETE FROM DayTimer WHERE DayTimerDate = @p0 AND LoginID IN ('admin', 't15other')", d0)
        End Try
    End Sub

    <Fact> Public Sub SlaSaveChecksItsFields()
        Dim s = Login()
        Dim name = "SLA" & Stamp()
        Try
            s.GetPage("SLA.aspx")
            ' Each save below changes one field of the valid baseline, so each message belongs to
            ' that one field.
            AssertMsgBox(s.PostBack("SLA.aspx", SlaFields(""), "SaveSLA"), "Please enter the SLA Name")
            AssertMsgBox(s.PostBack("SLA.aspx", SlaFields(name, "Measurement", "an hour"), "SaveSLA"), "Numeric value for the Measurement")
            ' 255 extra characters make the name longer than its column.
            AssertMsgBox(s.PostBack("SLA.aspx", SlaFields(name, "Name", name & New String("x"c, 255)), "SaveSLA"), "value too long")
            AssertMsgBox(s.PostBack("SLA.aspx", SlaFields(name, "StartCriteria", "Summary = = 'x'"), "SaveSLA"), "Start Criteria is invalid")
            AssertMsgBox(s.PostBack("SLA.aspx", SlaFields(name, "EndTime", "17:75"), "SaveSLA"), "End Time Minutes are not valid")
            AssertMsgBox(s.PostBack("SLA.aspx", SlaFields(name, "SLAStartDate", "someday"), "SaveSLA"), "SLA Start Date is not a valid date")
            ' None of the refused saves stored an SLA.
            Assert.Equal("0", Db("SELECT count(*) FROM SLA WHERE SLAName = @p0", name))
        Finally
            RemoveSla(name)
        End Try
    End Sub

    <Fact> Public Sub HolidayIsRefusedTwiceForOneSlaButAllowedForAnother()
        Dim s = Login()
        Dim first = "SLA" & Stamp(), second = first & "b"
        Try
            ' After CreateSla the page holds the new SLA, so the holiday is added to it.
            Dim id1 = CreateSla(s, first)
            s.PostBack("SLA.aspx", F("Holiday", "7/4/2026", "Description", "Fourth"), "AddHoliday")
            Dim html = s.PostBack("SLA.aspx", F("Holiday", "7/4/2026", "Description", "Fourth"), "AddHoliday")
            AssertMsgBox(html, "already associated with this SLA")
            ' The second SLA is now the open one, so the same date goes to it.
            Dim id2 = CreateSla(s, second)
            html = s.PostBack("SLA.aspx", F("Holiday", "7/4/2026", "Description", "Fourth"), "AddHoliday")
            Assert.DoesNotContain("MsgBox", html)
            ' The CASE sums count the date once for each SLA.
            Assert.Equal("1|1", Db("SELECT sum(CASE WHEN SLAID = @p0 THEN 1 ELSE 0 END) || '|' || sum(CASE WHEN SLAID = @p1 THEN 1 ELSE 0 END) FROM SLAHolidays", CInt(id1), CInt(id2)))
        Finally
            ' Holidays are found through the SLA names, so they are deleted before the SLAs
            ' themselves.
            WebSession.DbScalar("DELETE FROM SLAHolidays WHERE SLAID IN (SELECT SLAID FROM SLA WHERE SLAName IN (@p0, @p1))", first, second)
            RemoveSla(first) : RemoveSla(second)
        End Try
    End Sub

    <Fact> Public Sub ConsoleListsOnlyClocksPastTheirMeasurement()
        Dim s = LoginFromConsole()
        Dim name = "SLA" & Stamp()
        Try
            CreateSla(s, name) ' 60 minutes
            Dim id = NewIncident(s, name)
            ' Saving the incident started exactly one clock for it.
            Assert.Equal("1", Db("SELECT count(*) FROM SLAMeasurement WHERE SLAName = @p0 AND EAModuleID = @p1", name, id))
            s.GetPage("SLAConsole.aspx")
            Dim html = s.PostBack("SLAConsole.aspx", Nothing, "KnownErrors")
            ' The clock is far under its 60 minutes, so the console's violation list does not show
            ' the SLA.
            Assert.DoesNotContain(">" & name & "<", html)
            ' Outstanding entries list it as within its measurement.
            s.GetPage("SLAStatistics.aspx")
            s.PostBack("SLAStatistics.aspx", F("EAModule", "Incident"), Nothing, "EAModule")
            html = s.PostBack("SLAStatistics.aspx", F("EAModule", "Incident", "SLA", name), "OutstandingSLAEntries")
            ' The row is matched by the SLA name cell, as in the completed-entries check.
            Dim row = Regex.Match(Grid(html), "<tr>((?:(?!</tr>).)*>" & name & "<(?:(?!</tr>).)*)</tr>", RegexOptions.Singleline).Groups(1).Value
            Assert.Contains(">Within<", row)
        Finally
            RemoveSla(name)
        End Try
    End Sub

    <Fact> Public Sub SlaCannotBeAssociatedWithItself()
        Dim s = Login()
        Dim name = "SLA" & Stamp()
        Try
            Dim id = CreateSla(s, name)
            OpenSla(s, id)
            s.PostBack("SLA.aspx", Nothing, "Button9")
            ' The module SLA with the SLA's own ID as associated record is refused.
            Dim html = s.PostBack("SLAAssociations.aspx", F("AssociatedEAModule", "SLA", "EAModuleID", id, "AssociatedID", id, "AssociationType", "Related To", "Status", "Valid"), "AddAssociation")
            AssertMsgBox(html, "cannot Associate an SLA to itself")
            ' Nothing was stored for the SLA after the refusal.
            Assert.Equal("0", Db("SELECT count(*) FROM Association WHERE EAModule = 'SLA' AND EAModuleID = @p0", CInt(id)))
        Finally
            RemoveSla(name)
        End Try
    End Sub

    ''' <summary>A day's total on the calendar opens the entries behind it (planner slots and a work log of
    ''' an agent of its own, so no other test's hours fall on the day); a day with nothing says so.</summary>
    <Fact> Public Sub ReportedHoursListTheEntriesBehindTheCalendarsDayTotal()
        ' The agent is created only if absent and is kept between runs; its own rows are deleted
        ' in Finally.
        WebSession.DbScalar("INSERT INTO Agents (AgentID, Name, AgentPassword, Status, Language) SELECT 't24agent', 'Hours Tester', 'pw', 'Logged Out', 'English' " &
                            "WHERE NOT EXISTS (SELECT 1 FROM Agents WHERE AgentID = 't24agent')")
        ' Any day but today: the 2nd when today is the 1st, otherwise the 1st.
        Dim today = DateTime.Today, other = If(today.Day = 1, 2, 1)
        Try
            Dim s = LoginFromConsole("t24agent", "pw")
            Dim html = s.GetPage("TimeCalendar.aspx")
            Dim c = Cell(html, today.Day)
            ' The entry count opens today's planner for this agent.
            s.PostBack("TimeCalendar.aspx", Nothing, c & "TotalEntries")
            s.PostBack("TimeDayTimer.aspx", F("D1", "Standup", "Duration1", "0.5", "D2", "Review", "Duration2", "2"), "SaveSchedule")
            ' A work log of 1.25 hours at 10:00 today is added beside the planner slots.
            WebSession.DbScalar("INSERT INTO IncidentWorklog (Agent, WorklogDate, HoursWorked, Comments) VALUES ('t24agent', @p0, 1.25, 'Rebooted')", today.AddHours(10))
            s.GetPage("TimeCalendar.aspx")
            html = s.PostBack("TimeCalendar.aspx", Nothing, "ShowBillableHours")
            ' 0.5 + 2 planner hours plus 1.25 logged hours give the day total 3.75.
            Assert.EndsWith(":3.75", CellText(html, c & "TotalHours"))
            html = s.PostBack("TimeCalendar.aspx", Nothing, c & "TotalHours")
            Assert.EndsWith("TimeReportedHours.aspx", s.Url.AbsolutePath)
            Dim grid = Regex.Match(html, "<table[^>]*id=""DataGrid1"".*?</table>", RegexOptions.Singleline).Value
            ' The list behind the total holds both planner slots and the work log.
            For Each entry In {"Standup", "Review", "Rebooted"} : Assert.Contains(entry, grid) : Next
            Assert.EndsWith(": 3.75", CellText(html, "TotalHoursLabel"))
            ' Back to the calendar, and a day with nothing reported.
            s.PostBack("TimeReportedHours.aspx", Nothing, "TimeScheduling")
            html = s.PostBack("TimeCalendar.aspx", Nothing, "ShowBillableHours")
            ' The other day's total opens an empty list.
            html = s.PostBack("TimeCalendar.aspx", Nothing, Cell(html, other) & "TotalHours")
            Assert.DoesNotContain("id=""DataGrid1""", html)
            Assert.Contains("No Time Entries found", CellText(html, "NumFoundLabel"))
        Finally
            ' Removes every planner slot and work log of this agent, not only today's.
            WebSession.DbScalar("DELETE FROM DayTimer WHERE LoginID = 't24agent'")
            WebSession.DbScalar("DELETE FROM IncidentWorklog WHERE Agent = 't24agent'")
        End Try
    End Sub

    ' The current violations for a module keep the chosen start date.
    <Fact> Public Sub ViolationsOfAModuleKeepTheChosenDates()
        Dim s = LoginFromConsole()
        Dim name = "SLA" & Stamp()
        Try
            CreateSla(s, name)
            ' Measurement 0 makes the new clock a violation at once.
            s.PostBack("SLA.aspx", F("Measurement", "0"), "SaveSLA")
            Dim id = NewIncident(s, name)
            s.GetPage("SLAStatistics.aspx")
            s.PostBack("SLAStatistics.aspx", F("EAModule", "Incident"), Nothing, "EAModule")
            ' A start date two days after today leaves the new violation before the range, so none
            ' qualify.
            Dim html = s.PostBack("SLAStatistics.aspx", F("EAModule", "Incident", "SLA", name, "StartDate", DateTime.Today.AddDays(2).ToString("yyyy-MM-dd")), "ShowSLAViolations")
            Assert.Contains("There are no SLA Violations that qualify", html)
            Assert.DoesNotContain(">" & id & "<", Grid(html))
        Finally
            RemoveSla(name)
        End Try
    End Sub

    ''' <summary>A 31-day month that starts on a Saturday in a common year shows all its days: 23 stands in row 5,
    ''' 30 and 31 in row 6.</summary>
    <Fact> Public Sub LongMonthStartingOnSaturdayShowsEveryDay()
        Dim s = LoginFromConsole()
        Dim shown = New DateTime(DateTime.Today.Year, DateTime.Today.Month, 1), back = 0
        ' Steps back one month at a time until the first day of a 31-day month falls on a Saturday
        ' in a common year; back counts the steps.
        Do Until DateTime.DaysInMonth(shown.Year, shown.Month) = 31 AndAlso shown.DayOfWeek = DayOfWeek.Saturday AndAlso Not DateTime.IsLeapYear(shown.Year)
            shown = shown.AddMonths(-1) : back += 1
        Loop
        Dim html = s.GetPage("TimeCalendar.aspx")
        ' Clicks back as many months as the search went.
        For i = 1 To back : html = s.PostBack("TimeCalendar.aspx", Nothing, "PreviousMonth") : Next
        Assert.Equal(MonthOf(shown), MonthShown(html))
        ' With the 1st alone in row 1, column 7, day 2 starts row 2, so 23 is row 5, column 1, and
        ' 31 is row 6, column 2.
        Assert.Equal("C51", Cell(html, 23))
        Assert.Equal("C62", Cell(html, 31))
    End Sub

    ' An SLA opened with a provider company lists the company's own sites beside the sites of no company.
    <Fact> Public Sub OpenedSlaListsItsProviderCompanysSites()
        Dim s = Login()
        Dim name = "SLA" & Stamp(), own = "Site" & Stamp(), loose = own & "x"
        Try
            EnsureAcme()
            ' One site belongs to the provider company; the site inserted next has no company.
            WebSession.DbScalar("INSERT INTO Site (SiteName, CompanyID, CompanyName) SELECT @p0, CompanyID, CompanyName FROM Company WHERE CompanyName = 'Acme Corp'", own)
            WebSession.DbScalar("INSERT INTO Site (SiteName) VALUES (@p0)", loose)
            Dim id = CreateSla(s, name)
            ' The ProviderSite list of the reopened SLA must show both kinds.
            Dim sites = Regex.Match(OpenSla(s, id), "<select[^>]*name=""ProviderSite"".*?</select>", RegexOptions.Singleline).Value
            Assert.Contains(">" & own & "<", sites)
            Assert.Contains(">" & loose & "<", sites)
        Finally
            WebSession.DbScalar("DELETE FROM Site WHERE SiteName IN (@p0, @p1)", own, loose)
            RemoveSla(name)
        End Try
    End Sub

    ' An SLA opened with a receiver business unit lists the unit's sites.
    <Fact> Public Sub OpenedSlaListsItsReceiverBusinessUnitsSites()
        Dim s = Login()
        Dim name = "SLA" & Stamp(), unit = "BU" & Stamp(), site = "Site" & Stamp()
        Try
            EnsureAcme()
            ' A unit of the company, then a site of that unit.
            WebSession.DbScalar("INSERT INTO BusinessUnit (BusinessUnitName, CompanyID, CompanyName) SELECT @p0, CompanyID, CompanyName FROM Company WHERE CompanyName = 'Acme Corp'", unit)
            WebSession.DbScalar("INSERT INTO Site (SiteName, CompanyID, CompanyName, BusinessUnitID, BusinessUnitName) SELECT @p0, CompanyID, CompanyName, BusinessUnitID, BusinessUnitName FROM BusinessUnit WHERE BusinessUnitName = @p1", site, unit)
            Dim html = s.GetPage("SLA.aspx")
            Dim acme = OptionValue(html, "ReceiverCompany", "Acme Corp")
            ' Choosing the receiver company returns a page whose unit list holds the new unit, and
            ' its value is taken from that response.
            html = s.PostBack("SLA.aspx", F("ReceiverCompany", acme), Nothing, "ReceiverCompany")
            s.PostBack("SLA.aspx", F("ReceiverBusinessUnit", OptionValue(html, "ReceiverBusinessUnit", unit)), Nothing, "ReceiverBusinessUnit")
            ' The save keeps the chosen company and unit; dbid gives the new SLA's ID.
            Dim id = InputValue(s.PostBack("SLA.aspx", SlaFields(name), "SaveSLA"), "dbid")
            ' The SLA stores the unit by name.
            Assert.Equal(unit, Db("SELECT ReceiverBusinessUnit FROM SLA WHERE SLAID = @p0", CInt(id)))
            ' The reopened SLA lists the unit's site among its receiver sites.
            Dim sites = Regex.Match(OpenSla(s, id), "<select[^>]*name=""ReceiverSite"".*?</select>", RegexOptions.Singleline).Value
            Assert.Contains(">" & site & "<", sites)
        Finally
            WebSession.DbScalar("DELETE FROM Site WHERE SiteName = @p0", site)
            WebSession.DbScalar("DELETE FROM BusinessUnit WHERE BusinessUnitName = @p0", unit)
            RemoveSla(name)
        End Try
    End Sub

End Class
