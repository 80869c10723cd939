Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Agents
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()

    End Sub


    ''' <summary>
    ''' Init runs before view state and posted values are loaded, so anything added to
    ''' InitializeComponent can still take part in restoring postback state; at the moment it does
    ''' nothing.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

End Class
