' Runs InitializeComponent when the page raises Init, before its Load stage.
Partial Class SoftwareAssociations
    Inherits System.Web.UI.Page

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

End Class
