' Turns a click on a calendar day link into a chosen date for the day-timer page. Each day handler
' reads the day number shown on its link and resolves it against the month in
' Session("CurrentMonthYear"). It stores the result in Session("DayTimerDate") and redirects to
' TimeDayTimer.aspx, so that month must be in session before any click.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.DateTime
Imports System.Web.UI.WebControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports BizAppLib
Imports Microsoft.ReportingServices.RdlExpressions.ExpressionHostObjectModel
Imports CrystalDecisions.Shared


Partial Public Class TimeCalendar
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Link controls whose text holds the day number read by the matching click handler.
    ''' </summary>
    Protected WithEvents C13 As LinkButton
    Protected WithEvents C14 As LinkButton

    Private Sub C14TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C14TotalEntries.Click
        Dim intDay As Integer
        Dim DayStart As Date
        ' Obtain day from total entries.
        intDay = C14.Text

        ' Obtain current day and total entries day.
        Session.Remove("DayTimerDate")
        ' Days 1 to 7 resolve in the current month and larger numbers in the previous month; with
        ' CurrentMonthYear on 15 March, day 3 gives 15 - 15 + 3 days, which is 3 March.
        If intDay > 0 And intDay < 8 Then
            DayStart = DateAdd(DateInterval.Day, -(Microsoft.VisualBasic.Day(Session("CurrentMonthYear"))) + intDay, Session("CurrentMonthYear"))
            Session.Add("DayTimerDate", DayStart)
        Else
            DayStart = Session("CurrentMonthYear")
            ' Going back a month and then subtracting its day lands on day intDay of that month,
            ' so 15 March with day 28 becomes 28 February.
            DayStart = DateAdd(DateInterval.Month, -1, DayStart)
            DayStart = DateAdd(DateInterval.Day, -(Microsoft.VisualBasic.Day(DayStart)) + intDay, DayStart)
            Session.Add("DayTimerDate", DayStart)
        End If

        Response.Redirect("TimeDayTimer.aspx")

    End Sub

    Private Sub C13TotalEntries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C13TotalEntries.Click
        Dim intDay As Integer
        Dim DayStart As Date
        ' Obtain day from total entries.
        intDay = C13.Text

        ' Obtain current day and total entries day.
        Session.Remove("DayTimerDate")
        ' Resolves the day the same way as the other day link.
        If intDay > 0 And intDay < 8 Then
            DayStart = DateAdd(DateInterval.Day, -(Microsoft.VisualBasic.Day(Session("CurrentMonthYear"))) + intDay, Session("CurrentMonthYear"))
            Session.Add("DayTimerDate", DayStart)
        Else
            DayStart = Session("CurrentMonthYear")
            DayStart = DateAdd(DateInterval.Month, -1, DayStart)
            DayStart = DateAdd(DateInterval.Day, -(Microsoft.VisualBasic.Day(DayStart)) + intDay, DayStart)
            Session.Add("DayTimerDate", DayStart)
        End If

        Response.Redirect("TimeDayTimer.aspx")

        Response.Redirect("TimeDayTimer.aspx")

    End Sub

    Private Sub ShowDayTimerCount_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowDayTimerCount.Click
        ' When Session("Tracing") is "False", any error jumps to the end label and the handler
        ' exits silently.
        If Session("Tracing") = "False" Then On Error GoTo NoTracing

        Session.Remove("TimeCalendarResults")
        LoadDayTimercounts()

NoTracing:
    End Sub


End Class
