' Shows the closing page of a survey. On load it confirms the session is logged in, fetches the
' survey name and thank-you message through a late-bound business object, and fills two labels.
' The other handlers end the session or redirect to the profile, password, help or console page,
' with the console address held in session.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.IO.MemoryStream
Imports System.IO.File
Imports System.IO.Path

Imports System.Environment

Public Class SurveyThankYou
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Errors are trapped only when the session's Tracing value is exactly "False". When the
        ' value is missing or anything else, a failure surfaces instead of jumping to Err1, which
        ' would leave the page showing whatever text was set so far.
        If Session("Tracing") = "False" Then
            On Error GoTo Err1
        End If

        If Session("LoggedIn") Is Nothing Then
            ' Redirect with one argument ends the response, so an expired session never reaches
            ' the lookup below.
            Response.Redirect("Login.aspx?SessionTimeout=True")

        End If
        Dim rs1 As New ADODB.Recordset
        Dim bizObject As New Object
        bizObject = CreateObject("EasyAccess.biz")

        ' The filter is fixed to SurveyID = 1, so this page always shows that survey's name and
        ' message. The login type, login ID and session ID are passed along with the query.
        rs1 = bizObject.EAGet("Survey", "SurveyName, SurveyThankYouMessage", "SurveyID = 1", 1, "SurveyID", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs1.EOF = False Then
            rs1.MoveFirst()

            Label1.Text = rs1.Fields("SurveyName").Value
            ' A null message leaves the label's design-time text in place.
            If IsDBNull(rs1.Fields("SurveyThankYouMessage").Value) = False Then
                ThankYouMessage.Text = rs1.Fields("SurveyThankYouMessage").Value
            End If

        End If

        rs1.Close()
        bizObject = Nothing

Err1:
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err1
        End If
        ' Abandon discards session state, so later requests find LoggedIn missing and are sent
        ' back to login.
        Session.Abandon()

        Response.Redirect("Login.aspx")

Err1:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The target address comes from session state set elsewhere.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")

    End Sub
End Class
