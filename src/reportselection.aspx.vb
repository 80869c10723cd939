Imports Crystal = CrystalDecisions.Web
Imports System.Web.Mail
Imports System.Data.OleDb
Imports System.Drawing.Color
Imports System.Web.UI.WebControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Partial Public Class ReportSelection
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs at Init on every request, postbacks included, so the folder path is fixed before any
    ''' later page event needs it.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()


        Dim ReportsURL As String
        ' Only the last character is checked, so one trailing backslash is enough and a trailing
        ' forward slash still gets a backslash added.
        If Right(Session("ReportsURL"), 1) <> "\" Then
            ' For example, D:\Reports becomes D:\Reports\ here.
            ReportsURL = Session("ReportsURL") & "\"
        Else
            ' The path already ends in a backslash and is used unchanged, so it never ends with
            ' two.
            ReportsURL = Session("ReportsURL")
        End If
        Session("ReportsURL") = ReportsURL

    End Sub

End Class
