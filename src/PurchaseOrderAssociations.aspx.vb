Imports System.Data.OleDb

Partial Class PurchaseOrderAssociations
    Inherits System.Web.UI.Page
#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' ASP.NET raises Init before view state is loaded and before Load and postback events.
    ''' Whatever InitializeComponent wires up is therefore in place when those fire.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

End Class
