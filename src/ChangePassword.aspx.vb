' Lets a logged-in user change their password and move to other parts of the application, with all
' checks and updates going through a late-bound business object created by ProgID. Session values
' carry state between this page and the others: LoginType picks which pages and password routine
' apply, LoginID identifies the user, Language selects translated text, and LastPage feeds the Go
' Back link. Messages reach the user by putting a client-side VBScript MsgBox block into
' ErrorMessage. Where Session("Tracing") is "False", errors jump to a local EndMe label instead of
' propagating.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class ChangePassword
    Inherits System.Web.UI.Page

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' LastPage is reset and recorded only on the first GET, because on a postback the referrer
    ''' would be this page itself.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not Page.IsPostBack Then
            Session.Remove("LastPage")
            ' Only a referrer with the same host and port (compared case-insensitively) is kept,
            ' so arriving from another site leaves LastPage empty and GoBack_Click does nothing.
            If Not IsNothing(Request.UrlReferrer) AndAlso String.Equals(Request.UrlReferrer.Authority, Request.Url.Authority, StringComparison.OrdinalIgnoreCase) Then
                Session.Add("LastPage", Request.UrlReferrer.ToString)
            End If
        End If

        ' LDAP contacts cannot use this page's password change, so the button is disabled for them
        ' on every request.
        If Session("LoginType") = "LDAP-Contact" Then
            ChangePasswordButton.Enabled = False
        End If

        ' Translate the page
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            ' Translation runs on the first load only, and later postbacks rely on the controls'
            ' view state to keep the translated text.
            Translate()
        End If

    End Sub

    ' Change the language
    Private Sub Translate()

        ' Each key is the language name, a space, then the English phrase, so a Language of
        ' "French" looks up "French Old Password" in application state.
        OldPasswordLabel.Text = Application.Item(Session("Language") & " Old Password")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        NewPasswordLabel.Text = Application.Item(Session("Language") & " New Password")
        ConfigPasswordLabel.Text = Application.Item(Session("Language") & " Confirm Password")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        ChangePasswordButton.Text = Application.Item(Session("Language") & " Change Password")
        ' Label1 and ChangePasswordButton share the same key, so both show the same translated
        ' phrase.
        Label1.Text = Application.Item(Session("Language") & " Change Password")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change Profile")
        GoBack.Text = Application.Item(Session("Language") & " Go Back")


    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        ' Contacts, whether logged in directly or through LDAP, get the contact profile page, and
        ' every other login type gets the general one.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ChangeContactProfile.aspx")
        Else
            Response.Redirect("ChangeProfile.aspx")
        End If

    End Sub

    ''' <summary>
    ''' The permission check happens before any session flag is touched, so a denied user keeps
    ''' their previous flags and only sees the message box.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        ' Check the permissions of the user
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub

        End If

        ' Remove followed by Add replaces any earlier value, so the flags are "True" and "False"
        ' no matter what a previous visit left.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        ' Send the user to the show their high priority incidents
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Does the same as LinkButton2_Click, but when Tracing is "False" any error ends the handler
    ''' silently at EndMe.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click

        If Session("Tracing") = "False" Then
            On Error GoTo EndMe
        End If

        ' Check the permissions of the user
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub

        End If

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        ' Send the user to the show their high priority incidents
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If

EndMe:
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        ' Check the permissions of the user
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub

        End If

        ' This flag is set before the redirect so it is already in the session when the next page
        ' loads.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")

        ' Send the user to the add new Incident screen
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequest.aspx")
        Else
            Response.Redirect("Incident.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Returns False when an error is trapped, since the function result is never assigned in that
    ''' case.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean


        If Session("Tracing") = "False" Then
            On Error GoTo EndMe
        End If

        ' For LDAP logins the ID passed on is replaced by the login type string, so permissions
        ' for those users are looked up by that name rather than by the individual login.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim Result As Boolean
        Dim myCategory As Object

        myCategory = CreateObject("EasyAccess.biz")
        ' Besides the three arguments, the session's login type, raw login ID and session ID are
        ' passed along to the business object.
        Result = myCategory.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = Result
        myCategory = Nothing

EndMe:
    End Function

    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBack.Click
        ' Without a recorded LastPage the click has no effect and the page simply posts back.
        If Not IsNothing(Session("LastPage")) Then
            Response.Redirect(Session("LastPage"))
        End If
    End Sub


    ''' <summary>
    ''' Redirects to this same page, which then loads as a fresh GET.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangePassword.aspx")
    End Sub

    ''' <summary>
    ''' The order is: confirm the two new entries match, verify the old password, then call the
    ''' change routine that fits the login type.
    ''' </summary>
    Private Sub ChangePasswordButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePasswordButton.Click

        Dim NewPass As String
        Dim Result As String
        Dim CurrentPass As String
        Dim LoginType As String
        Dim LoginID As String
        Dim ValidPassword As String
        Dim mycategory As Object


        If Session("Tracing") = "False" Then
            On Error GoTo EndMe
        End If

        ' A mismatch stops before any call to the business object, so nothing is checked or
        ' changed.
        If ConfirmPassword.Text <> NewPassword.Text Then
            ' You have to re-enter the Password in NewPassword
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The New Password and Confirmation Password are not the same. Please re-enter the Passwords.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub

        Else

            If IsNothing(NewPassword) Then
                NewPassword.Text = ""
            End If

            If IsNothing(ConfirmPassword) Then
                ConfirmPassword.Text = ""
            End If

            If IsNothing(OldPassword) Then
                OldPassword.Text = ""
            End If

            NewPass = NewPassword.Text

            ' Make sure they enter the correct current password
            CurrentPass = OldPassword.Text
            ' The quote-doubled ID is used for the change calls, while the old-password check
            ' below receives the raw Session("LoginID").
            LoginID = Replace(Session("LoginID"), "'", "''")

            mycategory = CreateObject("EasyAccess.biz")

            ValidPassword = mycategory.getPassword(Session("LoginID"), CurrentPass)

            mycategory = Nothing

            ' Either sentinel string from getPassword counts as a wrong old password, and any
            ' other value lets the change go ahead.
            If ValidPassword = "Invalid" Or ValidPassword = "False" Then
                ' Current Password wrong.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Old Password is not correct.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            LoginType = Session("LoginType")
            ' Only the exact type "Agent" uses ChangePassword; every other login type, including
            ' LDAP-Agent, goes through ChangeContactPassword.
            If LoginType = "Agent" Then
                mycategory = CreateObject("EasyAccess.biz")

                Result = mycategory.ChangePassword(LoginID, NewPass, Session("LoginType"), Session("LoginID"), Session.SessionID)
                mycategory = Nothing
            Else
                mycategory = CreateObject("EasyAccess.biz")

                Result = mycategory.ChangeContactPassword(LoginID, NewPass, Session("LoginType"), Session("LoginID"), Session.SessionID)
                mycategory = Nothing
            End If

            ' Result is a String, so comparing it with False converts it to Boolean; a returned
            ' "False" reports failure and "True" reports success.
            If Result = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " There was an error changing the password. It was not changed.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            Else
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Password was changed.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

        End If

' Every normal path exits earlier, so this message appears only when an error was trapped, which
' happens only when Tracing is "False".
EndMe:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " There was an error changing the password. It was not changed.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' The error trap is set unconditionally here, unlike the Tracing-dependent handlers above.
        On Error GoTo EndMe
        ' Abandon the current session.
        Session.Abandon()

        ' Redirect the user to the login page
        Response.Redirect("Login.aspx")
EndMe:

    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The destination comes entirely from Session("ConsolePage"), which this page reads but
        ' never sets.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
