Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class ChangeApprovals
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Init fires before view state is restored and before Load. Anything InitializeComponent sets
    ''' up is therefore in place before postback events such as button clicks are raised.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

End Class
