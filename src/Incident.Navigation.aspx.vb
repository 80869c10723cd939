' Navigation handlers for the incident page, each saving pending edits through SaveDirtyData
' before redirecting elsewhere. Errors are trapped only when session Tracing is "False"; then any
' failure skips the redirect and the user stays on this page.
Imports System.Web.Mail
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports Anthem
Partial Public Class Incident
    Inherits System.Web.UI.Page



    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchButton.Click


        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Resets JustLoggedIn to "True" only on the search route.
        Session.Remove("JustLoggedIn")
        Session.Add("JustLoggedIn", "True")
        ' Saving must come first, because the redirect ends processing of this page.
        SaveDirtyData()

        Response.Redirect("Search.aspx")
' Trapped errors land here and exit silently.
ErrorHandler:
    End Sub

    Private Sub Contact_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("Contact.aspx")
ErrorHandler:
    End Sub


    Private Sub Company_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("Company.aspx")
ErrorHandler:
    End Sub

    Private Sub WhiteBoard_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("Whiteboard.aspx")
ErrorHandler:
    End Sub

End Class
