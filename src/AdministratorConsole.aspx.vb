' Serves an administrator console page and, on each load, screens the visitor before showing
' anything. Contact logins, expired sessions and users without Read permission on the
' Administration module are turned away. A pending one-shot GoToPage redirect is honoured next.
' The page then writes a scrolling whiteboard banner, confirms the agent is still logged in, and
' records navigation state in the session. The click handlers mostly redirect to other pages, some
' first setting a session flag that the target page reads. Every data call creates a fresh
' EasyAccess.biz COM object and passes the session's LoginType, LoginID and SessionID with it.
Option Strict Off
Option Explicit On

Imports System.Web.UI.WebControls

Public Class AdministratorConsole
    Inherits System.Web.UI.Page

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Set by Page_Load from Request's combined lookup of the item named ASP.NET_SessionID, which
    ''' searches the query string, form, cookies and server variables in turn.
    ''' </summary>
    Dim CurrentSession As String

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Runs the checks in a fixed order: login type, session, permission, GoToPage, whiteboard,
    ''' live login status, then session bookkeeping. Each failed check either redirects, which ends
    ''' the response, or exits before the banner is written.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Dim EasyAccess As Object
        Dim MessageRec As ADODB.Recordset
        Dim WhiteBoardMessage As String
        ' Only when the session's Tracing value is "False" do errors jump to NoTrace; with any
        ' other value a runtime error propagates as an unhandled exception.
        If Session("Tracing") = "False" Then
            On Error GoTo NoTrace
        End If

        ' Contact users are sent to the page stored in ConsolePage, the same destination
        ' MainConsole_Click uses. Or evaluates both comparisons, which is harmless here.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then Response.Redirect(Session("ConsolePage"))
        ' A missing LoggedIn entry means the session expired or never logged in, and the query
        ' flag lets Login.aspx tell which case applies.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        CurrentSession = Request("ASP.NET_SessionID")
        Me.ErrorMessage.Text = ""

        '-------------------------------------------------------------------
        '       Check View Permission
        '-------------------------------------------------------------------

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Administration") = False Then
            ' The denial is sent as client-side VBScript inside the ErrorMessage control, titled
            ' with the session's MsgBoxTitle. Exit Sub then skips the banner, the login check and
            ' all session bookkeeping, so a denied user gets no whiteboard.
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Administration Management module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' GoToPage is a one-shot instruction: it is removed before redirecting so the next load of
        ' this page does not redirect again. Removing a key that is absent, as in the Else branch,
        ' does nothing.
        If Not IsNothing(Session("GoToPage")) Then
            Dim GoToPage As String
            GoToPage = CType(Session("GoToPage"), String)
            Session.Remove("GoToPage")
            Response.Redirect(GoToPage)
        Else
            Session.Remove("GoToPage")
        End If

        '---------------------------------------------------
        'Start WhiteBoard code
        '---------------------------------------------------

        EasyAccess = CreateObject("EasyAccess.biz")
        ' Fetches whiteboard rows meant for everyone ("Broadcast Message") or addressed to this
        ' user by LoginID, newest PostingDate first. Apostrophes in LoginID are doubled so the
        ' value stays inside its SQL string literal.
        MessageRec = EasyAccess.EAGet("WhiteBoard", "*", "Status = 'Broadcast Message' or Status = '" & Replace(Session("LoginID"), "'", "''") & "'", 999, "PostingDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' With no rows, the message becomes a single space so the marquee still renders, and the
        ' loop below does not run.
        If MessageRec.EOF = False Then
            MessageRec.MoveFirst()
        Else
            WhiteBoardMessage = " "
        End If
        ' Joins the messages with a run of dots as the separator. For rows "Server down" then
        ' "Patch tonight", the result is "Server down...............Patch tonight".
        Do While MessageRec.EOF = False
            ' WhiteBoardMessage starts as Nothing, and Len of Nothing is 0, so the first message
            ' gets no leading separator.
            If Len(WhiteBoardMessage) < 1 Then
                ' Concatenating with "" turns a DBNull message into an empty string. If the first
                ' message is null, Len stays 0 and the next message is also added without a
                ' separator.
                WhiteBoardMessage = "" & MessageRec.Fields("Message").Value
            Else
                WhiteBoardMessage = WhiteBoardMessage & "..............." & MessageRec.Fields("Message").Value
            End If
            MessageRec.MoveNext()
        Loop
        ' The recordset is closed and the COM reference dropped before building the markup. The
        ' same pattern follows every EasyAccess call in this page.
        MessageRec.Close()
        EasyAccess = Nothing
        Dim MarqueeStyleSheet As String
        ' The banner is absolutely positioned and pauses on mouse-over by setting scrollAmount to
        ' 0, then resumes at 4 on mouse-out. HtmlEncode makes any markup inside a message show as
        ' text instead of being interpreted.
        MarqueeStyleSheet = "<html><MARQUEE onMouseover=""this.scrollAmount=0"" onMouseout=""this.scrollAmount=4"" style=""FONT-SIZE: 8pt; Z-INDEX: 165; TOP: 367px; " & _
                                " LEFT: 40px; WIDTH: 720px; COLOR: darkblue; FONT-FAMILY: Microsoft Sans Serif; POSITION: absolute; HEIGHT: 10px;"" scrollAmount=""1"" scrollDelay=""150"" direction=""left"" behavior=""scroll"" loop=""1"" height=""10""><b>" & Server.HtmlEncode(WhiteBoardMessage) & "</b></MARQUEE></html>"
        ' Response.Write sends this ahead of the page's normal rendered output, so the banner
        ' precedes the form markup in the response.
        Response.Write(MarqueeStyleSheet)

        '---------------------------------------------------
        '   Check that user is still logged in
        '---------------------------------------------------

        If StillLoggedIn() = False Then
            ' When tracing is off, an error inside StillLoggedIn leaves its result at the default
            ' False, so a failed lookup also sends the user to Login.aspx.
            Response.Redirect("Login.aspx")
        End If

        ' LastPage is recorded only on the first, non-postback request that carries a referrer.
        ' Postbacks would otherwise overwrite it with this page's own URL.
        If IsPostBack = False And Not IsNothing(Request.UrlReferrer) Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        ' Remove followed by Add leaves InitialLoad holding exactly "False" for later pages to
        ' read.
        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        Label1.Text = ".Biz Administrator Console for " & Session("LoginID")

        Dim Link As New System.Web.UI.WebControls.LinkButton
        Link.Text = "Start New Incident"

        ' The console search scope is reset to "Incidents" only on first load, so a postback keeps
        ' whatever another page set.
        If IsPostBack = False Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "Incidents")
        End If

        ' GoToPage was already removed in the earlier check. This branch redirects only if the key
        ' was set again during this request.
        If Not IsNothing(Session("GoToPage")) Then
            Dim GoToPage As String
            GoToPage = CType(Session("GoToPage"), String)
            Session.Remove("GoToPage")
            Response.Redirect(GoToPage)
        Else
            Session.Remove("GoToPage")
        End If
