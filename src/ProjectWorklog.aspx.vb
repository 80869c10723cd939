' ASP.NET page that calls InitializeComponent during Init, before the Load event.
Partial Public Class ProjectWorklog
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

End Class
