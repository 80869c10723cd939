' Code-behind for a service request console page. It fills control captions from language-keyed
' Application strings, sends users to other pages, and checks whether the current login is still
' active. Several handlers set a session flag to "True" before redirecting, so the target page can
' read that flag. StillLoggedIn checks agent records first and falls back to LDAP login records.
' Grid paging saves the page index in session and then rebinds.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Drawing
Imports CrystalDecisions.Shared


Partial Public Class ServiceRequestConsole
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

    ''' <summary>
    ''' Each key is the session language, a space and an English phrase. For example, language "EN"
    ''' gives the key "EN Create an Incident". The Application indexer returns Nothing when a key is
    ''' absent.
    ''' </summary>
    Private Sub Translate()
        HelpDesk.Text = Application(Session("Language") & " Create an Incident")
        Label1.Text = Application(Session("Language") & " Contact Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        HelpDesk.Text = Application(Session("Language") & " Create an Incident")
        Button1.Text = Application(Session("Language") & " Search Incidents")
        Button16.Text = Application(Session("Language") & " Search Knowledgebase")
        CheckMessageBoard.Text = Application(Session("Language") & " Check my Message Board")
        Logout.Text = Application(Session("Language") & " Logout")
        Refresh.Text = Application(Session("Language") & " Refresh")
        Label9.Text = Application(Session("Language") & " Late Breaking News")
        IncidentRadioButton.Items(0).Text = Application(Session("Language") & " Show my Open Incidents")
        IncidentRadioButton.Items(1).Text = Application(Session("Language") & " Show all my Incidents")
        ApproverRadioButtonList.Items(0).Text = Application(Session("Language") & " Show my Open Requests")
        ApproverRadioButtonList.Items(1).Text = Application(Session("Language") & " Show all my Requests")
        ApproverRadioButtonList.Items(2).Text = Application(Session("Language") & " Show my required Approvals")

        StartPreDefined.Text = Application(Session("Language") & " Start a Common Request")
        SubmitASurvey.Text = Application(Session("Language") & " Submit a Survey")
        CheckMyMessageBoard.Text = Application(Session("Language") & " Check my Message Board")
        MainConsoleLink.Text = Application(Session("Language") & " Main Console")

    End Sub

    Private Sub HelpDesk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpDesk.Click
        ' Removing and then adding the key guarantees that it holds "True" whatever value an
        ' earlier visit left behind.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("ServiceRequest.aspx")
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' Errors are trapped only when Session("Tracing") equals "False". If the value is missing,
        ' it compares as an empty string, so errors still propagate.
        If Session("Tracing") = "False" Then
            On Error GoTo errorhandler
        End If

        Session.Abandon()
        Response.Redirect("Login.aspx")

errorhandler:

    End Sub

    ''' <summary>
    ''' Returns True only when a matching status row exists and its Status is not "Logged Out". When
    ''' tracing is off, a trapped error jumps to the label, and the function returns its default of
    ''' False.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo errorhandler
        End If

        ' Quotes are doubled because the ID is concatenated into a filter string. For example,
        ' O'Neil becomes O''Neil.
        Dim Login1 As String = Replace(Session("LoginID"), "'", "''")
        Dim EasyAccess As Object = CreateObject("EasyAccess.biz")
        Dim Details As ADODB.Recordset
        ' The caller's login type, login ID and session ID are passed along with the table,
        ' column, filter and sort.
        Details = EasyAccess.EAGet("Agents", "Status", "AgentID ='" & Login1 & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' With no agent row, this recordset is closed and the same ID is looked up among LDAP
        ' logins.
        If Details.EOF Then
            StillLoggedIn = False
            Details.Close()
            EasyAccess = Nothing

            EasyAccess = CreateObject("EasyAccess.biz")
            Details = EasyAccess.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & Login1 & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Details.EOF Then
                StillLoggedIn = False

            Else

                ' AndAlso skips the comparison when Status is null. Here a null LDAP status counts
                ' as logged in, while in the agent branch a null status counts as logged out.
                If Not IsDBNull(Details.Fields("Status").Value) AndAlso Details.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If


            End If

        Else

            ' Only the first matching agent row decides the result.
            Details.MoveFirst()
            If IsDBNull(Details.Fields("Status").Value) Then
                StillLoggedIn = False
            Else

                If Details.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If

            End If

        End If
        ' Whichever recordset the taken branch left open is closed here.
        Details.Close()
        EasyAccess = Nothing
errorhandler:

    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Response.Redirect("ServiceRequestSearch.aspx")
    End Sub

    Private Sub ChangeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub Whiteboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Whiteboard.aspx")
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        ' This flag tells ServiceRequest.aspx that it was opened from this console's open-incident
        ' link.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("ServiceRequest.aspx")
    End Sub
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        ' This flag lets ServiceRequestSearch.aspx act on the priority-1 request from this
        ' console.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("ServiceRequestSearch.aspx")
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Response.Redirect("SelectServiceRequest.aspx")
    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        ' The DataGrid does not change pages by itself, so the new index is applied here.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("ServiceRequestConsolePageIndex")
        ' Keeping the index in session lets it be restored on later visits, and BindData then
        ' reloads the grid at that page.
        Session.Add("ServiceRequestConsolePageIndex", DataGrid1.CurrentPageIndex)
        Call BindData()

    End Sub

End Class
