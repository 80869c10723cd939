' Sends the browser to the help console page when the help link is clicked.
Imports System.Data.OleDb
Partial Public Class IncidentResolution
    Inherits System.Web.UI.Page


    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click

        Response.Redirect("HelpConsole.aspx")

    End Sub


End Class
