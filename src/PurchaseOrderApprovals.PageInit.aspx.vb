' Runs InitializeComponent when the page's Init event fires.
Imports System.Web.UI.WebControls
Partial Public Class PurchaseOrderApprovals
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Init fires before Load, so this setup precedes Page_Load handlers.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

End Class
