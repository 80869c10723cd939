Option Strict On
Option Explicit On

Partial Class Requisition
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs on the page's Init event, before view state and posted values are restored, so setup
    ''' placed in InitializeComponent takes effect before Load and any control event handlers.
    ''' InitializeComponent has an empty body, so this call changes nothing.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        '
        ' CODEGEN: Required by the ASP.NET Web Form Designer
        '
        InitializeComponent()
    End Sub

End Class
