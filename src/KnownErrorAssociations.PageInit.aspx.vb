Imports ADODB
Imports System.Data.SqlClient

Partial Public Class KnownErrorAssociations
	Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' Runs on the page's Init event, before view state and postback data are loaded, so whatever
    ''' InitializeComponent sets up is in place before any control event fires.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

End Class
