Option Strict Off
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Configuration
Imports System.Security.Permissions
Imports System.Security.Principal.WindowsIdentity
Imports System.Security.Principal.WindowsImpersonationContext
Imports System.Security.Principal.WindowsPrincipal

Partial Public Class AssetFinance
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs in the page's Init stage on every request, postbacks included, before view state and
    ''' posted form values are restored into the controls declared above. InitializeComponent has an
    ''' empty body, so this call does nothing today. Anything later placed in it will run at this
    ''' point, so it must not read control values, because they still hold their markup defaults.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

End Class
