' Handles localization, access checks, login status and navigation for the time calendar page.
' Translate sets each control caption from Application state, keyed by the session language;
' LoadToolTip adds tooltips only for English. CheckPermissions and StillLoggedIn hand their
' queries to a late-bound business object and pass it the session's login type, login ID and
' session ID. The click handlers redirect to other pages, and some of them first store session
' values such as TimeSearchAgent or CurrentMonthYear. Most routines install an On Error handler
' only when the session's Tracing value is "False"; otherwise runtime errors propagate.
Imports System.Web.UI.WebControls
Imports Crystal = CrystalDecisions.CrystalReports.Engine
Imports System.Web.Mail


Partial Public Class TimeCalendar
    Inherits System.Web.UI.Page


#Region " Change Language "
    ''' <summary>
    ''' Each lookup key is the session language, a space and the English caption, so language
    ''' "English" and caption "Search" read the Application item "English Search".
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application.Item(Session.Item("Language") & " Search")
        Label1.Text = Application.Item(Session.Item("Language") & " Select Agent")
        ShowToday.Text = Application.Item(Session.Item("Language") & " Show My Hours For Today")
        ShowChangeSchedule.Text = Application.Item(Session.Item("Language") & " Show Change Schedule")
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")
        Button2.Text = Application.Item(Session.Item("Language") & " Calendar")
        Change.Text = Application.Item(Session.Item("Language") & " Reported Hours")
        DayTimer.Text = Application.Item(Session.Item("Language") & " Day Timer")
        ShowBillableHours.Text = Application.Item(Session.Item("Language") & " Show All Reported Hours")
        ShowDayTimerCount.Text = Application.Item(Session.Item("Language") & " Show Day Timer Count")
        PrintTimesheet.Text = Application.Item(Session.Item("Language") & " Print Monthly Timesheet")
        ' This second assignment replaces the earlier ShowToday caption, so the key ending in "
        ' Show my Hours Today" decides the text shown.
        ShowToday.Text = Application.Item(Session.Item("Language") & " Show my Hours Today")
        PrintDetailReport.Text = Application.Item(Session.Item("Language") & " Print My Schedule")
        PreviousMonth.Text = Application.Item(Session.Item("Language") & " <- Previous Month")
        NextMonth.Text = Application.Item(Session.Item("Language") & " Next Month ->")
        Sunday.Text = Application.Item(Session.Item("Language") & " Sunday")
        Monday.Text = Application.Item(Session.Item("Language") & " Monday")
        Tuesday.Text = Application.Item(Session.Item("Language") & " Tuesday")
        Wednesday.Text = Application.Item(Session.Item("Language") & " Wednesday")
        Thursday.Text = Application.Item(Session.Item("Language") & " Thursday")
        Friday.Text = Application.Item(Session.Item("Language") & " Friday")
        Saturday.Text = Application.Item(Session.Item("Language") & " Saturday")
        ShowMySchedule.Text = Application.Item(Session.Item("Language") & " Show My Schedule")
    End Sub
#End Region

#Region "Load Tool Tip Language"
    ''' <summary>
    ''' Tooltips are set only when the language is exactly "English"; for other languages the
    ''' controls keep whatever tooltips they already have.
    ''' </summary>
    Private Sub LoadToolTip()
        If Session.Item("Language") = "English" Then
            ShowChangeSchedule.ToolTip = "Click here to view the Changes that are Scheduled"
            SearchButton.ToolTip = "Current Page - Search Time Entries"
        End If
    End Sub
#End Region

    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        ' With Tracing "False", any error jumps to ErrorHandler, and the function then returns the
        ' Boolean default, False.
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim biz As Object
        ' The object is created by ProgID and late-bound, so its method names and argument lists
        ' are resolved only at run time.
        biz = CreateObject("EasyAccess.biz")

        'Used to insure LDAP Users permissions access.
        If Session.Item("LoginType") = "LDAP-Agent" Then
            ' For LDAP logins, the literal login-type string is passed in place of the caller's
            ' AgentID, so the permission lookup uses that shared identifier.
            AgentID = "LDAP-Agent"
        End If

        If Session.Item("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Return biz.CheckPermissions(AgentID, PermissionType, EAModule, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

ErrorHandler:
        Exit Function

    End Function

    Public Function SetLoginView()
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        'Contact
        If Session.Item("LoginType") = "Contact" Then
        End If

ErrorHandler:
        Exit Function

    End Function

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' The session is abandoned before the redirect so that the login page starts without this
        ' user's session values.
        Session.Abandon()
        Response.Redirect("Login.aspx")

ErrorHandler:
        Exit Sub

    End Sub


    Public Function StillLoggedIn() As Boolean
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim RecSet As ADODB.Recordset
        ' Single quotes are doubled so the ID can sit inside the quoted literal of the filter
        ' string built below.
        Dim LoginID As String = Replace(Session.Item("LoginID"), "'", "''")

        Dim biz As Object
        biz = CreateObject("EasyAccess.biz")

        ' This fetches the Status column for the agent row whose AgentID equals the escaped login
        ' ID.
        RecSet = biz.EAGet("Agents", "Status", "AgentID ='" & LoginID & "'", , "AgentID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        With RecSet
            ' Three cases give False: no matching row, a null Status, or the exact text "Logged
            ' Out". Any other status, such as "Active", gives True.
            If .EOF Then
                StillLoggedIn = False
            Else
                .MoveFirst()
                If IsDBNull(.Fields("Status").Value) Then
                    StillLoggedIn = False
                Else
                    If .Fields("Status").Value = "Logged Out" Then
                        StillLoggedIn = False
                    Else
                        StillLoggedIn = True
                    End If
                End If
            End If
        End With
        ' If an error is trapped, execution skips this Close and the function returns False.
        RecSet.Close()

ErrorHandler:
        Exit Function
    End Function

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("ChangePassword.aspx")

ErrorHandler:
        Exit Sub

    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The destination is whatever page name the session holds under ConsolePage.
        Response.Redirect(Session.Item("ConsolePage"))
    End Sub

    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Change.Click
        Session.Remove("TimeSearchAgent")
        ' The search agent becomes the logged-in user, and the page index is reset to 0 so the
        ' reported-hours list opens on its first page.
        Session.Add("TimeSearchAgent", Session.Item("LoginID"))
        Session.Remove("TimeReportedHoursPageIndex")
        Session.Add("TimeReportedHoursPageIndex", 0)
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("PreDefinedTimeCodes.aspx")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("PredefinedTimeCodes.aspx")
    End Sub

    Private Sub ShowToday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowToday.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' The ShowToday flag is left in session state for the page to read after the redirect.
        Session.Add("ShowToday", True)
        ' The calendar goes back to the current month.
        Session.Remove("CurrentMonthYear")
        ' Storing the current date moves the calendar back to today's month, and redirecting to
        ' this same page reloads it with that month.
        Session.Add("CurrentMonthYear", Now())
        Response.Redirect("TimeCalendar.aspx")

ErrorHandler:
        Exit Sub
    End Sub

End Class