' Normal execution also falls through to this label with Err.Number equal to 0, so the block below
' acts only after a trapped error.
NoTrace:
        ' Response.Redirect raises ThreadAbortException, and under On Error that lands here.
        ' Excluding it stops a normal redirect from being treated as a failure and triggering a
        ' second redirect. After a real error, the session and login are re-checked so the user
        ' lands on Login.aspx instead of a half-built page.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            If IsNothing(Session("LoggedIn")) Then Response.Redirect("Login.aspx?SessionTimeout=True")
            If StillLoggedIn() = False Then Response.Redirect("Login.aspx")
        End If
    End Sub


    ''' <summary>
    ''' Has no Handles clause, so it runs only if wired elsewhere, such as an OnClick attribute in
    ''' the page markup. Non-administrators get a client-side message box and stay on this page.
    ''' </summary>
    Private Sub Administrator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If IsAdmin() = False Then
            Response.Write("<script language=""vbscript"">MsgBox(""You must be an Administrator to view this page."")</script>")
        Else
            Response.Redirect("AgentLogins.aspx")
        End If
    End Sub

    ''' <summary>
    ''' This and the other handlers below without a Handles clause run only when connected in the
    ''' markup. Each one only redirects.
    ''' </summary>
    Private Sub HelpDesk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("IncidentConsole.aspx")
    End Sub

    ''' <summary>
    ''' Returns the COM object's CheckAdminPermission result for the current LoginID. With tracing
    ''' off, any error leaves the result at False, so a failed check denies access.
    ''' </summary>
    Function IsAdmin() As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo NoTrace
        End If
        Dim AgentID As String
        AgentID = Session("LoginID")

        Dim EasyAccess As Object
        EasyAccess = CreateObject("EasyAccess.biz")
        IsAdmin = EasyAccess.CheckAdminPermission(AgentID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EasyAccess = Nothing
NoTrace:
    End Function

    ''' <summary>
    ''' Redirects to a compiled help file, which the browser downloads or opens instead of
    ''' navigating to a page.
    ''' </summary>
    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("EasyAccessBizHelp.chm")
    End Sub

    ''' <summary>
    ''' Abandon takes effect when the request ends, so the redirect to Login.aspx starts a fresh
    ''' session. With tracing off, the ThreadAbortException from the redirect is trapped at NoTrace.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo NoTrace
        End If
        Session.Abandon()
        Response.Redirect("Login.aspx")
NoTrace:
    End Sub

    ''' <summary>
    ''' Looks up the login's Status first in Agents and then in LDAPLogin. The user counts as logged
    ''' in unless the status is "Logged Out". For example, an Agents row with "Available" returns
    ''' True, a null Agents status returns False, and no row in either table returns False.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo NoTrace
        End If
        Dim AgentID As String
        ' The doubled apostrophes keep the ID inside the quoted SQL literal used by both queries
        ' below.
        AgentID = Replace(Session("LoginID"), "'", "''")
        Dim EasyAccess As Object
        Dim AgentRec As ADODB.Recordset
        EasyAccess = CreateObject("EasyAccess.biz")
        AgentRec = EasyAccess.EAGet("Agents", "Status", "AgentID ='" & AgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If AgentRec.EOF = True Then

            'Possibly an Agent logging in using an LDAP id.
            StillLoggedIn = False
            ' The first recordset is closed and a new COM object created before the second query
            ' reuses the same variables.
            AgentRec.Close()
            EasyAccess = Nothing
            EasyAccess = CreateObject("EasyAccess.biz")
            AgentRec = EasyAccess.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & AgentID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If AgentRec.EOF = True Then
                StillLoggedIn = False
            Else
                ' This branch compares the status with "Logged Out". Unlike the agent branch
                ' below, a null status here is not treated as logged out.
                If Not IsDBNull(AgentRec.Fields("Status").Value) AndAlso AgentRec.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            ' MoveFirst positions on the single requested row before reading Status.
            AgentRec.MoveFirst()
            If IsDBNull(AgentRec.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If AgentRec.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        ' Closes whichever recordset the variable holds at this point, from the Agents query or
        ' the LDAPLogin query. With tracing off, an error before this line skips the close and
        ' leaves the function at False.
        AgentRec.Close()
        EasyAccess = Nothing
NoTrace:
    End Function

    ''' <summary>
    ''' The Assets and Contacts handlers below send the user to those modules' own consoles.
    ''' </summary>
    Private Sub Assets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("AssetConsole.aspx")
    End Sub

    Private Sub Contacts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Contact.aspx")
    End Sub

    ''' <summary>
    ''' Goes to the same page as AgentLogins_Click and Button12_Click.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("AgentLogins.aspx")
    End Sub

    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeConsole.aspx")
    End Sub

    ''' <summary>
    ''' Goes to Agents.aspx, the same target as Agents_Click and Configuration_Click.
    ''' </summary>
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

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub Whiteboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Whiteboard.Click
        Response.Redirect("Whiteboard.aspx")
    End Sub

    ''' <summary>
    ''' Sets OpenIncidentRedirect for Search.aspx to read. This handler and LinkButton1_Click share
    ''' the search page and differ only in the flag they set.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Sets Priority1Redirect to "True" so Search.aspx can distinguish this entry from
    ''' LinkButton2_Click's.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Sets StartNewIncident before opening Incident.aspx, exactly as Button13_Click does.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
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
        Response.Redirect("SearchSurvey.aspx")
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("TimeSearch.aspx")
    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("KnowledgebaseSearch.aspx")
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ContactManagementConsole.aspx")
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Change.aspx")
    End Sub

    Private Sub LinkButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Notepad.aspx")
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ReportSelection.aspx")
    End Sub

    ''' <summary>
    ''' Repeats StartNewIncident_Click: same flag, same target.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Monitor.aspx")
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Site.aspx")
    End Sub

    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("BusinessUnit.aspx")
    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Organization.aspx")
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Department.aspx")
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("FAQ.aspx")
    End Sub

    Private Sub ProblemButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ProblemSearch.aspx")
    End Sub

    Private Sub KnownError_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("KnownErrorSearch.aspx")
    End Sub

    Private Sub ProjectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ProjectConsole.aspx")
    End Sub

    Private Sub PreDefinedTasks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("PreDefinedTasks.aspx")
    End Sub

    ''' <summary>
    ''' Same target as Linkbutton6_Click despite the name, because the path is
    ''' PreDefinedApprovals.aspx.
    ''' </summary>
    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("PreDefinedApprovals.aspx")
    End Sub

    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("PreDefinedRiskLevel.aspx")
    End Sub

    ''' <summary>
    ''' From here on, most handlers have a Handles clause and so are wired to their controls by name
    ''' in this class.
    ''' </summary>
    Private Sub ReportConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportConfiguration.Click
        Response.Redirect("ReportConfiguration.aspx")
    End Sub

    Private Sub Reminders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Reminder.aspx")
    End Sub

    Private Sub Notepad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Notepad.Click
        Response.Redirect("Notepad.aspx")
    End Sub

    Private Sub Monitoring_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Monitoring.Click
        Response.Redirect("Monitor.aspx")
    End Sub

    Private Sub Agents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Agents.Click
        Response.Redirect("Agents.aspx")
    End Sub

    Private Sub Groups_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Groups.Click
        Response.Redirect("Groups.aspx")
    End Sub

    Private Sub GroupAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupAssignments.Click
        Response.Redirect("GroupAssignments.aspx")
    End Sub

    Private Sub AgentAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgentAssignments.Click
        Response.Redirect("AgentAssignments.aspx")
    End Sub

    Private Sub Notifications_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Notifications.Click
        Response.Redirect("Notifications.aspx")
    End Sub

    Private Sub Auditing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Auditing.Click
        Response.Redirect("Auditing.aspx")
    End Sub

    Private Sub Categorizations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Categorizations.Click
        Response.Redirect("Categorization.aspx")
    End Sub

    Private Sub LDAPSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LDAPSettings.Click
        Response.Redirect("LDAPSettings.aspx")
    End Sub

    Private Sub Escalations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Escalations.Click
        Response.Redirect("Escalations.aspx")
    End Sub

    Private Sub AgentLogins_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgentLogins.Click
        Response.Redirect("AgentLogins.aspx")
    End Sub

    Private Sub EasyAccessSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EasyAccessSettings.Click
        Response.Redirect("Settings.aspx")
    End Sub

    Private Sub ReportAdministration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportAdministration.Click
        Response.Redirect("ReportAdministration.aspx")
    End Sub

    Private Sub EMailSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EMailSettings.Click
        Response.Redirect("EMail.aspx")
    End Sub

    Private Sub RecordLocking_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecordLocking.Click
        Response.Redirect("RecordLocking.aspx")
    End Sub

    Private Sub SystemMessages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SystemMessages.Click
        Response.Redirect("SystemMessages.aspx")
    End Sub

    ''' <summary>
    ''' Sends the user to Agents.aspx rather than a separate configuration page.
    ''' </summary>
    Private Sub Configuration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Configuration.Click
        Response.Redirect("Agents.aspx")
    End Sub

    ''' <summary>
    ''' Duplicates AgentLogins_Click's destination.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        Response.Redirect("AgentLogins.aspx")
    End Sub

    Private Sub AssociationTypes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssociationTypes.Click
        Response.Redirect("AssociationTypes.aspx")
    End Sub

    Private Sub Status_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Status.aspx")
    End Sub

    Private Sub Button23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ResourceSearch.aspx")
    End Sub

    Private Sub ComingSoon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComingSoon.Click
        Response.Redirect("ComingSoon.aspx")
    End Sub

    Private Sub Licensing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Licensing.Click
        Response.Redirect("Licensing.aspx")
    End Sub

    Private Sub StatusTransitions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusTransitions.Click
        Response.Redirect("StatusTransitions.aspx")
    End Sub

    ''' <summary>
    ''' Returns to whichever console page the session recorded in ConsolePage.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub PreDefinedTimeCodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreDefinedTimeCodes.Click
        Response.Redirect("PreDefinedTimeCodes.aspx")
    End Sub

    Private Sub Linkbutton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton4.Click
        Response.Redirect("PreDefinedTasks.aspx")
    End Sub

    Private Sub Linkbutton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton5.Click
        Response.Redirect("PreDefinedApprovals.aspx")
    End Sub

    Private Sub Linkbutton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton6.Click
        Response.Redirect("PreDefinedRiskLevel.aspx")
    End Sub

    ''' <summary>
    ''' LDAP logins are checked under the shared identity "LDAP-Agent" or "LDAP-Contact" instead of
    ''' their own ID, which discards the escaped ID passed in. The real LoginID still goes to the
    ''' COM call as a separate argument. With tracing off, an error leaves the result False, and
    ''' Page_Load then shows the no-permission message.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo NoTrace
        End If

        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        Dim EasyAccess As Object

        EasyAccess = CreateObject("EasyAccess.biz")
        CheckPermissions = EasyAccess.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EasyAccess = Nothing

NoTrace:
    End Function

    Private Sub DefaultValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DefaultValues.Click
        Response.Redirect("DefaultValues.aspx")
    End Sub

    ''' <summary>
    ''' Opens ServiceRequestConsole.aspx, the same target as ServiceRequest_Click.
    ''' </summary>
    Private Sub ContactConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContactConsole.Click
        Response.Redirect("ServiceRequestConsole.aspx")
    End Sub

    Private Sub AgentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgentConsole.Click
        Response.Redirect("AgentConsole.aspx")
    End Sub

    Private Sub ManagementConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManagementConsole.Click
        Response.Redirect("ManagementConsole.aspx")
    End Sub

    Private Sub AlternateConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlternateConsole.Click
        Response.Redirect("AlternateManagementConsole.aspx")
    End Sub

    Private Sub ServiceRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServiceRequest.Click
        Response.Redirect("ServiceRequestConsole.aspx")
    End Sub

    Private Sub PreDefinedServiceRequests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreDefinedServiceRequests.Click
        Response.Redirect("PreDefinedServiceRequest.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Private Sub PreDefinedAttributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreDefinedAttributes.Click
        Response.Redirect("PreDefinedAttribute.aspx")
    End Sub

    ''' <summary>
    ''' Administers the EA modules page, the last of the configuration links.
    ''' </summary>
    Private Sub BizModules_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BizModules.Click
        Response.Redirect("EAModules.aspx")
    End Sub
End Class
