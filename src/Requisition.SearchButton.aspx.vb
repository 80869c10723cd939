Partial Public Class Requisition
    Inherits System.Web.UI.Page


    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchButton.Click

        ' Errors are trapped and silently swallowed only when tracing is "False"; otherwise they
        ' propagate to the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("JustLoggedIn")
        Session.Add("JustLoggedIn", "True")

        ' Saves first because Response.Redirect ends processing of this page.
        SaveDirtyData()

        Response.Redirect("RequisitionSearch.aspx")

ErrorHandler:

        Exit Sub

    End Sub


End Class
