' Turns clicks on calendar day cells into a full date and opens a detail page for that day. Each
' handler reads a day number from a cell's text and rebuilds a date from the month held in
' Session("CurrentMonthYear"), which must already hold a value CDate can read. Handlers that check
' for 1 to 7 treat those numbers as days of the current month and any other number as a day of the
' previous month; handlers without that check always use the current month. Hours handlers store
' the date, login id and a page index of 0, then redirect to TimeReportedHours.aspx. Entry
' handlers store only DayTimerDate and redirect to TimeDayTimer.aspx.
Partial Public Class TimeCalendar
    Inherits System.Web.UI.Page



#Region "Code for Hours Totals"

    ''' <summary>
    ''' Turns the number shown in C11 into a date, writes three session values and redirects. The
    ''' C12 to C17 hours handlers repeat these steps exactly, each reading its own cell.
    ''' </summary>
    Private Sub C11TotalHours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C11TotalHours.Click
        ' CInt throws for empty or non-numeric cell text, so the handler stops before any session
        ' value changes. A value of 0 or below fails the range test and goes to the previous-month
        ' branch.
        Dim CalendarDayText As Integer = CInt(C11.Text)
        Dim TimeDay As Date
        ' Both sides of And are always evaluated, which is harmless here because they are plain
        ' comparisons. A result from 1 to 7 is read as a day of the current month.
        If CalendarDayText > 0 And CalendarDayText < 8 Then
            ' Moves back to day 0 (the last day of the previous month) and forward by the cell
            ' number. Example: CurrentMonthYear on March 15 and cell text 3 gives 15 - 15 + 3, so
            ' the date moves 12 days back to March 3.
            TimeDay = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + CalendarDayText, CDate(Session("CurrentMonthYear")))
        Else
            ' Any number outside 1 to 7 is read as a day of the month before CurrentMonthYear.
            TimeDay = CDate(Session("CurrentMonthYear"))
            ' DateAdd clamps the day when the target month is shorter, so March 31 becomes the
            ' last day of February. This does not change the result, because the next step resets
            ' the day anyway.
            TimeDay = DateAdd(DateInterval.Month, -1, TimeDay)
            ' Same day-reset arithmetic on the shifted month. Example: CurrentMonthYear on March
            ' 10 becomes February 10; with cell text 28, the step -10 + 28 = 18 days gives
            ' February 28.
            TimeDay = DateAdd(DateInterval.Day, -Day(TimeDay) + CalendarDayText, TimeDay)
        End If
        ' Each key is removed and then added, so the value from this click replaces any value left
        ' by an earlier click. The values are kept in session so that they still exist on the next
        ' request, after the redirect.
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", TimeDay)
        Session.Remove("TimeSearchAgent")
        ' Copies the current value of Session("LoginID") into TimeSearchAgent; if LoginID is not
        ' set, Nothing is stored.
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        ' Sets the stored page index to 0 on every click, so no earlier index carries over to the
        ' next page.
        Session.Add("TimeReportedHoursPageIndex", 0)

        ' Response.Redirect with one argument ends the current response, so no code after this
        ' line runs.
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Same steps as the C11 hours handler, but reads the day number from C12.
    ''' </summary>
    Private Sub C12TotalHours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C12TotalHours.Click
        Dim CalendarDayText As Integer = CInt(C12.Text)
        Dim TimeDay As Date
        If CalendarDayText > 0 And CalendarDayText < 8 Then
            TimeDay = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + CalendarDayText, CDate(Session("CurrentMonthYear")))
        Else
            TimeDay = CDate(Session("CurrentMonthYear"))
            TimeDay = DateAdd(DateInterval.Month, -1, TimeDay)
            TimeDay = DateAdd(DateInterval.Day, -Day(TimeDay) + CalendarDayText, TimeDay)
        End If
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", TimeDay)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)

        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Same steps as the C11 hours handler, but reads the day number from C13.
    ''' </summary>
    Private Sub C13TotalHours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C13TotalHours.Click
        Dim CalendarDayText As Integer = CInt(C13.Text)
        Dim TimeDay As Date
        If CalendarDayText > 0 And CalendarDayText < 8 Then
            TimeDay = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + CalendarDayText, CDate(Session("CurrentMonthYear")))
        Else
            TimeDay = CDate(Session("CurrentMonthYear"))
            TimeDay = DateAdd(DateInterval.Month, -1, TimeDay)
            TimeDay = DateAdd(DateInterval.Day, -Day(TimeDay) + CalendarDayText, TimeDay)
        End If
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", TimeDay)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)

        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Same steps as the C11 hours handler, but reads the day number from C14.
    ''' </summary>
    Private Sub C14TotalHours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C14TotalHours.Click
        Dim CalendarDayText As Integer = CInt(C14.Text)
        Dim TimeDay As Date
        If CalendarDayText > 0 And CalendarDayText < 8 Then
            TimeDay = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + CalendarDayText, CDate(Session("CurrentMonthYear")))
        Else
            TimeDay = CDate(Session("CurrentMonthYear"))
            TimeDay = DateAdd(DateInterval.Month, -1, TimeDay)
            TimeDay = DateAdd(DateInterval.Day, -Day(TimeDay) + CalendarDayText, TimeDay)
        End If
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", TimeDay)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)

        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Same steps as the C11 hours handler, but reads the day number from C15.
    ''' </summary>
    Private Sub C15TotalHours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C15TotalHours.Click
        Dim CalendarDayText As Integer = CInt(C15.Text)
        Dim TimeDay As Date
        If CalendarDayText > 0 And CalendarDayText < 8 Then
            TimeDay = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + CalendarDayText, CDate(Session("CurrentMonthYear")))
        Else
            TimeDay = CDate(Session("CurrentMonthYear"))
            TimeDay = DateAdd(DateInterval.Month, -1, TimeDay)
            TimeDay = DateAdd(DateInterval.Day, -Day(TimeDay) + CalendarDayText, TimeDay)
        End If
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", TimeDay)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)

        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    Private Sub C16TotalHours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C16TotalHours.Click

        ' VB identifiers are not case-sensitive, so c16 refers to the same control as C16.
        Dim CalendarDayText As Integer = CInt(c16.Text)
        Dim TimeDay As Date
        If CalendarDayText > 0 And CalendarDayText < 8 Then
            TimeDay = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + CalendarDayText, CDate(Session("CurrentMonthYear")))
        Else
            TimeDay = CDate(Session("CurrentMonthYear"))
            TimeDay = DateAdd(DateInterval.Month, -1, TimeDay)
            TimeDay = DateAdd(DateInterval.Day, -Day(TimeDay) + CalendarDayText, TimeDay)
        End If
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", TimeDay)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)

        Response.Redirect("TimeReportedHours.aspx")

    End Sub

    Private Sub C17TotalHours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C17TotalHours.Click

        ' Same steps as the C11 hours handler, but reads the day number from C17.
        Dim CalendarDayText As Integer = CInt(C17.Text)
        Dim TimeDay As Date
        If CalendarDayText > 0 And CalendarDayText < 8 Then
            TimeDay = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + CalendarDayText, CDate(Session("CurrentMonthYear")))
        Else
            TimeDay = CDate(Session("CurrentMonthYear"))
            TimeDay = DateAdd(DateInterval.Month, -1, TimeDay)
            TimeDay = DateAdd(DateInterval.Day, -Day(TimeDay) + CalendarDayText, TimeDay)
        End If
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", TimeDay)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)

        Response.Redirect("TimeReportedHours.aspx")

    End Sub

    ''' <summary>
    ''' This handler and the other C2x hours handlers have no range test, so their cell number is
    ''' always taken as a day of the current month. The session writes and the redirect match the
    ''' C1x handlers.
    ''' </summary>
    Private Sub C21TotalHours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C21TotalHours.Click

        Dim TimeDay As Date
        ' The Text string is converted to a number inside the arithmetic by late binding, which
        ' works only with Option Strict Off; text that cannot be read as a number throws here.
        ' Example: CurrentMonthYear on April 20 and C21 text 9 gives -20 + 9 = -11 days, which is
        ' April 9.
        TimeDay = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C21.Text, CDate(Session("CurrentMonthYear")))
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", TimeDay)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)

        Response.Redirect("TimeReportedHours.aspx")

    End Sub

    ''' <summary>
    ''' Same current-month calculation as the C21 hours handler, but reads C22.
    ''' </summary>
    Private Sub C22TotalHours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C22TotalHours.Click

        Dim TimeDay As Date
        TimeDay = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C22.Text, CDate(Session("CurrentMonthYear")))
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", TimeDay)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)

        Response.Redirect("TimeReportedHours.aspx")

    End Sub

    ''' <summary>
    ''' Same current-month calculation as the C21 hours handler, but reads C23.
    ''' </summary>
    Private Sub C23TotalHours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C23TotalHours.Click

        Dim TimeDay As Date
        TimeDay = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C23.Text, CDate(Session("CurrentMonthYear")))
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", TimeDay)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)

        Response.Redirect("TimeReportedHours.aspx")

    End Sub

    ''' <summary>
    ''' Same current-month calculation as the C21 hours handler, but reads C24.
    ''' </summary>
    Private Sub C24TotalHours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C24TotalHours.Click

        Dim TimeDay As Date
        TimeDay = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C24.Text, CDate(Session("CurrentMonthYear")))
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", TimeDay)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)

        Response.Redirect("TimeReportedHours.aspx")

    End Sub

    ''' <summary>
    ''' Same current-month calculation as the C21 hours handler, but reads C25.
    ''' </summary>
    Private Sub C25TotalHours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C25TotalHours.Click

        Dim TimeDay As Date
        TimeDay = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C25.Text, CDate(Session("CurrentMonthYear")))
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", TimeDay)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)

        Response.Redirect("TimeReportedHours.aspx")

    End Sub

    ''' <summary>
    ''' Same current-month calculation as the C21 hours handler, but reads C26.
    ''' </summary>
    Private Sub C26TotalHours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C26TotalHours.Click

        Dim TimeDay As Date
        TimeDay = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C26.Text, CDate(Session("CurrentMonthYear")))
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", TimeDay)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)

        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Same current-month calculation as the C21 hours handler, but reads C27.
    ''' </summary>
    Private Sub C27TotalHours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C27TotalHours.Click

        Dim TimeDay As Date
        TimeDay = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C27.Text, CDate(Session("CurrentMonthYear")))
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", TimeDay)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)

        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")

    End Sub


#End Region


#Region "Code for Day Entry Totals"

    ''' <summary>
    ''' Works out the date in the same way as the C12 hours handler. It stores the date only under
    ''' DayTimerDate and does not touch the search agent or page index keys.
    ''' </summary>
    Private Sub C12TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C12TotalEntries.Click
        ' As with the hours handlers, CInt throws on empty or non-numeric text. In that case
        ' DayTimerDate keeps its old value, because the Remove below has not run yet.
        Dim CalendarDayText As Integer = CInt(C12.Text)
        Dim TimeDay As Date
        ' The old value is removed before the branch, so each branch only needs to add the new
        ' date.
        Session.Remove("DayTimerDate")
        If CalendarDayText > 0 And CalendarDayText < 8 Then
            ' Example: CurrentMonthYear on June 12 and cell text 5 gives -12 + 5 = -7 days, which
            ' is June 5.
            TimeDay = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + CalendarDayText, CDate(Session("CurrentMonthYear")))
            Session.Add("DayTimerDate", TimeDay)
        Else
            ' A number outside 1 to 7 moves back one month first. Example: CurrentMonthYear on
            ' June 12 and cell text 30 gives May 12, then -12 + 30 = 18 days, which is May 30.
            TimeDay = CDate(Session("CurrentMonthYear"))
            TimeDay = DateAdd(DateInterval.Month, -1, TimeDay)
            TimeDay = DateAdd(DateInterval.Day, -Day(TimeDay) + CalendarDayText, TimeDay)
            Session.Add("DayTimerDate", TimeDay)
        End If
        ' Ends the current response and sends the browser to the day page; DayTimerDate has
        ' already been written by both branches.
        Response.Redirect("TimeDayTimer.aspx")

    End Sub

    ''' <summary>
    ''' Same two-branch calculation as the C12 entries handler, but reads C15.
    ''' </summary>
    Private Sub C15TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C15TotalEntries.Click
        Dim CalendarDayText As Integer = CInt(C15.Text)
        Dim TimeDay As Date
        Session.Remove("DayTimerDate")
        If CalendarDayText > 0 And CalendarDayText < 8 Then
            TimeDay = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + CalendarDayText, CDate(Session("CurrentMonthYear")))
            Session.Add("DayTimerDate", TimeDay)
        Else
            TimeDay = CDate(Session("CurrentMonthYear"))
            TimeDay = DateAdd(DateInterval.Month, -1, TimeDay)
            TimeDay = DateAdd(DateInterval.Day, -Day(TimeDay) + CalendarDayText, TimeDay)
            Session.Add("DayTimerDate", TimeDay)
        End If
        Response.Redirect("TimeDayTimer.aspx")

    End Sub

    ''' <summary>
    ''' Same two-branch calculation as the C12 entries handler, but reads the C16 cell.
    ''' </summary>
    Private Sub C16TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C16TotalEntries.Click
        ' c16 and C16 name the same control, because VB ignores case in identifiers.
        Dim CalendarDayText As Integer = CInt(c16.Text)
        Dim TimeDay As Date
        Session.Remove("DayTimerDate")
        If CalendarDayText > 0 And CalendarDayText < 8 Then
            TimeDay = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + CalendarDayText, CDate(Session("CurrentMonthYear")))
            Session.Add("DayTimerDate", TimeDay)
        Else
            TimeDay = CDate(Session("CurrentMonthYear"))
            TimeDay = DateAdd(DateInterval.Month, -1, TimeDay)
            TimeDay = DateAdd(DateInterval.Day, -Day(TimeDay) + CalendarDayText, TimeDay)
            Session.Add("DayTimerDate", TimeDay)
        End If
        Response.Redirect("TimeDayTimer.aspx")

    End Sub

    ''' <summary>
    ''' Same two-branch calculation as the C12 entries handler, but reads C17.
    ''' </summary>
    Private Sub C17TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C17TotalEntries.Click

        Dim CalendarDayText As Integer = CInt(C17.Text)
        Dim TimeDay As Date
        Session.Remove("DayTimerDate")
        If CalendarDayText > 0 And CalendarDayText < 8 Then
            TimeDay = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + CalendarDayText, CDate(Session("CurrentMonthYear")))
            Session.Add("DayTimerDate", TimeDay)
        Else
            TimeDay = CDate(Session("CurrentMonthYear"))
            TimeDay = DateAdd(DateInterval.Month, -1, TimeDay)
            TimeDay = DateAdd(DateInterval.Day, -Day(TimeDay) + CalendarDayText, TimeDay)
            Session.Add("DayTimerDate", TimeDay)
        End If
        Response.Redirect("TimeDayTimer.aspx")
    End Sub

    ''' <summary>
    ''' This handler and the entry handlers below it always use the current month, with no range
    ''' test. The date is built inline inside Session.Add.
    ''' </summary>
    Private Sub C21TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C21TotalEntries.Click

        Session.Remove("DayTimerDate")
        ' Cell text is converted by late binding, as in the C2x hours handlers. Example:
        ' CurrentMonthYear on July 25 and C21 text 14 gives -25 + 14 = -11 days, which is July 14.
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C21.Text, CDate(Session("CurrentMonthYear"))))
        Response.Redirect("TimeDayTimer.aspx")
    End Sub

    ''' <summary>
    ''' Same inline current-month calculation as the C21 entries handler, but reads C22.
    ''' </summary>
    Private Sub C22TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C22TotalEntries.Click

        Session.Remove("DayTimerDate")
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C22.Text, CDate(Session("CurrentMonthYear"))))
        Response.Redirect("TimeDayTimer.aspx")
    End Sub

    ''' <summary>
    ''' Same inline current-month calculation as the C21 entries handler, but reads C23.
    ''' </summary>
    Private Sub C23TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C23TotalEntries.Click

        Session.Remove("DayTimerDate")
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C23.Text, CDate(Session("CurrentMonthYear"))))
        Response.Redirect("TimeDayTimer.aspx")
    End Sub

    ''' <summary>
    ''' Same inline current-month calculation as the C21 entries handler, but reads C24.
    ''' </summary>
    Private Sub C24TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C24TotalEntries.Click

        Session.Remove("DayTimerDate")
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C24.Text, CDate(Session("CurrentMonthYear"))))
        Response.Redirect("TimeDayTimer.aspx")
    End Sub

    ''' <summary>
    ''' Same inline current-month calculation as the C21 entries handler, but reads C25.
    ''' </summary>
    Private Sub C25TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C25TotalEntries.Click

        Session.Remove("DayTimerDate")
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C25.Text, CDate(Session("CurrentMonthYear"))))
        Response.Redirect("TimeDayTimer.aspx")
    End Sub

    ''' <summary>
    ''' Same inline current-month calculation as the C21 entries handler, but reads C26.
    ''' </summary>
    Private Sub C26TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C26TotalEntries.Click

        Session.Remove("DayTimerDate")
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C26.Text, CDate(Session("CurrentMonthYear"))))
        Response.Redirect("TimeDayTimer.aspx")
    End Sub

    ''' <summary>
    ''' Same inline current-month calculation as the C21 entries handler, but reads C27.
    ''' </summary>
    Private Sub C27TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C27TotalEntries.Click

        Session.Remove("DayTimerDate")
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C27.Text, CDate(Session("CurrentMonthYear"))))
        Response.Redirect("TimeDayTimer.aspx")
    End Sub

    ''' <summary>
    ''' The C3x cells also read their number as a day of the current month. Example:
    ''' CurrentMonthYear on July 25 and C31 text 16 gives July 16.
    ''' </summary>
    Private Sub C31TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C31TotalEntries.Click

        Session.Remove("DayTimerDate")
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C31.Text, CDate(Session("CurrentMonthYear"))))
        Response.Redirect("TimeDayTimer.aspx")
    End Sub

    ''' <summary>
    ''' Same inline current-month calculation as the C31 entries handler, but reads C32.
    ''' </summary>
    Private Sub C32TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C32TotalEntries.Click

        Session.Remove("DayTimerDate")
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C32.Text, CDate(Session("CurrentMonthYear"))))
        Response.Redirect("TimeDayTimer.aspx")
    End Sub

#End Region
End Class
