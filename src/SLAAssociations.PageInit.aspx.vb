Option Strict Off
Option Explicit On

Imports System.Web.UI.WebControls

Partial Public Class SLAAssociations
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' Handles MyBase.Init attaches this to the page's Init event, so it runs before Load and
    ''' before any control event handlers.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

End Class
