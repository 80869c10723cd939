' Wires the page's Init event to the InitializeComponent routine, which runs before the page's
' Load event.
Imports System.Web.UI.WebControls
Imports System.Math
Imports System.Web.UI
Imports System.Data.SqlClient
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web.Configuration
Imports FreeTextBoxControls

Partial Public Class Project
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' The Handles clause attaches this to Init without manual wiring, and it only forwards to
    ''' InitializeComponent.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        '
        ' Required for Designer support.
        '
        InitializeComponent()
    End Sub
    
End Class
