Option Strict Off
Option Explicit On
Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.HttpUtility
Imports System.Web.UI

Partial Public Class Department
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' This runs in the Init stage, before view state and posted values are restored and before
    ''' Load. Any setup added to InitializeComponent therefore sees control defaults, not submitted
    ''' input.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

End Class
