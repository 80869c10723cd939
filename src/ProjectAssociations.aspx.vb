Imports System.Web
Imports FreeTextBoxControls
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.data
Imports ADODB

Partial Public Class ProjectAssociations
    Inherits System.Web.UI.Page



	''' <summary>
	''' Runs in the Init phase, before view state is restored and before Load, so anything wired
	''' here is in place when postback events are raised.
	''' </summary>
	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
	End Sub

End Class
