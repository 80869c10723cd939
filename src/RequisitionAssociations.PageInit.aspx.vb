' Hooks the page's Init event to call InitializeComponent, which happens before the page's Load
' stage.
Option Strict On
Option Explicit On


Partial Class RequisitionAssociations
    Inherits System.Web.UI.Page

#Region "Page Events"

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

#End Region

End Class
