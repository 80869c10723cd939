' Sets the page's control captions from application-level strings chosen by the session's
' language, and handles navigation. Logging out ends the session and redirects to the login page,
' while the main console link redirects to a page path kept in session.
Partial Public Class SurveyTemplate
    Inherits System.Web.UI.Page

    Private Sub Translate() 'translate your page here!!!!
        ' Each key is the session language, a space, then a phrase, so language "French" reads the
        ' application item "French Main Console".
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        Linkbutton1.Text = Application.Item(Session("Language") & " Survey Console")
        NextPage.Text = Application.Item(Session("Language") & " Save Survey")
        TrySurvey.Text = Application.Item(Session("Language") & " Try Survey")
        Label1.Text = Application.Item(Session("Language") & " Survey Thank You Message")
    End Sub
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' Any error raised while ending the session or redirecting jumps to the empty handler, so
        ' the method returns silently.
        On Error GoTo ErrorHandler
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorHandler:

    End Sub
    Private Sub SaveAnswer()
        Dim dr As ADODB.Recordset
        Dim QueryStr(0 To 255) As Object
        dr = New ADODB.Recordset
        On Error GoTo ErrorHandler:
        If Session("Tracing") = "False" Then GoTo ErrorHandler

ErrorHandler:
    End Sub
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The destination comes from session, so "ConsolePage" must already be set there.
        Response.Redirect(Session("ConsolePage"))
    End Sub
End Class
