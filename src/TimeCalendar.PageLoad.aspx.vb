' Builds a six-row, seven-column month calendar for the month held in session state, after
' checking that the user is still signed in and applying their stored locale. The weekday of the
' month's first day sets the layout. Spare cells in the first row show the last days of the
' previous month, and spare cells in the last rows show the first days of the next month; both are
' shaded grey. A sixth row is hidden whenever the month fits in five. Cell labels are named by row
' and then column, with column 1 as Sunday. When the shown month is the current one, today's cell
' is tinted, and on a first load one of three loaders is chosen from a session setting to fill the
' cells.
Imports Microsoft.VisualBasic
Imports FirstDayOfWeek = Microsoft.VisualBasic.FirstDayOfWeek
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.SqlClient

Partial Public Class TimeCalendar
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, both first load and postback. The grid layout and the permission
    ''' check are recomputed each time. Referrer capture, tooltips, translation and data loading run
    ''' only on a first load.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Holds the day number shown in the Saturday cell of row 1 (C17), from 1 to 7. Every later
        ' cell in rows 2 to 6 is numbered by adding an offset to it. Each Weekday branch below
        ' sets C17 to a digit, so this is always assigned.
        Dim Frequency As Integer
        ' Days per month, indexed 0 for January through 11 for December. A VB bound of 12 gives 13
        ' slots, but only slots 0 to 11 are filled, so CountMonth(Month(x) - 1) is the length of
        ' month x.
        Dim CountMonth(12) As Integer
        ' FullDays is the year length (365 or 366) under the same leap rules as February. MyMonth
        ' is the CountMonth index of the month before the displayed one.
        Dim FullDays, MyMonth As Integer
        ' First day of the displayed month. It keeps whatever time of day the session value
        ' carried.
        Dim MyDate As Date

        ' Only when session Tracing holds the string "False" does a runtime error jump to line1,
        ' ending the method with whatever was already set. A missing Tracing value compares as an
        ' empty string, so errors then propagate normally.
        If Session("Tracing") = "False" Then On Error GoTo line1
        '*******************************************************
        'Code that runs on page load
        '*******************************************************
        ErrorMessage.Text = ""

        'Confirm that the user is still logged in, i.e.,they have not been idle for more than 30 minutes
        If Session("LoggedIn") Is Nothing Then
            ' Response.Redirect with one argument ends the current response, so nothing below runs
            ' for a user whose login flag has expired.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' The IsNothing test is evaluated first, and AndAlso skips the second test when it fails,
        ' so a missing value is never compared with zero. Setting Session.LCID changes the culture
        ' of the current thread, which governs later date and number conversions on this request.
        ' Zero or a missing value leaves the default culture.
        If IsNothing(Session("LCID")) = False AndAlso Session("LCID") <> 0 Then
            Session.LCID = CInt(Session("LCID"))
        End If
        'Confirm that the user is still logged in, i.e.,they have not been idle for more than 30 minutes
        If StillLoggedIn() = False Then
            ' A second sign-in test, delegated to StillLoggedIn. Failure redirects to the login
            ' page without the timeout flag and ends the response.
            Response.Redirect("Login.aspx")
        End If

        If Me.Page.IsPostBack = False Then
            ' On a first load the old LastPage entry is removed before the referrer is stored, so
            ' a direct visit with no referrer leaves no stale value behind.
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If

        If Me.Page.IsPostBack = False Then
            ' Tooltips are loaded only on a first load, in the same first-load pattern as the
            ' referrer capture above.
            LoadToolTip()
        End If
        ' Translation runs on a first load whenever the language is anything other than exactly
        ' "English". A missing value counts as empty, so it also triggers translation.
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Translate()
        End If
        ' Remove then Add leaves the signed-in user's login ID as the search agent on every
        ' request, replacing any agent stored earlier.
        Session.Remove("TimeSearchAgent")
        Session.Add("TimeSearchAgent", Session("LoginID"))
        ' Called on every request, after the search agent has been reset.
        SetLoginView()
        If Me.Page.IsPostBack = False Then
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If

        ' Month lengths for a common year. February (slot 1) is corrected for leap years just
        ' below.
        CountMonth(0) = 31
        CountMonth(1) = 28
        CountMonth(2) = 31
        CountMonth(3) = 30
        CountMonth(4) = 31
        CountMonth(5) = 30
        CountMonth(6) = 31
        CountMonth(7) = 31
        CountMonth(8) = 30
        CountMonth(9) = 31
        CountMonth(10) = 30
        CountMonth(11) = 31
        FullDays = 365
        ' With no month chosen yet, the calendar opens on the current month. The stored value is a
        ' full date, not only a month and year.
        If IsNothing(Session("CurrentMonthYear")) Then Session.Add("CurrentMonthYear", Now())
        ' Steps back Day − 1 days to reach the 1st. For example, a stored date on the 17th moves
        ' back 16 days to the 1st of the same month.
        MyDate = DateAdd(DateInterval.Day, -Day(Session("CurrentMonthYear")) + 1, Session("CurrentMonthYear"))

        ' Gregorian rules are applied in order, with later lines overriding earlier ones:
        ' divisible by 4 is leap, by 100 is common, by 400 is leap again. In a single-line If, the
        ' statement after the colon is part of the Then clause, so FullDays changes together with
        ' February.
        If Year(MyDate) Mod 4 = 0 Then CountMonth(1) = 29 : FullDays = 366
        If Year(MyDate) Mod 100 = 0 Then CountMonth(1) = 28 : FullDays = 365
        If Year(MyDate) Mod 400 = 0 Then CountMonth(1) = 29 : FullDays = 366

        ' Month − 1 is the displayed month's index, so Month − 2 is the previous month's. January
        ' wraps to 11 (December, always 31 days). For March this gives 1, February, whose length
        ' already reflects this year's leap test.
        If Month(MyDate) = 1 Then MyMonth = 11 Else MyMonth = Month(MyDate) - 2

        ' Weekday with Sunday first returns 1 to 7, and a result w places the 1st in column w. In
        ' that case the w − 1 cells before it count up to the previous month's last day and are
        ' greyed. Exactly one of these seven blocks matches. Here w = 1, so the month starts in
        ' C11 and nothing is greyed.
        If Weekday(MyDate, FirstDayOfWeek.Sunday) = 1 Then
            C11.Text = "1"
            C12.Text = "2"
            C13.Text = "3"
            C14.Text = "4"
            C15.Text = "5"
            C16.Text = "6"
            C17.Text = "7"
        End If
        If Weekday(MyDate, FirstDayOfWeek.Sunday) = 2 Then
            ' The 1st is on a Monday, so only the Sunday cell holds the previous month's last day.
            C11.Text = CountMonth(MyMonth)
            C12.Text = "1"
            C13.Text = "2"
            C14.Text = "3"
            C15.Text = "4"
            C16.Text = "5"
            C17.Text = "6"
            ' Grey marks cells that belong to a neighbouring month rather than the displayed one.
            C11Panel.BackColor = Drawing.Color.Gainsboro
        End If
        If Weekday(MyDate, FirstDayOfWeek.Sunday) = 3 Then
            ' Counting back from the previous month's length: with a 31-day previous month, C11
            ' and C12 show 30 and 31.
            C11.Text = CountMonth(MyMonth) - 1
            C12.Text = CountMonth(MyMonth)
            C13.Text = "1"
            C14.Text = "2"
            C15.Text = "3"
            C16.Text = "4"
            C17.Text = "5"
            C11Panel.BackColor = Drawing.Color.Gainsboro
            C12Panel.BackColor = Drawing.Color.Gainsboro
        End If
        If Weekday(MyDate, FirstDayOfWeek.Sunday) = 4 Then
            ' Worked case: after a 30-day month, C11 to C13 show 28, 29 and 30, and C14 to C17
            ' show 1 to 4.
            C11.Text = CountMonth(MyMonth) - 2
            C12.Text = CountMonth(MyMonth) - 1
            C13.Text = CountMonth(MyMonth)
            C14.Text = "1"
            C15.Text = "2"
            C16.Text = "3"
            C17.Text = "4"
            C11Panel.BackColor = Drawing.Color.Gainsboro
            C12Panel.BackColor = Drawing.Color.Gainsboro
            C13Panel.BackColor = Drawing.Color.Gainsboro
        End If
        If Weekday(MyDate, FirstDayOfWeek.Sunday) = 5 Then
            ' Four carried-over days fill Sunday to Wednesday before the 1st lands on Thursday.
            C11.Text = CountMonth(MyMonth) - 3
            C12.Text = CountMonth(MyMonth) - 2
            C13.Text = CountMonth(MyMonth) - 1
            C14.Text = CountMonth(MyMonth)
            C15.Text = "1"
            C16.Text = "2"
            C17.Text = "3"
            C11Panel.BackColor = Drawing.Color.Gainsboro
            C12Panel.BackColor = Drawing.Color.Gainsboro
            C13Panel.BackColor = Drawing.Color.Gainsboro
            C14Panel.BackColor = Drawing.Color.Gainsboro
        End If
        If Weekday(MyDate, FirstDayOfWeek.Sunday) = 6 Then
            ' Example: the 1st is a Friday and the previous month has 29 days, so C11 to C15 show
            ' 25 to 29, C16 shows 1 and C17 shows 2.
            C11.Text = CountMonth(MyMonth) - 4
            C12.Text = CountMonth(MyMonth) - 3
            C13.Text = CountMonth(MyMonth) - 2
            C14.Text = CountMonth(MyMonth) - 1
            C15.Text = CountMonth(MyMonth)
            C16.Text = "1"
            C17.Text = "2"
            C11Panel.BackColor = Drawing.Color.Gainsboro
            C12Panel.BackColor = Drawing.Color.Gainsboro
            C13Panel.BackColor = Drawing.Color.Gainsboro
            C14Panel.BackColor = Drawing.Color.Gainsboro
            C15Panel.BackColor = Drawing.Color.Gainsboro
        End If
        If Weekday(MyDate, FirstDayOfWeek.Sunday) = 7 Then
            ' The 1st is a Saturday, so six carried-over days fill C11 to C16 and C17 is 1, the
            ' smallest Frequency.
            C11.Text = CountMonth(MyMonth) - 5
            C12.Text = CountMonth(MyMonth) - 4
            C13.Text = CountMonth(MyMonth) - 3
            C14.Text = CountMonth(MyMonth) - 2
            C15.Text = CountMonth(MyMonth) - 1
            C16.Text = CountMonth(MyMonth)
            C17.Text = "1"
            C11Panel.BackColor = Drawing.Color.Gainsboro
            C12Panel.BackColor = Drawing.Color.Gainsboro
            C13Panel.BackColor = Drawing.Color.Gainsboro
            C14Panel.BackColor = Drawing.Color.Gainsboro
            C15Panel.BackColor = Drawing.Color.Gainsboro
            C16Panel.BackColor = Drawing.Color.Gainsboro
        End If

        ' Reads back the Saturday day number, which equals 8 minus the weekday of the 1st: 1 when
        ' the month starts on Saturday and 7 when it starts on Sunday.
        If C17.Text = "1" Then Frequency = 1
        If C17.Text = "2" Then Frequency = 2
        If C17.Text = "3" Then Frequency = 3
        If C17.Text = "4" Then Frequency = 4
        If C17.Text = "5" Then Frequency = 5
        If C17.Text = "6" Then Frequency = 6
        If C17.Text = "7" Then Frequency = 7

        ' Rows 2 to 4 hold Frequency + 1 to Frequency + 21. Their largest value is at most 28, so
        ' these rows never pass the month's end and need no grey cells. For example, Frequency 2
        ' gives C21 = 3 through C47 = 23.
        C21.Text = Frequency + 1
        C22.Text = Frequency + 2
        C23.Text = Frequency + 3
        C24.Text = Frequency + 4
        C25.Text = Frequency + 5
        C26.Text = Frequency + 6
        C27.Text = Frequency + 7
        C31.Text = Frequency + 8
        C32.Text = Frequency + 9
        C33.Text = Frequency + 10
        C34.Text = Frequency + 11
        C35.Text = Frequency + 12
        C36.Text = Frequency + 13
        C37.Text = Frequency + 14
        C41.Text = Frequency + 15
        C42.Text = Frequency + 16
        C43.Text = Frequency + 17
        C44.Text = Frequency + 18
        C45.Text = Frequency + 19
        C46.Text = Frequency + 20
        C47.Text = Frequency + 21
        ' Exactly one of the ten offset tests from here on matches. Month length (28 to 31) minus
        ' Frequency (1 to 7) always lies between 21 and 30. Offset 21 occurs only for a 28-day
        ' February that starts on a Sunday: the month ends in C47, so row 5 is all next month (1
        ' to 7, grey) and row 6 is hidden.
        If Frequency + 21 = CountMonth(Month(MyDate) - 1) Then
            C51.Text = "1"
            C52.Text = "2"
            C53.Text = "3"
            C54.Text = "4"
            C55.Text = "5"
            C56.Text = "6"
            C57.Text = "7"
            C61.Text = "8"
            C62.Text = "9"
            C63.Text = "10"
            C64.Text = "11"
            C65.Text = "12"
            C66.Text = "13"
            C67.Text = "14"
            C51Panel.BackColor = Drawing.Color.Gainsboro
            C52Panel.BackColor = Drawing.Color.Gainsboro
            C53Panel.BackColor = Drawing.Color.Gainsboro
            C54Panel.BackColor = Drawing.Color.Gainsboro
            C55Panel.BackColor = Drawing.Color.Gainsboro
            C56Panel.BackColor = Drawing.Color.Gainsboro
            C57Panel.BackColor = Drawing.Color.Gainsboro

            ' The sixth row's panels, day labels and both total labels are all hidden together, so
            ' no part of an unused week is rendered. Its texts are still set above but never
            ' shown.
            C61Panel.Visible = False
            C62Panel.Visible = False
            C63Panel.Visible = False
            C64Panel.Visible = False
            C65Panel.Visible = False
            C66Panel.Visible = False
            C67Panel.Visible = False
            C61.Visible = False
            C62.Visible = False
            C63.Visible = False
            C64.Visible = False
            C65.Visible = False
            C66.Visible = False
            C67.Visible = False


            ' Both the hours and the entries labels of row 6 are turned off. The later block that
            ' re-shows entry labels covers rows 1 to 5 only, so this choice stands.
            C61TotalHours.Visible = False
            C62TotalHours.Visible = False
            C63TotalHours.Visible = False
            C64TotalHours.Visible = False
            C65TotalHours.Visible = False
            C66TotalHours.Visible = False
            C67TotalHours.Visible = False
            C61TotalEntries.Visible = False
            C62TotalEntries.Visible = False
            C63TotalEntries.Visible = False
            C64TotalEntries.Visible = False
            C65TotalEntries.Visible = False
            C66TotalEntries.Visible = False
            C67TotalEntries.Visible = False

        End If
        ' Offset 22 puts the last day in C51, the Sunday of row 5. The rest of row 5 shows 1 to 6
        ' of the next month in grey, and row 6 is hidden.
        If Frequency + 22 = CountMonth(Month(MyDate) - 1) Then
            C51.Text = CountMonth(Month(MyDate) - 1)
            C52.Text = "1"
            C53.Text = "2"
            C54.Text = "3"
            C55.Text = "4"
            C56.Text = "5"
            C57.Text = "6"
            C61.Text = "7"
            C62.Text = "8"
            C63.Text = "9"
            C64.Text = "10"
            C65.Text = "11"
            C66.Text = "12"
            C67.Text = "13"
            C52Panel.BackColor = Drawing.Color.Gainsboro
            C53Panel.BackColor = Drawing.Color.Gainsboro
            C54Panel.BackColor = Drawing.Color.Gainsboro
            C55Panel.BackColor = Drawing.Color.Gainsboro
            C56Panel.BackColor = Drawing.Color.Gainsboro
            C57Panel.BackColor = Drawing.Color.Gainsboro

            C61Panel.Visible = False
            C62Panel.Visible = False
            C63Panel.Visible = False
            C64Panel.Visible = False
            C65Panel.Visible = False
            C66Panel.Visible = False
            C67Panel.Visible = False
            C61.Visible = False
            C62.Visible = False
            C63.Visible = False
            C64.Visible = False
            C65.Visible = False
            C66.Visible = False
            C67.Visible = False

            C61TotalHours.Visible = False
            C62TotalHours.Visible = False
            C63TotalHours.Visible = False
            C64TotalHours.Visible = False
            C65TotalHours.Visible = False
            C66TotalHours.Visible = False
            C67TotalHours.Visible = False
            C61TotalEntries.Visible = False
            C62TotalEntries.Visible = False
            C63TotalEntries.Visible = False
            C64TotalEntries.Visible = False
            C65TotalEntries.Visible = False
            C66TotalEntries.Visible = False
            C67TotalEntries.Visible = False

        End If

        ' Each higher offset moves the month's last day one column to the right in row 5 and
        ' leaves one fewer grey cell. Here the last day falls in C52.
        If Frequency + 23 = CountMonth(Month(MyDate) - 1) Then
            C51.Text = CountMonth(Month(MyDate) - 1) - 1
            C52.Text = CountMonth(Month(MyDate) - 1)
            C53.Text = "1"
            C54.Text = "2"
            C55.Text = "3"
            C56.Text = "4"
            C57.Text = "5"
            C61.Text = "6"
            C62.Text = "7"
            C63.Text = "8"
            C64.Text = "9"
            C65.Text = "10"
            C66.Text = "11"
            C67.Text = "12"
            C53Panel.BackColor = Drawing.Color.Gainsboro
            C54Panel.BackColor = Drawing.Color.Gainsboro
            C55Panel.BackColor = Drawing.Color.Gainsboro
            C56Panel.BackColor = Drawing.Color.Gainsboro
            C57Panel.BackColor = Drawing.Color.Gainsboro

            C61Panel.Visible = False
            C62Panel.Visible = False
            C63Panel.Visible = False
            C64Panel.Visible = False
            C65Panel.Visible = False
            C66Panel.Visible = False
            C67Panel.Visible = False
            C61.Visible = False
            C62.Visible = False
            C63.Visible = False
            C64.Visible = False
            C65.Visible = False
            C66.Visible = False
            C67.Visible = False


            C61TotalHours.Visible = False
            C62TotalHours.Visible = False
            C63TotalHours.Visible = False
            C64TotalHours.Visible = False
            C65TotalHours.Visible = False
            C66TotalHours.Visible = False
            C67TotalHours.Visible = False
            C61TotalEntries.Visible = False
            C62TotalEntries.Visible = False
            C63TotalEntries.Visible = False
            C64TotalEntries.Visible = False
            C65TotalEntries.Visible = False
            C66TotalEntries.Visible = False
            C67TotalEntries.Visible = False
        End If
        ' Offset 24: the last three days fill C51 to C53, and the next month starts in C54.
        If Frequency + 24 = CountMonth(Month(MyDate) - 1) Then
            C51.Text = CountMonth(Month(MyDate) - 1) - 2
            C52.Text = CountMonth(Month(MyDate) - 1) - 1
            C53.Text = CountMonth(Month(MyDate) - 1)
            C54.Text = "1"
            C55.Text = "2"
            C56.Text = "3"
            C57.Text = "4"
            C61.Text = "5"
            C62.Text = "6"
            C63.Text = "7"
            C64.Text = "8"
            C65.Text = "9"
            C66.Text = "10"
            C67.Text = "11"
            C54Panel.BackColor = Drawing.Color.Gainsboro
            C55Panel.BackColor = Drawing.Color.Gainsboro
            C56Panel.BackColor = Drawing.Color.Gainsboro
            C57Panel.BackColor = Drawing.Color.Gainsboro

            C61Panel.Visible = False
            C62Panel.Visible = False
            C63Panel.Visible = False
            C64Panel.Visible = False
            C65Panel.Visible = False
            C66Panel.Visible = False
            C67Panel.Visible = False
            C61.Visible = False
            C62.Visible = False
            C63.Visible = False
            C64.Visible = False
            C65.Visible = False
            C66.Visible = False
            C67.Visible = False


            C61TotalHours.Visible = False
            C62TotalHours.Visible = False
            C63TotalHours.Visible = False
            C64TotalHours.Visible = False
            C65TotalHours.Visible = False
            C66TotalHours.Visible = False
            C67TotalHours.Visible = False
            C61TotalEntries.Visible = False
            C62TotalEntries.Visible = False
            C63TotalEntries.Visible = False
            C64TotalEntries.Visible = False
            C65TotalEntries.Visible = False
            C66TotalEntries.Visible = False
            C67TotalEntries.Visible = False
        End If
        ' Offset 25: four current-month cells lead row 5, and C55 to C57 are grey with 1 to 3.
        If Frequency + 25 = CountMonth(Month(MyDate) - 1) Then
            C51.Text = CountMonth(Month(MyDate) - 1) - 3
            C52.Text = CountMonth(Month(MyDate) - 1) - 2
            C53.Text = CountMonth(Month(MyDate) - 1) - 1
            C54.Text = CountMonth(Month(MyDate) - 1)
            C55.Text = "1"
            C56.Text = "2"
            C57.Text = "3"
            C61.Text = "4"
            C62.Text = "5"
            C63.Text = "6"
            C64.Text = "7"
            C65.Text = "8"
            C66.Text = "9"
            C67.Text = "10"
            C55Panel.BackColor = Drawing.Color.Gainsboro
            C56Panel.BackColor = Drawing.Color.Gainsboro
            C57Panel.BackColor = Drawing.Color.Gainsboro


            C61Panel.Visible = False
            C62Panel.Visible = False
            C63Panel.Visible = False
            C64Panel.Visible = False
            C65Panel.Visible = False
            C66Panel.Visible = False
            C67Panel.Visible = False
            C61.Visible = False
            C62.Visible = False
            C63.Visible = False
            C64.Visible = False
            C65.Visible = False
            C66.Visible = False
            C67.Visible = False


            C61TotalHours.Visible = False
            C62TotalHours.Visible = False
            C63TotalHours.Visible = False
            C64TotalHours.Visible = False
            C65TotalHours.Visible = False
            C66TotalHours.Visible = False
            C67TotalHours.Visible = False
            C61TotalEntries.Visible = False
            C62TotalEntries.Visible = False
            C63TotalEntries.Visible = False
            C64TotalEntries.Visible = False
            C65TotalEntries.Visible = False
            C66TotalEntries.Visible = False
            C67TotalEntries.Visible = False

        End If
        ' Offset 26: only Friday and Saturday of row 5 belong to the next month.
        If Frequency + 26 = CountMonth(Month(MyDate) - 1) Then
            C51.Text = CountMonth(Month(MyDate) - 1) - 4
            C52.Text = CountMonth(Month(MyDate) - 1) - 3
            C53.Text = CountMonth(Month(MyDate) - 1) - 2
            C54.Text = CountMonth(Month(MyDate) - 1) - 1
            C55.Text = CountMonth(Month(MyDate) - 1)
            C56.Text = "1"
            C57.Text = "2"
            C61.Text = "3"
            C62.Text = "4"
            C63.Text = "5"
            C64.Text = "6"
            C65.Text = "7"
            C66.Text = "8"
            C67.Text = "9"
            C56Panel.BackColor = Drawing.Color.Gainsboro
            C57Panel.BackColor = Drawing.Color.Gainsboro

            C61Panel.Visible = False
            C62Panel.Visible = False
            C63Panel.Visible = False
            C64Panel.Visible = False
            C65Panel.Visible = False
            C66Panel.Visible = False
            C67Panel.Visible = False
            C61.Visible = False
            C62.Visible = False
            C63.Visible = False
            C64.Visible = False
            C65.Visible = False
            C66.Visible = False
            C67.Visible = False

            C61TotalHours.Visible = False
            C62TotalHours.Visible = False
            C63TotalHours.Visible = False
            C64TotalHours.Visible = False
            C65TotalHours.Visible = False
            C66TotalHours.Visible = False
            C67TotalHours.Visible = False
            C61TotalEntries.Visible = False
            C62TotalEntries.Visible = False
            C63TotalEntries.Visible = False
            C64TotalEntries.Visible = False
            C65TotalEntries.Visible = False
            C66TotalEntries.Visible = False
            C67TotalEntries.Visible = False

        End If
        ' Offset 27: just C57 is grey. Row 6 is still hidden because the month ends before it.
        If Frequency + 27 = CountMonth(Month(MyDate) - 1) Then
            C51.Text = CountMonth(Month(MyDate) - 1) - 5
            C52.Text = CountMonth(Month(MyDate) - 1) - 4
            C53.Text = CountMonth(Month(MyDate) - 1) - 3
            C54.Text = CountMonth(Month(MyDate) - 1) - 2
            C55.Text = CountMonth(Month(MyDate) - 1) - 1
            C56.Text = CountMonth(Month(MyDate) - 1)
            C57.Text = "1"
            C61.Text = "2"
            C62.Text = "3"
            C63.Text = "4"
            C64.Text = "5"
            C65.Text = "6"
            C66.Text = "7"
            C67.Text = "8"
            C57Panel.BackColor = Drawing.Color.Gainsboro


            C61Panel.Visible = False
            C62Panel.Visible = False
            C63Panel.Visible = False
            C64Panel.Visible = False
            C65Panel.Visible = False
            C66Panel.Visible = False
            C67Panel.Visible = False
            C61.Visible = False
            C62.Visible = False
            C63.Visible = False
            C64.Visible = False
            C65.Visible = False
            C66.Visible = False
            C67.Visible = False


            C61TotalHours.Visible = False
            C62TotalHours.Visible = False
            C63TotalHours.Visible = False
            C64TotalHours.Visible = False
            C65TotalHours.Visible = False
            C66TotalHours.Visible = False
            C67TotalHours.Visible = False
            C61TotalEntries.Visible = False
            C62TotalEntries.Visible = False
            C63TotalEntries.Visible = False
            C64TotalEntries.Visible = False
            C65TotalEntries.Visible = False
            C66TotalEntries.Visible = False
            C67TotalEntries.Visible = False
        End If
        ' Offset 28: row 5 is entirely the current month and ends on its last day in C57, so
        ' nothing in row 5 is greyed. Row 6 holds 1 to 7 but is hidden.
        If Frequency + 28 = CountMonth(Month(MyDate) - 1) Then
            C51.Text = CountMonth(Month(MyDate) - 1) - 6
            C52.Text = CountMonth(Month(MyDate) - 1) - 5
            C53.Text = CountMonth(Month(MyDate) - 1) - 4
            C54.Text = CountMonth(Month(MyDate) - 1) - 3
            C55.Text = CountMonth(Month(MyDate) - 1) - 2
            C56.Text = CountMonth(Month(MyDate) - 1) - 1
            C57.Text = CountMonth(Month(MyDate) - 1)
            C61.Text = "1"
            C62.Text = "2"
            C63.Text = "3"
            C64.Text = "4"
            C65.Text = "5"
            C66.Text = "6"
            C67.Text = "7"

            C61Panel.Visible = False
            C62Panel.Visible = False
            C63Panel.Visible = False
            C64Panel.Visible = False
            C65Panel.Visible = False
            C66Panel.Visible = False
            C67Panel.Visible = False
            C61.Visible = False
            C62.Visible = False
            C63.Visible = False
            C64.Visible = False
            C65.Visible = False
            C66.Visible = False
            C67.Visible = False

            C61TotalHours.Visible = False
            C62TotalHours.Visible = False
            C63TotalHours.Visible = False
            C64TotalHours.Visible = False
            C65TotalHours.Visible = False
            C66TotalHours.Visible = False
            C67TotalHours.Visible = False
            C61TotalEntries.Visible = False
            C62TotalEntries.Visible = False
            C63TotalEntries.Visible = False
            C64TotalEntries.Visible = False
            C65TotalEntries.Visible = False
            C66TotalEntries.Visible = False
            C67TotalEntries.Visible = False
        End If

        ' Offset 29 means the month's last day lands in C61, and row 6 stays in view. This block
        ' does not change row 6 visibility. Example: a 30-day month with Frequency 1 shows 23 to
        ' 29 in row 5, 30 in C61, and 1 to 6 greyed in C62 to C67.
        If Frequency + 29 = CountMonth(Month(MyDate) - 1) Then
            ' Both branches give C61 the same number, because the outer test already makes
            ' Frequency + 29 equal to the month's length. The leap-year test therefore does not
            ' change the output.
            If CountMonth(1) = 29 Then
                C51.Text = Frequency + 22
                C52.Text = Frequency + 23
                C53.Text = Frequency + 24
                C54.Text = Frequency + 25
                C55.Text = Frequency + 26
                C56.Text = Frequency + 27
                C57.Text = Frequency + 28
                C61.Text = Frequency + 29
                C62.Text = "1"
                C63.Text = "2"
                C64.Text = "3"
                C65.Text = "4"
                C66.Text = "5"
                C67.Text = "6"
            Else

                C51.Text = Frequency + 22
                C52.Text = Frequency + 23
                C53.Text = Frequency + 24
                C54.Text = Frequency + 25
                C55.Text = Frequency + 26
                C56.Text = Frequency + 27
                C57.Text = Frequency + 28
                C61.Text = CountMonth(Month(MyDate) - 1)
                C62.Text = "1"
                C63.Text = "2"
                C64.Text = "3"
                C65.Text = "4"
                C66.Text = "5"
                C67.Text = "6"
            End If
            ' Only row 6 cells after C61 belong to the next month, so row 5 keeps its default
            ' colour here.
            C62Panel.BackColor = Drawing.Color.Gainsboro
            C63Panel.BackColor = Drawing.Color.Gainsboro
            C64Panel.BackColor = Drawing.Color.Gainsboro
            C65Panel.BackColor = Drawing.Color.Gainsboro
            C66Panel.BackColor = Drawing.Color.Gainsboro
            C67Panel.BackColor = Drawing.Color.Gainsboro
        End If
        ' Offset 30 needs a 31-day month whose 1st is a Saturday (Frequency 1). Row 5 then shows
        ' 23 to 29, C61 and C62 show 30 and 31, and C63 to C67 show 1 to 5 in grey.
        If Frequency + 30 = CountMonth(Month(MyDate) - 1) Then
            C51.Text = Frequency + 22
            C52.Text = Frequency + 23
            C53.Text = Frequency + 24
            C54.Text = Frequency + 25
            C55.Text = Frequency + 26
            C56.Text = Frequency + 27
            C57.Text = Frequency + 28
            C61.Text = CountMonth(Month(MyDate) - 1) - 1
            C62.Text = CountMonth(Month(MyDate) - 1)
            C63.Text = "1"
            C64.Text = "2"
            C65.Text = "3"
            C66.Text = "4"
            C67.Text = "5"
            C63Panel.BackColor = Drawing.Color.Gainsboro
            C64Panel.BackColor = Drawing.Color.Gainsboro
            C65Panel.BackColor = Drawing.Color.Gainsboro
            C66Panel.BackColor = Drawing.Color.Gainsboro
            C67Panel.BackColor = Drawing.Color.Gainsboro
        End If

        ' The month name is read from application state under a key made of the session language,
        ' a space, and the English month name, and the year is appended. If that key has no entry,
        ' the label shows only the space and the year.
        If Month(MyDate) = 1 Then MonthLabel.Text = Application(Session("Language") & " January") & " " & Year(MyDate)
        If Month(MyDate) = 2 Then MonthLabel.Text = Application(Session("Language") & " February") & " " & Year(MyDate)
        If Month(MyDate) = 3 Then MonthLabel.Text = Application(Session("Language") & " March") & " " & Year(MyDate)
        If Month(MyDate) = 4 Then MonthLabel.Text = Application(Session("Language") & " April") & " " & Year(MyDate)
        If Month(MyDate) = 5 Then MonthLabel.Text = Application(Session("Language") & " May") & " " & Year(MyDate)
        If Month(MyDate) = 6 Then MonthLabel.Text = Application(Session("Language") & " June") & " " & Year(MyDate)
        If Month(MyDate) = 7 Then MonthLabel.Text = Application(Session("Language") & " July") & " " & Year(MyDate)
        If Month(MyDate) = 8 Then MonthLabel.Text = Application(Session("Language") & " August") & " " & Year(MyDate)
        If Month(MyDate) = 9 Then MonthLabel.Text = Application(Session("Language") & " September") & " " & Year(MyDate)
        If Month(MyDate) = 10 Then MonthLabel.Text = Application(Session("Language") & " October") & " " & Year(MyDate)
        If Month(MyDate) = 11 Then MonthLabel.Text = Application(Session("Language") & " November") & " " & Year(MyDate)
        If Month(MyDate) = 12 Then MonthLabel.Text = Application(Session("Language") & " December") & " " & Year(MyDate)

        ' Every one of the 42 hours labels is hidden on each request, whatever branch ran above.
        C11TotalHours.Visible = False
        C14TotalHours.Visible = False
        C13TotalHours.Visible = False
        C24TotalHours.Visible = False
        C23TotalHours.Visible = False
        C22TotalHours.Visible = False
        C21TotalHours.Visible = False
        C17TotalHours.Visible = False
        C16TotalHours.Visible = False
        C15TotalHours.Visible = False
        C12TotalHours.Visible = False
        C33TotalHours.Visible = False
        C32TotalHours.Visible = False
        C31TotalHours.Visible = False
        C27TotalHours.Visible = False
        C26TotalHours.Visible = False
        C25TotalHours.Visible = False
        C47TotalHours.Visible = False
        C46TotalHours.Visible = False
        C45TotalHours.Visible = False
        C44TotalHours.Visible = False
        C43TotalHours.Visible = False
        C42TotalHours.Visible = False
        C41TotalHours.Visible = False
        C37TotalHours.Visible = False
        C36TotalHours.Visible = False
        C35TotalHours.Visible = False
        C34TotalHours.Visible = False
        C52TotalHours.Visible = False
        C51TotalHours.Visible = False
        C55TotalHours.Visible = False
        C54TotalHours.Visible = False
        C53TotalHours.Visible = False
        C56TotalHours.Visible = False
        C57TotalHours.Visible = False
        C62TotalHours.Visible = False
        C61TotalHours.Visible = False
        C65TotalHours.Visible = False
        C64TotalHours.Visible = False
        C63TotalHours.Visible = False
        C66TotalHours.Visible = False
        C67TotalHours.Visible = False

        ' Entry labels are shown for the 35 cells of rows 1 to 5 only. Row 6 keeps the visibility
        ' set by the offset blocks: hidden for offsets 21 to 28, and left as it was for 29 and 30.
        C17TotalEntries.Visible = True
        C16TotalEntries.Visible = True
        C15TotalEntries.Visible = True
        C14TotalEntries.Visible = True
        C11TotalEntries.Visible = True
        C12TotalEntries.Visible = True
        C13TotalEntries.Visible = True
        C55TotalEntries.Visible = True
        C54TotalEntries.Visible = True
        C53TotalEntries.Visible = True
        C52TotalEntries.Visible = True
        C51TotalEntries.Visible = True
        C47TotalEntries.Visible = True
        C46TotalEntries.Visible = True
        C45TotalEntries.Visible = True
        C44TotalEntries.Visible = True
        C43TotalEntries.Visible = True
        C42TotalEntries.Visible = True
        C41TotalEntries.Visible = True
        C37TotalEntries.Visible = True
        C36TotalEntries.Visible = True
        C35TotalEntries.Visible = True
        C34TotalEntries.Visible = True
        C33TotalEntries.Visible = True
        C32TotalEntries.Visible = True
        C31TotalEntries.Visible = True
        C21TotalEntries.Visible = True
        C22TotalEntries.Visible = True
        C23TotalEntries.Visible = True
        C24TotalEntries.Visible = True
        C25TotalEntries.Visible = True
        C26TotalEntries.Visible = True
        C27TotalEntries.Visible = True
        C56TotalEntries.Visible = True
        C57TotalEntries.Visible = True

        ' A translated placeholder caption is looked up under the language plus " Day Timer..."
        ' and written to all 42 cells, including hidden ones. It is set before the loaders below
        ' run, so anything they write to the same labels replaces it.
        C17TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C16TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C15TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C14TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C11TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C12TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C13TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C55TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C61TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C62TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C63TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C64TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C65TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C66TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C67TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C54TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C53TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C52TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C51TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C47TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C46TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C45TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C44TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C43TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C42TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C41TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C37TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C36TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C35TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C34TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C33TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C32TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C31TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C21TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C22TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C23TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C24TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C25TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C26TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C27TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C56TotalEntries.Text = Application(Session("Language") & " Day Timer...")
        C57TotalEntries.Text = Application(Session("Language") & " Day Timer...")

        ' Today is highlighted only when the displayed month is the current month. The test
        ' compares MyDate with the 1st of the current month in whole days. A day-interval DateDiff
        ' counts date boundaries, so the time of day is ignored, and the week arguments have no
        ' effect on this interval.
        If DateDiff(DateInterval.Day, MyDate, DateAdd(DateInterval.Day, -Day(Now) + 1, Now), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) = 0 Then
            ' Only today's weekday column is examined, and each row's number is compared with
            ' today's day of month. The row 1 test needs a value below 8, and the row 5 test a
            ' value above 8. Carried-over numbers are at least 23 in row 1 and at most 7 in row 5,
            ' so they cannot match. For example, if today is Tuesday the 3rd, C13 shows 3, which
            ' is below 8, so C13Panel is tinted.
            If Weekday(Now, FirstDayOfWeek.Sunday) = 1 Then
                If Val(C11.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C11.Text) < 8 Then C11Panel.BackColor = Drawing.Color.LightSteelBlue
                ' Rows 2 to 4 hold only current-month days, so a plain equality test is enough
                ' there.
                If Val(C21.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C21Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C31.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C31Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C41.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C41Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C51.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C51.Text) > 8 Then C51Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C61.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C61.Text) > 8 Then C61Panel.BackColor = Drawing.Color.LightSteelBlue
            End If
            If Weekday(Now, FirstDayOfWeek.Sunday) = 2 Then
                If Val(C12.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C12.Text) < 8 Then C12Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C22.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C22Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C32.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C32Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C42.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C42Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C52.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C52.Text) > 8 Then C52Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C62.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C12.Text) > 8 Then C62Panel.BackColor = Drawing.Color.LightSteelBlue
            End If
            If Weekday(Now, FirstDayOfWeek.Sunday) = 3 Then
                If Val(C13.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C13.Text) < 8 Then C13Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C23.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C23Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C33.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C33Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C43.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C43Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C53.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C53.Text) > 8 Then C53Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C63.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C13.Text) > 8 Then C63Panel.BackColor = Drawing.Color.LightSteelBlue
            End If
            If Weekday(Now, FirstDayOfWeek.Sunday) = 4 Then
                If Val(C14.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C14.Text) < 8 Then C14Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C24.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C24Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C34.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C34Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C44.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C44Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C54.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C54.Text) > 8 Then C54Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C64.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C14.Text) > 8 Then C64Panel.BackColor = Drawing.Color.LightSteelBlue
            End If
            If Weekday(Now, FirstDayOfWeek.Sunday) = 5 Then
                If Val(C15.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C15.Text) < 8 Then C15Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C25.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C25Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C35.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C35Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C45.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C45Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C55.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C55.Text) > 8 Then C55Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C65.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C15.Text) > 8 Then C65Panel.BackColor = Drawing.Color.LightSteelBlue
            End If
            If Weekday(Now, FirstDayOfWeek.Sunday) = 6 Then
                If Val(C16.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C16.Text) < 8 Then C16Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C26.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C26Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C36.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C36Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C46.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C46Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C56.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C56.Text) > 8 Then C56Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C66.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C16.Text) > 8 Then C66Panel.BackColor = Drawing.Color.LightSteelBlue
            End If
            If Weekday(Now, FirstDayOfWeek.Sunday) = 7 Then
                If Val(C17.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C17.Text) < 8 Then C17Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C27.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C27Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C37.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C37Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C47.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then C47Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C57.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C57.Text) > 8 Then C57Panel.BackColor = Drawing.Color.LightSteelBlue
                If Val(C67.Text) = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) And Val(C17.Text) > 8 Then C67Panel.BackColor = Drawing.Color.LightSteelBlue
            End If
        End If

        If Me.Page.IsPostBack = False Then

            ' On a first load, exactly one loader runs, chosen by the results setting. The third
            ' test excludes the two named values, so any other value, including none, falls
            ' through to LoadDayTimercounts.
            If Session("TimeCalendarResults") = "Planned Changes" Then
                LoadChangeSchedule()
            End If
            If Session("TimeCalendarResults") = "My Schedule" Then
                LoadMySchedule()
            End If
            If Session("TimeCalendarResults") <> "My Schedule" And Session("TimeCalendarResults") <> "Planned Changes" Then
                LoadDayTimercounts()
            End If
        End If

        ' Single quotes in the login ID are doubled, which is SQL string-literal escaping, before
        ' it is passed on. This check runs on every request. The code here can only disable
        ' ShowChangeSchedule; it never enables it.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
            ShowChangeSchedule.Enabled = False
        End If
' Target of the On Error GoTo set at the start. When an error jumps here, every remaining step is
' skipped and ErrorMessage stays empty.
line1:
    End Sub

End Class
