''' <summary>
''' Sign-in page for agents and contacts. It checks the Login ID and password through the
''' EasyAccess.biz component, records the login status that StillLoggedIn reads, fills the login
''' session keys the same way the consoles' SSO branch does and sends the user to the console.
''' </summary>
Public Class Login
    Inherits System.Web.UI.Page

    Protected WithEvents LoginID As System.Web.UI.WebControls.TextBox
    Protected WithEvents Password As System.Web.UI.WebControls.TextBox
    Protected WithEvents LoginButton As System.Web.UI.WebControls.Button
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal

    ''' <summary>
    ''' A Literal keeps its Text across postbacks, so it is cleared on every request. The timeout
    ''' box shows only on a first visit carrying SessionTimeout=True, which the organization pages'
    ''' redirects send.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ErrorMessage.Text = ""
        If Page.IsPostBack = False And Request.QueryString("SessionTimeout") = "True" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Your session has timed out. Please log in again."", vbInformation, ""Biz""</script>"
        End If
    End Sub

    Private Sub LoginButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoginButton.Click
        Dim oBiz As Object = CreateObject("EasyAccess.biz")
        ' Only the strings "Invalid" and "False" count as failure; any other result lets the
        ' sign-in go on.
        Dim ValidPassword As String = oBiz.getPassword(LoginID.Text, Password.Text)
        If ValidPassword = "Invalid" Or ValidPassword = "False" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Login ID or Password is not correct."", vbInformation, ""Biz""</script>"
            Exit Sub
        End If

        ' A login ID found among the agents signs in as an agent; any other valid login is a contact.
        Dim RS As ADODB.Recordset = oBiz.EAGet("Agents", "AgentID", "AgentID = '" & Replace(LoginID.Text, "'", "''") & "'", 1, "AgentID Asc", "", LoginID.Text, Session.SessionID)
        Dim LoginType As String = IIf(RS.EOF, "Contact", "Agent")
        RS.Close()
        Session.Add("LoginType", LoginType)
        Session.Add("LoginID", LoginID.Text)
        Session.Add("LoginIDPassword", Password.Text)
        Session.Add("JustLoggedIn", "True")
        Session.Add("LoggedIn", True)
        Session.Add("InitialLoad", "True")
        Session.Add("MsgBoxTitle", "Biz")
        Try
            ' This fails when there is no Accept-Language header, or when the first tag is one
            ' CultureInfo rejects, such as one with a ;q= weight. LCID 1033 is then used instead.
            Session.Add("LCID", New System.Globalization.CultureInfo(Request.UserLanguages(0)).LCID)
        Catch
            Session.Add("LCID", 1033)
        End Try

        ' These calls run once LoginType and LCID are in the session and before the login status
        ' is saved.
        Dim bClass As New bizClass
        bClass.GetSettings()
        bClass.GetLastLoginTime()
        bClass.GetLanguage(LoginType)
        bClass = Nothing

        oBiz.SaveLoginStatus(LoginID.Text, Password.Text, "Logged In", Session.SessionID, LoginType)
        ' AndAlso skips CheckAdminPermission for contacts, so a contact is never an admin.
        Session.Add("IsAdmin", LoginType = "Agent" AndAlso oBiz.CheckAdminPermission(Replace(LoginID.Text, "'", "''"), LoginType, LoginID.Text, Session.SessionID))
        ' IsManagement means there is a GroupMembers row with GroupID 2 for this login.
        RS = oBiz.EAGet("GroupMembers", "AgentID", "GroupID = 2 and AgentID = '" & Replace(LoginID.Text, "'", "''") & "'", 2, "AgentID Asc", LoginType, LoginID.Text, Session.SessionID)
        Session.Add("IsManagement", Not RS.EOF)
        RS.Close()
        oBiz = Nothing

        ' The order sets priority: an admin gets Console.aspx even if also in management, and
        ' every contact reaches ServiceRequestConsole.aspx.
        If Session("IsAdmin") = True Then
            Session.Add("ConsolePage", "Console.aspx")
        ElseIf LoginType = "Contact" Then
            Session.Add("ConsolePage", "ServiceRequestConsole.aspx")
        ElseIf Session("IsManagement") = True Then
            Session.Add("ConsolePage", "AlternateManagementConsole.aspx")
        Else
            Session.Add("ConsolePage", "AgentConsole.aspx")
        End If
        ' ConsolePage stays in the session, and the redirect ends this request.
        Response.Redirect(Session("ConsolePage"))
    End Sub
End Class
