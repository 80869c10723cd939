' Navigation handlers for the Task page settle unsaved page data, set a session flag for the
' target page, then redirect; the new-change link discards edits while the console and change
' buttons save them.
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class Task
    Inherits System.Web.UI.Page


    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click

        ' Errors jump to L0 and the handler ends silently only when Tracing is the string False.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        ClearDirtyData()

        Session.Remove("StartNewChange")
        Session.Add("StartNewChange", "True")
        Response.Redirect("Change.aspx")

L0:
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        SaveDirtyData()

        Session.Remove("JustLoggedIn")
        Session.Add("JustLoggedIn", "True")

        ' The target comes from session, so ConsolePage must already be set.
        Response.Redirect(Session("ConsolePage"))

L0:
    End Sub

    Private Sub ChangeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeButton.Click

        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        SaveDirtyData()

        Session.Remove("JustLoggedIn")
        Session.Add("JustLoggedIn", "True")

        Dim url As String

        url = "TaskChange.aspx"
        Response.Redirect(url)

L0:
    End Sub

End Class
