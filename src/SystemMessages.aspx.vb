' Lets an administrator view and edit two flash message lines kept in message.txt in the page's
' folder, and acts as a hub of buttons that redirect to other admin and agent pages. Page_Load
' guards access first. Contact logins go back to their console page, an expired session goes to
' the login page, and non-admins get a script message box and stop there. Agents must also pass
' StillLoggedIn, which checks their status through the EasyAccess.biz component. On the first load
' the two stored lines are shown with their seven-character prefixes removed, and SaveFlashMessage
' writes them back with "&text1=" and "&text2=", so reading and writing round-trip.
Option Explicit On

Imports System.Data.OleDb
Imports System.IO
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.Control


Public Class Sys : Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' When Tracing is "False", any runtime error jumps to the tracingoff label and ends the
        ' handler silently; otherwise errors propagate normally.
        If Session("Tracing") = "False" Then
            On Error GoTo tracingoff
        End If
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If


        ' The stored locale is applied only when it is present and nonzero, so a zero leaves the
        ' session's current culture unchanged.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then

                Session.LCID = Session("LCID")
            End If
        End If
        ErrorMessage.Text = ""

        ' A missing LoggedIn value is treated as a timed-out session.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The message is emitted as a VBScript MsgBox inside the ErrorMessage label. Exit Sub
        ' skips the status check and the file read.
        If Session("IsAdmin") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You must be an Administrator to view this page. "", vbInformation, """ & _
            Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' And does not short-circuit, so StillLoggedIn runs even for LDAP-Agent logins, but its
        ' result is ignored for them.
        If Not StillLoggedIn() And Session("LoginType") <> "LDAP-Agent" Then
            Response.Redirect("Login.aspx")
        End If

        ' The file is read only on the first request, so a postback keeps whatever the user typed
        ' into the text boxes.
        If Not Page.IsPostBack Then
            Dim line1 As String
            Dim line2 As String

            Dim ts As StreamReader = File.OpenText(Server.MapPath(".") & _
            "\message.txt")

            line1 = ts.ReadLine
            line2 = ts.ReadLine
            ' Mid from position 8 drops the seven-character prefix. For example, "&text1=Hello"
            ' becomes "Hello".
            line1 = Mid(line1, 8)
            line2 = Mid(line2, 8)

            TopFlashMessage.Text = line1
            BottomFlashMessage.Text = line2

            ts.Close()

        End If
tracingoff:
    End Sub
    Private Sub RecordLocking_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecordLocking.Click
        Response.Redirect("recordlocking.aspx")

    End Sub
    Private Sub Licensing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("licensing.aspx")

    End Sub
    Private Sub Settings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Settings.Click
        Response.Redirect("settings.aspx")
    End Sub
    Private Sub Auditing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("auditing.aspx")

    End Sub
    Private Sub Email_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Email.Click
        Response.Redirect("email.aspx")

    End Sub
    Private Sub Categorizations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Categorization.aspx")
    End Sub
    ''' <summary>
    ''' The session is abandoned before redirecting, so the login page starts with fresh session
    ''' state.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo tracingoff
        End If
        Session.Abandon()
        Response.Redirect("Login.aspx")
tracingoff:
    End Sub
    ''' <summary>
    ''' Looks the user up in Agents first and falls back to LDAPLogin only when no Agents row
    ''' exists. A null Status counts as logged out in Agents but as logged in for LDAPLogin. Any
    ''' other value except "Logged Out" counts as logged in.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo tracingoff
        End If
        Dim agentid As String
        Dim loggedin As Boolean
        Dim rs As ADODB.Recordset
        Dim myComponent ' Biz Component
        ' Single quotes are doubled so the ID can sit inside the quoted literal of the filter
        ' string.
        agentid = Replace(Session("LoginID"), "'", "''")

        myComponent = CreateObject("EasyAccess.biz")
        ' The arguments are the table, the column, the filter, 1, the sort order, and then the
        ' session's login type, login ID and session ID.
        rs = myComponent.EAGet("Agents", "Status", "AgentID ='" & agentid & _
        "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If rs.EOF Then
            loggedin = False
            rs.Close()
            myComponent = Nothing
            ' A fresh component instance is created for the second lookup after the first
            ' recordset is closed.
            myComponent = CreateObject("EasyAccess.biz")

            rs = myComponent.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & _
            agentid & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If rs.EOF Then
                'redirect user...not logged in
                loggedin = False
            Else
                If Not IsDBNull(rs.Fields("Status").Value) AndAlso rs.Fields("Status").Value = "Logged Out" Then
                    'redirect user
                    loggedin = False
                Else
                    loggedin = True
                End If
            End If
        Else
            rs.MoveFirst()
            'check status if still logged in
            If IsDBNull(rs.Fields("Status").Value) Then
                loggedin = False
            Else
                If rs.Fields("Status").Value = "Logged Out" Then
                    'redirect user
                    loggedin = False
                Else
                    loggedin = True
                End If
            End If
        End If
        rs.Close()
        myComponent = Nothing
' If an error jumped here, loggedin still holds its default False.
tracingoff:
        Return loggedin
    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo tracingoff
        End If
        Response.Redirect("ChangePassword.aspx")
tracingoff:
    End Sub
    ''' <summary>
    ''' The session flag is set to "True" before redirecting, so it is available when Search.aspx
    ''' runs.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub
    ''' <summary>
    ''' Same pattern as above, using the Priority1Redirect flag.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub
    ''' <summary>
    ''' The StartNewIncident flag travels in the session to Incident.aspx.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")

    End Sub
    Private Sub AgentLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgentLogin.Click
        Response.Redirect("AgentLogins.aspx")
    End Sub
    Private Sub SystemMessages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SystemMessages.Click
        Response.Redirect("SystemMessages.aspx")
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Response.Redirect("Licensing.aspx")

    End Sub
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub
    Private Sub AdministratorConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
        Response.Redirect("AdministratorConsole.aspx")

    End Sub
    ''' <summary>
    ''' The admin check is repeated because this postback event can fire without passing through
    ''' Page_Load's earlier exits.
    ''' </summary>
    Private Sub SaveFlashMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveFlashMessage.Click
        If Session("IsAdmin") = False Then
            Exit Sub
        End If
        ' The file is deleted first, so the StreamWriter opened in append mode creates it fresh,
        ' and the result replaces the old contents. Windows file names are case-insensitive, so
        ' this is the same file Page_Load reads.
        File.Delete(Server.MapPath(".") & "\Message.txt")
        Dim objWrite As New System.IO.StreamWriter(Server.MapPath(".") & _
        "\Message.txt", True)

        ' These prefixes are exactly seven characters, which matches the Mid offset used when
        ' reading.
        objWrite.WriteLine("&text1=" & TopFlashMessage.Text)
        objWrite.WriteLine("&text2=" & BottomFlashMessage.Text)

        objWrite.Close()

        ' Redirecting to the same page triggers a non-postback load, which rereads and shows the
        ' saved lines.
        Response.Redirect("SystemMessages.aspx")

    End Sub
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
