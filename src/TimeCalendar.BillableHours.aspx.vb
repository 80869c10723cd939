' Shows the reported hours for each day cell of the time calendar when the ShowBillableHours
' button is clicked. The handler reads the day number from each C11–C67 label, turns it into a
' full date relative to Session("CurrentMonthYear"), passes that date to GetHoursForDay and writes
' a localized caption plus the result into the matching TotalHours label. The C1x group may hold
' days of the previous month, and the C5x and C6x groups may hold days of the next month. The
' C2x–C4x groups are always treated as the current month. After filling the labels it resets the
' cell styling, hides the entry-count labels and records "Reported Hours" in
' Session("TimeCalendarResults"). The day labels must already hold numeric day text before the
' click, and the Session keys CurrentMonthYear and Language must be set.
Imports System.Web.UI
Imports System.Web.UI.WebControls


Partial Public Class TimeCalendar
    Inherits System.Web.UI.Page



    ''' <summary>
    ''' The work runs in a fixed order: compute all hour captions first, then set visibility, then
    ''' reset bold and colours, then record the view mode. An error before the end leaves the cells
    ''' partly updated.
    ''' </summary>
    Private Sub ShowBillableHours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowBillableHours.Click
        ' Error trapping depends on the session's tracing flag. When Tracing is the string
        ' "False", any runtime error jumps straight to Finished, leaving the remaining cells
        ' unchanged. When Tracing holds any other value, errors are not trapped here and reach the
        ' caller.
        If Session("Tracing") = "False" Then
            On Error GoTo Finished
        End If

        Session.Remove("ShowToday") 'Defined in the Page_Load so that if Search does not find the correct month and year
        'and directs the control to this form.  Refer to Case 3 on Page_Load.  It applies only to Worker Search from Global Time Report

        Dim dy As DateTime

        ' dayOf holds the day number read from a first-group cell. The C1x cells can show either
        ' the start of the current month or the tail of the previous month.
        Dim dayOf As Integer
        ' The label text is implicitly converted to Integer. Text that is not numeric raises a
        ' conversion error, which the tracing-dependent handler above deals with.
        dayOf = C11.Text
        ' The first group has seven cells, so current-month days there can only be 1 through 7.
        ' Any larger number, such as 29, belongs to the previous month. Zero or negative values
        ' also take the previous-month branch.
        If dayOf > 0 And dayOf < 8 Then
            ' Subtracting the current day and adding dayOf moves to that day of the same month.
            ' For example, with CurrentMonthYear on 15 March and dayOf 3, the offset is -15 + 3 =
            ' -12, giving 3 March.
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOf)), Session("CurrentMonthYear"))
        Else
            ' Previous-month branch: the date is first moved back one month, then placed on dayOf
            ' within that month.
            dy = Session("CurrentMonthYear")
            ' DateAdd by month clamps to the end of a shorter month, so 31 March becomes 28 or 29
            ' February. The next step therefore uses Day(dy) of this shifted date, not the
            ' original day.
            dy = DateAdd(DateInterval.Month, -1, dy)
            ' The offset uses the shifted date's own day. For example, 15 March shifted back gives
            ' 15 February; with dayOf 27 the offset is -15 + 27 = 12, giving 27 February.
            dy = DateAdd(DateInterval.Day, (-Day(dy) + (dayOf)), dy)
        End If
        ' The caption prefix is looked up in application state under the key "<language> Reported
        ' Hours:". The hours value for the computed date is then appended to it. A missing key
        ' leaves only the appended value.
        C11TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        ' The other C1x cells repeat the same previous-month or current-month choice, each using
        ' its own label.
        dayOf = C12.Text
        If dayOf > 0 And dayOf < 8 Then
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOf)), Session("CurrentMonthYear"))
        Else
            dy = Session("CurrentMonthYear")
            dy = DateAdd(DateInterval.Month, -1, dy)
            dy = DateAdd(DateInterval.Day, (-Day(dy) + (dayOf)), dy)
        End If
        C12TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dayOf = C13.Text
        If dayOf > 0 And dayOf < 8 Then
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOf)), Session("CurrentMonthYear"))
        Else
            dy = Session("CurrentMonthYear")
            dy = DateAdd(DateInterval.Month, -1, dy)
            dy = DateAdd(DateInterval.Day, (-Day(dy) + (dayOf)), dy)
        End If
        C13TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dayOf = C14.Text
        If dayOf > 0 And dayOf < 8 Then
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOf)), Session("CurrentMonthYear"))
        Else
            dy = Session("CurrentMonthYear")
            dy = DateAdd(DateInterval.Month, -1, dy)
            dy = DateAdd(DateInterval.Day, (-Day(dy) + (dayOf)), dy)
        End If
        C14TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dayOf = C15.Text
        If dayOf > 0 And dayOf < 8 Then
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOf)), Session("CurrentMonthYear"))
        Else
            dy = Session("CurrentMonthYear")
            dy = DateAdd(DateInterval.Month, -1, dy)
            dy = DateAdd(DateInterval.Day, (-Day(dy) + (dayOf)), dy)
        End If
        C15TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dayOf = C16.Text
        If dayOf > 0 And dayOf < 8 Then
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOf)), Session("CurrentMonthYear"))
        Else
            dy = Session("CurrentMonthYear")
            dy = DateAdd(DateInterval.Month, -1, dy)
            dy = DateAdd(DateInterval.Day, (-Day(dy) + (dayOf)), dy)
        End If
        C16TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dayOf = C17.Text
        If dayOf > 0 And dayOf < 8 Then
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOf)), Session("CurrentMonthYear"))
        Else
            dy = Session("CurrentMonthYear")
            dy = DateAdd(DateInterval.Month, -1, dy)
            dy = DateAdd(DateInterval.Day, (-Day(dy) + (dayOf)), dy)
        End If
        C17TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        ' The C2x, C3x and C4x groups are never checked against a month boundary: each number is
        ' taken as a day of the current month. For example, with CurrentMonthYear on 10 April and
        ' C21 showing 8, the offset is -10 + 8 = -2, giving 8 April. A day past the month's length
        ' would roll into the next month.
        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C21.Text), Session("CurrentMonthYear"))
        C21TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C22.Text), Session("CurrentMonthYear"))
        C22TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C23.Text), Session("CurrentMonthYear"))
        C23TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C24.Text), Session("CurrentMonthYear"))
        C24TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C25.Text), Session("CurrentMonthYear"))
        C25TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C26.Text), Session("CurrentMonthYear"))
        C26TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C27.Text), Session("CurrentMonthYear"))
        C27TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        ' The C3x cells use the same current-month calculation as the C2x cells.
        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C31.Text), Session("CurrentMonthYear"))
        C31TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C32.Text), Session("CurrentMonthYear"))
        C32TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C33.Text), Session("CurrentMonthYear"))
        C33TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C34.Text), Session("CurrentMonthYear"))
        C34TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C35.Text), Session("CurrentMonthYear"))
        C35TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C36.Text), Session("CurrentMonthYear"))
        C36TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C37.Text), Session("CurrentMonthYear"))
        C37TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        ' The C4x cells also use the same current-month calculation.
        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C41.Text), Session("CurrentMonthYear"))
        C41TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C42.Text), Session("CurrentMonthYear"))
        C42TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C43.Text), Session("CurrentMonthYear"))
        C43TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C44.Text), Session("CurrentMonthYear"))
        C44TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C45.Text), Session("CurrentMonthYear"))
        C45TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C46.Text), Session("CurrentMonthYear"))
        C46TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dy = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + (C47.Text), Session("CurrentMonthYear"))
        C47TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        Dim daysInMonth(12) As Integer
        daysInMonth(0) = 31
        daysInMonth(1) = 28
        daysInMonth(2) = 31
        daysInMonth(3) = 30
        daysInMonth(4) = 31
        daysInMonth(5) = 30
        daysInMonth(6) = 31
        daysInMonth(7) = 31
        daysInMonth(8) = 30
        daysInMonth(9) = 31
        daysInMonth(10) = 30
        daysInMonth(11) = 31

        Dim n As Integer
        If Month(Session("CurrentMonthYear")) = 12 Then
            n = 1
        Else
            n = Month(Session("CurrentMonthYear")) + 2
        End If
        ' dayOfMonth holds the day number read from cells in the last two groups, where the next
        ' month's early days can appear.
        Dim dayOfMonth As Integer
        dayOfMonth = C51.Text
        ' A number above 14 in these late groups must be near the end of the current month. A
        ' number of 14 or less must be the start of the next month, because at most two partial
        ' weeks can follow the month's end.
        If dayOfMonth > 14 Then
            ' Current-month case. For example, with CurrentMonthYear on 15 March and C51 showing
            ' 29, the offset is -15 + 29 = 14, giving 29 March.
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOfMonth)), Session("CurrentMonthYear"))
        Else
            ' Next-month case: the date is moved forward one month, then placed on dayOfMonth
            ' within that month.
            dy = Session("CurrentMonthYear")
            ' Moving forward can also clamp, for example 31 January to the last day of February.
            ' The following step uses the clamped day, so the target day is still reached.
            dy = DateAdd(DateInterval.Month, 1, dy)
            ' For example, 15 March moved forward gives 15 April; with dayOfMonth 2 the offset is
            ' -15 + 2 = -13, giving 2 April.
            dy = DateAdd(DateInterval.Day, (-Day(dy) + (dayOfMonth)), dy)
        End If
        ' The C52–C57 cells below repeat this next-month rule one by one.
        C51TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dayOfMonth = C52.Text
        If dayOfMonth > 14 Then
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOfMonth)), Session("CurrentMonthYear"))
        Else
            dy = Session("CurrentMonthYear")
            dy = DateAdd(DateInterval.Month, 1, dy)
            dy = DateAdd(DateInterval.Day, (-Day(dy) + (dayOfMonth)), dy)
        End If
        C52TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dayOfMonth = C53.Text
        If dayOfMonth > 14 Then
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOfMonth)), Session("CurrentMonthYear"))
        Else
            dy = Session("CurrentMonthYear")
            dy = DateAdd(DateInterval.Month, 1, dy)
            dy = DateAdd(DateInterval.Day, (-Day(dy) + (dayOfMonth)), dy)
        End If
        C53TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dayOfMonth = C54.Text
        If dayOfMonth > 14 Then
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOfMonth)), Session("CurrentMonthYear"))
        Else
            dy = Session("CurrentMonthYear")
            dy = DateAdd(DateInterval.Month, 1, dy)
            dy = DateAdd(DateInterval.Day, (-Day(dy) + (dayOfMonth)), dy)
        End If
        C54TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dayOfMonth = C55.Text
        If dayOfMonth > 14 Then
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOfMonth)), Session("CurrentMonthYear"))
        Else
            dy = Session("CurrentMonthYear")
            dy = DateAdd(DateInterval.Month, 1, dy)
            dy = DateAdd(DateInterval.Day, (-Day(dy) + (dayOfMonth)), dy)
        End If
        C55TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dayOfMonth = C56.Text
        If dayOfMonth > 14 Then
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOfMonth)), Session("CurrentMonthYear"))
        Else
            dy = Session("CurrentMonthYear")
            dy = DateAdd(DateInterval.Month, 1, dy)
            dy = DateAdd(DateInterval.Day, (-Day(dy) + (dayOfMonth)), dy)
        End If
        C56TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        dayOfMonth = C57.Text
        If dayOfMonth > 14 Then
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOfMonth)), Session("CurrentMonthYear"))
        Else
            dy = Session("CurrentMonthYear")
            dy = DateAdd(DateInterval.Month, 1, dy)
            dy = DateAdd(DateInterval.Day, (-Day(dy) + (dayOfMonth)), dy)
        End If
        C57TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)

        ' Unlike the C5x cells, a C6x cell showing a next-month day gets no hours lookup at all.
        ' Its label is hidden instead.
        dayOfMonth = C61.Text
        If dayOfMonth > 14 Then
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOfMonth)), Session("CurrentMonthYear"))
            ' The hours are filled only for current-month days in this last group.
            C61TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)
            ' Visibility is set here as the label is filled, because these labels are not part of
            ' the unconditional show-all list further down.
            C61TotalHours.Visible = True
        Else
            ' Hiding the label keeps stale text from an earlier view out of sight for next-month
            ' days in the last group.
            C61TotalHours.Visible = False
        End If

        dayOfMonth = C62.Text
        If dayOfMonth > 14 Then
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOfMonth)), Session("CurrentMonthYear"))
            C62TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)
            C62TotalHours.Visible = True
        Else
            C62TotalHours.Visible = False
        End If

        dayOfMonth = C63.Text
        If dayOfMonth > 14 Then
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOfMonth)), Session("CurrentMonthYear"))
            C63TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)
            C63TotalHours.Visible = True
        Else
            C63TotalHours.Visible = False
        End If

        dayOfMonth = C64.Text
        If dayOfMonth > 14 Then
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOfMonth)), Session("CurrentMonthYear"))
            C64TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)
            C64TotalHours.Visible = True
        Else
            C64TotalHours.Visible = False
        End If

        dayOfMonth = C65.Text
        If dayOfMonth > 14 Then
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOfMonth)), Session("CurrentMonthYear"))
            C65TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)
            C65TotalHours.Visible = True
        Else
            C65TotalHours.Visible = False
        End If

        dayOfMonth = C66.Text
        If dayOfMonth > 14 Then
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOfMonth)), Session("CurrentMonthYear"))
            C66TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)
            C66TotalHours.Visible = True
        Else
            C66TotalHours.Visible = False
        End If

        dayOfMonth = C67.Text
        If dayOfMonth > 14 Then
            dy = DateAdd(DateInterval.Day, (-Day(Session("CurrentMonthYear")) + (dayOfMonth)), Session("CurrentMonthYear"))
            C67TotalHours.Text = Application.Item(Session("Language") & " Reported Hours:") & Me.GetHoursForDay(dy)
            C67TotalHours.Visible = True
        Else
            C67TotalHours.Visible = False
        End If
        ' Every hours label in the first five groups is forced visible. They may have been hidden
        ' by another calendar view, and each of them received a value above.
        Me.C11TotalHours.Visible = True
        Me.C14TotalHours.Visible = True
        Me.C13TotalHours.Visible = True

        Me.C24TotalHours.Visible = True
        Me.C23TotalHours.Visible = True
        Me.C22TotalHours.Visible = True
        Me.C21TotalHours.Visible = True

        Me.C17TotalHours.Visible = True
        Me.C16TotalHours.Visible = True
        Me.C15TotalHours.Visible = True
        Me.C12TotalHours.Visible = True

        Me.C33TotalHours.Visible = True
        Me.C32TotalHours.Visible = True
        Me.C31TotalHours.Visible = True

        Me.C27TotalHours.Visible = True
        Me.C26TotalHours.Visible = True
        Me.C25TotalHours.Visible = True

        Me.C47TotalHours.Visible = True
        Me.C46TotalHours.Visible = True
        Me.C45TotalHours.Visible = True
        Me.C44TotalHours.Visible = True
        Me.C43TotalHours.Visible = True
        Me.C42TotalHours.Visible = True
        Me.C41TotalHours.Visible = True
        Me.C37TotalHours.Visible = True
        Me.C36TotalHours.Visible = True
        Me.C35TotalHours.Visible = True
        Me.C34TotalHours.Visible = True
        Me.C52TotalHours.Visible = True
        Me.C51TotalHours.Visible = True
        Me.C55TotalHours.Visible = True
        Me.C54TotalHours.Visible = True
        Me.C53TotalHours.Visible = True
        Me.C56TotalHours.Visible = True
        Me.C57TotalHours.Visible = True
        ' The last group's visibility is recomputed only while C61Panel reports itself visible. In
        ' ASP.NET, Visible also reads False when a parent control is hidden. When the panel is not
        ' shown, the visibility set in the C6x blocks above stands.
        If C61Panel.Visible Then
            ' The same rule as the C6x blocks: only day numbers above 14, meaning current-month
            ' days, show their hours. CInt fails on non-numeric text in the same way the implicit
            ' conversions above do.
            Me.C61TotalHours.Visible = CInt(Me.C61.Text) > 14
            Me.C62TotalHours.Visible = CInt(Me.C62.Text) > 14
            Me.C63TotalHours.Visible = CInt(Me.C63.Text) > 14
            Me.C64TotalHours.Visible = CInt(Me.C64.Text) > 14
            Me.C65TotalHours.Visible = CInt(Me.C65.Text) > 14
            Me.C66TotalHours.Visible = CInt(Me.C66.Text) > 14
            Me.C67TotalHours.Visible = CInt(Me.C67.Text) > 14
        End If

        ' Bold is cleared on every hours label, so no single day stays emphasised from an earlier
        ' view.
        Me.C11TotalHours.Font.Bold = False
        Me.C14TotalHours.Font.Bold = False
        Me.C13TotalHours.Font.Bold = False

        Me.C24TotalHours.Font.Bold = False
        Me.C23TotalHours.Font.Bold = False
        Me.C22TotalHours.Font.Bold = False
        Me.C21TotalHours.Font.Bold = False

        Me.C17TotalHours.Font.Bold = False
        Me.C16TotalHours.Font.Bold = False
        Me.C15TotalHours.Font.Bold = False
        Me.C12TotalHours.Font.Bold = False

        Me.C33TotalHours.Font.Bold = False
        Me.C32TotalHours.Font.Bold = False
        Me.C31TotalHours.Font.Bold = False

        Me.C27TotalHours.Font.Bold = False
        Me.C26TotalHours.Font.Bold = False
        Me.C25TotalHours.Font.Bold = False

        Me.C47TotalHours.Font.Bold = False
        Me.C46TotalHours.Font.Bold = False
        Me.C45TotalHours.Font.Bold = False
        Me.C44TotalHours.Font.Bold = False
        Me.C43TotalHours.Font.Bold = False
        Me.C42TotalHours.Font.Bold = False
        Me.C41TotalHours.Font.Bold = False
        Me.C37TotalHours.Font.Bold = False
        Me.C36TotalHours.Font.Bold = False
        Me.C35TotalHours.Font.Bold = False
        Me.C34TotalHours.Font.Bold = False
        Me.C52TotalHours.Font.Bold = False
        Me.C51TotalHours.Font.Bold = False
        Me.C55TotalHours.Font.Bold = False
        Me.C54TotalHours.Font.Bold = False
        Me.C53TotalHours.Font.Bold = False
        Me.C56TotalHours.Font.Bold = False
        Me.C57TotalHours.Font.Bold = False
        Me.C61TotalHours.Font.Bold = False
        Me.C62TotalHours.Font.Bold = False
        Me.C63TotalHours.Font.Bold = False
        Me.C64TotalHours.Font.Bold = False
        Me.C65TotalHours.Font.Bold = False
        Me.C66TotalHours.Font.Bold = False
        Me.C67TotalHours.Font.Bold = False

        ' Every cell panel is reset to WhiteSmoke, replacing any background colour applied by
        ' another view.
        Me.C17Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C17Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C16Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C15Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C14Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C11Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C12Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C13Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C55Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C54Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C53Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C52Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C51Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C47Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C46Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C45Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C44Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C43Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C42Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C41Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C37Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C36Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C35Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C34Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C33Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C32Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C31Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C21Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C22Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C23Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C24Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C25Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C26Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C27Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C56Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C57Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C61Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C62Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C63Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C64Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C65Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C66Panel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.C67Panel.BackColor = System.Drawing.Color.WhiteSmoke

        ' The entry-count labels are hidden, so each cell shows only its hours caption in this
        ' mode.
        Me.C17TotalEntries.Visible = False
        Me.C16TotalEntries.Visible = False
        Me.C15TotalEntries.Visible = False
        Me.C14TotalEntries.Visible = False
        Me.C11TotalEntries.Visible = False
        Me.C12TotalEntries.Visible = False
        Me.C13TotalEntries.Visible = False
        Me.C55TotalEntries.Visible = False
        Me.C54TotalEntries.Visible = False
        Me.C53TotalEntries.Visible = False
        Me.C52TotalEntries.Visible = False
        Me.C51TotalEntries.Visible = False
        Me.C47TotalEntries.Visible = False
        Me.C46TotalEntries.Visible = False
        Me.C45TotalEntries.Visible = False
        Me.C44TotalEntries.Visible = False
        Me.C43TotalEntries.Visible = False
        Me.C42TotalEntries.Visible = False
        Me.C41TotalEntries.Visible = False
        Me.C37TotalEntries.Visible = False
        Me.C36TotalEntries.Visible = False
        Me.C35TotalEntries.Visible = False
        Me.C34TotalEntries.Visible = False
        Me.C33TotalEntries.Visible = False
        Me.C32TotalEntries.Visible = False
        Me.C31TotalEntries.Visible = False
        Me.C21TotalEntries.Visible = False
        Me.C22TotalEntries.Visible = False
        Me.C23TotalEntries.Visible = False
        Me.C24TotalEntries.Visible = False
        Me.C25TotalEntries.Visible = False
        Me.C26TotalEntries.Visible = False
        Me.C27TotalEntries.Visible = False
        Me.C56TotalEntries.Visible = False
        Me.C57TotalEntries.Visible = False
        Me.C61TotalEntries.Visible = False
        Me.C62TotalEntries.Visible = False
        Me.C63TotalEntries.Visible = False
        Me.C64TotalEntries.Visible = False
        Me.C65TotalEntries.Visible = False
        Me.C66TotalEntries.Visible = False
        Me.C67TotalEntries.Visible = False
        ' The previous value is removed before the new mode is stored, so
        ' Session("TimeCalendarResults") holds a single value describing the current view.
        Session.Remove("TimeCalendarResults")
        Session.Remove("TimeCalendarResults")
        ' Storing "Reported Hours" lets other code on the page tell that the calendar currently
        ' shows hours totals rather than entry counts.
        Session.Add("TimeCalendarResults", "Reported Hours")

Finished:
    End Sub


End Class
