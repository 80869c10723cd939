Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class TimeCalendar
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Days in this row are always taken as the displayed month. Unlike the C5x and C6x handlers,
    ''' there is no roll into the next month.
    ''' </summary>
    Private Sub C33TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C33TotalEntries.Click
        Session.Remove("DayTimerDate")
        ' Subtracting the stored day and adding the clicked one gives that day of the same month,
        ' whatever day CurrentMonthYear carries. For example, 17 March with text 9 gives -17 + 9 =
        ' -8 days, so 9 March. If Text does not convert, the Remove above has already cleared
        ' DayTimerDate.
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + CDbl(C33.Text)), CDate(Session("CurrentMonthYear"))))
        ' Redirect ends this request, so the session value must be written before it.
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    ''' <summary>
    ''' The C34 handler repeats the C33 formula with C34.Text. A number larger than the month's
    ''' length is not rejected. With CurrentMonthYear on 5 April and text 31, -5 + 31 = 26 days
    ''' after 5 April lands on 1 May, so the date spills into the next month.
    ''' </summary>
    Private Sub C34TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C34TotalEntries.Click
        Session.Remove("DayTimerDate")
        ' DateAdd with a day interval keeps the time of day, so DayTimerDate carries the same time
        ' as CurrentMonthYear.
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + CDbl(C34.Text)), CDate(Session("CurrentMonthYear"))))
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    ''' <summary>
    ''' The stored day cancels out of the sum, so the result depends only on the month and year of
    ''' CurrentMonthYear and on C35.Text. For 1 June and text 20, -1 + 20 = 19 days gives 20 June.
    ''' For 30 June and the same text, -30 + 20 = -10 days also gives 20 June.
    ''' </summary>
    Private Sub C35TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C35TotalEntries.Click
        Session.Remove("DayTimerDate")
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + CDbl(C35.Text)), CDate(Session("CurrentMonthYear"))))
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    ''' <summary>
    ''' A text of 0 steps back to the day before the first of the month. With 15 March, -15 + 0 =
    ''' -15 days gives the last day of February, which is 28 or 29 depending on the year.
    ''' </summary>
    Private Sub C36TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C36TotalEntries.Click
        Session.Remove("DayTimerDate")
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + CDbl(C36.Text)), CDate(Session("CurrentMonthYear"))))
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    ''' <summary>
    ''' CDbl throws InvalidCastException on empty or non-numeric text, so the exception leaves the
    ''' handler before the redirect is reached.
    ''' </summary>
    Private Sub C37TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C37TotalEntries.Click
        Session.Remove("DayTimerDate")
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + CDbl(C37.Text)), CDate(Session("CurrentMonthYear"))))
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    ''' <summary>
    ''' The fourth row uses the C33 formula unchanged, so its numbers are always read as days of the
    ''' displayed month. Only the fifth and sixth rows apply the next-month test.
    ''' </summary>
    Private Sub C41TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C41TotalEntries.Click
        Session.Remove("DayTimerDate")
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + CDbl(C41.Text)), CDate(Session("CurrentMonthYear"))))
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    ''' <summary>
    ''' Like every entries handler, this one writes only the DayTimerDate key before redirecting to
    ''' TimeDayTimer.aspx. CurrentMonthYear is read but never changed.
    ''' </summary>
    Private Sub C42TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C42TotalEntries.Click
        Session.Remove("DayTimerDate")
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + CDbl(C42.Text)), CDate(Session("CurrentMonthYear"))))
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    ''' <summary>
    ''' The minus sign applies only to the stored day, so the sum in parentheses is the offset from
    ''' CurrentMonthYear to the wanted day. With 22 August and text 9, -22 + 9 = -13 days gives 9
    ''' August.
    ''' </summary>
    Private Sub C43TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C43TotalEntries.Click
        Session.Remove("DayTimerDate")
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + CDbl(C43.Text)), CDate(Session("CurrentMonthYear"))))
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    Private Sub C44TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C44TotalEntries.Click
        Session.Remove("DayTimerDate")
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + CDbl(C44.Text)), CDate(Session("CurrentMonthYear"))))
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    ''' <summary>
    ''' A CurrentMonthYear value that CDate cannot convert, such as text that is not a date, throws
    ''' here before anything is added to the session.
    ''' </summary>
    Private Sub C45TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C45TotalEntries.Click
        Session.Remove("DayTimerDate")
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + CDbl(C45.Text)), CDate(Session("CurrentMonthYear"))))
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    Private Sub C46TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C46TotalEntries.Click
        Session.Remove("DayTimerDate")
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + CDbl(C46.Text)), CDate(Session("CurrentMonthYear"))))
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    ''' <summary>
    ''' C47 is the last handler with no next-month roll. From C51 on, the day number is first
    ''' compared with 14.
    ''' </summary>
    Private Sub C47TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C47TotalEntries.Click
        Session.Remove("DayTimerDate")
        Session.Add("DayTimerDate", DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + CDbl(C47.Text)), CDate(Session("CurrentMonthYear"))))
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    ''' <summary>
    ''' The C5x and C6x handlers all share this body. Because the last rows can show the start of
    ''' the next month, a low day number is moved forward one month.
    ''' </summary>
    Private Sub C51TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C51TotalEntries.Click
        ' TempInt holds the parsed day number. CInt rounds a fractional text with banker's
        ' rounding, so 14.5 becomes 14 and takes the next-month branch, while 15.5 becomes 16 and
        ' stays in the displayed month.
        Dim TempInt As Integer
        ' TempDate holds intermediate dates. In the else branch it is overwritten three times, and
        ' each step builds on the one before.
        Dim TempDate As Date
        ' This is parsed before the Remove, so a non-numeric or empty Text throws while the
        ' previous DayTimerDate is still in place.
        TempInt = CInt(C51.Text)
        ' Both branches below add DayTimerDate again, so the key is always present when the
        ' redirect runs.
        Session.Remove("DayTimerDate")
        ' Numbers above 14 stay in the displayed month. Numbers of 14 or less are taken as the
        ' first days of the next month.
        If TempInt > 14 Then
            ' For 8 May and text 28, -8 + 28 = 20 days gives 28 May. As in the C33 handler, a
            ' number beyond the month's length spills into the next month.
            TempDate = DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + TempInt), CDate(Session("CurrentMonthYear")))
            Session.Add("DayTimerDate", TempDate)
        Else
            ' The month step starts from a fresh read of CurrentMonthYear. The session value
            ' itself is left unchanged.
            TempDate = CDate(Session("CurrentMonthYear"))
            ' Adding a month can clamp the day, so 31 January becomes 28 or 29 February. The next
            ' line resets the day anyway, so only the month and year of this result matter.
            TempDate = DateAdd(DateInterval.Month, CDbl(1), TempDate)
            ' Same day reset as the other branch, one month later. For example, 10 January with
            ' text 3 becomes 10 February, then -10 + 3 = -7 days gives 3 February. A December
            ' month moves into January of the next year.
            TempDate = DateAdd(DateInterval.Day, (-Day(TempDate) + TempInt), TempDate)
            ' Only one of the two Add calls runs, so DayTimerDate is written exactly once per
            ' click.
            Session.Add("DayTimerDate", TempDate)
        End If
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    ''' <summary>
    ''' This uses the same logic as C51TotalEntries_Click. The threshold and the month step must
    ''' stay the same across all of these copies.
    ''' </summary>
    Private Sub C52TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C52TotalEntries.Click
        ' In the fifth and sixth rows, any number from 1 to 14 is placed in the next month. A
        ' click here therefore never yields a day of 14 or less in the displayed month.
        Dim TempInt As Integer
        Dim TempDate As Date
        TempInt = CInt(C52.Text)
        Session.Remove("DayTimerDate")
        If TempInt > 14 Then
            TempDate = DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + TempInt), CDate(Session("CurrentMonthYear")))
            Session.Add("DayTimerDate", TempDate)
        Else
            TempDate = CDate(Session("CurrentMonthYear"))
            TempDate = DateAdd(DateInterval.Month, CDbl(1), TempDate)
            ' With 31 March and text 5, the month step clamps to 30 April. Then -30 + 5 = -25 days
            ' gives 5 April.
            TempDate = DateAdd(DateInterval.Day, (-Day(TempDate) + TempInt), TempDate)
            Session.Add("DayTimerDate", TempDate)
        End If
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    Private Sub C53TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C53TotalEntries.Click
        Dim TempInt As Integer
        Dim TempDate As Date
        TempInt = CInt(C53.Text)
        Session.Remove("DayTimerDate")
        If TempInt > 14 Then
            TempDate = DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + TempInt), CDate(Session("CurrentMonthYear")))
            Session.Add("DayTimerDate", TempDate)
        Else
            TempDate = CDate(Session("CurrentMonthYear"))
            TempDate = DateAdd(DateInterval.Month, CDbl(1), TempDate)
            ' With 12 December and text 2, the month step gives 12 January of the next year. Then
            ' -12 + 2 = -10 days gives 2 January.
            TempDate = DateAdd(DateInterval.Day, (-Day(TempDate) + TempInt), TempDate)
            Session.Add("DayTimerDate", TempDate)
        End If
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    Private Sub C54TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C54TotalEntries.Click
        Dim TempInt As Integer
        Dim TempDate As Date
        TempInt = CInt(C54.Text)
        Session.Remove("DayTimerDate")
        ' A text of exactly 14 fails this test and goes to the next month. The smallest number
        ' kept in the displayed month is 15.
        If TempInt > 14 Then
            TempDate = DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + TempInt), CDate(Session("CurrentMonthYear")))
            Session.Add("DayTimerDate", TempDate)
        Else
            TempDate = CDate(Session("CurrentMonthYear"))
            TempDate = DateAdd(DateInterval.Month, CDbl(1), TempDate)
            TempDate = DateAdd(DateInterval.Day, (-Day(TempDate) + TempInt), TempDate)
            Session.Add("DayTimerDate", TempDate)
        End If
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    Private Sub C55TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C55TotalEntries.Click
        Dim TempInt As Integer
        Dim TempDate As Date
        TempInt = CInt(C55.Text)
        Session.Remove("DayTimerDate")
        If TempInt > 14 Then
            TempDate = DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + TempInt), CDate(Session("CurrentMonthYear")))
            Session.Add("DayTimerDate", TempDate)
        Else
            TempDate = CDate(Session("CurrentMonthYear"))
            TempDate = DateAdd(DateInterval.Month, CDbl(1), TempDate)
            ' With 20 April and text 0, the month step gives 20 May. Then -20 + 0 = -20 days gives
            ' 30 April, the last day of the displayed month, not a day of the next month.
            TempDate = DateAdd(DateInterval.Day, (-Day(TempDate) + TempInt), TempDate)
            Session.Add("DayTimerDate", TempDate)
        End If
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    Private Sub C56TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C56TotalEntries.Click
        Dim TempInt As Integer
        Dim TempDate As Date
        TempInt = CInt(C56.Text)
        Session.Remove("DayTimerDate")
        If TempInt > 14 Then
            ' This branch is the same formula as in the C33 handler, so for numbers above 14 these
            ' handlers and the third-row handlers give the same date.
            TempDate = DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + TempInt), CDate(Session("CurrentMonthYear")))
            Session.Add("DayTimerDate", TempDate)
        Else
            TempDate = CDate(Session("CurrentMonthYear"))
            TempDate = DateAdd(DateInterval.Month, CDbl(1), TempDate)
            TempDate = DateAdd(DateInterval.Day, (-Day(TempDate) + TempInt), TempDate)
            Session.Add("DayTimerDate", TempDate)
        End If
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    Private Sub C57TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C57TotalEntries.Click
        Dim TempInt As Integer
        Dim TempDate As Date
        TempInt = CInt(C57.Text)
        Session.Remove("DayTimerDate")
        ' C57 ends the fifth row. Its body is the same as C51TotalEntries_Click, with C57.Text as
        ' the input.
        If TempInt > 14 Then
            TempDate = DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + TempInt), CDate(Session("CurrentMonthYear")))
            Session.Add("DayTimerDate", TempDate)
        Else
            TempDate = CDate(Session("CurrentMonthYear"))
            TempDate = DateAdd(DateInterval.Month, CDbl(1), TempDate)
            TempDate = DateAdd(DateInterval.Day, (-Day(TempDate) + TempInt), TempDate)
            Session.Add("DayTimerDate", TempDate)
        End If
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    ''' <summary>
    ''' The sixth row reuses the fifth-row body unchanged and reads C61.Text through C67.Text.
    ''' </summary>
    Private Sub C61TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C61TotalEntries.Click
        Dim TempInt As Integer
        Dim TempDate As Date
        TempInt = CInt(C61.Text)
        Session.Remove("DayTimerDate")
        If TempInt > 14 Then
            TempDate = DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + TempInt), CDate(Session("CurrentMonthYear")))
            Session.Add("DayTimerDate", TempDate)
        Else
            TempDate = CDate(Session("CurrentMonthYear"))
            TempDate = DateAdd(DateInterval.Month, CDbl(1), TempDate)
            ' With 31 January and text 14, the month step clamps to 28 or 29 February. The day
            ' reset then gives 14 February either way.
            TempDate = DateAdd(DateInterval.Day, (-Day(TempDate) + TempInt), TempDate)
            Session.Add("DayTimerDate", TempDate)
        End If
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    Private Sub C62TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C62TotalEntries.Click
        Dim TempInt As Integer
        Dim TempDate As Date
        TempInt = CInt(C62.Text)
        Session.Remove("DayTimerDate")
        If TempInt > 14 Then
            TempDate = DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + TempInt), CDate(Session("CurrentMonthYear")))
            Session.Add("DayTimerDate", TempDate)
        Else
            TempDate = CDate(Session("CurrentMonthYear"))
            TempDate = DateAdd(DateInterval.Month, CDbl(1), TempDate)
            TempDate = DateAdd(DateInterval.Day, (-Day(TempDate) + TempInt), TempDate)
            Session.Add("DayTimerDate", TempDate)
        End If
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    Private Sub C63TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C63TotalEntries.Click
        Dim TempInt As Integer
        Dim TempDate As Date
        TempInt = CInt(C63.Text)
        Session.Remove("DayTimerDate")
        If TempInt > 14 Then
            TempDate = DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + TempInt), CDate(Session("CurrentMonthYear")))
            Session.Add("DayTimerDate", TempDate)
        Else
            TempDate = CDate(Session("CurrentMonthYear"))
            TempDate = DateAdd(DateInterval.Month, CDbl(1), TempDate)
            TempDate = DateAdd(DateInterval.Day, (-Day(TempDate) + TempInt), TempDate)
            Session.Add("DayTimerDate", TempDate)
        End If
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    Private Sub C64TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C64TotalEntries.Click
        Dim TempInt As Integer
        Dim TempDate As Date
        TempInt = CInt(C64.Text)
        Session.Remove("DayTimerDate")
        ' With 31 October and text 20, this branch gives -31 + 20 = -11 days, so 20 October.
        If TempInt > 14 Then
            TempDate = DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + TempInt), CDate(Session("CurrentMonthYear")))
            Session.Add("DayTimerDate", TempDate)
        Else
            TempDate = CDate(Session("CurrentMonthYear"))
            TempDate = DateAdd(DateInterval.Month, CDbl(1), TempDate)
            TempDate = DateAdd(DateInterval.Day, (-Day(TempDate) + TempInt), TempDate)
            Session.Add("DayTimerDate", TempDate)
        End If
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    Private Sub C65TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C65TotalEntries.Click
        Dim TempInt As Integer
        Dim TempDate As Date
        ' A negative number also takes the else branch. With 10 April and text -3, the month step
        ' gives 10 May, and -10 - 3 = -13 days gives 27 April.
        TempInt = CInt(C65.Text)
        Session.Remove("DayTimerDate")
        If TempInt > 14 Then
            TempDate = DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + TempInt), CDate(Session("CurrentMonthYear")))
            Session.Add("DayTimerDate", TempDate)
        Else
            TempDate = CDate(Session("CurrentMonthYear"))
            TempDate = DateAdd(DateInterval.Month, CDbl(1), TempDate)
            TempDate = DateAdd(DateInterval.Day, (-Day(TempDate) + TempInt), TempDate)
            Session.Add("DayTimerDate", TempDate)
        End If
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    Private Sub C66TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C66TotalEntries.Click
        Dim TempInt As Integer
        Dim TempDate As Date
        TempInt = CInt(C66.Text)
        Session.Remove("DayTimerDate")
        If TempInt > 14 Then
            TempDate = DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + TempInt), CDate(Session("CurrentMonthYear")))
            Session.Add("DayTimerDate", TempDate)
        Else
            TempDate = CDate(Session("CurrentMonthYear"))
            ' With 30 January and text 1, the month step clamps to 28 or 29 February. The reset
            ' then gives 1 February.
            TempDate = DateAdd(DateInterval.Month, CDbl(1), TempDate)
            TempDate = DateAdd(DateInterval.Day, (-Day(TempDate) + TempInt), TempDate)
            Session.Add("DayTimerDate", TempDate)
        End If
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    ''' <summary>
    ''' C67 is the last entries handler. The hours handlers that follow cover the C31 to C34 cells.
    ''' </summary>
    Private Sub C67TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C67TotalEntries.Click
        Dim TempInt As Integer
        Dim TempDate As Date
        TempInt = CInt(C67.Text)
        Session.Remove("DayTimerDate")
        If TempInt > 14 Then
            TempDate = DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + TempInt), CDate(Session("CurrentMonthYear")))
            Session.Add("DayTimerDate", TempDate)
        Else
            TempDate = CDate(Session("CurrentMonthYear"))
            TempDate = DateAdd(DateInterval.Month, CDbl(1), TempDate)
            TempDate = DateAdd(DateInterval.Day, (-Day(TempDate) + TempInt), TempDate)
            Session.Add("DayTimerDate", TempDate)
        End If
        Response.Redirect("TimeDayTimer.aspx")
    End Sub
    ''' <summary>
    ''' Only this hours handler also sets TimeSearchAgent to the logged-in user. The C31, C33 and
    ''' C34 hours handlers leave whatever value is already stored under that key.
    ''' </summary>
    Private Sub C32TotalHours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C32TotalHours.Click
        ' Remove followed by Add replaces the value, so TimeSearchAgent then holds whatever object
        ' the session has under LoginID.
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        ' The hours handlers write RecordLockTimeEntryDate, not DayTimerDate. Any date already
        ' chosen through an entries handler stays in place.
        Session.Remove("RecordLockTimeEntryDate")
        ' This uses the same day arithmetic as the entry handlers, with no next-month roll.
        Session.Add("RecordLockTimeEntryDate", DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + CDbl(C32.Text)), CDate(Session("CurrentMonthYear"))))
        Session.Remove("TimeReportedHoursPageIndex")
        ' Page index 0 makes the list open at its first page rather than the page last stored in
        ' the session.
        Session.Add("TimeReportedHoursPageIndex", 0)
        ' TimeReportedHours.aspx is reached with the date and a page index of 0 already in the
        ' session. The redirect comes last for the same reason as in the entries handlers.
        Response.Redirect("TimeReportedHours.aspx")
    End Sub
    ''' <summary>
    ''' This handler leaves the TimeSearchAgent session value as it was.
    ''' </summary>
    Private Sub C31TotalHours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C31TotalHours.Click
        ' The day arithmetic matches C32TotalHours_Click. For 25 September and text 3, -25 + 3 =
        ' -22 days gives 3 September.
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + CDbl(C31.Text)), CDate(Session("CurrentMonthYear"))))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub
    ''' <summary>
    ''' The C33 label is shared with C33TotalEntries_Click. Both clicks compute the same date but
    ''' store it under different keys and open different pages.
    ''' </summary>
    Private Sub C33TotalHours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C33TotalHours.Click
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + CDbl(C33.Text)), CDate(Session("CurrentMonthYear"))))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub
    ''' <summary>
    ''' C34 follows the C31 pattern. The same label feeds C34TotalEntries_Click, which computes the
    ''' same date for DayTimerDate.
    ''' </summary>
    Private Sub C34TotalHours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C34TotalHours.Click
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", DateAdd(DateInterval.Day, (-Day(CDate(Session("CurrentMonthYear"))) + CDbl(C34.Text)), CDate(Session("CurrentMonthYear"))))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

End Class
