Partial Public Class BusinessUnit
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ID = "BusinessUnitButton"

    End Sub

    'Required by the Web Form Designer
    'DO NOT put code outside the InitializeComponent method when using the Web Form Designer
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not Modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
End Class
