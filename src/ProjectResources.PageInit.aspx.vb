' Hooks the page's Init event so that InitializeComponent runs early in each request.
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Random

Partial Public Class ProjectResources
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' ASP.NET raises Init before Load, so this call runs before any Load handling.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub


End Class 'End Class
