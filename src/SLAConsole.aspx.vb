' Builds the service level agreement console page. On load it checks the login, shows a scrolling
' banner of broadcast and personal whiteboard messages, consumes one-shot session redirects, and
' stamps search timestamps for each module. BindData recomputes the agent's current SLA violations
' through a late-bound business object, writes them into the agent's rows of an SLAStatistic
' table, reads them back and builds DataGrid1's columns in code. Session values carry state
' between requests: SLAConsoleViolations makes Page_Load rebind the grid on later requests, and
' SLAConsoleDatagridPage keeps the grid page. Clicking an ID checks the module's search timestamp
' against an application-wide change timestamp, then stores lock and highlight keys and redirects
' to that module's page.
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web.UI.WebControls
Imports ADODB

''' <summary>
''' Code-behind for the console page. State between requests lives in Session and Application
''' entries rather than in fields, because ASP.NET creates a new instance of the page class for each
''' request.
''' </summary>
Public Class SLAConsole
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Set in Page_Load from the request's ASP.NET_SessionID item. DataGrid1_Click compares it with
    ''' Application entries such as IncidentSubmitterSessionID, so data changed by this same session
    ''' isn't treated as stale.
    ''' </summary>
    Dim CurrentSession As String
    Dim CurrentIncidentSearchResults As New Recordset

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Opens SLA.aspx to create and modify SLAs. ImageButton2 leads to the same page.
    ''' </summary>
    Protected WithEvents HelpDesk As System.Web.UI.WebControls.Button
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents QuickTicket As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ManagementConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Linkbutton6 As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Translate labels this button SLA Metrics. Its click opens SLAStatistics.aspx, as
    ''' ImageButton1 also does.
    ''' </summary>
    Protected WithEvents Problems As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Translate labels this button Current SLA Violations. Its click rebuilds the violation grid
    ''' from the first page, as ImageButton4 also does.
    ''' </summary>
    Protected WithEvents KnownErrors As System.Web.UI.WebControls.Button
    Protected WithEvents Panel21 As System.Web.UI.WebControls.Panel
    Protected WithEvents ImageButton4 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ImageButton1 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ImageButton2 As System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' The grid has no columns until BindData adds them in code. Column 0 holds the module name
    ''' that DataGrid1_Click reads, and the data key is EAModuleID.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Shows the record range and total, the no-violations message, or the stale-results notice set
    ''' in DataGrid1_Click.
    ''' </summary>
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, first visits and postbacks alike. A redirect at any step ends the
    ''' request there, so later steps only run when no earlier redirect fired.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' When Tracing holds the string False, runtime errors jump to ErrorHandler at the end of
        ' the method. Any other value, including no value, leaves On Error off, so errors
        ' propagate to ASP.NET.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Contact logins, plain or LDAP, are not served by this console and are sent to the page
        ' stored under ConsolePage.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Request.Item searches the query string, form, cookies and server variables in turn, so
        ' this normally picks up the session cookie's value.
        CurrentSession = Request.Item("ASP.NET_SessionID")
        ErrorMessage.Text = ""

        ' A stored LCID of 0 leaves the session locale unchanged. Any other value switches
        ' Session.LCID, which affects how dates and numbers are formatted and parsed later in this
        ' request.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        If IsNothing(Session("CurrentGroupNumber")) Then
            Session.Add("CurrentGroupNumber", 0)
        End If

        ' Formats the last login time as year-month-day hour:minute for comparison with
        ' PostingDate inside the query text. There is no zero padding and no seconds, so
        ' single-digit parts appear as one digit.
        Dim LastLoginTime As String = Year(Session("LastLoginTime")) & "-" & Month(Session("LastLoginTime")) & "-" & Day(Session("LastLoginTime")) & " " & Hour(Session("LastLoginTime")) & ":" & Minute(Session("LastLoginTime"))

        Dim objActiveEnt As Object
        ' Late-bound COM object created by program ID. Its EAGet is called below with table,
        ' columns, filter, row limit, sort order, and then the caller's login type, login ID and
        ' session ID.
        objActiveEnt = CreateObject("EasyAccess.biz")
        Dim rs As Recordset
        Dim MarqueeMessages As String

        ' Selects broadcast messages, plus messages whose Status equals this agent's login ID and
        ' that were posted after the last login. Results are newest first, at most 999. The login
        ' ID has its quotes doubled because it sits inside a SQL string literal.
        rs = objActiveEnt.EAGet("WhiteBoard", "*", "Status = 'Broadcast Message' Or (Status = '" & Replace(Session("LoginID"), "'", "''") & "' And PostingDate >'" & LastLoginTime & "')", 999, "PostingDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' With no rows, the banner text becomes a single space so the marquee still renders.
        ' Otherwise MarqueeMessages starts as Nothing, which Len treats as length 0.
        If rs.EOF = False Then
            rs.MoveFirst()
        Else
            MarqueeMessages = " "
        End If

        'Do While loop for each module entry.
        While rs.EOF = False
            ' The first message is taken as is, and each later one is appended after a run of
            ' dots; messages A and B give A...............B. Every message is HTML-encoded, and
            ' the empty-string prefix turns a null field into empty text.
            If Len(MarqueeMessages) < 1 Then
                MarqueeMessages = Server.HtmlEncode("" & rs.Fields("Message").Value)
            Else
                MarqueeMessages = MarqueeMessages & "..............." & Server.HtmlEncode("" & rs.Fields("Message").Value)
            End If
            rs.MoveNext()
        End While

        rs.Close()
        objActiveEnt = Nothing

        Dim MarqueeText As String
        ' The banner is an absolutely positioned marquee. It stops scrolling while the pointer is
        ' over it and resumes at scroll amount 4 when the pointer leaves.
        MarqueeText = "<html><MARQUEE onMouseover=""this.scrollAmount=0"" onMouseout=""this.scrollAmount=4"" style=""FONT-SIZE: 8pt; Z-INDEX: 165; TOP: 303px;  LEFT: 40px; WIDTH: 720px; COLOR: darkblue; FONT-FAMILY: Microsoft Sans Serif; POSITION: absolute; HEIGHT: 10px;"" scrollAmount=""1"" scrollDelay=""150"" direction=""left"" behavior=""scroll"" loop=""1"" height=""10""><b>" & MarqueeMessages & "</b></MARQUEE></html>"
        ' Written straight to the response during Load, so it comes out ahead of the page's own
        ' rendered markup.
        Response.Write(MarqueeText)

        ' A missing LoggedIn entry means the session expired or never logged in. The login page is
        ' told so through the SessionTimeout query value.
        If Session("LoggedIn") Is Nothing Then
            'Redirect the user back to the login page
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' GoToPage is a one-shot redirect. It is removed before redirecting, so the next request
        ' to this page doesn't bounce again.
        If Not IsNothing(Session("GoToPage")) Then
            Dim GoToPage As String
            GoToPage = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(GoToPage)
        Else
            Session.Remove("GoToPage")
        End If

        ' Records the referring page only on first arrival, so postbacks from this page don't
        ' overwrite it with the console's own URL.
        If Not (Page.IsPostBack) And Not IsNothing(Request.UrlReferrer) Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If

        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        ' A fresh visit resets the console search criteria to Incidents. Postbacks keep whatever
        ' value is stored.
        If Not (Page.IsPostBack) Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "Incidents")
        End If

        If Not IsNothing(Session("GoToPage")) Then
            Dim GoToPage As String
            GoToPage = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(GoToPage)
        Else
            Session.Remove("GoToPage")
        End If

        ' After BindData has run once in this session it sets SLAConsoleViolations to True. From
        ' then on every request, postback or not, recomputes the violations and rebinds the grid,
        ' until ImageButton1 or ImageButton2 removes the flag.
        If Not IsNothing(Session("SLAConsoleViolations")) Then
            If Session("SLAConsoleViolations") = True Then
                Call BindData()

                ' Reapplies the stored page after the rebuild. BindData already set it before
                ' binding, and this keeps it in place for the event handlers that run after Load.
                If Not IsNothing(Session("SLAConsoleDatagridPage")) Then
                    DataGrid1.CurrentPageIndex = Session("SLAConsoleDatagridPage")
                End If
            End If
        End If

        ' On first load, every module's search-results timestamp is set to now. DataGrid1_Click
        ' compares these with the Application-level DB timestamps to decide whether the grid rows
        ' may be out of date.
        If Not (Page.IsPostBack) Then
            Session.Remove("IncidentSearchResultsTimestamp")
            Session.Add("IncidentSearchResultsTimestamp", Now)
            Session.Remove("ChangeSearchResultsTimestamp")
            Session.Add("ChangeSearchResultsTimestamp", Now)
            Session.Remove("ProblemSearchResultsTimestamp")
            Session.Add("ProblemSearchResultsTimestamp", Now)
            Session.Remove("KnownErrorSearchResultsTimestamp")
            Session.Add("KnownErrorSearchResultsTimestamp", Now)
            Session.Remove("TaskSearchResultsTimestamp")
            Session.Add("TaskSearchResultsTimestamp", Now)
            Session.Remove("ProjectSearchResultsTimestamp")
            Session.Add("ProjectSearchResultsTimestamp", Now)
            Session.Remove("AssetSearchResultsTimestamp")
            Session.Add("AssetSearchResultsTimestamp", Now)
            Session.Remove("ComponentSearchResultsTimestamp")
            Session.Add("ComponentSearchResultsTimestamp", Now)
            Session.Remove("SoftwareSearchResultsTimestamp")
            Session.Add("SoftwareSearchResultsTimestamp", Now)
            Session.Remove("CompanySearchResultsTimestamp")
            Session.Add("CompanySearchResultsTimestamp", Now)
        End If

        ' Tool tips are set only on first load. Because they are set after view state tracking
        ' starts, they persist across postbacks.
        If Not (Page.IsPostBack) Then
            Call LoadToolTips()
        End If

        ' Translation runs only on a first load for non-English sessions. The replaced texts then
        ' carry over postbacks through view state, in the same way as the tool tips.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Call Translate()
        End If

ErrorHandler:
        ' Reached both after an error and by normal fall-through, so Err.Number decides what
        ' happens. ThreadAbortException is skipped because Response.Redirect raises it to end the
        ' request. For any other error, only a lost login leads anywhere, to the login page.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            If IsNothing(Session("LoggedIn")) Then Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
    End Sub

    ''' <summary>
    ''' Each text is looked up in Application under a key made of the session language, a space, and
    ''' the English text; language French gives the key French Logout. A missing key returns
    ''' Nothing, which leaves the control's text empty.
    ''' </summary>
    Private Sub Translate()
        Label1.Text = Application.Item(Session("Language") & " Service Level Agreement Console")
        HelpDesk.Text = Application.Item(Session("Language") & " Manage SLA's")
        Problems.Text = Application.Item(Session("Language") & " SLA Metrics")
        KnownErrors.Text = Application.Item(Session("Language") & " Current SLA Violations")
        Label9.Text = Application.Item(Session("Language") & " Late Breaking News...")
        LinkButton2.Text = Application.Item(Session("Language") & " My Open Incidents")
        LinkButton1.Text = Application.Item(Session("Language") & " Priority 1 Incidents")
        Linkbutton6.Text = Application.Item(Session("Language") & " Search Incidents")
        QuickTicket.Text = Application.Item(Session("Language") & " Start Quick Ticket")
        ManagementConsole.Text = Application.Item(Session("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        LinkButton1.Text = Application.Item(Session("Language") & " Priority 1 Incidents")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        StartNewIncident.Text = Application.Item(Session("Language") & " Start New Incident")
        Logout.Text = Application.Item(Session("Language") & " Logout")
    End Sub

    ''' <summary>
    ''' Tool tips exist only for English; other languages get none. Each button shares its tip with
    ''' the image button that performs the same action.
    ''' </summary>
    Private Sub LoadToolTips()
        If Session("Language") = "English" Then
            HelpDesk.ToolTip = "Click here to Create and Modify Service Level Agreements"
            ImageButton2.ToolTip = "Click here to Create and Modify Service Level Agreements"
            Problems.ToolTip = "Click here to see how your SLA's are performing"
            ImageButton1.ToolTip = "Click here to see how your SLA's are performing"
            KnownErrors.ToolTip = "Click here to view all Incidents that violate an SLA"
            ImageButton4.ToolTip = "Click here to view all Incidents that violate an SLA"
        End If
    End Sub

    Private Sub HelpDesk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpDesk.Click
        Response.Redirect("SLA.aspx")
    End Sub

    ''' <summary>
    ''' Asks the business object whether the current agent has admin permission. The login ID is
    ''' passed twice: once quote-escaped as the agent to check, and once raw as the caller. An error
    ''' under the handler leaves the default result False.
    ''' </summary>
    Function IsAdmin() As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim CurrentAgentID As String = Replace(Session("LoginID"), "'", "''")

        Dim objActiveEnt As Object
        objActiveEnt = CreateObject("EasyAccess.biz")
        IsAdmin = objActiveEnt.CheckAdminPermission(CurrentAgentID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objActiveEnt = Nothing

        Exit Function

ErrorHandler:
    End Function

    ''' <summary>
    ''' Session.Abandon discards this session's values once the request finishes, so the login page
    ''' no longer sees LoggedIn.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Abandon()
        Response.Redirect("Login.aspx")

ErrorHandler:
    End Sub

    Private Sub SLA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("SLA.aspx")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("AgentLogins.aspx")
    End Sub

    Private Sub ChangeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    ''' <summary>
    ''' My Open Incidents sets OpenIncidentRedirect to True and Priority1Redirect to False, and
    ''' drops the stored search grid page before opening Search.aspx. Both flags are written so a
    ''' value left by LinkButton1 can't carry over.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Priority 1 Incidents mirrors LinkButton2_Click, with Priority1Redirect set to True and
    ''' OpenIncidentRedirect set to False.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Sets the StartNewIncident flag to the string True before opening Incident.aspx.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("IncidentConsole.aspx")
    End Sub

    ''' <summary>
    ''' Returns to the console page chosen for this login, stored in the session as ConsolePage.
    ''' </summary>
    Private Sub ManagementConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManagementConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub Problems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Problems.Click
        Response.Redirect("SLAStatistics.aspx")
    End Sub

    ''' <summary>
    ''' Current SLA Violations rebuilds the list through BindData. BindData also sets
    ''' SLAConsoleViolations, so the list keeps being rebuilt on later loads of this page.
    ''' </summary>
    Private Sub KnownErrors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KnownErrors.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("SLAConsoleDatagridPage")
        Call BindData()

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Clearing SLAConsoleViolations stops Page_Load from rebuilding the violation grid on the next
    ''' visit to this console.
    ''' </summary>
    Private Sub ImageButton2_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton2.Click
        Session.Remove("SLAConsoleViolations")
        Response.Redirect("SLA.aspx")
    End Sub

    ''' <summary>
    ''' Same as ImageButton2_Click, but it leads to the SLA statistics page.
    ''' </summary>
    Private Sub ImageButton1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        Session.Remove("SLAConsoleViolations")
        Response.Redirect("SLAStatistics.aspx")
    End Sub

    ''' <summary>
    ''' Stores the new page index in the session, so the Page_Load rebind and later requests keep
    ''' it. The highlighted-row entry is dropped, and the grid is rebound to show the new page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex

        Session.Remove("HighlightedSLAConsoleID")
        Session.Remove("SLAConsoleDatagridPage")
        Session.Add("SLAConsoleDatagridPage", DataGrid1.CurrentPageIndex)

        Call BindData()
    End Sub

    ''' <summary>
    ''' Handles the ID button column's command, which BindData names EAModuleID_Click. Cells(0)
    ''' holds the module name from the first bound column, and DataKeys gives the row's EAModuleID.
    ''' Each module runs a staleness test first: DateDiff in seconds from the Application DB
    ''' timestamp to this session's search timestamp is negative when data changed after the results
    ''' were stamped. For example, DB at 10:00:30 and stamp at 10:00:00 give -30.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If e.CommandName = "EAModuleID_Click" Then
            'Get the ID of the clicked item and redirect to the item specific page
            If e.Item.Cells(0).Text = "Incident" Then
                Dim EAModuleID As String
                Dim PageLoad As Date = Application.Item("IncidentDBTimestamp")
                ' Stale results are rebound, restamped, and the agent is asked to pick again. If
                ' this same session made the latest change, the click goes through instead.
                If DateDiff("s", PageLoad, Session("IncidentSearchResultsTimestamp")) < 0 Then
                    If Not CurrentSession.Equals(Application("IncidentSubmitterSessionID")) Then
                        'Stale Data
                        Call BindData()
                        'Reset the timestamp
                        Session.Remove("IncidentSearchResultsTimestamp")
                        Session.Add("IncidentSearchResultsTimestamp", Now)
                        NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                        Exit Sub
                    End If
                End If
                    ' DataKeys is indexed by the row's position on the current page and gives that
                    ' row's EAModuleID.
                    EAModuleID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)

                    'Clear any Dirty Data
                    Call ClearIncidentDirtyData()

                    ' Incident.aspx receives the ID under a TryAndGetLock key, after the business
                    ' class has cleared incident dirty data.
                    Session.Remove("RecordLockIncidentIDTryAndGetLock")
                    Session.Add("RecordLockIncidentIDTryAndGetLock", EAModuleID)
                    Response.Redirect("Incident.aspx")
            End If

            If e.Item.Cells(0).Text = "Problem" Then
                Dim EAModuleID As String
                Dim PageLoad As Date = Application.Item("ProblemDBTimestamp")
                If DateDiff("s", PageLoad, Session("ProblemSearchResultsTimestamp")) < 0 Then
                    If Not CurrentSession.Equals(Application("ProblemSubmitterSessionID")) Then
                        'Stale Data
                        Call BindData()
                        'Reset the timestamp
                        Session.Remove("ProblemSearchResultsTimestamp")
                        Session.Add("ProblemSearchResultsTimestamp", Now)
                        NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                        Exit Sub
                    End If
                End If
                    EAModuleID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)

                    Call ClearProblemDirtyData()
                    ' Problem rows set RecordLockProblemID as well as the TryAndGetLock key, both
                    ' to the same ID.
                    Session.Remove("RecordLockProblemID")
                    Session.Add("RecordLockProblemID", EAModuleID)

                    Session.Remove("RecordLockProblemIDTryAndGetLock")
                    Session.Add("RecordLockProblemIDTryAndGetLock", EAModuleID)
                    Response.Redirect("Problem.aspx")
            End If

            If e.Item.Cells(0).Text = "KnownError" Then
                Dim EAModuleID As String
                Dim PageLoad As Date = Application.Item("KnownErrorDBTimestamp")
                If DateDiff("s", PageLoad, Session("KnownErrorSearchResultsTimestamp")) < 0 Then
                    If Not CurrentSession.Equals(Application("KnownErrorSubmitterSessionID")) Then
                        'Stale Data
                        Call BindData()
                        'Reset the timestamp
                        Session.Remove("KnownErrorSearchResultsTimestamp")
                        Session.Add("KnownErrorSearchResultsTimestamp", Now)
                        NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                        Exit Sub
                    End If
                End If
                    EAModuleID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)

                    Call ClearKnownErrorDirtyData()
                    Session.Remove("RecordLockKnownErrorIDTryAndGetLock")
                    Session.Add("RecordLockKnownErrorIDTryAndGetLock", EAModuleID)
                    Response.Redirect("KnownError.aspx")
            End If

            If e.Item.Cells(0).Text = "Change" Then
                Dim EAModuleID As String
                Dim PageLoad As Date = Application.Item("ChangeDBTimestamp")
                ' Here the staleness and submitter tests are combined with AndAlso. The Else
                ' branch opens the record whenever the results are fresh or this session made the
                ' latest change.
                If DateDiff("s", PageLoad, Session("ChangeSearchResultsTimestamp")) < 0 AndAlso Not CurrentSession.Equals(Application("ChangeSubmitterSessionID")) Then
                    If Not CurrentSession.Equals(Application("ChangeSubmitterSessionID")) Then
                        'Stale Data
                        Call BindData()
                        'Reset the timestamp
                        Session.Remove("ChangeSearchResultsTimestamp")
                        Session.Add("ChangeSearchResultsTimestamp", Now)
                        NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                        Exit Sub
                    End If
                Else
                    EAModuleID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)

                    'Clear any Dirty Data
                    Call ClearChangeDirtyData()

                    Session.Remove("RecordLockChangeIDTryAndGetLock")
                    Session.Add("RecordLockChangeIDTryAndGetLock", EAModuleID)
                    Response.Redirect("Change.aspx")
                End If
            End If
        End If

        ' Task and the modules after it repeat the same staleness test, each with its own
        ' timestamp and submitter keys, before opening their pages.
        If e.Item.Cells(0).Text = "Task" Then
            Dim EAModuleID As String
            Dim PageLoad As Date = Application.Item("TaskDBTimestamp")
            If DateDiff("s", PageLoad, Session("TaskSearchResultsTimestamp")) < 0 Then
                If Not CurrentSession.Equals(Application("TaskSubmitterSessionID")) Then
                    'Stale Data
                    Call BindData()
                    'Reset the timestamp
                    Session.Remove("TaskSearchResultsTimestamp")
                    Session.Add("TaskSearchResultsTimestamp", Now)
                    NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    Exit Sub
                End If
            End If
                EAModuleID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)

                'Clear any Dirty Data
                Call ClearTaskDirtyData()

                Session.Remove("RecordLockTaskIDTryAndGetLock")
                Session.Add("RecordLockTaskIDTryAndGetLock", EAModuleID)
                Response.Redirect("Task.aspx")
        End If

        If e.Item.Cells(0).Text = "Project" Then
            Dim EAModuleID As String
            Dim PageLoad As Date = Application.Item("ProjectDBTimestamp")
            If DateDiff("s", PageLoad, Session("ProjectSearchResultsTimestamp")) < 0 Then
                If Not CurrentSession.Equals(Application("ProjectSubmitterSessionID")) Then
                    'Stale Data
                    Call BindData()
                    'Reset the timestamp
                    Session.Remove("ProjectSearchResultsTimestamp")
                    Session.Add("ProjectSearchResultsTimestamp", Now)
                    NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    Exit Sub
                End If
            End If
                EAModuleID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)

                'Clear any Dirty Data
                Dim bizClass As New bizClass
                Call bizClass.ClearProjectDirtyData()
                bizClass = Nothing

                ' Project stores the row's ItemIndex, its position on the page, not its ID, as
                ' HighlightedProjectID. It saves the grid page as ProjectPageIndex and sets
                ' RecordLockProjectID directly rather than a TryAndGetLock key.
                Session.Remove("HighlightedProjectID")
                Session.Add("HighlightedProjectID", e.Item.ItemIndex)
                Session.Remove("RecordLockProjectID")
                Session.Add("RecordLockProjectID", EAModuleID)
                Session.Remove("ProjectPageIndex")
                Session.Add("ProjectPageIndex", DataGrid1.CurrentPageIndex)
                Response.Redirect("Project.aspx")
        End If

        If e.Item.Cells(0).Text = "Asset" Then
            Dim EAModuleID As String
            Dim PageLoad As Date = Application.Item("AssetDBTimestamp")
            ' Asset uses the same combined AndAlso test as Change, with the record opened in the
            ' Else branch.
            If DateDiff("s", PageLoad, Session("AssetSearchResultsTimestamp")) < 0 AndAlso Not CurrentSession.Equals(Application("AssetSubmitterSessionID")) Then
                    'Stale Data
                    Call BindData()
                    'Reset the timestamp
                    Session.Remove("AssetSearchResultsTimestamp")
                    Session.Add("AssetSearchResultsTimestamp", Now)
                    NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    Exit Sub
            Else
                EAModuleID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)

                'Clear any Dirty Data
                Dim bizClass As New bizClass
                Call bizClass.ClearAssetDirtyData()
                bizClass = Nothing

                ' As with Project, the highlight key holds the row's position on the page. Any
                ' leftover RecordLockScheduleID is removed, and the grid page is saved as
                ' AssetSearchDatagridPage.
                Session.Remove("HighlightedAssetID")
                Session.Add("HighlightedAssetID", e.Item.ItemIndex)
                Session.Remove("RecordLockAssetIDTryAndGetLock")
                Session.Add("RecordLockAssetIDTryAndGetLock", EAModuleID)

                Session.Remove("RecordLockScheduleID")
                Session.Remove("AssetSearchDatagridPage")
                Session.Add("AssetSearchDatagridPage", DataGrid1.CurrentPageIndex)
                Response.Redirect("Asset.aspx")
            End If
        End If

        If e.Item.Cells(0).Text = "Component" Then
            Dim PageLoad As Date = Application.Item("ComponentDBTimestamp")
            If DateDiff("s", PageLoad, Session("ComponentSearchResultsTimestamp")) < 0 Then
                If Not CurrentSession.Equals(Application("ComponentSubmitterSessionID")) Then
                    'Stale Data
                    Call BindData()
                    'Reset the timestamp
                    Session.Remove("ComponentSearchResultsTimestamp")
                    Session.Add("ComponentSearchResultsTimestamp", Now)
                    NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    Exit Sub
                End If
            End If
                'Clear any Dirty Data
                Dim bizClass As New bizClass
                Call bizClass.ClearComponentDirtyData()
                bizClass = Nothing

                Dim ComponentID As String
                ComponentID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)
                Session.Remove("HighlightedComponentID")
                Session.Add("HighlightedComponentID", e.Item.ItemIndex)
                Session.Remove("RecordLockComponentIDTryAndGetLock")
                Session.Add("RecordLockComponentIDTryAndGetLock", ComponentID)

                ' Component rows also store the ID as CurrentComponent, in addition to the
                ' TryAndGetLock key.
                Session.Remove("CurrentComponent")
                Session.Add("CurrentComponent", ComponentID)
                Response.Redirect("Component.aspx")
        End If

        If e.Item.Cells(0).Text = "Software" Then
            Dim EAModuleID As String
            Dim PageLoad As Date = Application.Item("SoftwareDBTimestamp")
            If DateDiff("s", PageLoad, Session("SoftwareSearchResultsTimestamp")) < 0 Then
                If Not CurrentSession.Equals(Application("SoftwareSubmitterSessionID")) Then
                    'Stale Data
                    Call BindData()
                    'Reset the timestamp
                    Session.Remove("SoftwareSearchResultsTimestamp")
                    Session.Add("SoftwareSearchResultsTimestamp", Now)
                    NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    Exit Sub
                End If
            End If
                EAModuleID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)

                'Clear any Dirty Data
                Dim bizClass As New bizClass
                Call bizClass.ClearSoftwareDirtyData()
                bizClass = Nothing

                Session.Remove("HighlightedSoftwareID")
                Session.Add("HighlightedSoftwareID", e.Item.ItemIndex)
                Session.Remove("RecordLockSoftwareIDTryAndGetLock")
                Session.Add("RecordLockSoftwareIDTryAndGetLock", EAModuleID)
                Session.Remove("SoftwarePageIndex")
                Session.Add("SoftwarePageIndex", DataGrid1.CurrentPageIndex)
                Response.Redirect("Software.aspx")
        End If

        If e.Item.Cells(0).Text = "Company" Then
            Dim EAModuleID As String
            Dim PageLoad As Date = Application.Item("CompanyDBTimestamp")
            If DateDiff("s", PageLoad, Session("CompanySearchResultsTimestamp")) < 0 Then
                If Not CurrentSession.Equals(Application("CompanySubmitterSessionID")) Then
                    'Stale Data
                    Call BindData()
                    'Reset the timestamp
                    Session.Remove("CompanySearchResultsTimestamp")
                    Session.Add("CompanySearchResultsTimestamp", Now)
                    NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    Exit Sub
                End If
            End If
                ' Company rows have no dirty-data clearing step. Only the highlight, the lock key
                ' and the page index are stored.
                EAModuleID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)

                Session.Remove("HighlightedCompanyID")
                Session.Add("HighlightedCompanyID", e.Item.ItemIndex)
                Session.Remove("RecordLockCompanyIDTryAndGetLock")
                Session.Add("RecordLockCompanyIDTryAndGetLock", EAModuleID)
                Session.Remove("CompanyPageIndex")
                Session.Add("CompanyPageIndex", DataGrid1.CurrentPageIndex)
                Response.Redirect("Company.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Recomputes this agent's SLA violations and shows them. It deletes the agent's SLAStatistic
    ''' rows, reads every open measurement joined to its SLA definition, and decides Within or
    ''' Violation for each. Only violations are inserted back, tagged with the agent's login ID;
    ''' those rows are then read back and bound. The table thus serves as a per-agent working set,
    ''' rebuilt on each call.
    ''' </summary>
    Sub BindData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim bizObject
        ' Open measurements are those with no SLAEndDate. The second clause joins each one to the
        ' SLA row of the same name to get its threshold.
        Dim FindCriteria As String = "SLAMeasurement.SLAEndDate is Null and SLA.SLAName = SLAMeasurement.SLAName"
        bizObject = CreateObject("EasyAccess.biz")
        ' Deleting first keeps repeated calls from accumulating duplicate rows for this agent.
        bizObject.EADelete("SLAStatistic", "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)

        'find all the Violations and throw them in new table.

        Dim rs As Recordset = bizObject.EAGet("SLA, SLAMeasurement", "SLAMeasurement.EAModule, SLAMeasurement.SLAName, SLAMeasurement.SLAStartDate, SLAMeasurement.SLAEndDate, SLAMeasurement.SLAMeasurement, SLA.SLAMeasurement as SLASLAMeasurement, SLAMeasurement.EAModuleID, SLA.Enabled ", FindCriteria, 100000, "SLAMeasurement.SLAName Asc, SLAMeasurement.EAModuleID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' With no open measurements the method leaves early. It does not rebind the grid and does
        ' not set SLAConsoleViolations.
        If rs.EOF = True Then
            'Error condition
            NumFoundLabel.Text = "There are currently no SLA Violations"
            PageLabel1.Text = ""
            rs.Close()
            bizObject = Nothing
            Exit Sub
        End If

        Dim SLAName, DateText, StartDate, EndDate, ReminderDate, ToDate, InsertStatText, Status, EAModuleID As String
        Dim StartDateDate, EndDateDate As Date
        Dim SLADurationfl, SLAMeasurementfl As Decimal

        While rs.EOF = False  '9-12-03
            If Microsoft.VisualBasic.IsDBNull(rs.Fields("SLAName").Value) = False Then
                ' Quotes are doubled because the name goes into the INSERT text as a SQL string
                ' literal. A null name becomes a single space.
                SLAName = Replace(rs.Fields("SLAName").Value, "'", "''")
            Else
                SLAName = " "
            End If
            'SLAName values include: ' which must be replaced with null string or SQL parse fails '9-12-03

            If Microsoft.VisualBasic.IsDBNull(rs.Fields("SLAStartDate").Value) = False Then
                ' Each date is rebuilt as a year-month-day hour:minute:second string for the
                ' INSERT. It is also parsed back with CDate into a Date for CalculateOutage.
                DateText = rs.Fields("SLAStartDate").Value
                StartDate = Year(DateText) & "-" & Month(DateText) & "-" & Day(DateText) & " " & Hour(DateText) & ":" & Minute(DateText) & ":" & Second(DateText)
                StartDateDate = CDate(Year(DateText) & "-" & Month(DateText) & "-" & Day(DateText) & " " & Hour(DateText) & ":" & Minute(DateText) & ":" & Second(DateText)) 'Create date and string for Start Date submitted
                ReminderDate = Year(DateText) & "-" & Month(DateText) & "-" & Day(DateText) & " " & Hour(DateText) & ":" & Minute(DateText) & ":" & Second(DateText)
            Else
                ' A null start leaves StartDateDate at Nothing, the minimum Date value, when it
                ' reaches CalculateOutage.
                StartDate = " "
                StartDateDate = Nothing
                ReminderDate = " "
            End If

            If Microsoft.VisualBasic.IsDBNull(rs.Fields("SLAEndDate").Value) = False Then
                DateText = rs.Fields("SLAEndDate").Value
                EndDate = Year(DateText) & "-" & Month(DateText) & "-" & Day(DateText) & " " & Hour(DateText) & ":" & Minute(DateText) & ":" & Second(DateText)
                EndDateDate = CDate(Year(DateText) & "-" & Month(DateText) & "-" & Day(DateText) & " " & Hour(DateText) & ":" & Minute(DateText) & ":" & Second(DateText))
                ToDate = Year(DateText) & "-" & Month(DateText) & "-" & Day(DateText) & " " & Hour(DateText) & ":" & Minute(DateText) & ":" & Second(DateText)
            Else
                ' The query keeps only rows with a null SLAEndDate, so this branch is the one
                ' taken in practice. The current time serves as the end of the measured period.
                DateText = Now
                EndDate = Year(DateText) & "-" & Month(DateText) & "-" & Day(DateText) & " " & Hour(DateText) & ":" & Minute(DateText) & ":" & Second(DateText)
                EndDateDate = CDate(Year(DateText) & "-" & Month(DateText) & "-" & Day(DateText) & " " & Hour(DateText) & ":" & Minute(DateText) & ":" & Second(DateText))
                ToDate = Year(DateText) & "-" & Month(DateText) & "-" & Day(DateText) & " " & Hour(DateText) & ":" & Minute(DateText) & ":" & Second(DateText)
            End If


            ' SLASLAMeasurement is the SLA table's threshold, aliased in the query. A null
            ' threshold is treated as 0, so such a row counts as a violation unless its duration
            ' is negative.
            If Microsoft.VisualBasic.IsDBNull(rs.Fields("SLASLAMeasurement").Value) = False Then '9-12-03 !! If Feb Meas is Empty (DBNULL) then setting this variable causes fatal error ignoring this row
                SLAMeasurementfl = Replace(rs.Fields("SLASLAMeasurement").Value, "'", "''") '9-12-03
            Else
                SLAMeasurementfl = 0
            End If

            'Setting the SLAMeasurement variable to DBNULL causes error
            If Microsoft.VisualBasic.IsDBNull(rs.Fields("SLAMeasurement").Value) = False Then
                ' A recorded SLAMeasurement on the measurement row is used as the duration.
                ' Otherwise the business object computes the outage from start to end for that SLA
                ' name.
                SLADurationfl = Replace(rs.Fields("SLAMeasurement").Value, "'", "''") '9-12-03
            Else  'Code to set the variable for length of time the incident, etc has been open.
                SLADurationfl = bizObject.CalculateOutage(StartDateDate, EndDateDate, SLAName)   'StartDateDate is incident Creation time, now is now
            End If
            If Microsoft.VisualBasic.IsDBNull(rs.Fields("EAModuleID").Value) = False Then
                EAModuleID = rs.Fields("EAModuleID").Value
            Else
                EAModuleID = " "
            End If

            ' Equal values count as a violation. With threshold 4, duration 4 gives Violation and
            ' duration 3.5 gives Within.
            If SLADurationfl < SLAMeasurementfl Then
                Status = "Within"
            Else
                Status = "Violation"
            End If

            ' Values are positional: name, start, end, threshold, duration, module ID, module,
            ' status, agent ID. Numbers use the invariant culture, so a comma decimal separator
            ' under another LCID can't split one value into two.
            InsertStatText = "Insert Into SLAStatistic values('"
            InsertStatText = InsertStatText & SLAName & "','"
            InsertStatText = InsertStatText & StartDate & "','"
            InsertStatText = InsertStatText & EndDate & "',"
            InsertStatText = InsertStatText & SLAMeasurementfl.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
            InsertStatText = InsertStatText & SLADurationfl.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",'"
            InsertStatText = InsertStatText & Replace(EAModuleID, "'", "''") & "', '"
            InsertStatText = InsertStatText & Replace(rs.Fields("EAModule").Value & "", "'", "''") & "', '"
            InsertStatText = InsertStatText & Status & "', '"
            InsertStatText = InsertStatText & Replace(Session("LoginID"), "'", "''") & "')"

            ' Only violations are stored. Within is computed but never saved, so the grid lists
            ' violations alone.
            If Status = "Violation" Then
                'insert the Violation
                Dim rs1 = bizObject.EASQL(InsertStatText, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            rs.MoveNext()
        End While

        rs.Close()
        ' From here on, Page_Load rebuilds the grid on every request in this session.
        Session.Remove("SLAConsoleViolations")
        Session.Add("SLAConsoleViolations", True)

        'Get all SLA Statistsics
        Dim SLAStatisticResults As Recordset
        SLAStatisticResults = New Recordset

        bizObject = CreateObject("EasyAccess.biz")
        ' Reads back, oldest start first, the rows written above for this agent.
        SLAStatisticResults = bizObject.EAGet("SLAStatistic", "*", "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'", 99999, "SLAStartDate ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)

        Dim TaskCount As Integer
        ' RecordCount is the total across all pages and feeds the Of figure in NumFoundLabel.
        TaskCount = SLAStatisticResults.RecordCount

        Dim ObjDataAdapter As New OleDbDataAdapter
        Dim ObjDataSet As New DataSet
        ' This Fill overload accepts an ADO Recordset and copies its rows into a DataTable named
        ' Results, which the grid binds to.
        ObjDataAdapter.Fill(ObjDataSet, SLAStatisticResults, "Results")

        'Reset the datagrid to display the results
        DataGrid1.Columns.Clear()
        ' Columns are cleared above and rebuilt on every call, so repeated binds in one session
        ' don't stack duplicates. EAModuleID is the data key that DataGrid1_Click reads.
        DataGrid1.DataKeyField = "EAModuleID"
        ' The Module column must stay first, because DataGrid1_Click reads the module name from
        ' Cells(0).
        Dim EAModuleColumn As New BoundColumn
        EAModuleColumn.HeaderText = Application.Item(Session("Language") & " Module")
        EAModuleColumn.DataField = "EAModule"
        DataGrid1.Columns.Add(EAModuleColumn)
        ' A button column rather than a bound one, so clicking an ID raises the grid's item
        ' command with CommandName EAModuleID_Click.
        Dim EAModuleIDColumn As New ButtonColumn
        EAModuleIDColumn.HeaderText = Application.Item(Session("Language") & " ID")
        EAModuleIDColumn.DataTextField = "EAModuleID"
        EAModuleIDColumn.CommandName = "EAModuleID_Click"
        EAModuleIDColumn.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(EAModuleIDColumn)
        Dim SLANameColumn As New BoundColumn
        SLANameColumn.HeaderText = Application.Item(Session("Language") & " SLA Name")
        SLANameColumn.DataField = "SLAName"
        DataGrid1.Columns.Add(SLANameColumn)
        Dim SLAStartDateColumn As New BoundColumn
        SLAStartDateColumn.HeaderText = Application.Item(Session("Language") & " SLA Start Date")
        SLAStartDateColumn.DataField = "SLAStartDate"
        DataGrid1.Columns.Add(SLAStartDateColumn)
        Dim SLAMeasurementColumn As New BoundColumn
        SLAMeasurementColumn.HeaderText = Application.Item(Session("Language") & " Measurement")
        SLAMeasurementColumn.DataField = "SLAMeasurement"
        DataGrid1.Columns.Add(SLAMeasurementColumn)
        Dim SLADurationColumn As New BoundColumn
        SLADurationColumn.HeaderText = Application.Item(Session("Language") & " Duration")
        SLADurationColumn.DataField = "SLADuration"
        DataGrid1.Columns.Add(SLADurationColumn)
        Dim StatusColumn As New BoundColumn
        StatusColumn.HeaderText = Application.Item(Session("Language") & " Status")
        StatusColumn.DataField = "Status"
        DataGrid1.Columns.Add(StatusColumn)
        DataGrid1.DataSource = ObjDataSet.Tables(0)
        ' The saved page index is applied before binding. KnownErrors_Click and ImageButton4_Click
        ' clear it first so a fresh list opens at the first page.
        If Not IsNothing(Session("SLAConsoleDatagridPage")) Then
            DataGrid1.CurrentPageIndex = Session("SLAConsoleDatagridPage")
        End If
        DataGrid1.DataBind()

        ' When the current page has no rows, the grid and page label are hidden and the localized
        ' no-violations message is shown.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = Application.Item(Session("Language") & " There are currently no SLA Violations.")
            NumFoundLabel.ForeColor = Color.White
        Else
            ' Page numbers are shown one-based, so index 0 displays as page 1.
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            'Advise agent how many records were found
            Dim FirstRecord, LastRecord As Integer
            ' Assumes 20 rows per page. On page index 2 with 7 rows shown, FirstRecord is 3*20-19
            ' = 41 and LastRecord is 41+7-1 = 47.
            FirstRecord = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            LastRecord = FirstRecord + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & FirstRecord & "-" & LastRecord & " " & Application.Item(Session("Language") & " Of") & " " & TaskCount
            NumFoundLabel.ForeColor = Color.White
        End If

        ObjDataAdapter.Dispose()
        bizObject = Nothing

' Errors under the handler end here silently, leaving the grid in whatever state it had reached.
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Image-button twin of KnownErrors_Click. It clears the saved page and rebuilds the violation
    ''' list.
    ''' </summary>
    Private Sub ImageButton4_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton4.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("SLAConsoleDatagridPage")
        Call BindData()

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Opens Search.aspx without touching the OpenIncidentRedirect or Priority1Redirect flags that
    ''' LinkButton1 and LinkButton2 set.
    ''' </summary>
    Private Sub Linkbutton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton6.Click
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub QuickTicket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickTicket.Click
        Response.Redirect("QuickTicket.aspx")
    End Sub

    ''' <summary>
    ''' LDAP logins are checked by role: the agent ID is replaced with LDAP-Agent or LDAP-Contact,
    ''' so every LDAP user of one kind gets the same answer. Errors under the handler return the
    ''' default False.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoginType") = "LDAP-Agent" Then
            'If LDAP, just get Agent Level Permissions
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            'If LDAP, just get Contact Level Permissions
            AgentID = "LDAP-Contact"
        End If

        Dim objActiveEnt As Object
        objActiveEnt = CreateObject("EasyAccess.biz")
        CheckPermissions = objActiveEnt.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objActiveEnt = Nothing

ErrorHandler:
    End Function

    ''' <summary>
    ''' Each ClearXDirtyData wrapper creates a bizClass just for the call. When Tracing is False,
    ''' the wrapper's own handler catches errors, so the redirect in DataGrid1_Click still happens.
    ''' </summary>
    Sub ClearChangeDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim bizClass As New bizClass
        Call bizClass.ClearChangeDirtyData()
        bizClass = Nothing

ErrorHandler:
    End Sub

    Sub ClearTaskDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        'Clear any Dirty Data
        Dim bizClass As New bizClass
        Call bizClass.ClearTaskDirtyData()
        bizClass = Nothing

ErrorHandler:
    End Sub

    Sub ClearIncidentDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        'Clear any Dirty Data
        Dim bizClass As New bizClass
        Call bizClass.ClearIncidentDirtyData()
        bizClass = Nothing

ErrorHandler:
    End Sub

    Sub ClearProblemDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        'Clear any Dirty Data
        Dim bizClass As New bizClass
        Call bizClass.ClearProblemDirtyData()
        bizClass = Nothing

ErrorHandler:
    End Sub

    Sub ClearKnownErrorDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        'Clear any Dirty Data
        Dim bizClass As New bizClass
        Call bizClass.ClearKnownErrorDirtyData()
        bizClass = Nothing

ErrorHandler:
    End Sub


    Protected Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
