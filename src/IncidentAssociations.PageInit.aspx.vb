Imports System.Web.UI

Partial Public Class IncidentAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on the page's Init event, before view state and posted values are loaded, so anything
    ''' set up here is in place in time to receive them.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

End Class
