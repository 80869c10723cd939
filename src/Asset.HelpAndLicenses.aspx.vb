' Redirects the browser to the help console or the licenses page, whichever link was clicked.
Partial Public Class Asset
    Inherits System.Web.UI.Page

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click

        ' Redirect ends this response, so code after it would not run.
        Response.Redirect("HelpConsole.aspx")

    End Sub

    Protected Sub Licenses_Click(sender As Object, e As EventArgs) Handles Licenses.Click
        Response.Redirect("AssetLicenses.aspx")
    End Sub

End Class
