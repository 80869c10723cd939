Option Strict On
Option Explicit On

Imports System.Web


Imports System.Web.UI
Imports System.Web.Mail
Imports System.Data.SqlClient
Imports System.Math
Partial Public Class ChangeWorklog
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs in the page's Init stage, before view state and posted form values are restored and
    ''' before Load or any control events fire. Whatever InitializeComponent sets up is therefore in
    ''' place before postback processing. Moving this call to Load or later would run it only after
    ''' view state and posted values were applied.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        '
        'CODEGEN: This call is required by the ASP.NET Web Form Designer.
        InitializeComponent()

    End Sub

End Class
