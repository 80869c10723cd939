Partial Public Class ComponentAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Init runs before view state and posted form values are restored, so work done here comes
    ''' before any control state is loaded.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

End Class
