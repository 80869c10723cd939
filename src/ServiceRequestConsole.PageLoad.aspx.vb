Imports System.Data.SqlClient
Partial Class ServiceRequestConsole
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

#End Region

    ''' <summary>
    ''' Builds the console on each request. A single sign-on entry first copies the login into
    ''' session state and reloads the page without its query string. The page then checks the login,
    ''' translates the labels, writes the message marquee, follows any pending GoToPage redirect,
    ''' rebinds the grid and picks which radio list to show.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then
            ' Errors jump to ErrorHandler at the end of the method, skipping every step after the
            ' failing line; with any other Tracing value they propagate.
            On Error GoTo ErrorHandler
        End If
        ErrorMessage.Text = ""
        Dim cn As ADODB.Recordset
        Dim Result As String
        Dim Marquee As String
        Dim rsSQL As ADODB.Recordset
        Dim bizObj As Object
        Dim LastLoginTime As String
        ' The sign-on row is found by this session's ID in LDAPLogin, not by a login name, because
        ' no login name is in the session yet.
        If Request.QueryString("SSOLoginID") = "True" Then
            'Get Login Info
            rsSQL = New ADODB.Recordset
            bizObj = CreateObject("EasyAccess.biz")
            rsSQL = bizObj.EAGet("LDAPLogin", "LoginType, LDAPLoginID", "SessionID = '" & Session.SessionID & "'", 1, "SessionID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' With no matching row nothing is stored, but the redirect still happens; the LoggedIn
            ' check on the next load then sends the user to the login page unless LoggedIn was
            ' already set.
            If Not rsSQL.EOF Then
                rsSQL.MoveFirst()
                Session.Add("LoginType", rsSQL.Fields("LoginType").Value)
                Session.Add("LoginID", rsSQL.Fields("LDAPLoginID").Value)
                Session.Add("JustLoggedIn", "True")
                Session.Add("LoggedIn", True)
                Session.Add("InitialLoad", "True")
                'Get Settings
                Dim bizSettings As New bizClass
                bizSettings.GetSettings()
                bizSettings.GetLastLoginTime()
                ' GetLanguage receives the LoginType that was just stored above.
                bizSettings.GetLanguage(Session("LoginType"))
                bizSettings = Nothing
                'Get IsAdmin
                If IsAdmin() = True Then
                    Session.Add("IsAdmin", True)
                    Session.Add("ConsolePage", "Console.aspx")
                Else
                    Session.Add("IsAdmin", False)
                    If IsManagement() Then
                        Session.Add("IsAdmin", False)
                        Session.Add("ConsolePage", "AlternateManagementConsole.aspx")
                    ElseIf Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
                        Session.Add("ConsolePage", "ServiceRequestConsole.aspx")
                    Else
                        Session.Add("ConsolePage", "AgentConsole.aspx")
                    End If
                End If
            End If

            rsSQL.Close()
            bizObj = Nothing

            ' Response.Redirect ends the request by raising ThreadAbortException, which
            ' ErrorHandler deliberately ignores.
            Response.Redirect("ServiceRequestConsole.aspx")
        End If

        ' Request(...) searches the query string, form, cookies and server variables in turn for
        ' this name.
        CurrentSession = Request("ASP.NET_SessionID")
        ' The culture is applied only when one is stored and is non-zero, so dates and numbers on
        ' the page follow the user's setting.
        If IsNothing(Session("LCID")) = False Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' English text comes from the page markup, so Translate runs only for other languages.
        If Session("Language") <> "English" Then
            Translate()
        End If
        ' The item is added only on the first load; on postbacks the list keeps it through view
        ' state, so adding it again would duplicate it.
        If Page.IsPostBack = False AndAlso Session("Spanish") = True Then
            Language.Items.Add("Español")

        End If
        If Not Page.IsPostBack Then
            If Session("Language") = "English" Then
                Language.SelectedIndex = 0
            End If
            If Session("Language") = "Français" Then
                Language.SelectedIndex = 1
            End If
            If Session("Language") = "Español" Then
                Language.SelectedIndex = 2
            End If
        End If
        Marquee = ""

        ' Fields are joined without zero padding, so a last login on day 5 of month 3 at 9:07
        ' gives "...-3-5 9:7".
        LastLoginTime = Year(Session("LastLoginTime")) & "-" & Month(Session("LastLoginTime")) & "-" & Day(Session("LastLoginTime")) & " " & Hour(Session("LastLoginTime")) & ":" & Minute(Session("LastLoginTime"))

        bizObj = CreateObject("EasyAccess.biz")
        ' The query takes broadcast messages plus messages addressed to this login ID and posted
        ' after the last login, newest first, at most 999 rows.
        cn = bizObj.EAGet("WhiteBoard", "*", "Status = 'Broadcast Message' Or (Status = '" & Replace(Session("LoginID"), "'", "''") & "' And PostingDate >'" & LastLoginTime & "')", 999, "PostingDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not cn.EOF Then
            cn.MoveFirst()
        Else
            ' With no rows the loop is skipped and the marquee shows a single space.
            Marquee = " "
        End If
        Do While cn.EOF = False
            ' Messages are joined with a run of dots between them; Convert.ToString turns a null
            ' message into an empty string, and HtmlEncode makes message text show as text rather
            ' than markup.
            If Len(Marquee) < 1 Then
                Marquee = Server.HtmlEncode(Convert.ToString(cn.Fields("Message").Value))
            Else
                Marquee = Marquee & "..............." & Server.HtmlEncode(Convert.ToString(cn.Fields("Message").Value))
            End If
            cn.MoveNext()
        Loop
        cn.Close()
        bizObj = Nothing
        ' The marquee stops while the mouse is over it (scrollAmount 0) and resumes at speed 4; it
        ' is written straight to the response ahead of the page's own output.
        Result = "<html><MARQUEE onMouseover=""this.scrollAmount=0"" onMouseout=""this.scrollAmount=4"" style=""FONT-SIZE: 8pt; Z-INDEX: 165; TOP: 361px;  LEFT: 40px; WIDTH: 713px; COLOR: darkblue; FONT-FAMILY: Microsoft Sans Serif; POSITION: absolute; HEIGHT: 10px;"" scrollAmount=""1"" scrollDelay=""150"" direction=""left"" behavior=""scroll"" loop=""1"" height=""10""><b>" & Marquee & "</b></MARQUEE></html>"
        Response.Write(Result)
        ' GoToPage is read, removed and then followed, so it redirects only once; the same
        ' one-shot check runs again after the login checks.
        If IsNothing(Session("GoToPage")) = False Then
            Dim strGoTo As String
            strGoTo = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(strGoTo)
        Else
            Session.Remove("GoToPage")
        End If
        ' Contact logins skip this check; other logins are sent to Login.aspx when StillLoggedIn
        ' finds no row or a Status of "Logged Out".
        If Session("LoginType") <> "Contact" And Session("LoginType") <> "LDAP-Contact" Then
            If StillLoggedIn() = False Then
                Response.Redirect("Login.aspx")
            End If
        End If

        If Page.IsPostBack = False And IsNothing(Request.UrlReferrer) = False Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If
        ' InitialLoad is "True" only between the sign-on branch and this point.
        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")
        Label1.Text = Application.Item(Session("Language") & " Service Request Console")
        ' The criteria are reset only on the first load, so postbacks keep the stored value.
        If Page.IsPostBack = False Then
            Session.Remove("ConsoleSearchCriteria")
            Session.Add("ConsoleSearchCriteria", "Incidents")
        End If
        If IsNothing(Session("GoToPage")) = False Then
            Dim strGoTo As String
            strGoTo = Session("GoToPage")
            Session.Remove("GoToPage")
            Response.Redirect(strGoTo)
        Else
            Session.Remove("GoToPage")
        End If
        ' BindData runs on every request; DataGrid1_Paged calls it again after it changes the page
        ' index.
        BindData()
        If Page.IsPostBack = False Then
            Session.Remove("IncidentSearchResultsTimestamp")
            Session.Add("IncidentSearchResultsTimestamp", Now)
        End If
        '*******************************************************************************
        'QC3758
        'populate the company for the ldap contact
        '*******************************************************************************
        If Session("LoginType") = "LDAP-Contact" And _
         UCase(Trim(CType(Session("LDAPServer"), String))) = UCase(Trim(CType(Session("LDAPAuthenticationServer"), String))) _
         AndAlso IsNothing(Session("LDAPContactCompany")) Then
            ' The company is looked up at most once per session: only for LDAP-Contact logins
            ' whose LDAPServer matches LDAPAuthenticationServer (ignoring case and surrounding
            ' spaces), and only while LDAPContactCompany is unset.
            Dim oCnLDAP As Object
            Dim rsSQLLDAP As New ADODB.Recordset
            Dim strSQL As String

            oCnLDAP = CreateObject("AdoDb.Connection")
            With oCnLDAP
                .Provider = "ADsDSOObject"
                .Properties("User ID") = Session("LDAPUser")
                .Properties("Password") = Session("LDAPPassword")
                .Properties("Encrypt Password") = True
                .Open("ADs Provider")
            End With

            ' The ADsDSOObject query text has the form base;filter;attributes;scope, here
            ' searching the whole subtree for the matching sAMAccountName.
            strSQL = "<LDAP://" & Session("LDAPServer") & ">;(sAMAccountName=" & Replace(Session("LoginID"), "'", "''") & ");sAMAccountName,cn,st,sn,l,postalCode,streetAddress,givenname,telephoneNumber,mail,company,co,title,st,department,facsimileTelephoneNumber,info,physicalDeliveryOfficeName;subtree"
            rsSQLLDAP = oCnLDAP.Execute(strSQL)

            If Not rsSQLLDAP.EOF Then
                rsSQLLDAP.MoveFirst()
                ' A null company leaves the key unset, so the lookup runs again on the next load.
                If Not IsDBNull(rsSQLLDAP.Fields("company").Value) Then
                    Session.Add("LDAPContactCompany", rsSQLLDAP.Fields("company").Value)
                Else
                    Session.Remove("LDAPContactCompany")
                End If

            End If
            rsSQLLDAP.Close()
            oCnLDAP.Close()
        End If

        ' Approval permission on any one of Incident, Change or Requisition shows the three-option
        ' approver list instead of the incident list.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Approval", "Incident") Or CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Approval", "Change") Or CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Approval", "Requisition") Then
            ApproverRadioButtonList.Visible = True
            IncidentRadioButton.Visible = False
        Else
            ApproverRadioButtonList.Visible = False
            IncidentRadioButton.Visible = True
        End If
ErrorHandler:
        ' ErrorHandler is also reached by falling through after normal completion, when Err.Number
        ' is 0. Redirect aborts are excluded so they are not shown as errors. Otherwise the
        ' session and login are checked again before the encoded error text is shown.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            If IsNothing(Session("LoggedIn")) Then Response.Redirect("Login.aspx?SessionTimeout=True")
            If Session("LoginType") <> "Contact" And Session("LoginType") <> "LDAP-Contact" AndAlso StillLoggedIn() = False Then Response.Redirect("Login.aspx")
            ErrorMessage.Text = Server.HtmlEncode(Err.Description)
        End If
        ' This runs on every path that reaches the end; the message was cleared at the start, so
        ' it shows only text set during this request.
        ErrorMessage.Visible = True
    End Sub

End Class
