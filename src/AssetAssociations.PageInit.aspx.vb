' Handles the page's Init event by calling InitializeComponent before later page events run.
Partial Public Class AssetAssociations
    Inherits System.Web.UI.Page


    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub


End Class
