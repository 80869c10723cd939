' Navigation handlers for a statistics page: each button redirects to another page, and some first
' set a session flag. Two helper functions use a late-bound "EasyAccess.biz" COM object and pass
' it the session's login type, login ID and session ID. One checks a criterion for a module. The
' other decides whether the current login is still active by reading an agent's status, falling
' back to an LDAP login record. Errors are trapped only when the session's Tracing value is
' "False"; otherwise they propagate.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.VisualBasic
Imports ADODB
Partial Public Class SLAStatistics
    Inherits System.Web.UI.Page
#Region " Web Form Designer Generated Code "

#End Region

#Region " Global Functions "
    Public Function CheckCriteria(ByVal EAModule As String, ByVal Criteria As String) As Boolean
        ' With tracing off, any error jumps to the label at the end, so the function returns False
        ' instead of throwing.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Description
        End If
        Dim bizObject As Object = CreateObject("EasyAccess.biz")
        CheckCriteria = bizObject.CheckCriteria(EAModule, Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
Err_Description:
    End Function
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Description
        End If
        ' The session is abandoned before the redirect, so the login page begins with a fresh
        ' session.
        Session.Abandon()
        Response.Redirect("Login.aspx")
Err_Description:
    End Sub
    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Description
        End If
        ' Doubling single quotes keeps the ID inside the quoted literal of the filter strings
        ' built below.
        Dim Id As String = Replace(Session("LoginID"), "'", "''")
        Dim bizObject As Object = CreateObject("EasyAccess.biz")
        Dim RS As Recordset = bizObject.EAGet("Agents", "Status", "AgentID ='" & Id & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        With RS
            ' No matching Agents row means the LDAPLogin table is queried instead, with a newly
            ' created business object.
            Select Case .EOF
                Case True
                    StillLoggedIn = False
                    .Close()
                    bizObject = Nothing
                    bizObject = CreateObject("EasyAccess.biz")
                    RS = bizObject.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & Id & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    With RS
                        Select Case .EOF
                            Case True
                                StillLoggedIn = False
                            Case Else
                                ' In this branch a null Status counts as still logged in, whereas
                                ' in the agent branch below a null Status means logged out.
                                If Not IsDBNull(.Fields("Status").Value) AndAlso .Fields("Status").Value = "Logged Out" Then
                                    StillLoggedIn = False
                                Else
                                    StillLoggedIn = True
                                End If
                        End Select
                    End With
                Case Else
                    .MoveFirst()
                    If IsDBNull(.Fields("Status").Value) = True Then
                        StillLoggedIn = False
                    ElseIf .Fields("Status").Value = "Logged Out" Then
                        StillLoggedIn = False
                    Else
                        StillLoggedIn = True
                    End If
            End Select
        End With
        ' After the fallback, RS holds the LDAP recordset; the agent recordset was already closed
        ' inside that branch.
        RS.Close()
        bizObject = Nothing
Err_Description:
    End Function
#End Region
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Description
        End If
        Response.Redirect("ChangePassword.aspx")
Err_Description:
    End Sub
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        ' Removing before adding sets the flag to "True" whatever it held before.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        ' Same replace-then-set pattern as above, using a different flag for the same search page.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The target page is read from the session rather than fixed here.
        Response.Redirect(Session("ConsolePage"))
    End Sub
End Class
