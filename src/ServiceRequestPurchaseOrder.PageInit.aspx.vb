Option Strict Off
Option Explicit On

Partial Public Class ServiceRequestPurchaseOrder
    Inherits System.Web.UI.Page


    '''<summary>
    '''InitializeComponent
    '''</summary>
    '''<remarks>
    '''Required method for Designer support - do not modify
    '''the contents of this method with the code editor.
    '''</remarks>
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: Method update required by Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
End Class
