Partial Public Class PurchaseOrderCatalogue
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' This handler runs on every request, postbacks included, because a new page object is built
    ''' for each request. It runs during Init, before view state and posted values are loaded and
    ''' before Load, so any setup placed here must not rely on what the user entered or on state
    ''' from the previous round trip.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

End Class
