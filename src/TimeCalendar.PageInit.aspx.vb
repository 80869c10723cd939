Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI.Page
Imports System.Web.Security.FormsAuthentication
Imports Biz.BizObject
Imports System.Math

Partial Public Class TimeCalendar
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Init runs before Load and before postback events fire, so anything InitializeComponent sets
    ''' up is in place before any handler runs.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

End Class
