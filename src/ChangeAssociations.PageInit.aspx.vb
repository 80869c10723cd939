' Part of the ChangeAssociations page class; it runs InitializeComponent whenever the page raises
' Init.
Option Strict On
Option Explicit On

Imports System.Web.UI.WebControls


Partial Public Class ChangeAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles Me.Init wires this handler to the event, so no AddHandler call is needed.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

End Class
