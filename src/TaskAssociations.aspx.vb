' ASP.NET page class that calls InitializeComponent during its Init event.
Imports System.Web.UI.WebControls

Partial Class TaskAssociations
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

End Class
