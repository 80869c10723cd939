Option Strict On
Option Explicit On

Partial Class Problem
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' The Handles clause, not the method name, ties this to the page's Init event, so renaming the
    ''' method keeps it working but dropping the clause stops the call. Init runs on every request,
    ''' postbacks included, before view state is restored and before Load. Anything set up here
    ''' therefore exists before posted values reach the controls declared above.
    ''' </summary>
    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

End Class
