' Runs InitializeComponent when the page raises its Init event, before Load.
Partial Class KnowledgebaseAssociations
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

End Class
