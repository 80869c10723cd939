' ASP.NET page class whose Init handler calls InitializeComponent before Load.
Option Explicit On

Partial Public Class SoftwareSchedule
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

End Class
