Option Explicit On
Imports ADODB
Imports System.Web.UI.WebControls

Partial Public Class AgentConsole
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' Builds the agent console on each request. Page_Init calls InitializeComponent, and then
    ''' Page_Load does the work. Contact logins are sent away first. A single sign-on request copies
    ''' its LDAPLogin row into session and redirects back here. A pending incident ID is forwarded
    ''' to the incident page. After the login checks, the page writes a scrolling broadcast banner,
    ''' stores first-request state, binds the activity grid and applies tooltips, translation and
    ''' the language choice. Session keys set here, such as ConsoleSearchCriteria and
    ''' IncidentSearchResultsTimestamp, are read later by the grid's sort and click handlers.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Errors jump to SkipTracingStatements only when Tracing is "False". Otherwise they
        ' propagate.
        If Session("Tracing") = "False" Then
            On Error GoTo SkipTracingStatements
        End If

        ErrorMessage.Text = ""
        ' Contact logins go to their stored console page before any agent work runs.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then Response.Redirect(CStr(Session("ConsolePage")))

        Dim WhiteBoardRecordset As ADODB.Recordset
        Dim WhiteBoardScroll As String
        Dim LoginRecordset As ADODB.Recordset
        Dim EasyAccessComponent As Object
        Dim Criteria As bizClass

        If Request.QueryString("SSOLoginID") = "True" Then
            LoginRecordset = New ADODB.Recordset
            EasyAccessComponent = CreateObject("EasyAccess.biz")
            ' The row is found by the current session ID, and its LoginType and LDAPLoginID become
            ' this session's login.
            LoginRecordset = EasyAccessComponent.EAGet("LDAPLogin", "LoginType, LDAPLoginID", "SessionID = '" & Session.SessionID & "'", 1, "SessionID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not LoginRecordset.EOF Then
                LoginRecordset.MoveFirst()
                Session.Add("LoginType", LoginRecordset.Fields("LoginType").Value)
                Session.Add("LoginID", LoginRecordset.Fields("LDAPLoginID").Value)
                Session.Add("JustLoggedIn", "True")
                Session.Add("LoggedIn", True)
                Session.Add("InitialLoad", "True")
                Criteria = New bizClass
                Criteria.GetSettings()
                Criteria.GetLastLoginTime()
                Criteria.GetLanguage(CStr(Session("LoginType")))
                Criteria = Nothing
                ' The console page is chosen as follows: admins get Console.aspx, management gets
                ' AlternateManagementConsole.aspx, contact types get ServiceRequestConsole.aspx,
                ' and everyone else gets AgentConsole.aspx.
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
            LoginRecordset.Close()
            EasyAccessComponent = Nothing
            ' For agents, LoginType is replaced with plain "Agent" before the redirect reloads
            ' this page without the SSO flag.
            If IsAgent() = True Then
                Session.Remove("LoginType")
                Session.Add("LoginType", "Agent")
            End If
            Response.Redirect("AgentConsole.aspx")
        End If

        ' CurrentSession keeps the session cookie value, which DataGrid1_Click compares with
        ' IncidentSubmitterSessionID.
        CurrentSession = Request("ASP.NET_SessionID")

        Dim IncidentID As Long
        ' A numeric, nonzero IncidentID is used only once. For example, 42 is removed from session
        ' and forwarded as Incident.aspx?IncidentID=42.
        If Not IsNothing(Session("IncidentID")) Then
            If IsNumeric(Session("IncidentID")) Then
                If Session("IncidentID") <> 0 Then
                    IncidentID = CLng(Session("IncidentID"))
                    Session.Remove("IncidentID")
                    Response.Redirect("Incident.aspx?IncidentID=" & IncidentID)
                End If
            End If
        End If

        ' A missing LoggedIn flag is treated as a session timeout.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        ' A stored nonzero LCID sets the session culture. A missing or zero value leaves the
        ' culture unchanged.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = CInt(Session("LCID"))
            End If
        End If

        'Broadcast message display
        Dim BroadcastMessages As String
        BroadcastMessages = ""
        Dim LastLoginString As String
        ' The parts are not zero-padded, so minute 5 appears as "5" rather than "05".
        LastLoginString = CStr(Year(CDate(Session("LastLoginTime")))) & "-" & CStr(Month(CDate(Session("LastLoginTime")))) & "-" & CStr(Day(CDate(Session("LastLoginTime")))) & " " & CStr(Hour(CDate(Session("LastLoginTime")))) & ":" & CStr(Minute(CDate(Session("LastLoginTime"))))

        EasyAccessComponent = CreateObject("EasyAccess.biz")
        ' The query returns broadcast messages plus messages addressed to this login and posted
        ' after the last login, newest first, up to 999 rows.
        WhiteBoardRecordset = EasyAccessComponent.EAGet("WhiteBoard", "*", "Status = 'Broadcast Message' Or (Status = '" & Replace(CStr(Session("LoginID")), "'", "''") & "' And PostingDate >'" & LastLoginString & "')", 999, "PostingDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not WhiteBoardRecordset.EOF Then
            WhiteBoardRecordset.MoveFirst()
        Else
            ' With no rows, a single space fills the banner and the loop below does not run.
            BroadcastMessages = " "
        End If
        While Not WhiteBoardRecordset.EOF
            ' The first message starts the text and later ones are joined with dots. Each message
            ' is HTML-encoded, and a Null message becomes empty through the "" & concatenation.
            If Len(BroadcastMessages) < 1 Then
                BroadcastMessages = Server.HtmlEncode(CStr("" & WhiteBoardRecordset.Fields("Message").Value))
            Else
                BroadcastMessages = BroadcastMessages & "..............." & Server.HtmlEncode(CStr("" & WhiteBoardRecordset.Fields("Message").Value))
            End If
            WhiteBoardRecordset.MoveNext()
        End While
        WhiteBoardRecordset.Close()
        EasyAccessComponent = Nothing
        WhiteBoardScroll = "<html><MARQUEE onMouseover=""this.scrollAmount=0"" onMouseout=""this.scrollAmount=4"" " & _
            "style=""FONT-SIZE: 8pt; Z-INDEX: 165; TOP: 519px;  " & _
            "LEFT: 40px; WIDTH: 710px; COLOR: darkblue; FONT-FAMILY: Microsoft Sans Serif; POSITION: absol" & _
            "ute; HEIGHT: 10px;"" scrollAmount=""1"" scrollDelay=""150"" direction=""left"" behavior=""scroll""" & _
            " loop=""1"" height=""10""><b>" & BroadcastMessages & "</b></MARQUEE></html>"
        Response.Write(WhiteBoardScroll)

        ' LDAP-Agent logins skip this check, and StillLoggedIn also returns True for them.
        If StillLoggedIn() = False And Session("LoginType") <> "LDAP-Agent" Then Response.Redirect("Login.aspx")

        ' The referrer is stored only on the first request, so postbacks do not replace it with
        ' this page.
        If Me.Page.IsPostBack = False And Not IsNothing(Request.UrlReferrer) Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If

        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        Label1.Text = Application.Item(Session("Language") & " Agent Console for") & " " & Session("LoginID")

        'Set the console search criteria to all activities when page loads for the first time
        If Me.Page.IsPostBack = False Then
            ' A first request resets the criteria to AllActivities, which selects the column
            ' layout used by SortResults and DataGrid1_Click.
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "AllActivities")
        End If

        'Default action to all incidents
        If CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Incident") = True Then
            ' The grid rebinds on every request, postbacks included, but only when the login has
            ' Incident Read permission.
            BindData()
        End If

        If Me.Page.IsPostBack = False Then
            ' This is set only on the first load. DataGrid1_Click compares it with
            ' IncidentDBTimestamp to detect stale results.
            Session.Remove("IncidentSearchResultsTimestamp")
            Session.Add("IncidentSearchResultsTimestamp", Now())
        End If

        If Me.Page.IsPostBack = False Then LoadToolTips()
        If Session("Language") <> "English" And Me.Page.IsPostBack = False Then Translate()
        If Session("Spanish") = True And Me.Page.IsPostBack = False Then Language.Items.Add("Español")

        ' The indexes follow the list order English, Français, Español, where Español is the item
        ' appended just above.
        If Me.Page.IsPostBack = False Then
            If Session("Language") = "English" Then
                Language.SelectedIndex = 0
            End If
            If Session("Language") = "Français" Then
                Language.SelectedIndex = 1
            End If
            If Session("Language") = "Español" Then
                Language.SelectedIndex = 2
                Language.Visible = False
            End If
        End If

SkipTracingStatements:
        ' The ThreadAbortException raised by Response.Redirect is excluded here. After any other
        ' trapped error, the login checks run again so a lost session still lands on the login
        ' page.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            If IsNothing(Session("LoggedIn")) Then Response.Redirect("Login.aspx?SessionTimeout=True")
            If StillLoggedIn() = False And Session("LoginType") <> "LDAP-Agent" Then Response.Redirect("Login.aspx")
        End If
    End Sub

End Class
