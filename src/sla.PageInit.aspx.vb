Imports System.Web.UI

Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient

Partial Public Class sla
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    ''' <summary>
    ''' Init runs before view state loads and before postback events fire.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

End Class
