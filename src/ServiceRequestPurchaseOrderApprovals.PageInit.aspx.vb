Partial Public Class ServiceRequestPurchaseOrderApprovals
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs during Init, before view state and posted values are loaded, so this setup is in place
    ''' before any control event fires.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

End Class
