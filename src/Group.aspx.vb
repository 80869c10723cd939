Imports System.Data.SqlClient


Partial Public Class Group
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        ID = "Group"
    End Sub

#Region "Page Event: Page_Init"
#Region "Page_Init"
    ''' <summary>
    ''' Runs once per request during the Init stage, before view state is restored, before the Load
    ''' stage and before any click handler of the buttons and links declared above. The page ID that
    ''' InitializeComponent sets is therefore already in place by the time any of those later stages
    ''' run. The Handles clause ties this method to the page's own Init event, so the method's name
    ''' does not matter for it to be called. Renaming it is harmless, but removing the clause means
    ''' InitializeComponent never runs.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
#End Region

End Class
