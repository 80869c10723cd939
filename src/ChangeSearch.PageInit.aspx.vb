Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class ChangeSearch
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Init runs before view state and posted values are loaded and before Load, so setup done
    ''' here is in place before any control event on a postback.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

End Class
