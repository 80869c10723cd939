Option Strict On
Option Explicit On

Partial Class RequisitionApprovals
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Init runs before view state and posted values are loaded, so anything set up here is in
    ''' place before button events fire.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub


End Class
