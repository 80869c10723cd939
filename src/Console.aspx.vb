Imports EasyAccess.biz

''' <summary>
''' Serves the main console page that users reach after logging in, whether by the normal login or
''' by a single-sign-on handoff flagged in the query string. Each request checks that the user is
''' still logged in, writes a scrolling banner of whiteboard messages, applies the chosen language
''' to labels and tooltips, and then routes button clicks to the module consoles, most of them
''' behind a read-permission check. All data access goes through a late-bound EasyAccess.biz object
''' made with CreateObject, and every call passes the session's LoginType, LoginID and SessionID.
''' The page keeps its shared state in Session: the SSO branch fills it and redirects back to this
''' page, and the normal load then reads those values.
''' </summary>
Public Class Console
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Page_Load runs in two possible passes. A request flagged SSOLoginID=True only builds the
    ''' session and redirects. Every other request validates the login and renders the banner and
    ''' language settings.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The error handler is installed only when Session("Tracing") is exactly "False". With any
        ' other value, including a missing one, errors surface normally instead of jumping to Err.
        If Session("Tracing") = "False" Then
            On Error GoTo Err
        End If
        ErrorMessage.Text = ""
        ' The SSO handoff finds the LDAPLogin row stored under this ASP.NET session ID and copies
        ' its login type and login ID into the session. It then sets the login flags and picks the
        ' console page for the user's role.
        If (Request.QueryString("SSOLoginID") = "True") Then
            Dim RS As New ADODB.Recordset
            Dim oBiz As Object = CreateObject("EasyAccess.biz")
            ' EAGet takes the table, the column list, the WHERE text, a row count, the ORDER BY
            ' text, and then the caller's LoginType, LoginID and SessionID, in the same pattern as
            ' every other EAGet call in this class.
            RS = oBiz.EAGet("LDAPLogin", "LoginType, LDAPLoginID", "SessionID = '" & Session.SessionID & "'", 1, "SessionID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If RS.EOF = False Then
                RS.MoveFirst()
                ' HttpSessionState.Add overwrites an existing key, so these lines replace any
                ' values left from an earlier login in the same session.
                Session.Add("LoginType", RS.Fields("LoginType").Value)
                Session.Add("LoginID", RS.Fields("LDAPLoginID").Value)
                Session.Add("JustLoggedIn", "True")
                Session.Add("LoggedIn", True)
                Session.Add("InitialLoad", "True")
                ' The bizClass calls run after LoginType and LoginID are set. GetLanguage receives
                ' the LoginType read from LDAPLogin, before the admin branch below can change it
                ' to Agent.
                Dim bClass As New bizClass
                bClass.GetSettings()
                bClass.GetLastLoginTime()
                bClass.GetLanguage(Session("LoginType"))
                bClass = Nothing
                ' IsAdmin runs while LoginType still holds the LDAP value. Only after that are
                ' admins switched to the Agent login type and given this page as their console.
                If IsAdmin() = True Then
                    Session.Add("IsAdmin", True)
                    Session.Remove("LoginType")
                    Session.Add("LoginType", "Agent")
                    Session.Add("ConsolePage", "Console.aspx")
                Else
                    Session.Add("IsAdmin", False)
                    ' IsManagement also stores its result in Session("IsManagement"). Management
                    ' users get the alternate console; Contact and LDAP-Contact users get the
                    ' service request console; everyone else gets the agent console.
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
            ' The recordset is closed and the redirect runs whether or not a matching LDAPLogin
            ' row was found. A user with no row reaches the normal pass with no session login and
            ' is sent on by the StillLoggedIn check.
            RS.Close()
            oBiz = Nothing
            ' Response.Redirect ends the request with a ThreadAbortException. The reload has no
            ' SSOLoginID parameter, so it takes the normal path.
            Response.Redirect("Console.aspx")
        End If
        ' Both the SSO pass and the normal pass must get past this check before anything is
        ' rendered. StillLoggedIn returns False when no Agents or LDAPLogin row matches, or when
        ' the status says Logged Out.
        If StillLoggedIn() = False Then
            Response.Redirect("Login.aspx")
        End If
        ' InitialLoad is "True" only between the SSO setup and this first normal pass. From here
        ' on it stays "False".
        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")
        Dim RS2 As ADODB.Recordset

        Dim LastLoginTime As String
        ' The last login time is rebuilt as year-month-day hour:minute without zero padding, so
        ' minute 5 appears as "5" and seconds are dropped. The database compares this text with
        ' PostingDate.
        LastLoginTime = Year(Session("LastLoginTime")) & "-" & Month(Session("LastLoginTime")) & "-" & Day(Session("LastLoginTime")) & " " & Hour(Session("LastLoginTime")) & ":" & Minute(Session("LastLoginTime"))
        Dim oBiz2 As Object = CreateObject("EasyAccess.biz")
        ' The whiteboard query returns every broadcast message, plus messages whose Status equals
        ' the user's login ID and that were posted after the last login. It fetches up to 999
        ' rows, newest first, and doubles single quotes in the ID for the SQL literal.
        RS2 = oBiz2.EAGet("WhiteBoard", "*", "Status = 'Broadcast Message' Or (Status = '" & Replace(Session("LoginID"), "'", "''") & "' And PostingDate >'" & LastLoginTime & "')", 999, "PostingDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Dim str As String = ""
        ' With no rows, str becomes a single space, so the marquee still gets non-empty bold
        ' content. With rows, str stays empty until the loop fills it.
        If RS2.EOF = False Then
            RS2.MoveFirst()
        Else
            str = " "
        End If
        While RS2.EOF = False
            ' The first non-empty message starts the text and each later one is appended after a
            ' row of dots. Convert.ToString turns DBNull into "", so a null first message leaves
            ' str empty and the next message starts the text without a separator. Each message is
            ' HTML-encoded before it joins the markup.
            If Len(str) < 1 Then
                str = Server.HtmlEncode(Convert.ToString(RS2.Fields("Message").Value))
            Else
                str = str & "..............." & Server.HtmlEncode(Convert.ToString(RS2.Fields("Message").Value))
            End If
            RS2.MoveNext()
        End While
        RS2.Close()
        oBiz2 = Nothing
        ' The banner is written straight into the response during Load, so it comes before the
        ' page's own rendered markup. It is absolutely positioned, and the mouse handlers stop the
        ' scrolling on hover and resume it at speed 4.
        Dim Marquee As String = "<html><MARQUEE onMouseover=""this.scrollAmount=0"" onMouseout=""this.scrollAmount=4"" style=""FONT-SIZE: 8pt; Z-INDEX: 165; TOP: 475px;  LEFT: 40px; WIDTH: 720px; COLOR: darkblue; FONT-FAMILY: Microsoft Sans Serif; POSITION: absolute; HEIGHT: 10px;"" scrollAmount=""1"" scrollDelay=""150"" direction=""left"" behavior=""scroll"" loop=""1"" height=""10""><b>" & str & "</b></MARQUEE></html>"
        Response.Write(Marquee)
        Label1.Text = "Main Console"
        ' Tooltips are set only on the first request. On postbacks the controls keep them through
        ' view state.
        If Page.IsPostBack = False Then
            LoadToolTips()
        End If
        ' Translation runs on every request, postbacks included, whenever the session language is
        ' not English, because Translate overwrites the button and label texts.
        If Session("Language") <> "English" Then
            Translate()
        End If
        ' The Español entry exists only when Session("Spanish") is True, so the selected index of
        ' 2 below is valid only after this item has been added.
        If Page.IsPostBack = False AndAlso Session("Spanish") = True Then
            Language.Items.Add("Español")
        End If
        ' The list is synced to the session language only on first load, so a postback keeps the
        ' user's current selection until the change handler redirects.
        If Page.IsPostBack = False Then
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

' Normal completion also falls through to this label, with Err.Number at 0. The redirects throw
' ThreadAbortException, which is excluded here so that a normal redirect is not treated as a
' failure.
Err:
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ' For any other trapped error, the user is sent to the login page only if the login is
            ' no longer valid. Otherwise the page renders whatever was set before the error.
            If StillLoggedIn() = False Then Response.Redirect("Login.aspx")
        End If
    End Sub

    Private Sub HelpDesk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpDesk.Click
        ' Each gated button passes the login ID with single quotes doubled, the "Read" permission
        ' and a module name to CheckPermissions. A failed check raises a popup; a passed check
        ' redirects to the module.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ' The denial text is looked up in Application under the language name, a space and the
            ' English sentence. It is embedded in a client-side VBScript MsgBox with
            ' Session("MsgBoxTitle") as the title, and that script renders through the
            ' ErrorMessage label.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            Response.Redirect("IncidentConsole.aspx")
        End If
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err
        End If
        ' The session is abandoned before the redirect, so the login page starts with a new
        ' session. With tracing off, any error, including the redirect's abort, jumps to Err and
        ' is ignored.
        Session.Abandon()
        Response.Redirect("Login.aspx")
Err:
    End Sub

    ''' <summary>
    ''' StillLoggedIn checks the Agents table first and falls back to LDAPLogin only when no agent
    ''' row exists. If an error is trapped before a value is assigned, it returns the Boolean
    ''' default of False.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo Err
        End If
        Dim AgentID As String = Replace(Session("LoginID"), "'", "''")
        Dim RS As ADODB.Recordset
        Dim oBiz As Object = CreateObject("EasyAccess.biz")
        RS = oBiz.EAGet("Agents", "Status", "AgentID ='" & AgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' No agent row was found, so the first recordset is closed and a new biz object is created
        ' to look up the same ID in LDAPLogin.
        If RS.EOF = True Then
            StillLoggedIn = False
            RS.Close()
            oBiz = Nothing
            oBiz = CreateObject("EasyAccess.biz")
            RS = oBiz.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & AgentID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If RS.EOF = True Then
                StillLoggedIn = False
            Else
                ' For LDAPLogin rows, a null Status counts as logged in, and only the literal
                ' "Logged Out" counts as logged out.
                If Not IsDBNull(RS.Fields("Status").Value) AndAlso RS.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            RS.MoveFirst()
            ' For Agents rows, both a null Status and "Logged Out" count as logged out. Any other
            ' status value counts as logged in.
            If IsDBNull(RS.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If RS.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        RS.Close()
        oBiz = Nothing
Err:
    End Function
    Private Sub Assets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Assets.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Asset Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            Response.Redirect("AssetConsole.aspx")
        End If
    End Sub
    Private Sub Contacts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Contact.aspx")
    End Sub
    Private Sub SLA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SLA.Click
        Response.Redirect("SLAConsole.aspx")
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Administration") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Administration module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            Response.Redirect("AdministratorConsole.aspx")
        End If
    End Sub
    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Change.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Change Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            Response.Redirect("ChangeConsole.aspx")
        End If
    End Sub

    Private Sub ImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        ' Like Assets_Click, this image button checks Asset read permission before it opens the
        ' asset console.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Asset Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            Response.Redirect("AssetConsole.aspx")
        End If
    End Sub
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangePassword.aspx")
    End Sub
    Private Sub Whiteboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Whiteboard.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Whiteboard") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Whiteboard.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            Response.Redirect("Whiteboard.aspx")
        End If
    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Response.Redirect("TimeSearch.aspx")
    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        Response.Redirect("ReportViewer.aspx")
    End Sub
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ContactManagementConsole.aspx")
    End Sub
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        Response.Redirect("ReportSelection.aspx")
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Response.Redirect("SurveyConsole.aspx")
    End Sub
    Private Sub ProjectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectButton.Click
        ' ProjectButton and ImageButton3 share the same Project permission check and destination.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Project") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Project Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            Response.Redirect("ProjectConsole.aspx")
        End If
    End Sub
    Private Sub ImageButton4_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton4.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            Response.Redirect("IncidentConsole.aspx")
        End If
    End Sub
    Private Sub ImageButton5_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton5.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Change Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            Response.Redirect("ChangeConsole.aspx")
        End If
    End Sub
    Private Sub ImageButton2_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton2.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            Response.Redirect("ContactManagementConsole.aspx")
        End If
    End Sub
    Private Sub Contact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Contact.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            Response.Redirect("ContactManagementConsole.aspx")
        End If
    End Sub
    Private Sub ImageButton3_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton3.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Project") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Project Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            Response.Redirect("ProjectConsole.aspx")
        End If
    End Sub

    Private Sub SLAManagement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SLAManagement.Click
        ' SLAManagement and its image button check SLA read permission before they open the SLA
        ' console.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "SLA") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Service Level Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            Response.Redirect("SLAConsole.aspx")
        End If
    End Sub
    Private Sub SLAManagementImageButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles SLAManagementImageButton.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "SLA") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view the Service Level Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            Response.Redirect("SLAConsole.aspx")
        End If
    End Sub

    Private Sub ReleaseManagement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReleaseManagement.Click
        Response.Redirect("RequisitionConsole.aspx")
    End Sub
    Private Sub ReleaseManagementImageButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ReleaseManagementImageButton.Click
        ' This check uses the Requisition module, but the denial text it looks up is the Reporting
        ' sentence.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Requisition") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You do not have permission to view Reporting module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            Response.Redirect("RequisitionConsole.aspx")
        End If
    End Sub
    Private Sub TimeTracking_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeTracking.Click
        Response.Redirect("TimeCalendar.aspx")
    End Sub
    Private Sub TimeTrackingImageButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles TimeTrackingImageButton.Click
        Response.Redirect("TimeCalendar.aspx")
    End Sub

    ''' <summary>
    ''' CheckPermissions delegates the decision to the biz object's CheckPermissions. Any trapped
    ''' error leaves the result at its default of False, which denies access.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo Err
        End If
        ' For LDAP logins the AgentID argument is replaced by the login type itself, so
        ' permissions are checked against the shared LDAP-Agent or LDAP-Contact entry rather than
        ' against the individual user.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        Dim oBiz As Object
        oBiz = CreateObject("EasyAccess.biz")
        CheckPermissions = oBiz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oBiz = Nothing
Err:
    End Function
    ''' <summary>
    ''' Each text is read from Application under the key language name, a space and the English
    ''' text, for example "Français Main Console". A missing key gives Nothing, which leaves the
    ''' control's text empty.
    ''' </summary>
    Sub Translate()
        Label1.Text = Application(Session("Language") & " Main Console")
        HelpDesk.Text = Application(Session("Language") & " Incident Management")
        Change.Text = Application(Session("Language") & " Change Management")
        Assets.Text = Application(Session("Language") & " Asset Management")
        SLAManagement.Text = Application(Session("Language") & " Service Level Management")
        ProjectButton.Text = Application(Session("Language") & " Project Management")
        Contact.Text = Application(Session("Language") & " Contact Management")
        ReleaseManagement.Text = Application(Session("Language") & " Requisition Management")
        TimeTracking.Text = Application(Session("Language") & " Time Management")
        Button16.Text = Application(Session("Language") & " Reporting")
        Button6.Text = Application(Session("Language") & " Survey")
        Whiteboard.Text = Application(Session("Language") & " Whiteboard")
        Label9.Text = Application(Session("Language") & " Late Breaking News")
        Logout.Text = Application(Session("Language") & " Logout")
        ServiceRequestButton.Text = Application(Session("Language") & " Service Request")
        Button1.Text = Application(Session("Language") & " Administration")
    End Sub

    ''' <summary>
    ''' Tooltips exist only in English. For any other session language, the controls keep whatever
    ''' tooltips the markup gives them.
    ''' </summary>
    Sub LoadToolTips()

        If Session("Language") = "English" Then
            Me.HelpDesk.ToolTip = "Click here to manage your Incidents"
            Me.ImageButton4.ToolTip = "Click here to manage your Incidents"
            Me.Change.ToolTip = "Click here to manage your Change Requests"
            Me.ImageButton5.ToolTip = "Click here to manage your Change Requests"
            Me.Assets.ToolTip = "Click here to manage your Assets"
            Me.ImageButton1.ToolTip = "Click here to manage your Assets"
            Me.Contact.ToolTip = "Click here to manage your Contacts"
            Me.ImageButton2.ToolTip = "Click here to manage your Contacts"
            Me.ProjectButton.ToolTip = "Click here to manage your Projects "
            Me.ImageButton3.ToolTip = "Click here to manage your Projects"
            Me.Button1.ToolTip = "Click here to perform Administrative functions, such as creating Agents and Groups.."
            Me.Button16.ToolTip = "Click here to manage view Reports"
            Me.ServiceRequestButton.ToolTip = "Click here to view the Service Request Module"
            Me.Button6.ToolTip = "Click here to view the Survey Module"
            Me.Whiteboard.ToolTip = "Click here to view the Whiteboard and your personal Message Board"
            Me.Logout.ToolTip = "Click here to log out"
            Me.SLAManagement.ToolTip = "Click here to manage your Service Level Agreements"
            Me.SLAManagementImageButton.ToolTip = "Click here to manage your Service Level Agreements"
            Me.TimeTracking.ToolTip = "Click here to manage your time"
            Me.TimeTrackingImageButton.ToolTip = "Click here to manage your time"
            Me.ReleaseManagement.ToolTip = "Click here to manage Requisitions and Purchase Orders"
            Me.ReleaseManagementImageButton.ToolTip = "Click here to manage Requisitions and Purchase Orders"
        End If

    End Sub

    ''' <summary>
    ''' Language_SelectedIndexChanged runs after Page_Load, when the labels have already been
    ''' translated into the old language. It stores the new choice in the session and redirects, so
    ''' a fresh non-postback load translates the labels and syncs the list.
    ''' </summary>
    Private Sub Language_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Language.SelectedIndexChanged
        If Language.SelectedItem.Text = "English" Then
            Session.Remove("Language")
            Session.Add("Language", "English")
        End If
        If Language.SelectedItem.Text = "Français" Then
            Session.Remove("Language")
            Session.Add("Language", "Français")
        End If
        If Language.SelectedItem.Text = "Español" Then
            Session.Remove("Language")
            Session.Add("Language", "Español")
        End If
        Response.Redirect("Console.aspx")
    End Sub
    ''' <summary>
    ''' changeCursor registers a script under the fixed key ChangeCursorScript, which sets the wait
    ''' cursor when the page loads.
    ''' </summary>
    Function changeCursor()
        Dim myScript As String = "<script language='javascript'>document.body.style.cursor='wait';</script>"
        Page.RegisterStartupScript("ChangeCursorScript", myScript)
    End Function

    Protected Sub ServiceRequestButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServiceRequestButton.Click
        Response.Redirect("ServiceRequestConsole.aspx")
    End Sub

    ''' <summary>
    ''' IsAdmin asks the biz object whether the login has admin permission.
    ''' </summary>
    Function IsAdmin() As Boolean
        ' Unlike the other methods here, IsAdmin always installs its handler, whatever
        ' Session("Tracing") holds. Any failure returns False, which treats the user as a
        ' non-admin.
        On Error GoTo Err
        Dim AgentID As String = Replace(Session("LoginID"), "'", "''")
        Dim oBiz As Object
        oBiz = CreateObject("EasyAccess.biz")
        IsAdmin = oBiz.CheckAdminPermission(AgentID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oBiz = Nothing
Err:
    End Function
    ''' <summary>
    ''' IsManagement reports whether the login ID is a member of group 2 in GroupMembers, and caches
    ''' the answer in Session("IsManagement").
    ''' </summary>
    Function IsManagement() As Boolean
        On Error GoTo Err
        Dim AgentID As String = Session("LoginID")
        Dim RS As ADODB.Recordset
        Dim oBiz As Object = CreateObject("EasyAccess.biz")
        ' Up to two rows are requested, but only whether any row exists matters. The ID has its
        ' single quotes doubled for the SQL literal.
        RS = oBiz.EAGet("GroupMembers", "AgentID", "GroupID = 2 and AgentID = '" & Replace(AgentID, "'", "''") & "'", 2, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not RS.EOF Then
            IsManagement = True
        Else
            IsManagement = False
        End If
        ' The session value is written only on success. When an error is trapped, the method
        ' returns False and the previous session value is left as it was.
        Session.Remove("IsManagement")
        Session.Add("IsManagement", IsManagement)
        RS.Close()
        ' Clearing ActiveConnection after closing the recordset releases its link to the
        ' connection.
        RS.ActiveConnection = Nothing
        oBiz = Nothing
Err:
    End Function

End Class
