Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI

Partial Class AlternateManagementConsole
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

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
    ''' Holds the request's ASP.NET_SessionID value, read at the start of every Page_Load, so
    ''' DataGrid1_Click can tell whether this browser session made the latest incident change
    ''' recorded in Application("IncidentSubmitterSessionID").
    ''' </summary>
    Private CurrentSession As String

    ''' <summary>
    ''' Runs in a fixed order: single sign-on handoff, locale, whiteboard marquee, login checks,
    ''' pending redirects, group rotation on first loads, agent list, the three grids, the
    ''' highlighted analyst, today's counts and the chart. The grids and counts all filter on
    ''' Session("AlternateManagementReportGroupID"), so the rotation block has to run before them.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With Session("Tracing") equal to "False", runtime errors jump to ErrHandler at the end
        ' of the method. With any other value they propagate to the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If

        ' Contact logins never stay on this console. Response.Redirect ends the response here by
        ' throwing ThreadAbortException, so nothing below runs for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequestConsole.aspx")
        End If

        Dim DatagridIncidents As DataSet
        Dim DatagridIncidents2 As DataSet
        Dim QueryString As String
        Dim WhiteboardMessage As String
        Dim Message As String
        Dim Rst As New ADODB.Recordset
        Dim DbC
        Dim EAObj As Object
        ' Single sign-on handoff. The LDAPLogin row keyed by this session's ID supplies the login
        ' type and ID. The console page is then chosen, and the browser is sent back here without
        ' the query string, so the rest of the page runs on the next request.
        If Request.QueryString("SSOLoginID") = "True" Then
            EAObj = CreateObject("EasyAccess.biz")
            Rst = EAObj.EAGet("LDAPLogin", "LoginType, LDAPLoginID", "SessionID = '" & Session.SessionID & "'", 1, "SessionID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not Rst.EOF Then
                Rst.MoveFirst()
                ' HttpSessionState.Add overwrites an existing key, so these calls replace any
                ' values left over from an earlier login in the same session.
                Session.Add("LoginType", Rst.Fields("LoginType").Value)
                Session.Add("LoginID", Rst.Fields("LDAPLoginID").Value)
                Session.Add("JustLoggedIn", "True")
                Session.Add("LoggedIn", True)
                Session.Add("InitialLoad", "True")
                ' These calls run only after LoginType and LoginID are in the session, because
                ' GetLanguage takes the new login type as its argument.
                Dim myBizClass As New bizClass
                myBizClass.GetSettings()
                myBizClass.GetLastLoginTime()
                myBizClass.GetLanguage(Session("LoginType"))
                myBizClass = Nothing
                ' IsAdmin and IsManagement both read Session("LoginID"), so they must come after
                ' the assignments above. The resulting console is Console.aspx for administrators,
                ' this page for members of group 2, ServiceRequestConsole.aspx for contacts and
                ' AgentConsole.aspx for everyone else.
                If IsAdmin() = True Then
                    Session.Add("IsAdmin", True)
                    Session.Add("ConsolePage", "Console.aspx")
                Else
                    Session.Add("IsAdmin", False)
                    If IsManagement() = True Then
                        Session.Add("IsAdmin", False)
                        Session.Add("ConsolePage", "AlternateManagementConsole.aspx")
                    ElseIf Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
                        Session.Add("ConsolePage", "ServiceRequestConsole.aspx")
                    Else
                        Session.Add("ConsolePage", "AgentConsole.aspx")
                    End If
                End If
            End If
            ' The recordset is closed whether or not a row matched. When no row matched, the
            ' session is left unchanged and the redirect still happens.
            Rst.Close()
            EAObj = Nothing
            Response.Redirect("AlternateManagementConsole.aspx")
        End If
        ' Request(...) searches the query string, form, cookies and server variables in turn. Here
        ' it picks up the session cookie's value.
        CurrentSession = Request("ASP.NET_SessionID")
        ErrorMessage.Text = "" 'Clears any lingering error message
        ' A stored LCID of 0 is skipped. Any other value is applied to Session.LCID, which sets
        ' the thread culture, so the long date on the next line and later date formatting follow
        ' the user's locale.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = CInt(Session("LCID"))
            End If
        End If
        TimeLabel.Text = DateTime.Now.ToLongDateString 'Sets the datelabel to the current date.

        ' A missing position defaults to 0, so the rotation below starts at the first group:
        ' GroupCounter 1 equals 0 + 1.
        If IsNothing(Session("CurrentGroupNumber")) Then
            Session.Add("CurrentGroupNumber", 0)
        End If

        Dim LastLogin As String
        ' Builds an unpadded "year-month-day hour:minute" text for the SQL comparison. For
        ' example, 9:05 becomes "9:5".
        LastLogin = CStr(Year(Session("LastLoginTime"))) & "-" & CStr(Month(Session("LastLoginTime"))) & "-" & CStr(Day(Session("LastLoginTime"))) & " " & CStr(Hour(Session("LastLoginTime"))) & ":" & CStr(Minute(Session("LastLoginTime")))

        'Calls the administrator's eWhiteboard
        DbC = CreateObject("EasyAccess.biz")
        ' Selects every broadcast message, plus messages addressed to this login ID that were
        ' posted after the last login, newest first. Single quotes in the login ID are doubled so
        ' they stay inside the SQL string literal.
        Rst = DbC.EAGet("WhiteBoard", "*", "Status = 'Broadcast Message' Or (Status = '" & Replace(Session("LoginID"), "'", "''") & "' And PostingDate >'" & LastLogin & "')", 999, "PostingDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not Rst.EOF Then
            ' set the starting row to get data
            Rst.MoveFirst()
        Else
            ' With no rows, the message becomes a single space and the loop below does not run.
            ' The marquee then scrolls an empty line.
            WhiteboardMessage = " "
        End If
        ' make a message all move together with the following codes
        While Not Rst.EOF
            ' The first message starts the text without a separator because an unset string has
            ' length 0. Every message is HTML-encoded before it is joined. For example, messages
            ' "A" and "B<" become "A...............B&lt;".
            If Len(WhiteboardMessage) < 1 Then
                WhiteboardMessage = Server.HtmlEncode(Convert.ToString(Rst.Fields("Message").Value))
            Else
                WhiteboardMessage = WhiteboardMessage & "..............." & Server.HtmlEncode(Convert.ToString(Rst.Fields("Message").Value))
            End If
            Rst.MoveNext()
        End While
        Rst.Close()
        DbC = Nothing

        ' The marquee is written straight into the response ahead of the page's own rendering. It
        ' is placed by absolute positioning and pauses while the mouse is over it.
        Message = "<html><MARQUEE onMouseover=""this.scrollAmount=0"" onMouseout=""this.scrollAmount=4"" style=""FONT-SIZE: 8pt; Z-INDEX: 165; TOP: 214px;  LEFT: 40px; WIDTH: 715px; COLOR: darkblue; FONT-FAMILY: Microsoft Sans Serif; POSITION: absolute; HEIGHT: 10px;"" scrollAmount=""1"" scrollDelay=""150"" direction=""left"" behavior=""scroll"" loop=""1"" height=""10""><b>" & WhiteboardMessage & "</b></MARQUEE></html>"
        Response.Write(Message)

        ' A session without LoggedIn is treated as timed out, and the login page is told so
        ' through its query string.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim GoToPage As String
        ' GoToPage is a one-shot instruction. It is removed before the redirect so that the next
        ' load of this page does not redirect again.
        If Not IsNothing(Session("GoToPage")) Then
            GoToPage = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(GoToPage)
        Else
            Session.Remove("GoToPage")
        End If

        ' Sends the user to the login page when their agent or LDAP record is missing or marked
        ' "Logged Out".
        If Not StillLoggedIn() Then
            Response.Redirect("Login.aspx")
        End If

        ' LastPage is recorded only on a first, non-postback load that has a referrer, so
        ' postbacks of this page never overwrite it with this page's own address.
        If Page.IsPostBack = False And Not IsNothing(Request.UrlReferrer) Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If
        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")
        ' Each fresh load resets the grid mode to "Incidents", so BindData starts by showing every
        ' open incident of the current report group.
        If Not Page.IsPostBack Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "Incidents")
        End If

        If Not IsNothing(Session("GoToPage")) Then
            GoToPage = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(GoToPage)
        Else
            Session.Remove("GoToPage")
        End If

        ' Group rotation: each non-postback load lists the groups alphabetically and takes the one
        ' at position CurrentGroupNumber + 1 as the report group. With groups A, B and C in a new
        ' session, the first three loads show A, B and C. On the fourth load no position matches,
        ' so C stays. Phase reaches 5, which is more than 3 + 1, so the group resets to A with
        ' CurrentGroupNumber 1 and Phase 1.
        If Not Page.IsPostBack Then 'This is to put the AssignedToGroup into the "select box"
            AssignedToGroup.Items.Clear()
            ' A blank first entry means the dropdown opens with no group chosen. If that blank
            ' entry is selected in "IncidentsForGroup" mode, BindData filters on a group named "
            ' ".
            AssignedToGroup.Items.Add(" ")
            Dim PhaseNum As Integer
            If IsNothing(Session("Phase")) Then
                Session.Add("Phase", 1) 'First pass
            End If
            Dim SessionNumber As Integer
            SessionNumber = Session("CurrentGroupNumber")
            ' One-based position of the current row in the alphabetical group list, compared
            ' against SessionNumber + 1.
            Dim GroupCounter
            GroupCounter = 0
            Dim testval As String
            EAObj = CreateObject("EasyAccess.biz")
            Rst = EAObj.EAGet("Groups", "GroupName", "1=1", 999, "GroupName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            'This section of code will get the list of workgroupIDs and put them into an array.
            If Rst.RecordCount < 1 Then
                Session.Remove("GroupCount")
                Session.Add("GroupCount", 0)
            Else
                Session.Remove("GroupCount")
                Session.Add("GroupCount", Rst.RecordCount)
            End If
            If Not Rst.EOF Then
                Rst.MoveFirst()
            End If
            Do While Not Rst.EOF
                AssignedToGroup.Items.Add(Rst.Fields("GroupName").Value)
                GroupCounter = GroupCounter + 1
                If GroupCounter = 1 Then
                    ' Remembers the first group name, which is used when the rotation wraps around
                    ' below. With no groups it stays unset.
                    testval = Rst.Fields("GroupName").Value
                End If
                ' Only the row at the wanted position updates the report group and the stored
                ' position. When the position is past the end of the list, the previous report
                ' group is kept.
                If GroupCounter = SessionNumber + 1 Then
                    Session.Remove("AlternateManagementReportGroupID")
                    Session.Add("AlternateManagementReportGroupID", Rst.Fields("GroupName").Value)
                    Session.Remove("CurrentGroupNumber")
                    Session.Add("CurrentGroupNumber", GroupCounter)
                End If
                Rst.MoveNext()
            Loop
            Rst.Close()
            EAObj = Nothing

            ' Phase counts the non-postback loads since the last wrap. It is read before the key
            ' is replaced.
            PhaseNum = Session("Phase") 'Must remove the current session otherwise two Session("X") keys are added and eventually causing memory leak
            Session.Remove("Phase")
            Session.Add("Phase", PhaseNum + 1)
            'Phase 1 populates the list of workgroups. Phase 2 executes the ManagementReport.aspx.
            If Session("Phase") > Session("GroupCount") + 1 Then 'Reset the counters
                Session.Remove("AlternateManagementReportGroupID")
                Session.Add("AlternateManagementReportGroupID", testval)
                Session.Remove("CurrentGroupNumber")
                Session.Add("CurrentGroupNumber", 1)
                Session.Remove("Phase")
                Session.Add("Phase", 1)
            End If
        End If 'end If for !Page.IsPostBack
        ' The agent list is queried whenever the dropdown has no items, which includes the first
        ' load. A blank entry heads the list, as it does for groups.
        If AssignedTo.Items.Count < 1 Then
            AssignedTo.Items.Clear()
            AssignedTo.Items.Add(" ")
            EAObj = CreateObject("EasyAccess.biz")
            Rst = EAObj.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not Rst.EOF Then
                Rst.MoveFirst()
                Do While Not Rst.EOF
                    AssignedTo.Items.Add(Rst.Fields("AgentID").Value)
                    Rst.MoveNext()
                Loop
            End If
            Rst.Close()
            EAObj = Nothing
        End If
        ' All three grids are rebound on every request, postbacks included, after the report group
        ' has been settled above.
        BindData()
        BindData2()
        ' Restores the analyst grid's saved page so that BindData3 binds and renders the page the
        ' user was on.
        If Not IsNothing(Session("AgentLoginIDDatagrid")) Then
            Datagrid3.CurrentPageIndex = Session("AgentLoginIDDatagrid")
        End If
        BindData3()
        If Not Page.IsPostBack Then
            ' Marks when this session's grid results were loaded. DataGrid1_Click compares this
            ' time with Application("IncidentDBTimestamp") to detect results that have gone stale.
            Session.Remove("IncidentSearchResultsTimestamp")
            Session.Add("IncidentSearchResultsTimestamp", Now)
        End If
        ' The saved value is a row index on the saved page of Datagrid3. Selecting and colouring
        ' that row shows which analyst is picked, and enables the availability toggle.
        If Not IsNothing(Session("HighlightedAgentLoginID")) Then
            Datagrid3.SelectedIndex = Session("HighlightedAgentLoginID")
            Datagrid3.SelectedItem.BackColor = Color.Gray
            Datagrid3.SelectedItem.ForeColor = Color.White
            ChangAvailability.Enabled = True
        End If
        Label1.Text = "Overview Of Group " & Session("AlternateManagementReportGroupID")
        Dim EAObj4 As Object
        EAObj4 = CreateObject("EasyAccess.biz")
        ' Today's window runs from midnight today up to midnight tomorrow. AddDays(1) carries
        ' month and year rollovers, so day 31 of a month is followed by day 1 of the next month.
        Dim dtNow As Date = Now()
        Rst = EAObj4.EAGet("Incident", "IncidentID", "IncidentID > 0 And AssignedToGroup = '" & Replace(Session("AlternateManagementReportGroupID"), "'", "''") & "' And StartDate >= '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " 00:00:00' and StartDate < '" & Year(dtNow.AddDays(1)) & "-" & Month(dtNow.AddDays(1)) & "-" & Day(dtNow.AddDays(1)) & " 00:00:00'", 99999, "IncidentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The count is the recordset's RecordCount for incidents started inside today's window.
        TotalNewIncidents.Text = "Today's Total New Incidents for " & Session("AlternateManagementReportGroupID") & " : " & Rst.RecordCount
        Rst.Close()
        EAObj4 = Nothing
        EAObj4 = CreateObject("EasyAccess.biz")
        ' Uses the same window, applied to ResolutionDate, to count incidents this group resolved
        ' today.
        Rst = EAObj4.EAGet("Incident", "IncidentID", "IncidentID > 0 And AssignedToGroup = '" & Replace(Session("AlternateManagementReportGroupID"), "'", "''") & "' And ResolutionDate >= '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " 00:00:00' and ResolutionDate < '" & Year(dtNow.AddDays(1)) & "-" & Month(dtNow.AddDays(1)) & "-" & Day(dtNow.AddDays(1)) & " 00:00:00'", 99999, "IncidentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        TotalClosedIncidents.Text = "Today's Total Closed Incidents by " & Session("AlternateManagementReportGroupID") & " : " & Rst.RecordCount
        Rst.Close()
        EAObj4 = Nothing
        ' A pending IncidentID in the session causes a redirect to that incident. Only a numeric,
        ' nonzero value is consumed. Zero or non-numeric values are left in the session untouched.
        If Not IsNothing(Session("IncidentID")) Then
            If IsNumeric(Session("IncidentID")) Then 'This should be numeric if it is worthwile doing anything with it
                Dim IncidentID As Long
                IncidentID = CLng(Session("IncidentID"))
                If Not IncidentID = 0 Then
                    Session.Remove("IncidentID")
                    Response.Redirect("Incident.aspx?" & "IncidentID=" & CStr(IncidentID))
                End If
            End If
        End If
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If

        DatagridIncidents = New DataSet
        DatagridIncidents2 = New DataSet
        Dim TestSQL As String

        TestSQL = ""
        QueryString = ""

        ' The report query returns the group and status as C1 and C2, padded with empty strings as
        ' C3 to C10. The table therefore has ten columns named C1 to C10.
        QueryString = "AssignedToGroup as C1, "
        QueryString = QueryString & "Status as C2, "
        QueryString = QueryString & "'' as C3, "
        QueryString = QueryString & "'' as C4, "
        QueryString = QueryString & "'' as C5, "
        QueryString = QueryString & "'' as C6, "
        QueryString = QueryString & "'' as C7, "
        QueryString = QueryString & "'' as C8, "
        QueryString = QueryString & "'' as C9, "
        QueryString = QueryString & "'' as C10 "

        ' Resetting the viewer and clearing its data sources before adding one keeps repeated
        ' loads from stacking data sources on the local report.
        ReportViewer1.Reset()
        ReportViewer1.LocalReport.DataSources.Clear()

        Dim db
        db = CreateObject("BizClass.NET")
        ' EASelect takes a complete SQL statement. It returns every incident row of the report
        ' group, ordered by status.
        DatagridIncidents = db.EASelect("Select " & QueryString & " from Incident where AssignedToGroup = '" & Replace(Session("AlternateManagementReportGroupID"), "'", "''") & "' And IncidentID > 0 Order by Status Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The data source name has to match the dataset name declared in ManagementChart.rdlc, or
        ' the local report finds no data for its chart.
        ReportViewer1.LocalReport.DataSources.Add(New Microsoft.Reporting.WebForms.ReportDataSource("DataSet1_BizReportData", DatagridIncidents.Tables(0)))
        DatagridIncidents.Dispose()
        db = Nothing

        ReportViewer1.LocalReport.DisplayName = ".Biz Report"
        ReportViewer1.LocalReport.ReportPath = "ManagementChart.rdlc"
        ReportViewer1.LocalReport.Refresh()
        ReportViewer1.Visible = True
ErrHandler:
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            If IsNothing(Session("LoggedIn")) Then Response.Redirect("Login.aspx?SessionTimeout=True")
            If StillLoggedIn() = False Then Response.Redirect("Login.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Non-administrators get a VBScript MsgBox written into the response. Administrators go to the
    ''' agent logins page.
    ''' </summary>
    Private Sub Administrator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If IsAdmin() = False Then
            Response.Write("<script language=""vbscript"">MsgBox(""You must be an Administrator to view this page."")</script>")
        Else
            Response.Redirect("AgentLogins.aspx")
        End If
    End Sub

    Private Sub HelpDeskSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Incident.aspx")

    End Sub

    ''' <summary>
    ''' The permission check asks for Read access to the Incident module. On refusal, a VBScript
    ''' MsgBox titled with Session("MsgBoxTitle") is placed in ErrorMessage. Page_Load clears that
    ''' label on every request, so the box appears only once.
    ''' </summary>
    Private Sub HelpDesk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpDesk.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Incident Management module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Response.Redirect("IncidentConsole.aspx")
    End Sub

    ''' <summary>
    ''' Asks the back end whether the current LoginID has admin permission. When tracing is off and
    ''' the call fails, the function returns False, the default value of Boolean.
    ''' </summary>
    Function IsAdmin() As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If

        Dim AgentID As String
        AgentID = Session("LoginID") 'This allows for passing in the contact/analyst ID manually, if needed
        Dim EAObj As Object
        EAObj = CreateObject("EasyAccess.biz")
        IsAdmin = EAObj.CheckAdminPermission(AgentID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EAObj = Nothing
ErrHandler:
    End Function

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ComponentSearch.aspx")

    End Sub

    ''' <summary>
    ''' Abandoning the session first means every session key, including LoggedIn, is gone by the
    ''' time the login page loads.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrHandler:
    End Sub

    ''' <summary>
    ''' Looks for the user in Agents first and then in LDAPLogin. A user is still logged in unless
    ''' no row exists or the status is "Logged Out". The two tables treat a null status differently:
    ''' a null status in Agents gives False, while a null status in LDAPLogin gives True. A trapped
    ''' error returns whichever value was last assigned, which is False if none was.
    ''' </summary>
    Function StillLoggedIn() As Boolean 'Checks to see if user is still logged in or has been forced out of the system
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If

        Dim EAObj As Object
        Dim AgentID As String
        Dim Rst As ADODB.Recordset
        ' The ID is converted to a string and its quotes are doubled once, because the same value
        ' is placed inside both where clauses below.
        AgentID = Replace(CStr(Session("LoginID")), "'", "''")
        EAObj = CreateObject("EasyAccess.biz")
        'get main table part
        Rst = EAObj.EAGet("Agents", "Status", "AgentID ='" & AgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Rst.EOF Then
            StillLoggedIn = False
            Rst.Close()
            EAObj = Nothing
            EAObj = CreateObject("EasyAccess.biz")
            'get main table part
            Rst = EAObj.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & AgentID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Rst.EOF Then
                StillLoggedIn = False
            Else
                If Not IsDBNull(Rst.Fields("Status").Value) AndAlso Rst.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
            Rst.Close()
            EAObj = Nothing
            Exit Function
        End If
        Rst.MoveFirst()
        If IsDBNull(Rst.Fields("Status").Value) Then
            StillLoggedIn = False
            Rst.Close()
            EAObj = Nothing
            Exit Function
        End If
        If Rst.Fields("Status").Value = "Logged Out" Then
            StillLoggedIn = False
            Rst.Close()
            EAObj = Nothing
            Exit Function
        End If
        StillLoggedIn = True
        Rst.Close()
        EAObj = Nothing
        Exit Function
ErrHandler: '   User pressed Cancel button
    End Function

    Private Sub Assets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("AssetSearch.aspx")

    End Sub

    ''' <summary>
    ''' Checks Read permission on the Change module before opening ChangeConsole.aspx, using the
    ''' same MsgBox refusal as the other module buttons.
    ''' </summary>
    Private Sub Contacts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Contacts.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Change Management module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Return
        End If
        Response.Redirect("ChangeConsole.aspx")
    End Sub

    Private Sub SLA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SLA.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "SLA") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Service Level Management module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Response.Redirect("SLAConsole.aspx")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("AgentLogins.aspx")

    End Sub

    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeSearch.aspx")
    End Sub

    Private Sub IncidentConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Agents.aspx")
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("PredefinedApprovals.aspx")
    End Sub

    Private Sub ChangeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    ''' <summary>
    ''' Checks Read permission on the Project module and then opens ProjectConsole.aspx.
    ''' </summary>
    Private Sub Whiteboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Whiteboard.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Project") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Project Management module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Response.Redirect("ProjectConsole.aspx")
    End Sub

    ''' <summary>
    ''' Sets a flag in the session before opening Search.aspx.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Sets a flag in the session before opening Search.aspx.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' The StartNewIncident flag is set before Incident.aspx opens.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    ''' <summary>
    ''' The page index has to be set before BindData so that the rebind renders the requested page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        BindData()
    End Sub

    ''' <summary>
    ''' Handles commands from all three grids, told apart by CommandName. C1_Click comes from
    ''' DataGrid1, ChangeID_Click from Datagrid2's incident buttons, and AgentID_Click is read
    ''' against Datagrid3's keys.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim DBTimestamp As DateTime
        DBTimestamp = CType(Application("IncidentDBTimestamp"), DateTime)
        If e.CommandName = "C1_Click" Then
            ' DateDiff returns the second date minus the first. For example, results loaded at
            ' 10:00:00 and a database change at 10:00:05 give -5. A negative value means the
            ' listed results are older than the last change.
            If DateDiff(DateInterval.Second, DBTimestamp, CType(Session("IncidentSearchResultsTimestamp"), Date)) < 0 Then
                ' Stale results are kept only if this session made the latest change. Otherwise
                ' the grid is rebound, the load time is reset, and the user is asked to pick the
                ' row again instead of opening a record that may have moved.
                If CurrentSession.Equals(Application("IncidentSubmitterSessionID")) = False Then
                    BindData()
                    Session.Remove("IncidentSearchResultsTimestamp")
                    Session.Add("IncidentSearchResultsTimestamp", Now)
                    NumFoundLabel.Text = "Search Results have been refreshed. Please re-select your entry."
                    NumFoundLabel2.Text = "Search Results have been refreshed. Please re-select your entry."
                    Exit Sub
                End If
            End If
                Dim IncidentIDListString As String
                IncidentIDListString = DataGrid1.DataKeys(e.Item.ItemIndex)
                ' Only modes whose name begins with "Incidents" open the incident. This covers
                ' "Incidents", "IncidentsForGroup" and "IncidentsForAgent". In "Tasks" or
                ' "Reminders" mode the click just exits.
                If Left(Session("ConsoleSearchCriteria"), 9) = "Incidents" Then
                    ' Before Incident.aspx opens, the clicked incident ID is stored in
                    ' RecordLockIncidentIDTryAndGetLock. The worklog selection keys are cleared,
                    ' and ClearDirtyData clears the cached Incident* fields, so no values from an
                    ' earlier incident carry over.
                    Session.Remove("RecordLockIncidentIDTryAndGetLock")
                    Session.Add("RecordLockIncidentIDTryAndGetLock", IncidentIDListString)
                    Session.Remove("RecordLockIncidentIDTryAndGetLock")
                    Session.Add("RecordLockIncidentIDTryAndGetLock", IncidentIDListString)
                    Session.Remove("IncidentLocked")
                    Session.Remove("HighlightedWorklogEntry")
                    Session.Remove("HighlightedWorklogDate")
                    Session.Remove("HighlightedWorklogDuration")
                    Session.Remove("HighlightedWorklog")
                    Session.Remove("RecordLockWorklogID")
                    ClearDirtyData()
                    Response.Redirect("Incident.aspx")
                End If
                Exit Sub
        End If
        If e.CommandName = "ChangeID_Click" Then
            Dim IncidentIDListString As String
            ' Datagrid2 lists open incidents not updated today. Its row key is opened in the same
            ' way as a DataGrid1 incident.
            IncidentIDListString = Datagrid2.DataKeys(e.Item.ItemIndex)
            Session.Remove("RecordLockIncidentIDTryAndGetLock")
            Session.Add("RecordLockIncidentIDTryAndGetLock", IncidentIDListString)
            Session.Remove("RecordLockIncidentIDTryAndGetLock")
            Session.Add("RecordLockIncidentIDTryAndGetLock", IncidentIDListString)
            Session.Remove("IncidentLocked")
            Session.Remove("HighlightedWorklogEntry")
            Session.Remove("HighlightedWorklogDate")
            Session.Remove("HighlightedWorklogDuration")
            Session.Remove("HighlightedWorklog")
            Session.Remove("RecordLockWorklogID")
            ClearDirtyData()
            Response.Redirect("Incident.aspx")
        End If
        ' The picked analyst's state is saved, and the page redirects back here. The next
        ' Page_Load then restores the grid page, highlights the row and enables ChangAvailability.
        If e.CommandName = "AgentID_Click" Then
            Dim AgentLoginIDString As String
            AgentLoginIDString = Datagrid3.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedAgentLoginID")
            Session.Add("HighlightedAgentLoginID", e.Item.ItemIndex)
            Session.Remove("SelectedAgentID")
            Session.Add("SelectedAgentID", AgentLoginIDString)
            Session.Remove("AgentAvailability")
            ' Cell 1 is the Availability column that BindData3 builds from AgentStatus.
            ' ChangAvailability_Click reads this text to decide which way to toggle.
            Session.Add("AgentAvailability", e.Item.Cells(1).Text)
            Session.Remove("AgentLoginIDDatagrid")
            ' The current page is saved under the key that both Page_Load and BindData3 read back.
            Session.Add("AgentLoginIDDatagrid", Datagrid3.CurrentPageIndex)
            Session.Remove("ChangingAvailabilityGroup")
            Session.Add("ChangingAvailabilityGroup", Session("AlternateManagementReportGroupID"))
            Response.Redirect("AlternateManagementConsole.aspx")

        End If
    End Sub

    ''' <summary>
    ''' Builds DataGrid1 for the mode in Session("ConsoleSearchCriteria"). Each mode supplies its
    ''' own query, filter, sort order and column titles. The grid itself shows four columns in every
    ''' mode: C1 as a link, then C2, C3 and C7.
    ''' </summary>
    Sub BindData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If

        Dim MaxRows As Object
        Dim ColTitle1 As String
        Dim ColTitle2 As String
        Dim ColTitle3 As String
        Dim ColTitle4 As String
        Dim ColTitle5 As String
        Dim ColTitle6 As String
        Dim ColTitle7 As String
        Dim SortBy As String
        Dim ASCDESC As String
        Dim TestSQL As String
        Dim QueryString As String
        Dim BoundColumn1 As System.Web.UI.WebControls.BoundColumn
        Dim BoundColumn3 As System.Web.UI.WebControls.BoundColumn
        Dim ButtonColumn As System.Web.UI.WebControls.ButtonColumn
        Dim DatagridIncidents As DataSet
        Dim Num_Found_Datagrid1 As Object
        Dim FirstPos As Integer
        Dim LastPos As Integer
        DatagridIncidents = New DataSet
        MaxRows = Session("MaxRows")
        SortBy = Session("gbl_SortByField")
        ASCDESC = Session("gbl_SortByOrder")
        TestSQL = ""
        QueryString = ""
        Dim bizObject 'As Object
        bizObject = CreateObject("BizClass.NET")
        ' All open incidents of the report group, where open means any status other than Closed or
        ' Resolved. The newest appear first, up to 9999 rows.
        If Session("ConsoleSearchCriteria") = "Incidents" Then
            QueryString = "IncidentID as C1, FirstName + ' ' + LastName  as C2, Priority as C3, StartDate as C4, ContactPhone as C5, AssignedToGroup as C6, AssignedTo as C7 "
            ColTitle1 = "Incident"
            ColTitle2 = "Contact"
            ColTitle3 = "Priority"
            ColTitle4 = "Start Date"
            ColTitle5 = "Phone"
            ColTitle6 = "Assigned To Group"
            ColTitle7 = "Assigned To"
            SortBy = "IncidentID Desc"
            TestSQL = "IncidentID > 0 And Status <> 'Closed' And Status <> 'Resolved' And AssignedToGroup = '" & Replace(Session("AlternateManagementReportGroupID"), "'", "''") & "'"
            DatagridIncidents = bizObject.EAGet("Incident", QueryString, TestSQL, 9999, SortBy, Session("LoginType"), Session("LoginID"), Session.SessionID)
            'datagrid1 specific
        End If
        ' Filters on the group chosen in the AssignedToGroup dropdown rather than on the rotating
        ' report group.
        If Session("ConsoleSearchCriteria") = "IncidentsForGroup" Then
            QueryString = "IncidentID as C1, FirstName + ' ' + LastName as C2, Priority as C3, " & _
                          "StartDate as C4, ContactPhone as C5, AssignedToGroup as C6, " & _
                          "AssignedTo as C7 "
            ColTitle1 = "Incident"
            ColTitle2 = "Contact"
            ColTitle3 = "Priority"
            ColTitle4 = "Start Date"
            ColTitle5 = "Phone"
            ColTitle6 = "Assigned To Group"
            ColTitle7 = "Assigned To"
            SortBy = "IncidentID Desc"
            TestSQL = "IncidentID > 0 And Status <> 'Closed' And Status <> 'Resolved' and AssignedToGroup = '" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "'"
            DatagridIncidents = bizObject.EAGet("Incident", QueryString, TestSQL, 9999, _
                                         SortBy)
            'datagrid1 specific
        End If
        ' Filters on the analyst chosen in the AssignedTo dropdown. C6 carries Status here instead
        ' of the group.
        If Session("ConsoleSearchCriteria") = "IncidentsForAgent" Then
            QueryString = "IncidentID as C1, FirstName + ' ' + LastName as C2, Priority as C3, " & _
                          "StartDate as C4, ContactPhone as C5, Status as C6, " & _
                          "AssignedTo as C7 "
            ColTitle1 = "IncidentID"
            ColTitle2 = "Contact"
            ColTitle3 = "Priority"
            ColTitle4 = "Start Date"
            ColTitle5 = "Phone"
            ColTitle6 = "Status"
            ColTitle7 = "Assigned To"
            SortBy = "IncidentID Desc"
            TestSQL = "IncidentID > 0 And Status <> 'Closed' And Status <> 'Resolved' And AssignedTo = '" & Replace(AssignedTo.SelectedItem.Text, "'", "''") & "'"
            DatagridIncidents = bizObject.EAGet("Incident", QueryString, TestSQL, 9999, _
                                         SortBy)
            'datagrid1 specific
        End If
        ' Lists tasks assigned to the logged-in user that are neither Completed nor Postponed.
        If Session("ConsoleSearchCriteria") = "Tasks" Then
            QueryString = "TaskID as C1, EAModule as C2, EAModuleID as C3, Sequence as C4, Status as C5, Priority as C6, CompletionDate as C7 "
            ColTitle1 = "TaskID"
            ColTitle2 = "EAModule"
            ColTitle3 = "ID"
            ColTitle4 = "Sequence"
            ColTitle5 = "Status"
            ColTitle6 = "Priority"
            ColTitle7 = "Completion Date"
            SortBy = "TaskID Desc"
            TestSQL = "Status <> 'Completed' And Status <> 'Postponed' And AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "'"
            DatagridIncidents = bizObject.EAGet("Task", QueryString, TestSQL, 999, _
                                         SortBy)
            'datagrid1 specific
        End If
        ' Lists the logged-in user's reminders, newest first.
        If Session("ConsoleSearchCriteria") = "Reminders" Then
            QueryString = "ReminderID as C1, ReminderDate as C2, Action as C3, Description as C4, EMailTo as C5, EMailSubject as C6, Message as C7 "
            ColTitle1 = "ID"
            ColTitle2 = "ReminderDate"
            ColTitle3 = "Action"
            ColTitle4 = "Description"
            ColTitle5 = "EMailTo"
            ColTitle6 = "EMailSubject"
            ColTitle7 = "Message"
            SortBy = "ReminderID Desc"
            TestSQL = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            DatagridIncidents = bizObject.EAGet("Reminder", QueryString, TestSQL, 999, _
                                         SortBy)
            'datagrid1 specific
        End If
        ' Counts every returned row, not just the rows on the visible page, so the message below
        ' can say "of N".
        Num_Found_Datagrid1 = DatagridIncidents.Tables(0).Rows.Count
        ' The columns are cleared and re-added on each bind, so repeated binds in one request do
        ' not pile up columns, and the headers follow the current mode.
        DataGrid1.Columns.Clear()
        'This is the datagrid columns that will always get used.
        ButtonColumn = New System.Web.UI.WebControls.ButtonColumn
        ButtonColumn.HeaderText = ColTitle1
        ButtonColumn.DataTextField = "C1"
        ' The C1_Click command name sends clicks on this column to the first branch of
        ' DataGrid1_Click.
        ButtonColumn.CommandName = "C1_Click"
        ButtonColumn.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(ButtonColumn)
        BoundColumn1 = New System.Web.UI.WebControls.BoundColumn
        BoundColumn1.HeaderText = ColTitle2
        BoundColumn1.DataField = "C2"
        DataGrid1.Columns.Add(BoundColumn1)
        BoundColumn3 = New System.Web.UI.WebControls.BoundColumn
        BoundColumn3.HeaderText = ColTitle3
        BoundColumn3.DataField = "C3"
        DataGrid1.Columns.Add(BoundColumn3)
        BoundColumn1 = New System.Web.UI.WebControls.BoundColumn
        BoundColumn1.HeaderText = ColTitle7
        BoundColumn1.DataField = "C7"
        DataGrid1.Columns.Add(BoundColumn1)
        DataGrid1.DataSource = DatagridIncidents.Tables(0)
        DataGrid1.DataBind()
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' When the stored search criteria begin with "1=2", the no-results message is left
            ' blank.
            If Left(CStr(Session("gbl_SearchCriteriaString")), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = "Group " & Session("AlternateManagementReportGroupID") & " has no Open Incidents."
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
            PageLabel1.Text = "Viewing Page " & CStr(DataGrid1.CurrentPageIndex + 1) & " of " & CStr(DataGrid1.PageCount)
            DataGrid1.Visible = True
            ' Assumes 20 rows per page. For example, page index 2 gives FirstPos 3 × 20 − 19 = 41.
            ' With 7 rows on that page, LastPos is 47 and the label reads "Displaying 41-47 of N".
            FirstPos = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            LastPos = FirstPos + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = "Displaying " & CStr(FirstPos) & "-" & CStr(LastPos) & " of " & Num_Found_Datagrid1 & " Open Incidents for " & Session("AlternateManagementReportGroupID")
            NumFoundLabel.ForeColor = Color.White
        End If
        DatagridIncidents.Dispose()
        bizObject = Nothing
ErrHandler:

    End Sub

    ''' <summary>
    ''' Page_Load has already bound the grid with the old mode before this handler runs. Only "Show
    ''' All Open Incidents" rebinds here. The group and agent modes take effect when a dropdown
    ''' change or a later postback rebinds the grid.
    ''' </summary>
    Private Sub IncidentRadioButton_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentRadioButton.SelectedIndexChanged
        If IncidentRadioButton.SelectedItem.Text = "Show All Open Incidents" Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "Incidents")
            BindData()
        End If
        If IncidentRadioButton.SelectedItem.Text = "Show Open Incidents for Group" Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "IncidentsForGroup")
        End If
        If IncidentRadioButton.SelectedItem.Text = "Show Open Incidents for Agent" Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "IncidentsForAgent")
        End If
    End Sub

    Private Sub Tasks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("TaskSearch.aspx")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("PurchaseOrderSearch.aspx")
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("TopologySearch.aspx")
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ContractSearch.aspx")
    End Sub

    Private Sub Surveys_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("SurveySearch.aspx")
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("TimeSearch.aspx")
    End Sub

    ''' <summary>
    ''' Checks Read permission on the Contact module before opening the contact console.
    ''' </summary>
    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Contact Management module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Response.Redirect("ContactManagementConsole.aspx")
    End Sub

    ''' <summary>
    ''' Checks Read permission on the Asset module before opening the asset console.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Asset Management module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Response.Redirect("AssetConsole.aspx")
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        Response.Redirect("AlternateManagementConsole.aspx")
    End Sub

    ''' <summary>
    ''' Checks Read permission on the Reporting module before opening report selection.
    ''' </summary>
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Reporting") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Reporting module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Response.Redirect("ReportSelection.aspx")
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub Configuration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Agents.aspx")
    End Sub

    ''' <summary>
    ''' Clears the cached incident fields in the session so the next incident opens without values
    ''' from the last one. Resume Next keeps one failing removal from stopping the others.
    ''' </summary>
    Sub ClearDirtyData()
        On Error Resume Next
        Session.Remove("IncidentSummary")
        Session.Remove("IncidentContactID")
        Session.Remove("IncidentFirstName")
        Session.Remove("IncidentLastName")
        Session.Remove("IncidentPhone")
        Session.Remove("IncidentEMail")
        Session.Remove("IncidentCompany")
        Session.Remove("IncidentAddress")
        Session.Remove("IncidentCity")
        Session.Remove("IncidentState")
        Session.Remove("IncidentZip")
        Session.Remove("IncidentSummary")
        Session.Remove("IncidentPriority")
        Session.Remove("IncidentStatus")
        Session.Remove("IncidentStartdate")
        Session.Remove("IncidentSLA")
        Session.Remove("IncidentProduct")
        Session.Remove("IncidentVersion")
        Session.Remove("IncidentPlatform")
        Session.Remove("IncidentDatabase")
        Session.Remove("IncidentAssignedToGroup")
        Session.Remove("IncidentAssignedTo")
        Session.Remove("IncidentResolutiondate")
        Session.Remove("IncidentCauseType")
        Session.Remove("IncidentResolution")
        Session.Remove("IncidentDepartment")
        Session.Remove("IncidentOffice")
        Session.Remove("IncidentTraderID")
        Session.Remove("IncidentCostCode")
        Session.Remove("IncidentAlias")
        Session.Remove("IncidentWorklogEntry")
        Session.Remove("IncidentWorklogDuration")
        Session.Remove("IncidentWorklogDate")
    End Sub

    Private Sub Asset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Asset.aspx")
    End Sub

    Private Sub TimeTracking_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeTracking.Click
        Response.Redirect("TimeSearch.aspx")
    End Sub

    Private Sub Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("AlternateManagementConsole.aspx")
    End Sub

    ''' <summary>
    ''' Changing either dropdown rebinds DataGrid1. The grid changes only if the current mode
    ''' filters on that dropdown.
    ''' </summary>
    Private Sub AssignedToGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignedToGroup.SelectedIndexChanged
        BindData()
    End Sub

    Private Sub AssignedTo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignedTo.SelectedIndexChanged
        BindData()
    End Sub

    Private Sub Monitoring_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Monitoring.Click
        Response.Redirect("Monitor.aspx")
    End Sub


    ''' <summary>
    ''' The highlighted row index refers to the old page, so it is dropped. The new page is saved
    ''' under AgentLoginIDDatagrid for later loads.
    ''' </summary>
    Private Sub datagrid3_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid3.PageIndexChanged
        Datagrid3.CurrentPageIndex = e.NewPageIndex
        Session.Remove("HighlightedAgentLoginID")
        Session.Remove("AgentIDLoginIDDatagrid")
        Session.Add("AgentLoginIDDatagrid", Datagrid3.CurrentPageIndex)
        BindData3()
    End Sub

    ''' <summary>
    ''' Saves the picked analyst, the grid page and the report group, as DataGrid1_Click does, but
    ''' opens AgentLogins.aspx instead of returning here.
    ''' </summary>
    Sub datagrid3_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If e.CommandName = "AgentID_Click" Then
            Dim AgentLoginIDString As String
            AgentLoginIDString = Datagrid3.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedAgentLoginID")
            Session.Add("HighlightedAgentLoginID", e.Item.ItemIndex)
            Session.Remove("SelectedAgentID")
            Session.Add("SelectedAgentID", AgentLoginIDString)
            Session.Remove("AgentIDLoginIDDatagrid")
            Session.Add("AgentLoginIDDatagrid", Datagrid3.CurrentPageIndex)
            Session.Remove("ChangingAvailabilityGroup")
            Session.Add("ChangingAvailabilityGroup", Session("AlternateManagementReportGroupID"))
            Response.Redirect("AgentLogins.aspx")

        End If
    End Sub

    ''' <summary>
    ''' Lists every agent with the agent ID as a link and AgentStatus as availability. Errors leave
    ''' the grid as it was last bound.
    ''' </summary>
    Sub BindData3()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx")
        Dim BoundColumn3 As System.Web.UI.WebControls.BoundColumn
        Dim ButtonColumn As System.Web.UI.WebControls.ButtonColumn
        Dim DatagridIncidents As New DataSet
        Dim Num_Found_datagrid3 As Object
        Dim FirstPos As Integer
        Dim LastPos As Integer
        Dim bizObject 'As Object
        bizObject = CreateObject("BizClass.NET")
        DatagridIncidents = bizObject.EAGet(" Agents", _
                                     "AgentID, Status, AgentStatus,  AssignedIncidents", _
                                     "1=1", 99999, "AgentID Asc", _
                                     Session("LoginType"), _
                                     Session("LoginID"), _
                                     Session.SessionID)
        'datagrid3 specific
        Num_Found_datagrid3 = DatagridIncidents.Tables(0).Rows.Count
        Datagrid3.Columns.Clear()
        'This is the datagrid columns that will always get used.
        ButtonColumn = New System.Web.UI.WebControls.ButtonColumn
        ButtonColumn.HeaderText = "Analyst"
        ButtonColumn.DataTextField = "AgentID"
        ' Clicks on this column raise the AgentID_Click command handled in DataGrid1_Click and
        ' datagrid3_Click.
        ButtonColumn.CommandName = "AgentID_Click"
        ButtonColumn.ItemStyle.ForeColor = Color.Blue
        Datagrid3.Columns.Add(ButtonColumn)
        BoundColumn3 = New System.Web.UI.WebControls.BoundColumn
        BoundColumn3.HeaderText = "Availability"
        BoundColumn3.DataField = "AgentStatus"
        Datagrid3.Columns.Add(BoundColumn3)

        Datagrid3.DataSource = DatagridIncidents.Tables(0)
        Datagrid3.DataBind()
        If Datagrid3.Items.Count = 0 Then
            Datagrid3.Visible = False
        Else
            Datagrid3.Visible = True
            FirstPos = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            LastPos = FirstPos + DataGrid1.Items.Count - 1
        End If
        DatagridIncidents.Dispose()
        bizObject = Nothing
        ' Reapplies the saved page index after binding, so the page chosen through datagrid3_Paged
        ' or a row click is kept.
        If Not IsNothing(Session("AgentLoginIDDatagrid")) Then Datagrid3.CurrentPageIndex = Session("AgentLoginIDDatagrid")
ErrHandler:

    End Sub

    Private Sub AnalystLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnalystLookup.Click
        Response.Redirect("AgentLookup.aspx")
    End Sub

    Private Sub datagrid2_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Datagrid2.PageIndexChanged
        Datagrid2.CurrentPageIndex = e.NewPageIndex
        BindData2()
    End Sub

    ''' <summary>
    ''' Saves the selection and passes the agent ID to AgentLogins.aspx in the query string.
    ''' </summary>
    Sub datagrid2_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If e.CommandName = "AgentID_Click" Then
            Dim AgentLoginIDString As String
            AgentLoginIDString = Datagrid2.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedAgentLoginID")
            Session.Add("HighlightedAgentLoginID", e.Item.ItemIndex)
            Session.Remove("SelectedAgentID")
            Session.Add("SelectedAgentID", AgentLoginIDString)
            Response.Redirect("AgentLogins.aspx?AgentID=" & AgentLoginIDString)
        End If
    End Sub

    ''' <summary>
    ''' Lists the report group's open incidents that have no worklog entry dated later than the
    ''' start of today, newest first. The labels report how many there are.
    ''' </summary>
    Sub BindData2()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx")
        Dim BoundColumn1 As System.Web.UI.WebControls.BoundColumn
        Dim BoundColumn3 As System.Web.UI.WebControls.BoundColumn
        Dim ButtonColumn As System.Web.UI.WebControls.ButtonColumn
        Dim DatagridIncidents As New DataSet
        Dim Num_Found_datagrid3 As Object
        Dim SQL As String
        Dim bizObject 'As Object

        bizObject = CreateObject("BizClass.NET")
        Dim dtNow As Date = Now()
        ' The subquery removes any incident that has a worklog dated after midnight today, written
        ' as an unpadded year-month-day text, so only untouched incidents remain.
        SQL = "IncidentID > 0 And AssignedToGroup = '" & Replace(Session("AlternateManagementReportGroupID"), "'", "''") & "' and (Status <> 'Closed' and Status <> 'Resolved') and Not IncidentID in (Select IncidentID from Incidentworklog where WorklogDate > '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & "')"
        DatagridIncidents = bizObject.EAGet("Incident", "IncidentID, Priority, AssignedTo, FirstName + ' ' + LastName as ContactName", SQL, 99999, "IncidentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Num_Found_datagrid3 = DatagridIncidents.Tables(0).Rows.Count
        Datagrid2.Columns.Clear()
        ButtonColumn = New System.Web.UI.WebControls.ButtonColumn
        ButtonColumn.HeaderText = "Incident"
        ButtonColumn.DataTextField = "IncidentID"
        ButtonColumn.CommandName = "ChangeID_Click"
        ButtonColumn.ItemStyle.ForeColor = Color.Blue
        Datagrid2.Columns.Add(ButtonColumn)
        'datagrid2 specific - to avoid column name conflict
        'and provide a nice heading for the column
        BoundColumn1 = New System.Web.UI.WebControls.BoundColumn
        BoundColumn1.HeaderText = "Contact"
        ' ContactName is the first and last name joined in SQL. Aliasing it keeps this column
        ' distinct from the table's own name fields.
        BoundColumn1.DataField = "ContactName"
        Datagrid2.Columns.Add(BoundColumn1)
        BoundColumn3 = New System.Web.UI.WebControls.BoundColumn
        BoundColumn3.HeaderText = "Priority"
        BoundColumn3.DataField = "Priority"
        Datagrid2.Columns.Add(BoundColumn3)
        BoundColumn1 = New System.Web.UI.WebControls.BoundColumn
        BoundColumn1.HeaderText = "Assigned To"
        BoundColumn1.DataField = "AssignedTo"
        Datagrid2.Columns.Add(BoundColumn1)
        Datagrid2.DataSource = DatagridIncidents.Tables(0)
        Datagrid2.DataBind()
        If Datagrid2.Items.Count = 0 Then
            Datagrid2.Visible = False
            NumFoundLabel2.Text = "All Open Incidents have been updated today by Group " & Session("AlternateManagementReportGroupID")
        Else
            ' One row gives the singular "Open Incident". Any other count gives "Open Incidents".
            If Num_Found_datagrid3 = 1 Then
                NumFoundLabel2.Text = Num_Found_datagrid3 & " Open Incident NOT updated today by " & Session("AlternateManagementReportGroupID")
            Else
                NumFoundLabel2.Text = Num_Found_datagrid3 & " Open Incidents NOT updated today by " & Session("AlternateManagementReportGroupID")
            End If
            Datagrid2.Visible = True
        End If
        DatagridIncidents.Dispose()
        bizObject = Nothing
ErrHandler:

    End Sub

    ''' <summary>
    ''' Toggles the selected analyst's AgentStatus. "Available" becomes "Absent", and any other
    ''' stored text, empty included, becomes "Available". The selection is then cleared and the
    ''' button disabled, and Datagrid3 is rebound so the new status shows in this response.
    ''' </summary>
    Private Sub ChangAvailability_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangAvailability.Click
        Dim SQLResult As Object
        Dim bizObject As Object
        bizObject = CreateObject("EasyAccess.biz")
        If Session("AgentAvailability") = "Available" Then
            SQLResult = bizObject.EASQL("Update Agents set AgentStatus = 'Absent' Where AgentID = '" & Replace(Session("SelectedAgentID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            SQLResult = bizObject.EASQL("Update Agents set AgentStatus = 'Available' Where AgentID = '" & Replace(Session("SelectedAgentID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        SQLResult = Nothing
        bizObject = Nothing
        Session.Remove("SelectedAgentID")
        Session.Remove("HighlightedAgentLoginID")
        ChangAvailability.Enabled = False
        BindData3()
    End Sub

    Private Sub LinkButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton4.Click
        Response.Redirect("Agents.aspx")
    End Sub

    Private Sub QuickTicket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickTicket.Click
        Response.Redirect("QuickTicket.aspx")
    End Sub

    Private Sub LinkButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton5.Click
        Response.Redirect("LargeMonitor.aspx")
    End Sub

    Private Sub ManagementConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManagementConsole.Click
        Response.Redirect("Console.aspx")
    End Sub

    Private Sub AlternateConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlternateConsole.Click
        Response.Redirect("ManagementConsole.aspx")
    End Sub

    Private Sub Linkbutton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton6.Click
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' For LDAP logins the agent ID is replaced with the login type text itself, so every LDAP
    ''' agent, or every LDAP contact, is checked under one shared name. Callers double the quotes
    ''' beforehand. When tracing is off, a failed call returns False.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHandler
        End If

        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"
        Dim EAObj As Object
        EAObj = CreateObject("EasyAccess.biz")
        CheckPermissions = EAObj.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EAObj = Nothing
        Exit Function
ErrHandler: '   User pressed Cancel button
    End Function

    Private Sub Linkbutton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton7.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Whiteboard") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Whiteboard module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Response.Redirect("Whiteboard.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' True when a GroupMembers row with GroupID 2 exists for the current LoginID. The result is
    ''' also stored in Session("IsManagement"). Errors are trapped whatever the tracing setting, and
    ''' then return whichever value was assigned before the failure, which is False if none was.
    ''' </summary>
    Function IsManagement() As Boolean
        On Error GoTo ErrHandler
        Dim Rst As ADODB.Recordset
        Dim AgentID As String
        Dim bizObject As Object
        AgentID = Session("LoginID") 'This allows for passing in the contact/analyst ID manually, if needed
        bizObject = CreateObject("EasyAccess.biz")
        Rst = bizObject.EAGet("GroupMembers", "AgentID", "GroupID = 2 and AgentID = '" & Replace(AgentID, "'", "''") & "'", 2, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not Rst.EOF Then
            IsManagement = True
        Else
            IsManagement = False
        End If
        Session.Remove("IsManagement")
        Session.Add("IsManagement", IsManagement)
        Rst.Close()
        Rst.ActiveConnection = Nothing
        bizObject = Nothing
ErrHandler:
    End Function

End Class
