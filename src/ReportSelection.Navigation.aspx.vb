' Navigation handlers and session checks for the report selection page. Most click handlers
' redirect to a fixed page, and some first set session flags. IsAdmin and StillLoggedIn create the
' EasyAccess.biz COM object by ProgID and pass it the session's LoginID, LoginType and SessionID.
' In the handlers that use On Error, error trapping is switched on only when Session("Tracing") is
' exactly "False". Otherwise errors propagate to the caller.
Imports System.Web.UI

Partial Public Class ReportSelection
    Inherits System.Web.UI.Page

    Public Function IsAdmin() As Boolean
        ' With any other Tracing value, including a missing one, no handler is installed. With
        ' "False", a failure jumps to the label, and the function returns its default value of
        ' False.
        If Session("Tracing") = "False" Then
            On Error GoTo IsAdminErr
        End If

        Dim LoginID As String
        Dim Results As Boolean

        LoginID = CStr(Session("LoginID"))

        Dim objMTS
        objMTS = CreateObject("EasyAccess.biz")

        ' LoginID is passed twice: once as the login being checked, and again as the caller's
        ' identity next to LoginType and SessionID.
        Results = objMTS.CheckAdminPermission(LoginID, Session("LoginType"), Session("LoginID"), Session.SessionID)

        objMTS = Nothing

        IsAdmin = Results

        Exit Function

' On error, IsAdmin is never assigned, so the caller receives False.
IsAdminErr:
        objMTS = Nothing
    End Function

    Private Sub Help_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Response.Redirect("ComponentSearch.aspx")

    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo LogoutErr
        End If

        ' The session is ended before the redirect, so Login.aspx starts with a fresh session.
        Session.Abandon()

        Response.Redirect("Login.aspx")

LogoutErr:

    End Sub


    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo StillLoggedInErr
        End If

        Dim LoginID As String
        Dim rs As ADODB.Recordset
        Dim objMTS

        ' Single quotes are doubled because the ID is concatenated into a quoted filter string.
        ' For example, O'Neil becomes O''Neil, which keeps the quote inside the literal.
        LoginID = Replace(CStr(Session("LoginID")), "'", "''")

        objMTS = CreateObject("EasyAccess.biz")

        ' The Agents table is checked first. LDAPLogin is queried only when Agents has no matching
        ' row.
        rs = objMTS.EAGet("Agents", "Status", "AgentID ='" & LoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If rs.EOF = True Then
            StillLoggedIn = False
            rs.Close()
            objMTS = Nothing
            ' A new business object is created for the second lookup after the first recordset is
            ' closed.
            objMTS = CreateObject("EasyAccess.biz")
            rs = objMTS.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & LoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)


            If rs.EOF = True Then
                StillLoggedIn = False
            Else
                ' In this branch a null Status counts as still logged in. Only the exact text
                ' "Logged Out" gives False.
                If Not IsDBNull(rs.Fields("Status").Value) AndAlso rs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            ' In the Agents branch, both a null Status and "Logged Out" give False. Any other
            ' value gives True.
            rs.MoveFirst()

            If IsDBNull(rs.Fields("Status").Value) = True Then
                StillLoggedIn = False
            Else
                If rs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If

        ' This closes whichever recordset is current, which is the LDAPLogin one if the fallback
        ' ran.
        rs.Close()

        objMTS = Nothing

        Exit Function

StillLoggedInErr:
        ' The recordset is closed only if it exists and is open. An error can occur before rs is
        ' assigned, or after it has already been closed.
        If Not rs Is Nothing AndAlso (rs.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rs.Close()
        objMTS = Nothing

    End Function

    Private Sub Assets_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Response.Redirect("AssetSearch.aspx")

    End Sub


    Private Sub Contacts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Response.Redirect("ContactSearch.aspx")

    End Sub

    Private Sub ChangeProfile_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Response.Redirect("ChangeProfile.aspx")

    End Sub


    Private Sub ImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs)

        Response.Redirect("Search.aspx")

    End Sub

    ''' <summary>
    ''' This handler and Whiteboard_Click both lead to Whiteboard.aspx.
    ''' </summary>
    Private Sub Configuration_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs)

        Response.Redirect("Whiteboard.aspx")

    End Sub


    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        Response.Redirect("ChangePassword.aspx")

    End Sub

    Private Sub Whiteboard_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Response.Redirect("Whiteboard.aspx")

    End Sub


    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then
            On Error GoTo LinkButton2_ClickErr
        End If

        ' Remove followed by Add replaces the value. This handler and LinkButton1_Click always set
        ' OpenIncidentRedirect and Priority1Redirect to opposite values before going to
        ' Search.aspx.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")

        Response.Redirect("Search.aspx")

LinkButton2_ClickErr:

    End Sub

    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then
            On Error GoTo LinkButton1_ClickErr
        End If

        ' This is the mirror of LinkButton2_Click: Priority1Redirect is "True" and
        ' OpenIncidentRedirect is "False".
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")

        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")

        Response.Redirect("Search.aspx")

LinkButton1_ClickErr:

    End Sub


    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click

        ' The flag is stored as the string "True", like the other redirect flags, before
        ' Incident.aspx is opened.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")

        Response.Redirect("Incident.aspx")

    End Sub

    Private Sub Tasks_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Response.Redirect("TaskSearch.aspx")

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Response.Redirect("PurchaseOrderSearch.aspx")

    End Sub

    Private Sub LinkButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Response.Redirect("Change.aspx")

    End Sub


    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        ' The destination is not fixed. It comes from the ConsolePage session value, converted
        ' with CStr.
        Response.Redirect(CStr(Session("ConsolePage")))

    End Sub

    Private Sub ReportPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportPreview.Click

        Response.Redirect("ReportPreview.aspx")

    End Sub
    Private Sub ReportAdministration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportAdministration.Click

        Response.Redirect("ReportAdministration.aspx")

    End Sub

    Private Sub ReportConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportConfiguration.Click

        Response.Redirect("ReportConfiguration.aspx")

    End Sub

End Class
