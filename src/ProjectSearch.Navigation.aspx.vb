' Handles the navigation buttons of the project search page, mostly by redirecting to sibling
' pages, and checks whether the current login is still active. Several handlers first set session
' flags for the target page, such as OpenProjectRedirect or StartNewProject, using Remove then Add
' so any earlier value is replaced. Opening the project or incident search first asks
' CheckPermissions for Read rights; a refusal writes a VBScript message box into ErrorMessage
' instead of redirecting. StillLoggedIn looks the login up through the EasyAccess.biz COM object,
' first among agents and then among LDAP logins.
Imports System.Data.SqlClient
Imports ADODB
Imports System.Web
Imports Microsoft.VisualBasic
Partial Public Class ProjectSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns True only when a Status row is found and its value is not "Logged Out". An agent row
    ''' with a null Status counts as logged out, while an LDAP row with a null Status counts as
    ''' logged in. Any error jumps to the handler, which closes the recordset and leaves the result
    ''' at its default of False.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        On Error GoTo ErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim MyLogin As String
        ' Doubles single quotes so the login ID can sit inside the quoted filter string passed to
        ' EAGet.
        MyLogin = Replace(Session("LoginID"), "'", "''")

        Dim rsResults As Recordset
        Dim Logon As Object
        Logon = CreateObject("EasyAccess.biz")
        rsResults = Logon.EAGet("Agents", "Status", "AgentID ='" & MyLogin & "'", 1, "AgentID Asc", False, False, False, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' With no agent row, the first recordset is closed and the same ID is tried as an LDAP
        ' login on a fresh COM object.
        If rsResults.EOF Then
            StillLoggedIn = False
            rsResults.Close()
            Logon = Nothing
            Logon = CreateObject("EasyAccess.biz")
            rsResults = Logon.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & MyLogin & "'", 1, "LDAPLoginID Asc", False, False, False, Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rsResults.EOF Then
                StillLoggedIn = False
            Else
                ' AndAlso keeps the string comparison from running on a DBNull value.
                If Not IsDBNull(rsResults.Fields("Status").Value) AndAlso rsResults.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            rsResults.MoveFirst()
            If IsDBNull(rsResults.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If rsResults.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If

        ' Both branches reach this point, so whichever recordset is open at the end is closed
        ' here.
        rsResults.Close()
        Logon = Nothing
NoTrace:
        Exit Function
ErrorHandler:
        ' rsResults is still Nothing if the error came before or during the first EAGet call,
        ' hence the check before reading State.
        If Not rsResults Is Nothing Then
            If rsResults.State = ObjectStateEnum.adStateOpen Then rsResults.Close()
        End If
    End Function

    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        On Error GoTo ErrorHandler
        ' When Session Tracing equals "False" control skips the redirect and the sub just exits;
        ' any other value goes on to ChangePassword.aspx.
        If Session("Tracing") = "False" Then GoTo NoTrace
        Response.Redirect("ChangePassword.aspx")
NoTrace:
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Project") = True Then
            ' The script is written into the page and runs in the browser when the response
            ' renders, so the user stays on this page.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""You do not have permission to Read Project information. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            ' Sets OpenProjectRedirect to "True" and drops the stored grid page before reloading
            ' this same page.
            Session.Remove("OpenProjectRedirect")
            Session.Add("OpenProjectRedirect", "True")
            Session.Remove("ProjectSearchDatagridPage")
            Response.Redirect("ProjectSearch.aspx")
        End If
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = True Then
            ' The message text comes from Application state under a key made of the session
            ' language followed by the English sentence, and is placed inside the message box.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            ' Sets Priority1Redirect to "True" and OpenIncidentRedirect to "False" before moving
            ' to Search.aspx.
            Session.Remove("Priority1Redirect")
            Session.Add("Priority1Redirect", "True")
            Session.Remove("OpenIncidentRedirect")
            Session.Add("OpenIncidentRedirect", "False")
            Response.Redirect("Search.aspx")
        End If
    End Sub

    Private Sub StartNewAsset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartNewAsset.Click
        ' StartNewProject is set to "True" before Project.aspx loads; Project_Click goes to the
        ' same page without setting this flag.
        Session.Remove("StartNewProject")
        Session.Add("StartNewProject", "True")
        Response.Redirect("Project.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The target page comes from Session ConsolePage, which must already hold a page address
        ' when this button is clicked.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub ClearDirtyData()
        ' Errors from ClearProjectDirtyData land in the empty handler, so the caller gets no sign
        ' of a failure.
        On Error GoTo ErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim bizNow As New bizClass
        Call bizNow.ClearProjectDirtyData()
        bizNow = Nothing
NoTrace:
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Project_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Project.Click
        Response.Redirect("Project.aspx")
    End Sub

    Private Sub Resources_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resources.Click
        Response.Redirect("ProjectResources.aspx")
    End Sub

    Private Sub Phases_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Phases.Click
        Response.Redirect("ProjectPhases.aspx")
    End Sub

    ''' <summary>
    ''' Unlike its neighbours this handler has no Handles clause, so it runs only if the page markup
    ''' wires it to a control's click event.
    ''' </summary>
    Protected Sub Items_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ProjectItems.aspx")
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        Response.Redirect("ProjectAssociations.aspx")
    End Sub

    Private Sub Tracking_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tracking.Click
        Response.Redirect("ProjectTracking.aspx")
    End Sub

    Private Sub Worklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklog.Click
        Response.Redirect("ProjectWorklog.aspx")
    End Sub

    Private Sub ProjectConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectConsole.Click
        Response.Redirect("ProjectConsole.aspx")
    End Sub

    Private Sub Dependencies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dependencies.Click
        Response.Redirect("ProjectDependencies.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
