' Runs the page's component setup when ASP.NET raises its Init event, before Load.
Partial Public Class PurchaseOrderLineItems
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

End Class
