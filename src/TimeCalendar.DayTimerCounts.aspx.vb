' Fills the count label under each of the 42 day labels C11 through C67 of a month grid with the
' number of DayTimer records the signed-in login has on that day. The labels are numbered by row
' (1 to 6) and column (1 to 7). The single method reads the day number shown in each label and
' rebuilds a full date from it, relative to the month held in Session("CurrentMonthYear"). It then
' queries the matching records through the EasyAccess.biz component and writes the row count plus
' a language-specific caption into the paired TotalEntries label. The day labels must already
' carry their numbers before it runs, because every date is derived from that text.
Partial Class TimeCalendar
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Visits the cells in a fixed order, row by row, and runs the same steps for each: create the
    ''' component, derive the date, build the date literal, query and count, then close and release.
    ''' Only the date rule differs by row. Row 1 may hold trailing days of the previous month, rows
    ''' 2 to 4 always hold the displayed month, and rows 5 and 6 may hold leading days of the next
    ''' month. A change to the grid layout means changing these per-row rules.
    ''' </summary>
    Sub LoadDayTimercounts()
        ' When Session("Tracing") equals the string "False", any runtime error jumps to ErrHandler
        ' at the end. The first failing cell then stops the work, and every later TotalEntries
        ' label keeps the text it already had. With tracing set to anything else, no handler is
        ' installed and the error propagates to the caller.
        If Session("Tracing") = "False" Then On Error GoTo ErrHandler

        ' Reused by every cell; each block overwrites it before building its query, so no value
        ' carries from one cell to the next.
        Dim dDate As Date
        ' Receives each cell's EAGet result in turn and is closed once that cell's count has been
        ' read.
        Dim r As New ADODB.Recordset
        ' Late-bound COM component that runs the queries; a new instance is created for each cell
        ' and dropped right after that cell's count is shown.
        Dim o = CreateObject("EasyAccess.biz")
        ' Day number read from the current label; only rows 1, 5 and 6 keep it here, because only
        ' their date rule depends on its size.
        Dim i As Integer

        ' Assigning label text to an Integer relies on implicit conversion, so a blank or
        ' non-numeric label raises a conversion error here, which then follows the error rule set
        ' above.
        i = C11.Text
        ' A first-row number from 1 to 7 must belong to the displayed month; any larger number can
        ' only be a trailing day of the previous month. Both branches offset the date by -Day + i
        ' days. For example, if CurrentMonthYear falls on day 18 and the cell shows 5, the offset
        ' is -18 + 5 = -13, which lands on day 5 of the same month.
        If i > 0 And i < 8 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, -1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        ' Builds the literal without zero padding, so day 5 of month 3 ends in -3-5 00:00:00. The
        ' equality match relies on the data source reading that form and on DayTimerDate values
        ' sitting at midnight.
        Dim qSTR As String = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        ' Asks the component for the DayTimerID of every row on that exact date that belongs to
        ' the session's login, sorted ascending. Apostrophes in LoginID are doubled so the value
        ' stays inside its quoted literal. The 25, the login type, the login and the session ID
        ' are passed through to the component as they are.
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Shows the row count, a space and a caption looked up in application state under the
        ' session language followed by " Day Timer". For example, three matching rows give "3 "
        ' followed by that caption.
        C11TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        ' Closed before the variable is reused, so this cell's recordset is released before the
        ' next query returns another.
        r.Close()
        ' Drops the component reference; the next block creates a fresh instance instead of
        ' reusing this one.
        o = Nothing

        ' Second cell of the first row, repeating the first cell's steps with its own label pair.
        ' Any change to the query, date format or caption has to be made in all 42 blocks alike.
        o = CreateObject("EasyAccess.biz")
        i = C12.Text
        ' Previous-month case: for a cell showing 29, the month is stepped back first, and if that
        ' lands on day 18, adding -18 + 29 = 11 days gives day 29 of the previous month. DateAdd
        ' keeps a stepped date inside a shorter month, so subtracting its day number still reaches
        ' the end of the month before, and counting i days forward starts from there.
        If i > 0 And i < 8 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, -1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Each TotalEntries label is tied to its day label only by the shared name, so renaming a
        ' cell means renaming both controls and this line together.
        C12TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        ' The test i > 0 excludes zero, so a first-row cell showing 0 takes the previous-month
        ' branch, and -Day + 0 then lands on the last day of the month before that one.
        i = C13.Text
        If i > 0 And i < 8 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, -1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C13TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        ' Each first-row cell is judged only by its own number, not by its column: a fourth-column
        ' cell showing 30 is still treated as a previous-month day.
        i = C14.Text
        If i > 0 And i < 8 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, -1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C14TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        ' The same month-boundary test as the earlier first-row cells, so the first row stays
        ' consistent with a grid that begins partway through the week.
        i = C15.Text
        If i > 0 And i < 8 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, -1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C15TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        ' Written c16 here; Visual Basic names are case-insensitive, so this is the same control
        ' as C16, paired with C16TotalEntries below.
        i = c16.Text
        If i > 0 And i < 8 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, -1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C16TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        ' Last cell of the first row; after this block the previous-month branch no longer
        ' applies.
        i = C17.Text
        If i > 0 And i < 8 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, -1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C17TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        ' Start of row 2, where every cell is a day of the displayed month, so no branch or stored
        ' day number is needed.
        o = CreateObject("EasyAccess.biz")
        ' The label text goes straight into the offset; the string is converted to a number inside
        ' the arithmetic, so an empty label fails here just as in the first row. For example, a
        ' cell showing 9 with CurrentMonthYear on day 18 gives -18 + 9 = -9 days, which is day 9.
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C21.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C21TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        ' Session("CurrentMonthYear") is read and converted again in each block, so every cell
        ' resolves against whatever value it holds while this method runs.
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C22.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C22TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C23.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C23TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C24.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C24TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        ' The time part of CurrentMonthYear does not matter, because only Year, Month and Day of
        ' the result reach the literal.
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C25.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C25TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C26.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C26TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C27.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C27TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        ' Start of row 3, which follows the same current-month rule as row 2.
        o = CreateObject("EasyAccess.biz")
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C31.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C31TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C32.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C32TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C33.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C33TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C34.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C34TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C35.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C35TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C36.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C36TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C37.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C37TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        ' Start of row 4, the last row treated as always belonging to the displayed month.
        o = CreateObject("EasyAccess.biz")
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C41.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C41TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C42.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C42TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C43.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C43TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C44.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C44TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C45.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C45TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C46.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C46TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        ' Last current-month-only cell; from row 5 on, the day number again decides which month
        ' the cell belongs to.
        dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + C47.Text, CDate(Session("CurrentMonthYear")))
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C47TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        ' Start of row 5, where the grid may run past the end of the displayed month.
        o = CreateObject("EasyAccess.biz")
        i = C51.Text
        ' Reverses the first-row rule: a number above 14 can only be a late day of the displayed
        ' month, while 14 or less must be an early day of the next month. For a cell showing 2,
        ' the month is stepped forward first; if that lands on day 18, -18 + 2 = -16 days gives
        ' day 2 of the next month.
        If i > 14 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, 1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C51TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        i = C52.Text
        ' A cell showing exactly 14 falls in the next-month branch, because the test is strictly
        ' greater than 14.
        If i > 14 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, 1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C52TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        i = C53.Text
        ' A fifth-row cell showing 28 stays in the displayed month: -Day + 28 counted from
        ' CurrentMonthYear lands on day 28 of that month.
        If i > 14 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, 1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C53TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        i = C54.Text
        If i > 14 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, 1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C54TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        i = C55.Text
        If i > 14 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, 1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C55TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        i = C56.Text
        If i > 14 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, 1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C56TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        i = C57.Text
        If i > 14 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, 1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C57TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        ' Start of row 6, which uses the same threshold of 14 as row 5.
        o = CreateObject("EasyAccess.biz")
        i = C61.Text
        ' For example, a sixth-row cell showing 31 resolves to the displayed month and one showing
        ' 6 to the next month; the column plays no part in either choice.
        If i > 14 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, 1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C61TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        i = C62.Text
        If i > 14 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, 1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C62TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        i = C63.Text
        If i > 14 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, 1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C63TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        i = C64.Text
        If i > 14 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, 1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C64TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        ' Stepping forward a month from a late day such as 31 is held to the next month's last day
        ' by DateAdd, so the -Day reset still starts counting from the end of the displayed month.
        i = C65.Text
        If i > 14 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, 1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C65TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        i = C66.Text
        If i > 14 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, 1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C66TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

        o = CreateObject("EasyAccess.biz")
        ' Last of the 42 cells; once it completes, control falls through to the label below.
        i = C67.Text
        If i > 14 Then dDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + i, CDate(Session("CurrentMonthYear"))) Else dDate = DateAdd(DateInterval.Month, 1, CDate(Session("CurrentMonthYear"))) : dDate = DateAdd(DateInterval.Day, -Day(dDate) + i, dDate)
        qSTR = Year(dDate) & "-" & Month(dDate) & "-" & Day(dDate) & " 00:00:00"
        r = o.EAGet("DayTimer", "DayTimerID", "DayTimerDate = '" & qSTR & "' And LoginID ='" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        C67TotalEntries.Text = r.RecordCount & " " & Application.Item(Session("Language") & " Day Timer")
        r.Close()
        o = Nothing

' Reached either by falling through after the last cell or by a jump from the error rule set at
' the start. Nothing runs here, so after an error the labels from the failing cell onward are left
' as they were.
ErrHandler:

    End Sub

End Class
