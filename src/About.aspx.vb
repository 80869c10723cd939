''' <summary>
''' Shows the text of About.txt, read from the page's own folder, and offers links to incident
''' search, new incidents, profile, password, help, feedback and logout. On first load it stores a
''' same-host referrer in Session("LastPage") for the GoBack link. When the session language is not
''' English, it relabels controls from translations kept in Application state. The incident links
''' first call CheckPermissions, which asks a late-bound EasyAccess.biz object. If access is denied
''' they write a VBScript message box into ErrorMessage; otherwise they set session flags and
''' redirect by login type.
''' </summary>
Public Class About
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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' LastPage is removed before it is re-added, so a stale value cannot survive. For example,
        ' if the referrer is missing or comes from another host, LastPage stays empty and GoBack
        ' does nothing.
        If Page.IsPostBack = False Then
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing AndAlso String.Equals(Request.UrlReferrer.Host, Request.Url.Host, StringComparison.OrdinalIgnoreCase) Then
                Session.Add("LastPage", Request.UrlReferrer.ToString)
            End If
        End If

        Dim AboutStream As IO.StreamReader
        ' The file is read on every request, postbacks included, and MapPath(".") resolves the
        ' current page's folder. About.txt must therefore sit beside this page.
        AboutStream = IO.File.OpenText(Server.MapPath(".") & "\About.txt")
        AboutBox.Text = AboutStream.ReadToEnd
        AboutStream.Close()

        'Check To see if Language has been Selected If not Continue with Default English
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            ' Translation runs only on first load; the changed Text values are carried across
            ' postbacks in view state.
            Translate()
        End If
    End Sub
    ''' <summary>
    ''' Each lookup key is the session language, a space, then the English text. For example,
    ''' language "Spanish" gives the key "Spanish Go Back". A key with no Application entry leaves
    ''' that control without text.
    ''' </summary>
    Private Sub Translate()
        CheckUsOutLable.Text = Application.Item(Session("Language") & " Check us out at ...")
        AboutLabel.Text = Application.Item(Session("Language") & " EasyAccess.Biz - a .NET Solution for Businesses!")
        LinkButton2.Text = Application.Item(Session("Language") & " My Open Incidents")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        LinkButton2.Text = Application.Item(Session("Language") & " My Open Incidents")
        LinkButton1.Text = Application.Item(Session("Language") & " Priority 1 Incidents")
        LinkButton3.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change Password")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        StartNewIncident.Text = Application.Item(Session("Language") & " Start New Incident")
        GoBack.Text = Application.Item(Session("Language") & " Go Back")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        ' Any error jumps to the empty handler, so the click silently does nothing.
        On Error GoTo ErrorHandler
        Response.Redirect("ChangePassword.aspx")
        Exit Sub
ErrorHandler:
    End Sub
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        ' Errors are trapped only when Tracing is "False"; otherwise they propagate. A trapped
        ' error leaves the function at its default False, so callers treat the failure as a
        ' denial.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' For LDAP logins the agent ID is replaced by the login type, so the check is made for
        ' that shared role rather than the individual user.
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"
        ' An empty server name creates the object on the local machine. The login type, login ID
        ' and ASP.NET session ID are passed along with the agent ID.
        Dim obiz As Object = CreateObject("EasyAccess.biz", "")
        CheckPermissions = obiz.CheckPermissions( _
               AgentID, PermissionType, EAModule, Session("LoginType"), _
               Session("LoginID"), Session.SessionID)
        obiz = Nothing

ErrorHandler:


    End Function
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        ' Single quotes in the login ID are doubled before the check, so O'Neil becomes O''Neil.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ' The denial text is emitted as client-side VBScript. It runs in the browser when the
            ' page comes back, and no redirect happens.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The two flags are set as an opposite pair: this link sets OpenIncidentRedirect True, and
        ' LinkButton1 sets Priority1Redirect True. Each flag is removed before it is added again.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        ' Contacts, whether logged in directly or through LDAP, go to the contact search page;
        ' every other login type goes to Search.aspx.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If

    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Set Session to Tell Search.aspx we want P1 and redirect
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If
ErrorHandler:
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & "You do not have permission to view the Incident Management module." & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The flag "True" is left in the session for the incident page that follows.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequest.aspx")
        Else
            Response.Redirect("Incident.aspx")
        End If
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ChangeContactProfile.aspx")
        Else
            Response.Redirect("ChangeProfile.aspx")
        End If
    End Sub

    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBack.Click
        ' LastPage exists only if a same-host referrer was seen on first load; without it the
        ' button does nothing.
        If IsNothing(Session("LastPage")) = False Then Response.Redirect(Session("LastPage"))
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        On Error GoTo ErrorHandler
        ' The session is abandoned before the redirect, so all session flags and login data are
        ' discarded.
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorHandler:
    End Sub

    Private Sub SiteFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteFeedback.Click
        Response.Redirect("Feedback.aspx")
    End Sub

    Private Sub FrequentlyAsked_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrequentlyAsked.Click
        Response.Redirect("FrequentlyAsked.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The target comes from Session("ConsolePage"), which must already have been set earlier
        ' in the session.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
