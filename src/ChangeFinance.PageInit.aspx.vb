Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class ChangeFinance
  Inherits System.Web.UI.Page

  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

  End Sub

  ''' <summary>
  ''' Handles Me.Init runs this during the page's Init event, before view state and posted values
  ''' are loaded and before Load. Anything added to InitializeComponent therefore sees controls in
  ''' their markup state, not their postback state.
  ''' </summary>
  Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
    'CODEGEN: This method call is required by the Web Form Designer
    'Do not modify it using the code editor.
    InitializeComponent()
  End Sub

  '============================================================
  '=== Custom Code
  '============================================================
End Class
