Option Strict On
Option Explicit On

Partial Public Class Software
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs on the page's Init event, which comes before view state and posted form values are
    ''' loaded into the controls, so anything placed in InitializeComponent runs before those values
    ''' are restored and cannot read them. The Handles clause binds this method to the event by
    ''' itself; if AutoEventWireup were also turned on for this page, ASP.NET would bind the same
    ''' method by name and it would run twice.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

End Class
