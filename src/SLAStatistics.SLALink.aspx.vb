' Page whose button click sends the browser to SLA.aspx.
Partial Public Class SLAStatistics
    Inherits System.Web.UI.Page


    Private Sub SLAButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' This overload ends the current response, so nothing after it runs.
        Response.Redirect("SLA.aspx")

    End Sub

End Class
