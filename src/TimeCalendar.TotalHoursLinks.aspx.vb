' Turns a click on one of the calendar's total-hours links into a date stored in the session, then
' sends the browser to TimeReportedHours.aspx. Each handler reads a day number from the Text of
' its matching control and combines it with the month date held in Session("CurrentMonthYear"). It
' writes the result to Session("RecordLockTimeEntryDate"), sets
' Session("TimeReportedHoursPageIndex") to 0 and redirects. The C3x and C4x handlers always place
' the day in the session month. The C5x and C6x handlers place days of 14 or less in the following
' month and also copy Session("LoginID") into Session("TimeSearchAgent").
Imports System.Data.SqlClient

Partial Public Class TimeCalendar
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

    ''' <summary>
    ''' Resolves the day shown in C35 within the session month. The session date is first moved back
    ''' by its own day number, which lands on the last day of the previous month, and then forward
    ''' by the cell's day. With the session date on the 10th and C35 showing 25, the offset is -10 +
    ''' 25 = 15 days, which gives the 25th of the same month.
    ''' </summary>
    Private Sub C35TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C35TotalHours.Click
        Session.Remove("RecordLockTimeEntryDate")
        ' C35.Text is a string, so the addition converts it to a number. Empty or non-numeric text
        ' throws here, after the Remove above has already cleared the old date, so the key is left
        ' missing.
        Session.Add("RecordLockTimeEntryDate", DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C35.Text, CDate(Session("CurrentMonthYear"))))
        Session.Remove("TimeReportedHoursPageIndex")
        ' The page index is reset on every click, so an index kept from an earlier visit to the
        ' target page is not reused.
        Session.Add("TimeReportedHoursPageIndex", 0)
        ' All session writes happen before this call because Response.Redirect given only a URL
        ' ends the current response.
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Same computation as the C35 handler, but reading C36. This group never writes
    ''' TimeSearchAgent, so whatever agent is already in the session carries over to the target
    ''' page.
    ''' </summary>
    Private Sub C36TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C36TotalHours.Click
        Session.Remove("RecordLockTimeEntryDate")
        ' The day is not checked against the month length, and DateAdd simply rolls over. A 31 in
        ' a 30-day month yields the 1st of the next month, and 0 yields the last day of the
        ' previous month.
        Session.Add("RecordLockTimeEntryDate", DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C36.Text, CDate(Session("CurrentMonthYear"))))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Handles the C37 link. Only the control it reads differs from its neighbours, so a change to
    ''' the date rule has to be repeated in every handler of this group.
    ''' </summary>
    Private Sub C37TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C37TotalHours.Click
        Session.Remove("RecordLockTimeEntryDate")
        ' The session date's own day cancels out. Whether it is the 1st or the 20th, subtracting
        ' it and adding C37's day gives the same calendar day, so only its month and year matter.
        Session.Add("RecordLockTimeEntryDate", DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C37.Text, CDate(Session("CurrentMonthYear"))))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Resolves C42's day in the session month. The handlers sit out of control order here (C42
    ''' before C41), which has no effect because each one is bound by its Handles clause.
    ''' </summary>
    Private Sub C42TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C42TotalHours.Click
        Session.Remove("RecordLockTimeEntryDate")
        ' No month adjustment happens in this group, so a small day number in a C4x cell still
        ' resolves inside the session month, unlike in the C5x and C6x handlers.
        Session.Add("RecordLockTimeEntryDate", DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C42.Text, CDate(Session("CurrentMonthYear"))))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Handles the C41 link with the same same-month rule.
    ''' </summary>
    Private Sub C41TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C41TotalHours.Click
        Session.Remove("RecordLockTimeEntryDate")
        ' The stored value is the Date returned by DateAdd, not the control text, so the target
        ' page receives the session month and year along with the day.
        Session.Add("RecordLockTimeEntryDate", DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C41.Text, CDate(Session("CurrentMonthYear"))))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Handles the C43 link with the same same-month rule.
    ''' </summary>
    Private Sub C43TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C43TotalHours.Click
        Session.Remove("RecordLockTimeEntryDate")
        ' Any time-of-day part of the session date is kept, because DateAdd with DateInterval.Day
        ' shifts whole days only.
        Session.Add("RecordLockTimeEntryDate", DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C43.Text, CDate(Session("CurrentMonthYear"))))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Handles the C44 link with the same same-month rule.
    ''' </summary>
    Private Sub C44TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C44TotalHours.Click
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C44.Text, CDate(Session("CurrentMonthYear"))))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Handles the C45 link with the same same-month rule.
    ''' </summary>
    Private Sub C45TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C45TotalHours.Click
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C45.Text, CDate(Session("CurrentMonthYear"))))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Handles the C46 link with the same same-month rule.
    ''' </summary>
    Private Sub C46TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C46TotalHours.Click
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C46.Text, CDate(Session("CurrentMonthYear"))))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Handles the C47 link, the last handler that uses the same-month rule.
    ''' </summary>
    Private Sub C47TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C47TotalHours.Click
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + C47.Text, CDate(Session("CurrentMonthYear"))))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Resolves the C51 day for cells that can show days of the next month. Days above 14 stay in
    ''' the session month, and days of 14 or less are placed in the month after. The result is
    ''' stored as the date, and the current LoginID becomes the search agent.
    ''' </summary>
    Private Sub C51TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C51TotalHours.Click
        Dim sFirstWeekDate As Date
        ' The text converts to Integer here, before any session entry is touched, so a non-numeric
        ' value throws and leaves the session unchanged.
        Dim sDay As Integer = C51.Text
        ' With the split at 14, a 28 stays in the session month while a 3 is read as the 3rd of
        ' the next month.
        If sDay > 14 Then
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + sDay, CDate(Session("CurrentMonthYear")))
        Else
            ' Next-month path: one month is added to the session date, then the result is
            ' re-anchored to its own day zero before sDay is added.
            sFirstWeekDate = CDate(Session("CurrentMonthYear"))
            ' Adding a month to the 31st clamps to the last day of a shorter month, say the 30th.
            ' The next line subtracts that clamped day, so -30 + 3 still yields the 3rd.
            sFirstWeekDate = DateAdd(DateInterval.Month, 1, sFirstWeekDate)
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(sFirstWeekDate) + sDay, sFirstWeekDate)
        End If
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", sFirstWeekDate)
        Session.Remove("TimeSearchAgent")
        ' Unlike the C3x and C4x handlers, this group sets TimeSearchAgent to the current value of
        ' Session("LoginID").
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Same two-month rule as the C51 handler, reading C52.
    ''' </summary>
    Private Sub C52TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C52TotalHours.Click
        Dim sFirstWeekDate As Date
        Dim sDay As Integer = C52.Text
        If sDay > 14 Then
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + sDay, CDate(Session("CurrentMonthYear")))
        Else
            sFirstWeekDate = CDate(Session("CurrentMonthYear"))
            sFirstWeekDate = DateAdd(DateInterval.Month, 1, sFirstWeekDate)
            ' An sDay of 0 on this path gives the last day of the session month itself, because
            ' the next month is re-anchored to its day zero.
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(sFirstWeekDate) + sDay, sFirstWeekDate)
        End If
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", sFirstWeekDate)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Same two-month rule, reading C53.
    ''' </summary>
    Private Sub C53TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C53TotalHours.Click
        Dim sFirstWeekDate As Date
        Dim sDay As Integer = C53.Text
        ' A value above 31 is not rejected here; DateAdd rolls it into the month after the session
        ' month.
        If sDay > 14 Then
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + sDay, CDate(Session("CurrentMonthYear")))
        Else
            sFirstWeekDate = CDate(Session("CurrentMonthYear"))
            sFirstWeekDate = DateAdd(DateInterval.Month, 1, sFirstWeekDate)
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(sFirstWeekDate) + sDay, sFirstWeekDate)
        End If
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", sFirstWeekDate)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Same two-month rule, reading C54.
    ''' </summary>
    Private Sub C54TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C54TotalHours.Click
        Dim sFirstWeekDate As Date
        Dim sDay As Integer = C54.Text
        If sDay > 14 Then
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + sDay, CDate(Session("CurrentMonthYear")))
        Else
            sFirstWeekDate = CDate(Session("CurrentMonthYear"))
            ' Each step reassigns sFirstWeekDate with the Date that DateAdd returns, so these
            ' three lines must run in this order.
            sFirstWeekDate = DateAdd(DateInterval.Month, 1, sFirstWeekDate)
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(sFirstWeekDate) + sDay, sFirstWeekDate)
        End If
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", sFirstWeekDate)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Same two-month rule, reading C55.
    ''' </summary>
    Private Sub C55TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C55TotalHours.Click
        Dim sFirstWeekDate As Date
        Dim sDay As Integer = C55.Text
        If sDay > 14 Then
            ' This same-month branch matches the C3x and C4x computation exactly.
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + sDay, CDate(Session("CurrentMonthYear")))
        Else
            sFirstWeekDate = CDate(Session("CurrentMonthYear"))
            sFirstWeekDate = DateAdd(DateInterval.Month, 1, sFirstWeekDate)
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(sFirstWeekDate) + sDay, sFirstWeekDate)
        End If
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", sFirstWeekDate)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Same two-month rule, reading C56.
    ''' </summary>
    Private Sub C56TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C56TotalHours.Click
        Dim sFirstWeekDate As Date
        Dim sDay As Integer = C56.Text
        If sDay > 14 Then
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + sDay, CDate(Session("CurrentMonthYear")))
        Else
            sFirstWeekDate = CDate(Session("CurrentMonthYear"))
            sFirstWeekDate = DateAdd(DateInterval.Month, 1, sFirstWeekDate)
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(sFirstWeekDate) + sDay, sFirstWeekDate)
        End If
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", sFirstWeekDate)
        Session.Remove("TimeSearchAgent")
        ' TimeSearchAgent is rewritten on each click, which replaces any agent stored earlier in
        ' the session.
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Same two-month rule, reading C57.
    ''' </summary>
    Private Sub C57TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C57TotalHours.Click
        Dim sFirstWeekDate As Date
        Dim sDay As Integer = C57.Text
        If sDay > 14 Then
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + sDay, CDate(Session("CurrentMonthYear")))
        Else
            sFirstWeekDate = CDate(Session("CurrentMonthYear"))
            sFirstWeekDate = DateAdd(DateInterval.Month, 1, sFirstWeekDate)
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(sFirstWeekDate) + sDay, sFirstWeekDate)
        End If
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", sFirstWeekDate)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub


    ''' <summary>
    ''' Same two-month rule, reading C61.
    ''' </summary>
    Private Sub C61TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C61TotalHours.Click
        Dim sFirstWeekDate As Date
        Dim sDay As Integer = C61.Text
        ' At the boundary, an sDay of exactly 14 takes the Else branch and resolves to the next
        ' month, while 15 stays in the session month.
        If sDay > 14 Then
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + sDay, CDate(Session("CurrentMonthYear")))
        Else
            sFirstWeekDate = CDate(Session("CurrentMonthYear"))
            sFirstWeekDate = DateAdd(DateInterval.Month, 1, sFirstWeekDate)
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(sFirstWeekDate) + sDay, sFirstWeekDate)
        End If
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", sFirstWeekDate)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Same two-month rule, reading C62.
    ''' </summary>
    Private Sub C62TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C62TotalHours.Click
        Dim sFirstWeekDate As Date
        Dim sDay As Integer = C62.Text
        If sDay > 14 Then
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + sDay, CDate(Session("CurrentMonthYear")))
        Else
            sFirstWeekDate = CDate(Session("CurrentMonthYear"))
            sFirstWeekDate = DateAdd(DateInterval.Month, 1, sFirstWeekDate)
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(sFirstWeekDate) + sDay, sFirstWeekDate)
        End If
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", sFirstWeekDate)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Same two-month rule, reading C63.
    ''' </summary>
    Private Sub C63TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C63TotalHours.Click
        Dim sFirstWeekDate As Date
        Dim sDay As Integer = C63.Text
        If sDay > 14 Then
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + sDay, CDate(Session("CurrentMonthYear")))
        Else
            sFirstWeekDate = CDate(Session("CurrentMonthYear"))
            sFirstWeekDate = DateAdd(DateInterval.Month, 1, sFirstWeekDate)
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(sFirstWeekDate) + sDay, sFirstWeekDate)
        End If
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", sFirstWeekDate)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Same two-month rule, reading C64.
    ''' </summary>
    Private Sub C64TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C64TotalHours.Click
        Dim sFirstWeekDate As Date
        Dim sDay As Integer = C64.Text
        If sDay > 14 Then
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + sDay, CDate(Session("CurrentMonthYear")))
        Else
            sFirstWeekDate = CDate(Session("CurrentMonthYear"))
            sFirstWeekDate = DateAdd(DateInterval.Month, 1, sFirstWeekDate)
            ' Negative values also pass the Integer conversion and move the date backwards from
            ' the re-anchored day zero.
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(sFirstWeekDate) + sDay, sFirstWeekDate)
        End If
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", sFirstWeekDate)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Same two-month rule, reading C65.
    ''' </summary>
    Private Sub C65TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C65TotalHours.Click
        Dim sFirstWeekDate As Date
        Dim sDay As Integer = C65.Text
        If sDay > 14 Then
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + sDay, CDate(Session("CurrentMonthYear")))
        Else
            sFirstWeekDate = CDate(Session("CurrentMonthYear"))
            sFirstWeekDate = DateAdd(DateInterval.Month, 1, sFirstWeekDate)
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(sFirstWeekDate) + sDay, sFirstWeekDate)
        End If
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", sFirstWeekDate)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Same two-month rule, reading C66.
    ''' </summary>
    Private Sub C66TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C66TotalHours.Click
        Dim sFirstWeekDate As Date
        Dim sDay As Integer = C66.Text
        If sDay > 14 Then
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + sDay, CDate(Session("CurrentMonthYear")))
        Else
            sFirstWeekDate = CDate(Session("CurrentMonthYear"))
            sFirstWeekDate = DateAdd(DateInterval.Month, 1, sFirstWeekDate)
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(sFirstWeekDate) + sDay, sFirstWeekDate)
        End If
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", sFirstWeekDate)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Same two-month rule, reading C67. This is the last handler on the page, and any change to
    ''' the rule must match its C5x and C6x siblings.
    ''' </summary>
    Private Sub C67TotalHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C67TotalHours.Click
        Dim sFirstWeekDate As Date
        Dim sDay As Integer = C67.Text
        If sDay > 14 Then
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(CDate(Session("CurrentMonthYear"))) + sDay, CDate(Session("CurrentMonthYear")))
        Else
            sFirstWeekDate = CDate(Session("CurrentMonthYear"))
            sFirstWeekDate = DateAdd(DateInterval.Month, 1, sFirstWeekDate)
            sFirstWeekDate = DateAdd(DateInterval.Day, -Day(sFirstWeekDate) + sDay, sFirstWeekDate)
        End If
        Session.Remove("RecordLockTimeEntryDate")
        Session.Add("RecordLockTimeEntryDate", sFirstWeekDate)
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

End Class
