Imports System.Web.UI.WebControls
Imports System.Data.SqlClient


Partial Public Class ComponentFinances
    Inherits System.Web.UI.Page

#Region "Code"
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
#End Region

    ''' <summary>
    ''' Runs on every request, postbacks included, before view state and posted values are loaded
    ''' into the controls, so anything added here sees the controls' declared defaults. The Handles
    ''' clause wires it to Init without relying on the page's AutoEventWireup setting.
    ''' InitializeComponent is empty, so this handler currently changes no page state.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the ASP.NET Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

End Class
