Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class ProjectItems
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles Me.Init runs this in the Init stage, before view state is restored and before Load.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

End Class
