' Implements a per-user daily planner page with 25 fixed slots, each made of a description box, a
' duration box and a Private/Public drop-down. The selected day is kept in
' Session("DayTimerDate"). On a first (non-postback) request, Page_Load reads that day's rows for
' the logged-in user through a late-bound business COM object and puts each row in the slot named
' by its position. Saving deletes every row for that day and login, inserts one row per non-blank
' slot through SaveDayTimerEntry, and then redirects back so the page reloads from the store.
' Picking a calendar day replaces the session date and redirects the same way, while the other
' buttons redirect to sibling pages or end the session.
Imports ADODB


Partial Class TimeDayTimer
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs before Page_Load on every request and only calls the empty designer initializer.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
#End Region

    ''' <summary>
    ''' Builds the page for Session("DayTimerDate"). It applies the session culture, requires a
    ''' login, fills the 25 drop-downs, and on a first request loads the stored entries into the
    ''' slots and points the calendar at the same day.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Errors are trapped only when Session("Tracing") is exactly "False". The handler at
        ' PageError is empty, so the page then renders whatever was set before the failure. With
        ' any other value, errors propagate to ASP.NET.
        If Session("Tracing") = "False" Then On Error GoTo PageError
        ErrorMessage.Text = ""
        If Not IsNothing(Session("LCID")) Then
            ' An LCID of zero is skipped. A nonzero value becomes the culture for this request,
            ' which governs the weekday and month names written by Format below and how CDate
            ' reads the stored date.
            If Session("LCID") <> 0 Then
                Session.LCID = CInt(Session("LCID"))
            End If
        End If
        ' A request without the LoggedIn session key is sent to the login page with a flag marking
        ' the timeout, so none of the data access below runs for it.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' The tooltip and translated captions are set only on the first request, because control
        ' text assigned here is carried in view state across postbacks.
        If Page.IsPostBack = False Then
            LoadToolTips()
        End If
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Translate()
        End If
        ' The first visit in a session defaults to the current moment. The time-of-day part is
        ' later dropped wherever the date is turned into a key string.
        If IsNothing(Session("DayTimerDate")) = True Then
            Session.Add("DayTimerDate", Now)
        End If
        ' The pattern gives the full weekday name, the full month name, a two-digit day and a
        ' four-digit year, all in the culture applied above.
        DayTimerLabel.Text = Format(Session("DayTimerDate"), "dddd, MMMM dd, yyyy")
        ' Each of the 25 drop-downs is filled once, with "Private" at index 0 and "Public" at
        ' index 1. The load loop below selects by those indexes, and SaveSchedule_Click saves the
        ' selected text, so the order must not change. On postback the items come back from view
        ' state, the count is not below one, and nothing is added twice.
        If EntryType1.Items.Count < 1 Then
            EntryType1.Items.Add("Private")
            EntryType1.Items.Add("Public")
        End If
        If EntryType2.Items.Count < 1 Then
            EntryType2.Items.Add("Private")
            EntryType2.Items.Add("Public")
        End If
        If EntryType3.Items.Count < 1 Then
            EntryType3.Items.Add("Private")
            EntryType3.Items.Add("Public")
        End If
        If EntryType4.Items.Count < 1 Then
            EntryType4.Items.Add("Private")
            EntryType4.Items.Add("Public")
        End If
        If EntryType5.Items.Count < 1 Then
            EntryType5.Items.Add("Private")
            EntryType5.Items.Add("Public")
        End If
        If EntryType6.Items.Count < 1 Then
            EntryType6.Items.Add("Private")
            EntryType6.Items.Add("Public")
        End If
        If EntryType7.Items.Count < 1 Then
            EntryType7.Items.Add("Private")
            EntryType7.Items.Add("Public")
        End If
        If EntryType8.Items.Count < 1 Then
            EntryType8.Items.Add("Private")
            EntryType8.Items.Add("Public")
        End If
        If EntryType9.Items.Count < 1 Then
            EntryType9.Items.Add("Private")
            EntryType9.Items.Add("Public")
        End If
        If EntryType10.Items.Count < 1 Then
            EntryType10.Items.Add("Private")
            EntryType10.Items.Add("Public")
        End If
        If EntryType11.Items.Count < 1 Then
            EntryType11.Items.Add("Private")
            EntryType11.Items.Add("Public")
        End If
        If EntryType12.Items.Count < 1 Then
            EntryType12.Items.Add("Private")
            EntryType12.Items.Add("Public")
        End If
        If EntryType13.Items.Count < 1 Then
            EntryType13.Items.Add("Private")
            EntryType13.Items.Add("Public")
        End If
        If EntryType14.Items.Count < 1 Then
            EntryType14.Items.Add("Private")
            EntryType14.Items.Add("Public")
        End If
        If EntryType15.Items.Count < 1 Then
            EntryType15.Items.Add("Private")
            EntryType15.Items.Add("Public")
        End If
        If EntryType16.Items.Count < 1 Then
            EntryType16.Items.Add("Private")
            EntryType16.Items.Add("Public")
        End If
        If EntryType17.Items.Count < 1 Then
            EntryType17.Items.Add("Private")
            EntryType17.Items.Add("Public")
        End If
        If EntryType18.Items.Count < 1 Then
            EntryType18.Items.Add("Private")
            EntryType18.Items.Add("Public")
        End If
        If EntryType19.Items.Count < 1 Then
            EntryType19.Items.Add("Private")
            EntryType19.Items.Add("Public")
        End If
        If EntryType20.Items.Count < 1 Then
            EntryType20.Items.Add("Private")
            EntryType20.Items.Add("Public")
        End If
        If EntryType21.Items.Count < 1 Then
            EntryType21.Items.Add("Private")
            EntryType21.Items.Add("Public")
        End If
        If EntryType22.Items.Count < 1 Then
            EntryType22.Items.Add("Private")
            EntryType22.Items.Add("Public")
        End If
        If EntryType23.Items.Count < 1 Then
            EntryType23.Items.Add("Private")
            EntryType23.Items.Add("Public")
        End If
        If EntryType24.Items.Count < 1 Then
            EntryType24.Items.Add("Private")
            EntryType24.Items.Add("Public")
        End If
        If EntryType25.Items.Count < 1 Then
            EntryType25.Items.Add("Private")
            EntryType25.Items.Add("Public")
        End If
        ' Stored entries are read only on a first request, so on a postback the boxes keep what
        ' the user typed for SaveSchedule_Click to read.
        If Page.IsPostBack = False Then
            Dim EADLL As Object
            Dim objRS As ADODB.Recordset = New ADODB.Recordset
            Dim SQLStr As String
            ' Builds the day key as year-month-day with unpadded month and day plus a midnight
            ' time. For example, month 3 and day 5 give "-3-5 00:00:00". SaveSchedule_Click and
            ' SaveDayTimerEntry build the same string, and rows only match if all three stay
            ' identical.
            SQLStr = Year(CDate(Session("DayTimerDate"))) & "-" & Month(CDate(Session("DayTimerDate"))) & "-" & Day(CDate(Session("DayTimerDate"))) & " 00:00:00"
            EADLL = CreateObject("EasyAccess.biz")
            ' The COM call receives the table, the column list, a filter on this day and this
            ' login (single quotes in LoginID are doubled), 25, the sort by position, and the
            ' session's login type, ID and session ID. Its returned recordset replaces the one
            ' created above.
            objRS = EADLL.EAGet("DayTimer", "DayTimerEntryPosition, Description, Duration, DayTimerEntryType", "DayTimerDate = ' " & SQLStr & "' And LoginID = '" & Replace(Session("LoginID"), "'", "''") & "'", 25, "DayTimerEntryPosition Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' An empty result skips the loop and leaves every slot blank. Otherwise each row is
            ' routed by its DayTimerEntryPosition to the matching slot. A position outside 1 to 25
            ' fills nothing, and when two rows share a position the later row overwrites the
            ' earlier one.
            If objRS.EOF = False Then
                objRS.MoveFirst()
                While objRS.EOF = False
                    If objRS.Fields("DayTimerEntryPosition").Value = 1 Then
                        D1.Text = objRS.Fields("Description").Value
                        Duration1.Text = objRS.Fields("Duration").Value
                        ' Only the exact text "Private" selects index 0. Any other stored type,
                        ' including different casing, shows as Public.
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType1.SelectedIndex = 0
                        Else
                            EntryType1.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 2 Then
                        D2.Text = objRS.Fields("Description").Value
                        Duration2.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType2.SelectedIndex = 0
                        Else
                            EntryType2.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 3 Then
                        D3.Text = objRS.Fields("Description").Value
                        Duration3.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType3.SelectedIndex = 0
                        Else
                            EntryType3.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 4 Then
                        D4.Text = objRS.Fields("Description").Value
                        Duration4.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType4.SelectedIndex = 0
                        Else
                            EntryType4.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 5 Then
                        D5.Text = objRS.Fields("Description").Value
                        Duration5.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType5.SelectedIndex = 0
                        Else
                            EntryType5.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 6 Then
                        D6.Text = objRS.Fields("Description").Value
                        Duration6.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType6.SelectedIndex = 0
                        Else
                            EntryType6.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 7 Then
                        D7.Text = objRS.Fields("Description").Value
                        Duration7.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType7.SelectedIndex = 0
                        Else
                            EntryType7.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 8 Then
                        D8.Text = objRS.Fields("Description").Value
                        Duration8.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType8.SelectedIndex = 0
                        Else
                            EntryType8.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 9 Then
                        D9.Text = objRS.Fields("Description").Value
                        Duration9.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType9.SelectedIndex = 0
                        Else
                            EntryType9.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 10 Then
                        D10.Text = objRS.Fields("Description").Value
                        Duration10.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType10.SelectedIndex = 0
                        Else
                            EntryType10.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 11 Then
                        D11.Text = objRS.Fields("Description").Value
                        Duration11.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType11.SelectedIndex = 0
                        Else
                            EntryType11.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 12 Then
                        D12.Text = objRS.Fields("Description").Value
                        Duration12.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType12.SelectedIndex = 0
                        Else
                            EntryType12.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 13 Then
                        D13.Text = objRS.Fields("Description").Value
                        Duration13.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType13.SelectedIndex = 0
                        Else
                            EntryType13.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 14 Then
                        D14.Text = objRS.Fields("Description").Value
                        Duration14.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType14.SelectedIndex = 0
                        Else
                            EntryType14.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 15 Then
                        D15.Text = objRS.Fields("Description").Value
                        Duration15.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType15.SelectedIndex = 0
                        Else
                            EntryType15.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 16 Then
                        D16.Text = objRS.Fields("Description").Value
                        Duration16.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType16.SelectedIndex = 0
                        Else
                            EntryType16.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 17 Then
                        D17.Text = objRS.Fields("Description").Value
                        Duration17.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType17.SelectedIndex = 0
                        Else
                            EntryType17.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 18 Then
                        D18.Text = objRS.Fields("Description").Value
                        Duration18.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType18.SelectedIndex = 0
                        Else
                            EntryType18.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 19 Then
                        D19.Text = objRS.Fields("Description").Value
                        Duration19.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType19.SelectedIndex = 0
                        Else
                            EntryType19.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 20 Then
                        D20.Text = objRS.Fields("Description").Value
                        Duration20.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType20.SelectedIndex = 0
                        Else
                            EntryType20.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 21 Then
                        D21.Text = objRS.Fields("Description").Value
                        Duration21.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType21.SelectedIndex = 0
                        Else
                            EntryType21.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 22 Then
                        D22.Text = objRS.Fields("Description").Value
                        Duration22.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType22.SelectedIndex = 0
                        Else
                            EntryType22.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 23 Then
                        D23.Text = objRS.Fields("Description").Value
                        Duration23.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType23.SelectedIndex = 0
                        Else
                            EntryType23.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 24 Then
                        D24.Text = objRS.Fields("Description").Value
                        Duration24.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType24.SelectedIndex = 0
                        Else
                            EntryType24.SelectedIndex = 1
                        End If
                    End If
                    If objRS.Fields("DayTimerEntryPosition").Value = 25 Then
                        D25.Text = objRS.Fields("Description").Value
                        Duration25.Text = objRS.Fields("Duration").Value
                        If objRS.Fields("DayTimerEntryType").Value = "Private" Then
                            EntryType25.SelectedIndex = 0
                        Else
                            EntryType25.SelectedIndex = 1
                        End If
                    End If
                    objRS.MoveNext()
                End While
            End If
            ' The recordset is closed whether or not it held rows, and the COM object reference is
            ' dropped afterwards.
            objRS.Close()
            EADLL = Nothing
        End If
        ' Setting TodaysDate as well as SelectedDate makes the calendar open on the month of the
        ' session date with that day highlighted.
        If IsNothing(Session("DayTimerDate")) = False Then
            Calendar1.TodaysDate = CDate(Session("DayTimerDate"))
            Calendar1.SelectedDate = Calendar1.TodaysDate
        End If

        Exit Sub
' Reached only through a trapped error and does nothing, so ErrorMessage stays blank as cleared at
' the top.
PageError:

    End Sub

    ''' <summary>
    ''' Each caption is looked up in application state under the language name, a space and the
    ''' English caption. For example, Language "French" reads the key "French Search". Page_Load
    ''' calls this only on a first request and only when the language is not "English".
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        PreviousDay.Text = Application.Item(Session("Language") & " Previous")
        NextDay.Text = Application.Item(Session("Language") & " Next")
        SaveSchedule.Text = Application.Item(Session("Language") & " Save")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        Button2.Text = Application.Item(Session("Language") & " Calendar")
        Change.Text = Application.Item(Session("Language") & " Reported Hours")
        DayTimer.Text = Application.Item(Session("Language") & " Day Timer")
        Label3.Text = Application.Item(Session("Language") & " Time")
        DescriptionLabel.Text = Application.Item(Session("Language") & " Description")
        ScheduledDurationLabel.Text = Application.Item(Session("Language") & " Duration")
    End Sub

    ''' <summary>
    ''' Only English sessions get a tooltip on the schedule type label, and other languages get
    ''' none.
    ''' </summary>
    Private Sub LoadToolTips()
        If Session("Language") = "English" Then
            ScheduleTypeLabel.ToolTip = "Select the Schedule Type"
        End If
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo PageError
        Response.Redirect("ChangePassword.aspx")
        Exit Sub
PageError:

    End Sub

    ''' <summary>
    ''' Abandoning the session removes LoggedIn, so any later request to this page is sent back to
    ''' the login page by Page_Load.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError
        Session.Abandon()
        Response.Redirect("Login.aspx")
        Exit Sub
PageError:

    End Sub

    ''' <summary>
    ''' Leaves the planner for the time search page. With tracing off, a failure is swallowed by the
    ''' empty handler.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError
        Response.Redirect("TimeSearch.aspx")
        Exit Sub
PageError:

    End Sub

    ''' <summary>
    ''' Asks the business object whether the agent has the given permission type on the module, and
    ''' returns its answer. LDAP logins are checked under a shared identifier named after the login
    ''' type instead of their own ID. A trapped error leaves the function result at False.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        'Check permissions.
        If Session("Tracing") = "False" Then On Error GoTo PageError
        'LDAP users have an Agent and ContactID of LDAP agent
        If Session("LoginType") = "LDAP-Agent" Then
            ' Session LoginType "LDAP-Agent" replaces whatever ID the caller passed.
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        Dim EADLL As Object
        EADLL = CreateObject("EasyAccess.biz")
        ' The session's login type, ID and session ID are passed along with the three arguments,
        ' as in every other call to this object.
        CheckPermissions = EADLL.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EADLL = Nothing
        Exit Function
PageError:

    End Function

    Function SetLoginView()
        'Set view for type of login.
        If Session("Tracing") = "False" Then On Error GoTo PageError
        CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset")
        CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Asset")
        CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset")
        Exit Function
PageError:

    End Function

    ''' <summary>
    ''' The console address comes from Session("ConsolePage"), so the destination varies with how
    ''' the user logged in.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError
        Response.Redirect(Session("ConsolePage"))
        Exit Sub
PageError:

    End Sub

    ''' <summary>
    ''' Opens the calendar view without any error trapping.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Response.Redirect("TimeCalendar.aspx")
    End Sub

    ''' <summary>
    ''' Replaces the session date with the clicked day and redirects to this page. The new request
    ''' is not a postback, so Page_Load reloads the slots for the new day instead of keeping the old
    ''' day's boxes.
    ''' </summary>
    Private Sub Calendar1_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Calendar1.SelectionChanged
        Session.Remove("DayTimerDate")
        Session.Add("DayTimerDate", Calendar1.SelectedDate)
        Response.Redirect("TimeDayTimer.aspx")
    End Sub

    ''' <summary>
    ''' Opens the reported-hours page without error trapping.
    ''' </summary>
    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Change.Click
        Response.Redirect("TimeReportedHours.aspx")
    End Sub

    ''' <summary>
    ''' Replaces the whole day rather than updating rows. It deletes every row for the session date
    ''' and login, inserts each non-blank slot, and then redirects so Page_Load reloads what was
    ''' stored. The delete must come first, or the inserts would add to the old rows. Slots that
    ''' were cleared are simply not inserted again.
    ''' </summary>
    Private Sub SaveSchedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSchedule.Click
        Dim temp, bizObject As Object
        Dim SQLStr As String
        If Session("Tracing") = "False" Then On Error GoTo PageError
        ' Must produce the same key string as Page_Load and SaveDayTimerEntry so that the delete
        ' removes exactly the rows shown on the page.
        SQLStr = Year(CDate(Session("DayTimerDate"))) & "-" & Month(CDate(Session("DayTimerDate"))) & "-" & Day(CDate(Session("DayTimerDate"))) & " 00:00:00"
        bizObject = CreateObject("EasyAccess.biz")
        ' The delete runs through the business object's SQL call with the login filter
        ' quote-doubled. Its result in temp is not examined.
        temp = bizObject.EASQL("Delete from DayTimer where DayTimerDate = '" & SQLStr & "' And LoginID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        '**********************************
        'Saves the schedule for day timer.
        '**********************************
        If Trim(D1.Text) <> "" Or Trim(Duration1.Text) <> "" Then
            ' A slot is saved when either its description or its duration has text other than
            ' spaces. The drop-down's selected text ("Private" or "Public") is saved as the type.
            ' Because the delete has already run, an insert that raises an error ends the loop,
            ' leaving only the slots inserted before it.
            temp = SaveDayTimerEntry(1, D1.Text, Duration1.Text, EntryType1.SelectedItem.Text)
        End If
        If Trim(D2.Text) <> "" Or Trim(Duration2.Text) <> "" Then
            temp = SaveDayTimerEntry(2, D2.Text, Duration2.Text, EntryType2.SelectedItem.Text)
        End If
        If Trim(D3.Text) <> "" Or Trim(Duration3.Text) <> "" Then
            temp = SaveDayTimerEntry(3, D3.Text, Duration3.Text, EntryType3.SelectedItem.Text)
        End If
        If Trim(D4.Text) <> "" Or Trim(Duration4.Text) <> "" Then
            temp = SaveDayTimerEntry(4, D4.Text, Duration4.Text, EntryType4.SelectedItem.Text)
        End If
        If Trim(D5.Text) <> "" Or Trim(Duration5.Text) <> "" Then
            temp = SaveDayTimerEntry(5, D5.Text, Duration5.Text, EntryType5.SelectedItem.Text)
        End If
        If Trim(D6.Text) <> "" Or Trim(Duration6.Text) <> "" Then
            temp = SaveDayTimerEntry(6, D6.Text, Duration6.Text, EntryType6.SelectedItem.Text)
        End If
        If Trim(D7.Text) <> "" Or Trim(Duration7.Text) <> "" Then
            temp = SaveDayTimerEntry(7, D7.Text, Duration7.Text, EntryType7.SelectedItem.Text)
        End If
        If Trim(D8.Text) <> "" Or Trim(Duration8.Text) <> "" Then
            temp = SaveDayTimerEntry(8, D8.Text, Duration8.Text, EntryType8.SelectedItem.Text)
        End If
        If Trim(D9.Text) <> "" Or Trim(Duration9.Text) <> "" Then
            temp = SaveDayTimerEntry(9, D9.Text, Duration9.Text, EntryType9.SelectedItem.Text)
        End If
        If Trim(D10.Text) <> "" Or Trim(Duration10.Text) <> "" Then
            temp = SaveDayTimerEntry(10, D10.Text, Duration10.Text, EntryType10.SelectedItem.Text)
        End If
        If Trim(D11.Text) <> "" Or Trim(Duration11.Text) <> "" Then
            temp = SaveDayTimerEntry(11, D11.Text, Duration11.Text, EntryType11.SelectedItem.Text)
        End If
        If Trim(D12.Text) <> "" Or Trim(Duration12.Text) <> "" Then
            temp = SaveDayTimerEntry(12, D12.Text, Duration12.Text, EntryType12.SelectedItem.Text)
        End If
        If Trim(D13.Text) <> "" Or Trim(Duration13.Text) <> "" Then
            temp = SaveDayTimerEntry(13, D13.Text, Duration13.Text, EntryType13.SelectedItem.Text)
        End If
        If Trim(D14.Text) <> "" Or Trim(Duration14.Text) <> "" Then
            temp = SaveDayTimerEntry(14, D14.Text, Duration14.Text, EntryType14.SelectedItem.Text)
        End If
        If Trim(D15.Text) <> "" Or Trim(Duration15.Text) <> "" Then
            temp = SaveDayTimerEntry(15, D15.Text, Duration15.Text, EntryType15.SelectedItem.Text)
        End If
        If Trim(D16.Text) <> "" Or Trim(Duration16.Text) <> "" Then
            temp = SaveDayTimerEntry(16, D16.Text, Duration16.Text, EntryType16.SelectedItem.Text)
        End If
        If Trim(D17.Text) <> "" Or Trim(Duration17.Text) <> "" Then
            temp = SaveDayTimerEntry(17, D17.Text, Duration17.Text, EntryType17.SelectedItem.Text)
        End If
        If Trim(D18.Text) <> "" Or Trim(Duration18.Text) <> "" Then
            temp = SaveDayTimerEntry(18, D18.Text, Duration18.Text, EntryType18.SelectedItem.Text)
        End If
        If Trim(D19.Text) <> "" Or Trim(Duration19.Text) <> "" Then
            temp = SaveDayTimerEntry(19, D19.Text, Duration19.Text, EntryType19.SelectedItem.Text)
        End If
        If Trim(D20.Text) <> "" Or Trim(Duration20.Text) <> "" Then
            temp = SaveDayTimerEntry(20, D20.Text, Duration20.Text, EntryType20.SelectedItem.Text)
        End If
        If Trim(D21.Text) <> "" Or Trim(Duration21.Text) <> "" Then
            temp = SaveDayTimerEntry(21, D21.Text, Duration21.Text, EntryType21.SelectedItem.Text)
        End If
        If Trim(D22.Text) <> "" Or Trim(Duration22.Text) <> "" Then
            temp = SaveDayTimerEntry(22, D22.Text, Duration22.Text, EntryType22.SelectedItem.Text)
        End If
        If Trim(D23.Text) <> "" Or Trim(Duration23.Text) <> "" Then
            temp = SaveDayTimerEntry(23, D23.Text, Duration23.Text, EntryType23.SelectedItem.Text)
        End If
        If Trim(D24.Text) <> "" Or Trim(Duration24.Text) <> "" Then
            temp = SaveDayTimerEntry(24, D24.Text, Duration24.Text, EntryType24.SelectedItem.Text)
        End If
        If Trim(D25.Text) <> "" Or Trim(Duration25.Text) <> "" Then
            temp = SaveDayTimerEntry(25, D25.Text, Duration25.Text, EntryType25.SelectedItem.Text)
        End If
        ' The redirect reloads the page as a first request, so the slots show the rows just
        ' stored.
        Response.Redirect("TimeDayTimer.aspx")
        Exit Sub
PageError:
        ' The redirect above ends the response with a ThreadAbortException. That exception is
        ' excluded here so a successful save shows no message, while any other trapped error,
        ' including one raised again by SaveDayTimerEntry, is passed to ShowMessage.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ShowMessage(Err.Description)
    End Sub

    ''' <summary>
    ''' Inserts one planner row for the session's date and login, and returns what EASave returns.
    ''' A trapped error is raised again, so the caller stops and shows it.
    ''' </summary>
    Function SaveDayTimerEntry(ByVal DayTimerEntryPosition As Integer, ByVal Description As Object, ByVal Duration As Object, ByVal EntryType As Object) As Integer
        ' strSQL holds indexes 0 to 255, and only the first ten are filled with "Column = value"
        ' fragments for EASave.
        Dim bizObject As Object
        Dim strSQL(255)
        Dim TempDate As String
        If Session("Tracing") = "False" Then On Error GoTo PageError
        ' The recordset created here is not used by the rest of the function.
        Dim objRecordset As New ADODB.Recordset

        'gather values
        strSQL(0) = "Description = '" & Replace(Trim(Description), "'", "''") & "'"
        ' Description and duration are trimmed and have single quotes doubled. Entry type is only
        ' quote-doubled, and the position is written unquoted as a number.
        strSQL(1) = "Duration = '" & Replace(Trim(Duration), "'", "''") & "'"
        strSQL(2) = "DayTimerEntryType = '" & Replace(EntryType, "'", "''") & "'"
        strSQL(3) = "LoginID = '" & Replace(Session("LoginID"), "'", "''") & "'"
        strSQL(4) = "DayTimerEntryPosition = " & DayTimerEntryPosition
        ' The entry date is the session day at midnight, in the same key format Page_Load and
        ' SaveSchedule_Click filter on, so the row is found by the next load and delete.
        TempDate = Year(CDate(Session("DayTimerDate"))) & "-" & Month(CDate(Session("DayTimerDate"))) & "-" & Day(CDate(Session("DayTimerDate"))) & " 00:00:00"
        strSQL(5) = "DayTimerDate = '" & TempDate & "'"
        Dim dtNow As Date = Now
        ' Time parts are unpadded. For example, hour 9, minute 5 and second 7 give "9:5:7".
        TempDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
        strSQL(6) = "CreateDate = '" & Trim(TempDate) & "'"
        ' Creation and last-modified times are both set to now, because every save inserts a fresh
        ' row after the delete. Both come from the one clock read above, so they are equal.
        TempDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
        strSQL(7) = "LastModifiedDate = '" & Trim(TempDate) & "'"
        ' Submitter and LastModifiedBy both record the session LoginID, trimmed and quote-doubled.
        strSQL(8) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        strSQL(9) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"


        bizObject = CreateObject("EasyAccess.biz")
        ' The business object inserts into DayTimer using the fragment array and the key column
        ' name. Its return value is converted to this function's Integer result.
        SaveDayTimerEntry = bizObject.EASave("DayTimer", "DayTimerID", strSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
PageError:
        ' A trapped error is raised again with its original number, source and text, so
        ' SaveSchedule_Click stops its loop and reports it.
        If Err.Number <> 0 Then Err.Raise(Err.Number, Err.Source, Err.Description)

    End Function
    ''' <summary>
    ''' Opens the help console without error trapping.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
