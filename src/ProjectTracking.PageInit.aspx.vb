' Runs InitializeComponent when this page's Init event fires.
Imports System.Data.OleDb


Partial Public Class ProjectTracking
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Init precedes Load, so setup finishes before Load handlers run.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub
End Class
