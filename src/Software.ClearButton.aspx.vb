' Handles the clear click: it checks the session, runs both clearing routines, disables the detail
' tabs and sets the save button caption for the user's language.
Imports System.Data.SqlClient

Partial Public Class Software
    Inherits System.Web.UI.Page

    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click

        ' When tracing is off, any error jumps to CleanUp and skips the remaining steps.
        If Session("Tracing") = "False" Then On Error GoTo CleanUp
        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=" & "True")
        End If
        Clear_Info()
        'Clear all tables in code behind.
        ClearDirtyData()
        'disable unused tab buttons
        Components.Enabled = False
        Attributes.Enabled = False
        Financing.Enabled = False
        Schedule.Enabled = False
        Associations.Enabled = False
        Audit.Enabled = False
        SoftwareAttachments.Enabled = False

        ' The caption is looked up in application state under the session language followed by "
        ' Save".
        SaveSoftware.Text = Application(Session("Language") & " Save")
CleanUp:
    End Sub

End Class
