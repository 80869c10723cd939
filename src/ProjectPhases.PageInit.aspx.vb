Option Strict On
Option Explicit On


Partial Public Class ProjectPhases
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Calls InitializeComponent when the page raises Init, before Load handlers run.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub
End Class
