Option Strict On
Option Explicit On

Imports System.Web.UI.WebControls
Imports Components.Biz
Imports Utility
Imports Components

Partial Public Class ProjectSearch
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Runs on every request, first visit and postback alike, because Handles MyBase.Init wires it
    ''' to the page's Init event; without that clause it never runs. Init comes before view state
    ''' and posted form values are restored, so any setup added to InitializeComponent sees the
    ''' controls' markup defaults, not what the user entered. InitializeComponent is empty, so this
    ''' call changes nothing yet.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
End Class
