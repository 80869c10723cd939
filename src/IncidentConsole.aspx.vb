''' <summary>
''' Serves the incident console page for agents. Each load sends contact logins to their own console
''' page and writes a scrolling news strip built from whiteboard messages. It then checks login
''' state, follows any pending session redirects and translates the labels. StillLoggedIn and
''' CheckPermissions ask the business component about the current login, using the session values
''' LoginID, LoginType and SessionID. Most click handlers only redirect; several first set session
''' flags for the target page. When Session("Tracing") is "False", errors are trapped in each method
''' rather than surfacing.
''' </summary>
Public Class IncidentConsole : Inherits System.Web.UI.Page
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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dvtMarquee As String
        Dim str03 As String = ""
        Dim rs03 As New ADODB.Recordset
        Dim TempObject03, TempObject47 As Object
        Dim PostingDate As String
        Dim TempString As String
        Dim TempString2 As String
        Dim TempLong3 As Long

        'HELP(2301)
        If Session("Tracing") = "False" Then
            ' When Tracing is "False", any runtime error jumps to PageError at the end of the Sub,
            ' which shows the error and runs the session checks; the steps after the failing line
            ' do not run. Otherwise errors propagate normally.
            On Error GoTo PageError
        End If
        ' Contact logins never see this console; Response.Redirect ends the request here by
        ' raising a ThreadAbortException, which is why PageError ignores that exception type.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
        If Not IsNothing(Session("LCID")) Then
            ' An LCID of 0 is treated as "not set" and leaves the session culture unchanged.
            If Session("LCID") <> 0 Then
                Session.LCID() = Session("LCID")
            End If
        End If
        ErrorMessage.Text = ""

        ' Gives the group number a default of 0 the first time the console is loaded in a session.
        If IsNothing(Session("CurrentGroupNumber")) Then Session.Add("CurrentGroupNumber", 0)
        ' Built from LastLoginTime with no zero padding and no seconds, so month 3, day 7 at 9:05
        ' yields month part "3", day part "7" and time "9:5".
        PostingDate = Year(Session("LastLoginTime")) & "-" & Month(Session("LastLoginTime")) & "-" & Day(Session("LastLoginTime")) & " " & Hour(Session("LastLoginTime")) & ":" & Minute(Session("LastLoginTime"))
        TempObject47 = CreateObject("EasyAccess.biz")
        ' The filter takes every broadcast message, plus messages addressed to this login ID and
        ' posted after the last login, at most 999 rows, newest first. Doubling apostrophes keeps
        ' an ID such as O'Neil inside its quoted literal.
        rs03 = TempObject47.EAGet("WhiteBoard", "*", "Status = 'Broadcast Message' Or (Status = '" & Replace(Session("LoginID"), "'", "''") & "' And PostingDate >'" & PostingDate & "')", 999, "PostingDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' With no rows, a single space is stored so the marquee still gets non-empty text and the
        ' loop below is skipped.
        If rs03.EOF() = False Then
            rs03.MoveFirst()
        Else
            str03 = " "
        End If
        While rs03.EOF = False
            ' Messages are joined with a run of dots, so "A" then "B" gives "A...............B".
            ' If the first message is empty, the length stays 0 and the next message starts
            ' without a separator.
            If Len(str03) < 1 Then
                str03 = "" & rs03.Fields("Message").Value
            Else
                str03 = str03 & "..............." & rs03.Fields("Message").Value
            End If
            rs03.MoveNext()
        End While
        rs03.Close()
        TempObject47 = Nothing
        ' HtmlEncode makes any markup inside a message show as literal text in the marquee.
        dvtMarquee = "<html><MARQUEE onMouseover=""this.scrollAmount=0"" onMouseout=""this.scrollAmount=4"" style=""FONT-SIZE: 8pt; Z-INDEX: 165; TOP: 367px;  LEFT: 40px; WIDTH: 720px; COLOR: darkblue; FONT-FAMILY: Microsoft Sans Serif; POSITION: absolute; HEIGHT: 10px;"" scrollAmount=""1"" scrollDelay=""150"" direction=""left"" behavior=""scroll"" loop=""1"" height=""10""><b>" & Server.HtmlEncode(str03) & "</b></MARQUEE></html>"
        ' Written straight to the response, so this markup comes out ahead of the page's rendered
        ' controls.
        Response.Write(dvtMarquee)

        'If NOT logged in, then redirect to the Login Page
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        'when redirected from the Incident Page
        If Not IsNothing(Session("GoToPage")) Then
            ' GoToPage is removed before redirecting so it is used only once and the next load
            ' does not redirect again.
            TempString = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(TempString)
        Else
            Session.Remove("GoToPage")
        End If

        'Checks to see if the User is still logged into the application. 
        If StillLoggedIn() = False Then
            ' Catches sessions whose stored status says the user logged out, even though the
            ' session values still exist.
            Response.Redirect("Login.aspx")
        End If

        ' Only the first GET records the referrer; postbacks keep the page the user originally
        ' came from.
        If Page.IsPostBack = False And IsNothing(Request.UrlReferrer) = False Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If

        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        ' A fresh visit resets the search mode to incidents; postbacks leave any mode chosen since
        ' then alone.
        If Page.IsPostBack = False Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "Incidents")
        End If

        'when redirected from the Incident Page
        If Not IsNothing(Session("GoToPage")) Then
            ' Same use-once handling of GoToPage as above.
            TempString2 = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(TempString2)
        Else
            Session.Remove("GoToPage")
        End If

        Dim rs2 As New ADODB.Recordset

        'If the user enters a case ID, this function will check to see if it is an Incident ID number
        'and if so, will redirect to the incident page with the Incident ID passed in.
        If Not IsNothing(Session("IncidentID")) Then
            If IsNumeric(Session("IncidentID")) Then
                ' Assigning to a Long converts the numeric text, so "42" redirects to
                ' Incident.aspx?IncidentID=42. "0", "-3" or non-numeric text stays in the session
                ' and the console loads as usual.
                TempLong3 = Session("IncidentID")
                If TempLong3 > 0 Then
                    Session.Remove("IncidentID")
                    Response.Redirect("Incident.aspx?IncidentID=" & TempLong3)
                End If
            End If
        End If

        'if the language is set to other than english, this Sub will translate text
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            ' Runs only on the first load; on a postback the translated label text comes back from
            ' view state.
            Translate()
        End If

        LoadToolTip()

PageError:
        ' On a normal run control falls through to here with Err.Number 0, so nothing happens.
        ' Redirect-induced ThreadAbortExceptions are excluded so that ordinary redirects are not
        ' reported as errors.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ' The error is shown before the checks, whose StillLoggedIn call clears Err.
            ShowMessage(Err.Description)
            If IsNothing(Session("LoggedIn")) Then Response.Redirect("Login.aspx?SessionTimeout=True")
            If StillLoggedIn() = False Then Response.Redirect("Login.aspx")
        End If
    End Sub
    Private Sub HelpDesk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpDesk.Click
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' With Resume Next in effect, each step runs even if an earlier one fails, so the status
    ''' update and Session.Abandon still happen when the lock delete errors.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        Dim LockID As String
        Dim str01 As Object
        Dim TempObject01, TempObject45 As Object
        Dim Temp As String

        'HELP(2302)
        If Session("Tracing") = "False" Then
            On Error Resume Next
        End If
        ' Selects every lock row whose owner is this login, with apostrophes doubled as in the
        ' other filters.
        LockID = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'"

        'Delete all locks for the user on Incidents
        TempObject01 = CreateObject("EasyAccess.biz")
        str01 = TempObject01.EADelete("RecordLock", LockID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        TempObject01 = Nothing

        'UPDATE AGENT/CONTACT STATUS from incident
        Temp = Replace(Session("LoginID"), "'", "''")
        TempObject45 = CreateObject("EasyAccess.biz")
        ' The "Logged Out" value written here is the same one StillLoggedIn compares against, so
        ' other pages that call it will treat the user as logged out.
        str01 = TempObject45.SaveAgentStatus(Temp, "Logged Out", Session("LoginType"), Session("LoginID"), Session.SessionID)
        TempObject45 = Nothing
        ' Session values are all read above, before the session is abandoned.
        Session.Abandon()

        'Takes the user back to the Login Page
        Response.Redirect("Login.aspx")
PageError:
    End Sub

    ''' <summary>
    ''' Looks for the login in Agents first and only falls back to LDAPLogin when no agent row
    ''' exists. A null Status means logged out for an agent but logged in for an LDAP login. If an
    ''' error is trapped before any assignment, the Boolean default False is returned.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        Dim str01 As String
        Dim Temp As String
        Dim bizObject As Object
        Dim rs As ADODB.Recordset

        'Checks to see if the User is still logged into the application. If the user has closed down his
        'IE browser, then the history would have been deleted thereby he cannot logout, and so if he moves
        'to another page, this Sub will check if he is still valid and if not, take him back to the LOGIN page.

        'HELP(2303)
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If
        Temp = Replace(Session("LoginID"), "'", "''")
        bizObject = CreateObject("EasyAccess.biz")
        rs = bizObject.EAGet("Agents", "Status", "AgentID ='" & Temp & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.EOF() = True Then
            StillLoggedIn = False
            rs.Close()
            bizObject = Nothing
            ' A new component instance is created for the LDAP lookup after the first recordset is
            ' closed.
            bizObject = CreateObject("EasyAccess.biz")

            'Check if the user ia a LDAP Contact
            rs = bizObject.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & Temp & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF() = True Then
                StillLoggedIn = False
            Else
                ' AndAlso keeps the string comparison from running against a DBNull status.
                If Not IsDBNull(rs("Status").Value) AndAlso rs("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            rs.MoveFirst()
            If IsDBNull(rs("Status").Value) = True Then
                StillLoggedIn = False
            Else
                If rs("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        ' Closes whichever recordset was opened last: the Agents one, or the LDAP one that
        ' replaced it.
        rs.Close()
        bizObject = Nothing
PageError:
    End Function

    ''' <summary>
    ''' Sets the StartNewIncident flag to "True" before opening the incident page, the same as
    ''' StartNewIncident_Click.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub ChangeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub Whiteboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Whiteboard.Click
        Response.Redirect("Whiteboard.aspx")
    End Sub

    ''' <summary>
    ''' Sets the two search flags as a pair, open incidents on and priority 1 off, and clears the
    ''' saved grid page so the search opens on its first page.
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
    ''' The reverse pair of flags from LinkButton2. The saved grid page is left as it is.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")

    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        Response.Redirect("KnowledgebaseSearch.aspx")
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        ' Redirecting to itself starts a fresh GET, so IsPostBack is False and the first-load
        ' resets in Page_Load run again.
        Response.Redirect("IncidentConsole.aspx")
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub Configuration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Agents.aspx")

    End Sub

    Private Sub Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("IncidentConsole.aspx")
    End Sub

    Private Sub Monitoring_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Monitoring.Click
        Response.Redirect("Monitor.aspx")
    End Sub

    Private Sub ManagementConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManagementConsole.Click
        ' Goes to the console page stored for this login, the same target used to send contacts
        ' away in Page_Load.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    ''' <summary>
    ''' Clears the saved grid page before opening the search, without changing the redirect flags.
    ''' </summary>
    Private Sub Linkbutton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton6.Click
        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub Problems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Problems.Click
        Response.Redirect("ProblemSearch.aspx")
    End Sub

    Private Sub KnownErrors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KnownErrors.Click
        Response.Redirect("KnownErrorSearch.aspx")
    End Sub

    Private Sub ImageButton2_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton2.Click
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub ImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        Response.Redirect("ProblemSearch.aspx")
    End Sub

    Private Sub ImageButton4_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton4.Click
        Response.Redirect("KnownErrorSearch.aspx")
    End Sub

    Private Sub Knowledge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Knowledge.Click
        Response.Redirect("KnowledgebaseSearch.aspx")
    End Sub

    Private Sub KnowledgeImage_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles KnowledgeImage.Click
        Response.Redirect("KnowledgebaseSearch.aspx")
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Response.Redirect("Monitor.aspx")
    End Sub

    ''' <summary>
    ''' For LDAP logins the per-user ID is replaced by the login type, so permissions are looked up
    ''' for the shared "LDAP-Agent" or "LDAP-Contact" name. A trapped error returns False.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        Dim rs As Boolean
        Dim TempObject As Object

        'This function takes in 3 variables and checks for the existence of a particular Permission on a particular
        'Module for a particular Agent. Depending on whether he has this permission, the function returns either True
        'or False.

        'HELP(2304)
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        TempObject = CreateObject("EasyAccess.biz")
        rs = TempObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = rs
        TempObject = Nothing
PageError:
    End Function

    ''' <summary>
    ''' Each key is the language name, a space and the English text, so Language "French" looks up
    ''' "French Logout". A missing key gives Nothing and the control's text is left blank.
    ''' </summary>
    Public Sub Translate()

        'This Sub translates text when the language is set to other than English

        'HELP(2305)
        Label1.Text = Application.Item(Session("Language") & " Incident Management Console")
        HelpDesk.Text = Application.Item(Session("Language") & " Manage Incidents")
        Problems.Text = Application.Item(Session("Language") & " Manage Problems")
        Button2.Text = Application.Item(Session("Language") & " Manage Known Errors")
        Knowledge.Text = Application.Item(Session("Language") & " Manage Knowledge")
        Button1.Text = Application.Item(Session("Language") & " Start New Incident")
        Button3.Text = Application.Item(Session("Language") & " Start Quick Ticket")
        Button6.Text = Application.Item(Session("Language") & " Incident Monitoring")
        ManagementConsole.Text = Application.Item(Session("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        LinkButton2.Text = Application.Item(Session("Language") & " My Open Incidents")
        LinkButton1.Text = Application.Item(Session("Language") & " Priority 1 Incidents")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        StartNewIncident.Text = Application.Item(Session("Language") & " Start New Incident")
        Linkbutton6.Text = Application.Item(Session("Language") & " Search Incidents")
        ' Linkbutton6 and Button8 share the same "Search Incidents" entry.
        Button8.Text = Application.Item(Session("Language") & " Search Incidents")

        ' QuickTicket uses the same "Start Quick Ticket" key as Button3.
        QuickTicket.Text = Application.Item(Session("Language") & " Start Quick Ticket")
        Label9.Text = Application.Item(Session("Language") & " Late Breaking News")
        Logout.Text = Application.Item(Session("Language") & " Logout")

    End Sub

    Public Sub LoadToolTip()

        'HELP(2306)

    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Button3 and QuickTicket both open the quick ticket page.
    ''' </summary>
    Protected Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Response.Redirect("QuickTicket.aspx")
    End Sub

    Protected Sub QuickTicket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickTicket.Click
        Response.Redirect("QuickTicket.aspx")
    End Sub


End Class
