''' <summary>
''' Collects a visitor's name, email, phone and comments and mails them to the admin address held in
''' the email settings row, using the SMTP server stored there. The page also carries navigation
''' links that route to different pages depending on the session's login type. Before a link leads
''' into incident pages, it checks permission through the late-bound BeldaLia.biz component and sets
''' session flags such as Priority1Redirect and OpenIncidentRedirect. On the first request,
''' Page_Load records a same-host referrer for the back link and, for non-English sessions, relabels
''' the controls from application-state strings.
''' </summary>
Public Class Feedback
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
        ' The referrer is captured only on the first request, because on a postback the referrer
        ' would be this page itself. It is kept only when its host matches this site's host,
        ' compared case-insensitively, so GoBack can never send the user to another site.
        If Page.IsPostBack = False Then
            Session.Remove("LastPage")
            If Not IsNothing(Request.UrlReferrer) AndAlso String.Equals(Request.UrlReferrer.Host, Request.Url.Host, StringComparison.OrdinalIgnoreCase) Then
                Session.Add("LastPage", Request.UrlReferrer.ToString)
            End If
        End If

        ' The non-short-circuit And evaluates both tests, but translation runs only on the first
        ' load of a non-English session.
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Translate()
        End If
    End Sub

    Private Sub Translate()
        ' Each string is looked up in application state under the language name, a space and the
        ' English text; for example, Language "French" gives the key "French Your Name".
        PrivacyLabel.Text = Application.Item(Session("Language") & " Privacy Statement: The information you provide will NOT be sold or used for any other purpose than to improve .Biz. We thank you for using .Biz.")
        YourPhoneNumberLabel.Text = Application.Item(Session("Language") & " Your Phone Number")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        StartNewIncident.Text = Application.Item(Session("Language") & " Start New Incident")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        LinkButton2.Text = Application.Item(Session("Language") & " My Open Incidents")
        LinkButton1.Text = Application.Item(Session("Language") & " Priority 1 Incidents")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        LinkButton3.Text = Application.Item(Session("Language") & " Change My Profile")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        EMailAddressLabel.Text = Application.Item(Session("Language") & " Your Email Address")
        StartNewIncident.Text = Application.Item(Session("Language") & " Start New Incident")
        YourNameLabel.Text = Application.Item(Session("Language") & " Your Name")
        FeedbackTextLabel.Text = Application.Item(Session("Language") & " Feedback")
        SendFeedback.Text = Application.Item(Session("Language") & " Send Feedback")
        Label2.Text = Application.Item(Session("Language") & " Attachments")
        ContactMe.Text = Application.Item(Session("Language") & " Do you want to be contacted? ")


    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        ' Any error in the redirect is swallowed, and the handler ends without output.
        On Error GoTo MyError
        Response.Redirect("ChangePassword.aspx")
        Exit Sub
MyError:
    End Sub

    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        ' Error trapping is turned on only when Tracing is "False". A failure then jumps to
        ' MyError with the result never assigned, so the function returns False and access is
        ' denied. With any other Tracing value, errors propagate to the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo MyError
        End If

        ' LDAP logins are checked under a fixed role name, not the caller's own ID.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim objBeldaLia As Object
        Dim objReturn As Boolean

        objBeldaLia = CreateObject("BeldaLia.biz")

        objReturn = objBeldaLia.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)

        CheckPermissions = objReturn

        objBeldaLia = Nothing

MyError:
    End Function

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        ' Each apostrophe in the login ID is doubled before the check, so O'Neil is passed as
        ' O''Neil. On denial, a client-side VBScript message box is emitted through ErrorMessage,
        ' using the session's MsgBoxTitle.
        If Me.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Incident Management module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' These two flags tell the search page to show open incidents rather than Priority 1
        ' incidents; LinkButton1 sets the opposite pair.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")

        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")

        ' Contact logins, whether plain or LDAP, go to the contact search page, and every other
        ' login type goes to the agent search.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then
            On Error GoTo MyError
        End If

        ' The check is the same as in the open-incidents link, but here errors are trapped when
        ' Tracing is "False".
        If Me.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Incident Management module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")

        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")

        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If

MyError:

    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click

        ' Starting an incident needs only Read permission on the Incident module.
        If Me.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have permission to view the Incident Management module."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' The StartNewIncident flag is set before redirecting, and contacts first pick a service
        ' request instead of going straight to Incident.aspx.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")

        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("SelectServiceRequest.aspx")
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
        ' When no same-host referrer was stored, the click does nothing and the page simply posts
        ' back.
        If IsNothing(Session("LastPage")) = False Then
            Response.Redirect(Session("LastPage"))
        End If
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        On Error GoTo MyError

        ' The session is abandoned before redirecting, so Login.aspx starts with no session
        ' values.
        Session.Abandon()
        Response.Redirect("Login.aspx")

MyError:

    End Sub

    Private Sub SendFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendFeedback.Click
        If Session("Tracing") = "False" Then
            On Error GoTo MyError
        End If

        Dim objMailMessage As New System.Web.Mail.MailMessage
        ' A blank name becomes "Anonymous", and it also appears in the name box if sending stops
        ' early.
        If Name.Text = "" Then
            Name.Text = "Anonymous"
        End If
        If EMailAddress.Text = "" Then
            objMailMessage.From = "feedback@helpdesk.example"
        Else
            objMailMessage.From = EMailAddress.Text
        End If
        objMailMessage.Subject = "Feedback from .Biz from " & Name.Text
        ' With the box checked, a comment "Great tool" and phone "12345" give the body "Great
        ' tool.  Please Contact Me.  Phone: 12345".
        If ContactMeCheckBox.Checked = True Then
            objMailMessage.Body = Comments.Text & ".  Please Contact Me.  Phone: " & PhoneNumber.Text
        Else
            objMailMessage.Body = Comments.Text
        End If
        Dim objBeldaLia As Object
        objBeldaLia = CreateObject("BeldaLia.biz")
        Dim rst As ADODB.Recordset
        ' Only the settings row with EMailSettingsID 1 is read.
        rst = objBeldaLia.EAGet("EMailSettings", "*", "EMailSettingsID = 1", 1, "EMailSettingsID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' With no settings row, the handler returns without sending or showing anything, and the
        ' form keeps its values.
        If rst.EOF = True Then
            rst.Close()
            objBeldaLia = Nothing
            Exit Sub
        End If
        rst.MoveFirst()
        If IsDBNull(rst.Fields("SMTPServer").Value) = False Then
            ' SmtpMail.SmtpServer is a shared static property, so the value set here stays in
            ' effect for later sends in the same process. When the column is null, whatever server
            ' was set before is used.
            System.Web.Mail.SmtpMail.SmtpServer() = rst.Fields("SMTPServer").Value

        End If
        If IsDBNull(rst.Fields("AdminEMailAddress").Value) = False Then
            objMailMessage.To = rst.Fields("AdminEMailAddress").Value
        Else
            objMailMessage.To = "feedback@helpdesk.example"
        End If
        ' The recordset is closed and the component released before sending, so a send failure has
        ' nothing left open.
        rst.Close()
        objBeldaLia = Nothing

        System.Web.Mail.SmtpMail.Send(objMailMessage)

        Comments.Text = ""
        Name.Text = ""
        EMailAddress.Text = ""
        PhoneNumber.Text = ""
        Response.Write("<script language=""vbscript"">MsgBox(""Thank you for submitting your feedback."")</script>")

' Normal completion also falls through to this label, but the recordset is already closed, so the
' state test skips a second Close. After an early error, rst may still be Nothing, which the first
' test guards against.
MyError:
        If Not rst Is Nothing AndAlso rst.State = ADODB.ObjectStateEnum.adStateOpen Then
            rst.Close()
        End If
        objBeldaLia = Nothing
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequestConsole.aspx")
        Else
            ' Non-contact users return to the console page stored in the session under
            ' ConsolePage.
            Response.Redirect(Session("ConsolePage"))
        End If
    End Sub
End Class
