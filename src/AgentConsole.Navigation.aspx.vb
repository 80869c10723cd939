' Handles navigation from the agent console page. It fills captions with per-language strings held
' in application state, sets English tooltips, and sends the browser to other module pages when
' links are clicked. The links for incidents, assets, contacts and the whiteboard first ask
' CheckPermissions for Read rights using the session login ID. On refusal they write a client-side
' message box script into ErrorMessage and stay on the page. StillLoggedIn reads the user's Status
' through the EasyAccess.biz component, and falls back to the LDAP login table when no agent row
' exists.
Imports System
Imports System.Math


Partial Public Class AgentConsole
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Each caption is looked up in Application state under a key made of the session language, a
    ''' space and the English phrase. With Language "English", the Help link reads the entry
    ''' "English Help". A missing entry leaves that caption empty.
    ''' </summary>
    Private Sub Translate()

        HelpDesk.Text = Application.Item(Session("Language") & " Incident Management")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        Button16.Text = Application.Item(Session("Language") & " Change Management")
        Contacts.Text = Application.Item(Session("Language") & " Contact Management")
        Assets.Text = Application.Item(Session("Language") & " Asset Management")
        ProjectButton.Text = Application.Item(Session("Language") & " Project Management")
        Whiteboard.Text = Application.Item(Session("Language") & " Check the Whiteboard")
        Label1.Text = Application.Item(Session("Language") & " Change Management Console")
        Label9.Text = Application.Item(Session("Language") & " Late Breaking News...")
        TimeTracking.Text = Application.Item(Session("Language") & " Track My Time")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        LinkButton2.Text = Application.Item(Session("Language") & " My Open Incidents")
        LinkButton1.Text = Application.Item(Session("Language") & " Priority 1 Incidents")
        StartNewIncident.Text = Application.Item(Session("Language") & " Start New Incident")
        Linkbutton4.Text = Application.Item(Session("Language") & " Search Incidents")
        QuickTicket.Text = Application.Item(Session("Language") & " Start Quick Ticket")
        Label1.Text = Application.Item(Session("Language") & " Agent Console")
        Survey.Text = Application.Item(Session("Language") & " Survey")
        ReleaseManagement.Text = Application.Item(Session("Language") & " Requisition Management")
        StartNewServiceRequest.Text = Application.Item(Session("Language") & " Start new Service Request")
        ' The radio items are reached by index, so the list must hold at least three items in this
        ' order.
        IncidentRadioButton.Items(0).Text = Application.Item(Session("Language") & " Show my Open Requests")
        IncidentRadioButton.Items(1).Text = Application.Item(Session("Language") & " Show all my Requests")
        IncidentRadioButton.Items(2).Text = Application.Item(Session("Language") & " Show Un-Assigned Requests")
        Label1.Text = Application.Item(Session("Language") & " Agent Console for")
        StartPreDefined.Text = Application.Item(Session("Language") & " Start Common Request")

    End Sub

    ''' <summary>
    ''' Tooltips are set only when the session language is exactly "English"; other languages keep
    ''' whatever the markup defines. Some controls are assigned twice in this block, and the later
    ''' assignment is the one that shows.
    ''' </summary>
    Private Sub LoadToolTips()

        If Session("Language") = "English" Then

            ImageButton4.ToolTip = "Click here to Manage your Incidents..."
            HelpDesk.ToolTip = "Click here to Manage your Incidents..."
            Button16.ToolTip = "Click here to Manage your Change Requests.."
            ImageButton5.ToolTip = "Click here to Search the Knowledgebase..."
            Contacts.ToolTip = "Click here to find a Contact..."
            ImageButton2.ToolTip = "Click here to find a Contact..."
            ImageButton1.ToolTip = "Click here to track your Assets..."
            Assets.ToolTip = "Click here to track your Assets..."
            Whiteboard.ToolTip = "Click here to check for new Messages..."
            TimeTracking.ToolTip = "Click here to track your Time..."
            TimeTrackingImageButton.ToolTip = "Click here to track your Time..."
            Logout.ToolTip = "Click here to Log Out..."
            Survey.ToolTip = "Click here to view the Survey Module"
            SurveyImageButton.ToolTip = "Click here to view the Survey Module"

            HelpDesk.ToolTip = "Click here to manage your Incidents"
            ImageButton4.ToolTip = "Click here to manage your Incidents"
            ImageButton5.ToolTip = "Click here to manage your Change Requests"
            Assets.ToolTip = "Click here to manage your Assets"
            ImageButton1.ToolTip = "Click here to manage your Assets"
            ImageButton2.ToolTip = "Click here to manage your Contacts"
            ProjectButton.ToolTip = "Click here to manage your Projects "
            ImageButton3.ToolTip = "Click here to manage your Projects"
            Whiteboard.ToolTip = "Click here to view the Whiteboard and your personal Message Board"
            Logout.ToolTip = "Click here to log out"
            TimeTracking.ToolTip = "Click here to manage your time"
            TimeTrackingImageButton.ToolTip = "Click here to manage your time"
            ReleaseManagement.ToolTip = "Click here to manage Requisitions and Purchase Orders"
            ReleaseManagementImageButton.ToolTip = "Click here to manage Requisitions and Purchase Orders"
        End If


    End Sub
    Private Sub HelpDesk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpDesk.Click
        ' Single quotes in the login ID are doubled before the check, in the same way the filters
        ' in StillLoggedIn quote it.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
            ' The refusal is rendered as an inline VBScript MsgBox built from the translated text
            ' and the session's MsgBoxTitle. Exit Sub keeps the redirect below from running, so
            ' the script is shown on this page.
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Response.Redirect("IncidentConsole.aspx")
    End Sub

    ''' <summary>
    ''' Sends the user to the component search page; no Handles clause is attached here.
    ''' </summary>
    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ComponentSearch.aspx")
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' When Tracing is exactly "False", a runtime error jumps to PROC_ERR and is swallowed. For
        ' any other value, errors propagate.
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If
        ' The session is abandoned before the redirect, so the login page starts with empty
        ' session state.
        Session.Abandon()
        Response.Redirect("Login.aspx")
PROC_ERR:

    End Sub


    ''' <summary>
    ''' Reports whether the current login is still active by reading its Status. A "Logged Out"
    ''' value counts as inactive. LDAP-Agent logins skip the lookup and return True at once. If an
    ''' error is trapped, the function returns whatever it had set so far, which is False if nothing
    ''' was set.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean

        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        If Not Session("LoginType") = "LDAP-Agent" Then

            ' Doubling quotes keeps the ID inside the quoted filter literal, so O'Neil becomes
            ' AgentID ='O''Neil'.
            Dim strAgentID As String = Replace(Session("LoginID"), "'", "''")
            Dim objccbiz = CreateObject("EasyAccess.biz")
            Dim rs = objccbiz.EAGet("Agents", "Status", "AgentID ='" & strAgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' With no agent row, the first recordset is closed and released. The same ID is then
            ' looked up in the LDAPLogin table instead.
            If rs.EOF Then
                StillLoggedIn = False
                rs.Close()
                objccbiz = Nothing

                objccbiz = CreateObject("EasyAccess.biz")
                rs = objccbiz.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & strAgentID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' No LDAP row either means the login is treated as inactive.
                If rs.EOF Then
                    StillLoggedIn = False

                ElseIf Not IsDBNull(rs.Fields("Status").Value) AndAlso rs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False


                Else
                    StillLoggedIn = True
                End If

            Else
                ' Moves to the single agent row before its Status is read.
                rs.MoveFirst()

                ' On the agent path, a null Status counts as logged out.
                If IsDBNull(rs.Fields("Status").Value) Then
                    StillLoggedIn = False

                ElseIf rs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else

                    StillLoggedIn = True
                End If
            End If

            ' Closes whichever recordset is current, which is the LDAPLogin one when the fallback
            ' ran.
            rs.Close()
            objccbiz = Nothing

        Else
            ' LDAP-Agent sessions are assumed active without any lookup.
            Return True
        End If

PROC_ERR:
    End Function

    Private Sub Assets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Assets.Click
        ' Uses the same gate as HelpDesk_Click, under the "Asset" module name; the redirect
        ' happens only when Read is granted.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") Then
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Asset Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Response.Redirect("AssetConsole.aspx")
    End Sub

    Private Sub Contacts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Contacts.Click
        ' Permission is checked under the "Contact" module name before leaving for the contact
        ' console.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Response.Redirect("ContactManagementConsole.aspx")
    End Sub

    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeSearch.aspx")
    End Sub

    Private Sub IncidentConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Response.Redirect("Agents.aspx")

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("PredefinedApprovals.aspx")
    End Sub

    Private Sub ChangeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeProfile.aspx")

    End Sub

    ''' <summary>
    ''' Unlike the module links, changing the password needs no permission check.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub Whiteboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Whiteboard.Click
        ' The whiteboard gate uses the "Whiteboard" module name with the same refusal message
        ' pattern.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Whiteboard") Then
            Me.ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Whiteboard.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Response.Redirect("Whiteboard.aspx")
    End Sub


End Class
